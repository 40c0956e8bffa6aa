Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

	Partial Public Class PDFCode128Barcode

		''' <summary>
		''' Fills the table of subset A or B. characters holds the data characters of the values 0
		''' to 95 in value order, codeKeys the keys of the values 100 and 101; the patterns are
		''' those of subset C's table, which has every value but the A and B starts.
		''' </summary>
		Friend Sub SetSubsetSymbols(ByVal characters As String, ByVal codeKeys As String, ByVal startValue As Integer, ByVal startLines As Byte())
			' 96 FNC3, 97 FNC2, 98 SHIFT, 99 CODE C, 100 and 101 as the subset has them, 102 FNC1.
			Dim keys As String = characters & ChrW(&HF2) & ChrW(&HF1) & ChrW(&HF4) & ChrW(&HFC) & codeKeys & ChrW(&HF0)
			For Each symbol As PDFCodeSymbol In New PDFCode128CBarcode().SymbolTable.Values
				If symbol.Value = -1 Then
					Me.barcodeSymbols(symbol.Symbol) = symbol ' STOP
				ElseIf symbol.Value < keys.Length Then
					Me.barcodeSymbols(keys(symbol.Value)) = New PDFCodeSymbol(keys(symbol.Value), symbol.Value, symbol.Lines)
				End If
			Next
			' The start has the key of the Subset C start, so the one start that GetDataToEncode
			' copies into its own table replaces the other.
			Me.startSymbol = ChrW(&HFE)
			Me.barcodeSymbols(Me.startSymbol) = New PDFCodeSymbol(Me.startSymbol, startValue, startLines)
			Me.allowedSymbols = characters & ChrW(&HF0) & ChrW(&HF1) & ChrW(&HF2) & ChrW(&HF3) & ChrW(&HF4)
		End Sub

	End Class

End Namespace
