Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
#Region " Code128A Barcode "
	''' <summary>
	''' Defines method to draw Code 128 (Subset A) barcode in a PDF document.
	''' </summary>
	''' <remarks><p>The Subset A encodes the upper case letters, the digits, the punctuation and
	''' the control characters (ASCII 0 to 95), and the function characters FNC1 to FNC4
	''' (ChrW(&HF0) to ChrW(&HF3)).</p>
	''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFCode128ABarcode
		Inherits PDFCode128Barcode

		''' <summary>
		''' Initializes the start symbol, the allowed symbols and the Subset A table: values 0 to
		''' 63 are ASCII 32 to 95, values 64 to 95 ASCII 0 to 31.
		''' </summary>
		Protected Overrides Sub Initialize()
			MyBase.Initialize()
			' The base allows ASCII 0 to 127, each at its own index. Value 100 is CODE B, 101 FNC4;
			' the start A is value 103.
			Me.SetSubsetSymbols(Me.allowedSymbols.Substring(32, 64) & Me.allowedSymbols.Substring(0, 32), PDFCode128CBarcode.CodeBSymbol & ChrW(&HF3), 103, New [Byte]() {2, 1, 1, 4, 1, 2})
		End Sub

		''' <summary>
		''' The data characters are the keys of the table, so the data is encoded as it is.
		''' </summary>
		Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
			Return originalData
		End Function
	End Class 'PDFCode128ABarcode

#End Region
End Namespace
