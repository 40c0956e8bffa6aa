Namespace GARSALIX.Components.PDF4NET.Annotations

	''' <summary>
	''' The popup window of a markup annotation: the popup annotation of PdfPopups, tied to its
	''' parent when the markup annotation creates or takes it.
	''' </summary>
	Friend Class PDFPopupAnnotation
		Inherits PdfPopups.PdfPopupEx

		Friend Sub New(ByVal caption As String, ByVal contents As String)
			MyBase.New(caption, contents)
		End Sub

		''' <summary>
		''' Makes parent the annotation whose /Popup this is; the popup's /Parent and /C come from
		''' it.
		''' </summary>
		Friend Sub AssignParent(ByVal parent As PDFBaseMarkupAnnotation)
			Me.ParentAnnotation = parent
		End Sub
	End Class

End Namespace
