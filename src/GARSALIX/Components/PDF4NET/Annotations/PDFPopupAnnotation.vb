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
	End Class

End Namespace
