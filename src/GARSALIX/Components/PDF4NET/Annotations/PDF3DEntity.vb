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

	''' <summary>
	''' Takes the next object number and records where the object starts. Each entity overrides
	''' it, or SaveObject(Stream, Integer), to write its dictionary after this call and the
	''' objects it refers to before it.
	''' </summary>
	Friend Overridable Sub writeStream(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
		SaveObject(outputStream, objID)
	End Sub

	''' <summary>
	''' Writes the cross-reference entries of the entity and of the objects it wrote before it.
	''' </summary>
	Friend Overridable Sub AssignObjectsToPage(ByVal outputStream As System.IO.Stream)
		MyBase._SaveXReference(outputStream)
	End Sub

#End Region

End Class

End Namespace
