Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

	''' <summary>
	''' Exception thrown when a barcode codeword can not be encoded from the given string.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class BarcodeEncodingException
		Inherits ApplicationException

		''' <summary>
		''' Raised by the DataMatrix numeric encoder when a byte is not an ASCII digit.
		''' </summary>
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

    End Class

End Namespace
