Namespace GARSALIX.Components.PDF4NET.Annotations
''' <summary>
''' Base for 3D objects. Holds the document, which the constructor leaves as Nothing.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public MustInherit Class PDF3DEntity
	Inherits PDFObject

#Region " Members "

	Protected _document As PDFDocument

#End Region

	Public Sub New()
	End Sub

#Region " Implementation "

	Friend Property Document() As PDFDocument
		Get
			Return _document
		End Get
		Set (ByVal value As PDFDocument)
			_document = value
		End Set
	End Property

#End Region

End Class

End Namespace
