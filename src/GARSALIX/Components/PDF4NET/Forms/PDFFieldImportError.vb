Imports System

Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Forms

	''' <summary>
	''' Represents data to identiy field that cannot be imported in FDF/XFDF/XML format
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFFieldImportError

		''' <summary>
		''' Pairs the field whose Import call threw with the exception it threw. Only PDFForm
		''' creates these, and only when continueImportOnError is true.
		''' </summary>
		Private _field As PDFField
		Private _exception As Exception

		Friend Sub New(ByVal field As PDFField, ByVal exception As Exception)
			Me._field = field
			Me._exception = exception
		End Sub

		''' <summary>
		''' Retrieves the field that cannot be imported to the pdf form.
		''' </summary>
		Public ReadOnly Property Field() As PDFField
			Get
				Return _field
			End Get
		End Property

		''' <summary>
		''' Retrieves the exception report when the field cannot be imported
		''' </summary>
		Public ReadOnly Property Exception() As Exception
			Get
				Return _exception
			End Get
		End Property

	End Class

End Namespace
