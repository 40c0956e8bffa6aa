Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

	Partial Public Class PDFCode128Barcode

		''' <summary>
		''' The start symbol of this subset's table.
		''' </summary>
		Friend Function GetStartSymbol() As Char
			Return Me.BarcodeStartSymbol
		End Function

		''' <summary>
		''' The stop symbol of this subset's table.
		''' </summary>
		Friend Function GetStopSymbol() As Char
			Return Me.BarcodeStopSymbol
		End Function

		''' <summary>
		''' The symbols of this subset, keyed by character.
		''' </summary>
		Friend Function GetSymbolTable() As Hashtable
			Return Me.SymbolTable
		End Function

		''' <summary>
		''' The data characters this subset encodes.
		''' </summary>
		Friend Function GetAllowedSymbols() As String
			Return Me.AllowedCharacters
		End Function

	End Class

End Namespace
