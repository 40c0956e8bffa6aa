Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
#Region " Code128B Barcode "
	''' <summary>
	''' Defines method to draw Code 128 (Subset B) barcode in a PDF document.
	''' </summary>
	''' <remarks><p>The Subset B encodes the printable characters, lower case letters included
	''' (ASCII 32 to 127), and the function characters FNC1 to FNC4 (ChrW(&HF0) to
	''' ChrW(&HF3)).</p>
	''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFCode128BBarcode
		Inherits PDFCode128Barcode

		''' <summary>
		''' Initializes the start symbol, the allowed symbols and the Subset B table: values 0 to
		''' 95 are ASCII 32 to 127.
		''' </summary>
		Protected Overrides Sub Initialize()
			MyBase.Initialize()
			' The base allows ASCII 0 to 127, each at its own index. Value 100 is FNC4, 101 CODE A;
			' the start B is value 104.
			Me.SetSubsetSymbols(Me.allowedSymbols.Substring(32, 96), ChrW(&HF3) & PDFCode128CBarcode.CodeASymbol, 104, New [Byte]() {2, 1, 1, 2, 1, 4})
		End Sub

		''' <summary>
		''' The data characters are the keys of the table, so the data is encoded as it is.
		''' </summary>
		Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
			Return originalData
		End Function
	End Class 'PDFCode128BBarcode

#End Region
End Namespace
