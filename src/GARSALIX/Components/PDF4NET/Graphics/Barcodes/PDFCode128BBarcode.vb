Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
#Region " Code128B Barcode "
	''' <summary>
	''' Defines method to draw Code 128 (Subset B) barcode in a PDF document.
	''' </summary>
	''' <remarks><p>The Subset B encodes the printable characters, lower case letters included
	''' (ASCII 32 to 127), and the function characters FNC1 to FNC4 (ChrW(&HF0) to
	''' ChrW(&HF3)).</p>
	''' </remarks>
	<ComVisible(True)>
	Public Class PDFCode128BBarcode
		Inherits PDFCode128Barcode

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
			MyBase.New(data, left, top)
		End Sub

		Public Sub New(ByVal data As String)
			Me.New(data, 0, 0)
		End Sub

		''' <summary>
		''' Initializes the start symbol, the allowed symbols and the Subset B table.
		''' </summary>
		Protected Overrides Sub Initialize()
			MyBase.Initialize()

			' The start symbol has the key of the Subset C start, so the one start that
			' PDFCode128Barcode copies into its own table replaces the other.
			Me.startSymbol = ChrW(&HFE)
			Dim symbols As New System.Text.StringBuilder()
			For i As Integer = 32 To 127
				symbols.Append(ChrW(i))
			Next
			Me.allowedSymbols = symbols.ToString() & ChrW(&HF0) & ChrW(&HF1) & ChrW(&HF2) & ChrW(&HF3) & ChrW(&HF4)

			' The patterns, bar first, are those of the symbol values in the Code 128 table.
			Me.barcodeSymbols(" "c) = New PDFCodeSymbol(" "c, 0, New [Byte]() {2, 1, 2, 2, 2, 2})
			Me.barcodeSymbols("!"c) = New PDFCodeSymbol("!"c, 1, New [Byte]() {2, 2, 2, 1, 2, 2})
			Me.barcodeSymbols(""""c) = New PDFCodeSymbol(""""c, 2, New [Byte]() {2, 2, 2, 2, 2, 1})
			Me.barcodeSymbols("#"c) = New PDFCodeSymbol("#"c, 3, New [Byte]() {1, 2, 1, 2, 2, 3})
			Me.barcodeSymbols("$"c) = New PDFCodeSymbol("$"c, 4, New [Byte]() {1, 2, 1, 3, 2, 2})
			Me.barcodeSymbols("%"c) = New PDFCodeSymbol("%"c, 5, New [Byte]() {1, 3, 1, 2, 2, 2})
			Me.barcodeSymbols("&"c) = New PDFCodeSymbol("&"c, 6, New [Byte]() {1, 2, 2, 2, 1, 3})
			Me.barcodeSymbols("'"c) = New PDFCodeSymbol("'"c, 7, New [Byte]() {1, 2, 2, 3, 1, 2})
			Me.barcodeSymbols("("c) = New PDFCodeSymbol("("c, 8, New [Byte]() {1, 3, 2, 2, 1, 2})
			Me.barcodeSymbols(")"c) = New PDFCodeSymbol(")"c, 9, New [Byte]() {2, 2, 1, 2, 1, 3})
			Me.barcodeSymbols("*"c) = New PDFCodeSymbol("*"c, 10, New [Byte]() {2, 2, 1, 3, 1, 2})
			Me.barcodeSymbols("+"c) = New PDFCodeSymbol("+"c, 11, New [Byte]() {2, 3, 1, 2, 1, 2})
			Me.barcodeSymbols(","c) = New PDFCodeSymbol(","c, 12, New [Byte]() {1, 1, 2, 2, 3, 2})
			Me.barcodeSymbols("-"c) = New PDFCodeSymbol("-"c, 13, New [Byte]() {1, 2, 2, 1, 3, 2})
			Me.barcodeSymbols("."c) = New PDFCodeSymbol("."c, 14, New [Byte]() {1, 2, 2, 2, 3, 1})
			Me.barcodeSymbols("/"c) = New PDFCodeSymbol("/"c, 15, New [Byte]() {1, 1, 3, 2, 2, 2})
			Me.barcodeSymbols("0"c) = New PDFCodeSymbol("0"c, 16, New [Byte]() {1, 2, 3, 1, 2, 2})
			Me.barcodeSymbols("1"c) = New PDFCodeSymbol("1"c, 17, New [Byte]() {1, 2, 3, 2, 2, 1})
			Me.barcodeSymbols("2"c) = New PDFCodeSymbol("2"c, 18, New [Byte]() {2, 2, 3, 2, 1, 1})
			Me.barcodeSymbols("3"c) = New PDFCodeSymbol("3"c, 19, New [Byte]() {2, 2, 1, 1, 3, 2})
			Me.barcodeSymbols("4"c) = New PDFCodeSymbol("4"c, 20, New [Byte]() {2, 2, 1, 2, 3, 1})
			Me.barcodeSymbols("5"c) = New PDFCodeSymbol("5"c, 21, New [Byte]() {2, 1, 3, 2, 1, 2})
			Me.barcodeSymbols("6"c) = New PDFCodeSymbol("6"c, 22, New [Byte]() {2, 2, 3, 1, 1, 2})
			Me.barcodeSymbols("7"c) = New PDFCodeSymbol("7"c, 23, New [Byte]() {3, 1, 2, 1, 3, 1})
			Me.barcodeSymbols("8"c) = New PDFCodeSymbol("8"c, 24, New [Byte]() {3, 1, 1, 2, 2, 2})
			Me.barcodeSymbols("9"c) = New PDFCodeSymbol("9"c, 25, New [Byte]() {3, 2, 1, 1, 2, 2})
			Me.barcodeSymbols(":"c) = New PDFCodeSymbol(":"c, 26, New [Byte]() {3, 2, 1, 2, 2, 1})
			Me.barcodeSymbols(";"c) = New PDFCodeSymbol(";"c, 27, New [Byte]() {3, 1, 2, 2, 1, 2})
			Me.barcodeSymbols("<"c) = New PDFCodeSymbol("<"c, 28, New [Byte]() {3, 2, 2, 1, 1, 2})
			Me.barcodeSymbols("="c) = New PDFCodeSymbol("="c, 29, New [Byte]() {3, 2, 2, 2, 1, 1})
			Me.barcodeSymbols(">"c) = New PDFCodeSymbol(">"c, 30, New [Byte]() {2, 1, 2, 1, 2, 3})
			Me.barcodeSymbols("?"c) = New PDFCodeSymbol("?"c, 31, New [Byte]() {2, 1, 2, 3, 2, 1})
			Me.barcodeSymbols("@"c) = New PDFCodeSymbol("@"c, 32, New [Byte]() {2, 3, 2, 1, 2, 1})
			Me.barcodeSymbols("A"c) = New PDFCodeSymbol("A"c, 33, New [Byte]() {1, 1, 1, 3, 2, 3})
			Me.barcodeSymbols("B"c) = New PDFCodeSymbol("B"c, 34, New [Byte]() {1, 3, 1, 1, 2, 3})
			Me.barcodeSymbols("C"c) = New PDFCodeSymbol("C"c, 35, New [Byte]() {1, 3, 1, 3, 2, 1})
			Me.barcodeSymbols("D"c) = New PDFCodeSymbol("D"c, 36, New [Byte]() {1, 1, 2, 3, 1, 3})
			Me.barcodeSymbols("E"c) = New PDFCodeSymbol("E"c, 37, New [Byte]() {1, 3, 2, 1, 1, 3})
			Me.barcodeSymbols("F"c) = New PDFCodeSymbol("F"c, 38, New [Byte]() {1, 3, 2, 3, 1, 1})
			Me.barcodeSymbols("G"c) = New PDFCodeSymbol("G"c, 39, New [Byte]() {2, 1, 1, 3, 1, 3})
			Me.barcodeSymbols("H"c) = New PDFCodeSymbol("H"c, 40, New [Byte]() {2, 3, 1, 1, 1, 3})
			Me.barcodeSymbols("I"c) = New PDFCodeSymbol("I"c, 41, New [Byte]() {2, 3, 1, 3, 1, 1})
			Me.barcodeSymbols("J"c) = New PDFCodeSymbol("J"c, 42, New [Byte]() {1, 1, 2, 1, 3, 3})
			Me.barcodeSymbols("K"c) = New PDFCodeSymbol("K"c, 43, New [Byte]() {1, 1, 2, 3, 3, 1})
			Me.barcodeSymbols("L"c) = New PDFCodeSymbol("L"c, 44, New [Byte]() {1, 3, 2, 1, 3, 1})
			Me.barcodeSymbols("M"c) = New PDFCodeSymbol("M"c, 45, New [Byte]() {1, 1, 3, 1, 2, 3})
			Me.barcodeSymbols("N"c) = New PDFCodeSymbol("N"c, 46, New [Byte]() {1, 1, 3, 3, 2, 1})
			Me.barcodeSymbols("O"c) = New PDFCodeSymbol("O"c, 47, New [Byte]() {1, 3, 3, 1, 2, 1})
			Me.barcodeSymbols("P"c) = New PDFCodeSymbol("P"c, 48, New [Byte]() {3, 1, 3, 1, 2, 1})
			Me.barcodeSymbols("Q"c) = New PDFCodeSymbol("Q"c, 49, New [Byte]() {2, 1, 1, 3, 3, 1})
			Me.barcodeSymbols("R"c) = New PDFCodeSymbol("R"c, 50, New [Byte]() {2, 3, 1, 1, 3, 1})
			Me.barcodeSymbols("S"c) = New PDFCodeSymbol("S"c, 51, New [Byte]() {2, 1, 3, 1, 1, 3})
			Me.barcodeSymbols("T"c) = New PDFCodeSymbol("T"c, 52, New [Byte]() {2, 1, 3, 3, 1, 1})
			Me.barcodeSymbols("U"c) = New PDFCodeSymbol("U"c, 53, New [Byte]() {2, 1, 3, 1, 3, 1})
			Me.barcodeSymbols("V"c) = New PDFCodeSymbol("V"c, 54, New [Byte]() {3, 1, 1, 1, 2, 3})
			Me.barcodeSymbols("W"c) = New PDFCodeSymbol("W"c, 55, New [Byte]() {3, 1, 1, 3, 2, 1})
			Me.barcodeSymbols("X"c) = New PDFCodeSymbol("X"c, 56, New [Byte]() {3, 3, 1, 1, 2, 1})
			Me.barcodeSymbols("Y"c) = New PDFCodeSymbol("Y"c, 57, New [Byte]() {3, 1, 2, 1, 1, 3})
			Me.barcodeSymbols("Z"c) = New PDFCodeSymbol("Z"c, 58, New [Byte]() {3, 1, 2, 3, 1, 1})
			Me.barcodeSymbols("["c) = New PDFCodeSymbol("["c, 59, New [Byte]() {3, 3, 2, 1, 1, 1})
			Me.barcodeSymbols("\"c) = New PDFCodeSymbol("\"c, 60, New [Byte]() {3, 1, 4, 1, 1, 1})
			Me.barcodeSymbols("]"c) = New PDFCodeSymbol("]"c, 61, New [Byte]() {2, 2, 1, 4, 1, 1})
			Me.barcodeSymbols("^"c) = New PDFCodeSymbol("^"c, 62, New [Byte]() {4, 3, 1, 1, 1, 1})
			Me.barcodeSymbols("_"c) = New PDFCodeSymbol("_"c, 63, New [Byte]() {1, 1, 1, 2, 2, 4})
			Me.barcodeSymbols("`"c) = New PDFCodeSymbol("`"c, 64, New [Byte]() {1, 1, 1, 4, 2, 2})
			Me.barcodeSymbols("a"c) = New PDFCodeSymbol("a"c, 65, New [Byte]() {1, 2, 1, 1, 2, 4})
			Me.barcodeSymbols("b"c) = New PDFCodeSymbol("b"c, 66, New [Byte]() {1, 2, 1, 4, 2, 1})
			Me.barcodeSymbols("c"c) = New PDFCodeSymbol("c"c, 67, New [Byte]() {1, 4, 1, 1, 2, 2})
			Me.barcodeSymbols("d"c) = New PDFCodeSymbol("d"c, 68, New [Byte]() {1, 4, 1, 2, 2, 1})
			Me.barcodeSymbols("e"c) = New PDFCodeSymbol("e"c, 69, New [Byte]() {1, 1, 2, 2, 1, 4})
			Me.barcodeSymbols("f"c) = New PDFCodeSymbol("f"c, 70, New [Byte]() {1, 1, 2, 4, 1, 2})
			Me.barcodeSymbols("g"c) = New PDFCodeSymbol("g"c, 71, New [Byte]() {1, 2, 2, 1, 1, 4})
			Me.barcodeSymbols("h"c) = New PDFCodeSymbol("h"c, 72, New [Byte]() {1, 2, 2, 4, 1, 1})
			Me.barcodeSymbols("i"c) = New PDFCodeSymbol("i"c, 73, New [Byte]() {1, 4, 2, 1, 1, 2})
			Me.barcodeSymbols("j"c) = New PDFCodeSymbol("j"c, 74, New [Byte]() {1, 4, 2, 2, 1, 1})
			Me.barcodeSymbols("k"c) = New PDFCodeSymbol("k"c, 75, New [Byte]() {2, 4, 1, 2, 1, 1})
			Me.barcodeSymbols("l"c) = New PDFCodeSymbol("l"c, 76, New [Byte]() {2, 2, 1, 1, 1, 4})
			Me.barcodeSymbols("m"c) = New PDFCodeSymbol("m"c, 77, New [Byte]() {4, 1, 3, 1, 1, 1})
			Me.barcodeSymbols("n"c) = New PDFCodeSymbol("n"c, 78, New [Byte]() {2, 4, 1, 1, 1, 2})
			Me.barcodeSymbols("o"c) = New PDFCodeSymbol("o"c, 79, New [Byte]() {1, 3, 4, 1, 1, 1})
			Me.barcodeSymbols("p"c) = New PDFCodeSymbol("p"c, 80, New [Byte]() {1, 1, 1, 2, 4, 2})
			Me.barcodeSymbols("q"c) = New PDFCodeSymbol("q"c, 81, New [Byte]() {1, 2, 1, 1, 4, 2})
			Me.barcodeSymbols("r"c) = New PDFCodeSymbol("r"c, 82, New [Byte]() {1, 2, 1, 2, 4, 1})
			Me.barcodeSymbols("s"c) = New PDFCodeSymbol("s"c, 83, New [Byte]() {1, 1, 4, 2, 1, 2})
			Me.barcodeSymbols("t"c) = New PDFCodeSymbol("t"c, 84, New [Byte]() {1, 2, 4, 1, 1, 2})
			Me.barcodeSymbols("u"c) = New PDFCodeSymbol("u"c, 85, New [Byte]() {1, 2, 4, 2, 1, 1})
			Me.barcodeSymbols("v"c) = New PDFCodeSymbol("v"c, 86, New [Byte]() {4, 1, 1, 2, 1, 2})
			Me.barcodeSymbols("w"c) = New PDFCodeSymbol("w"c, 87, New [Byte]() {4, 2, 1, 1, 1, 2})
			Me.barcodeSymbols("x"c) = New PDFCodeSymbol("x"c, 88, New [Byte]() {4, 2, 1, 2, 1, 1})
			Me.barcodeSymbols("y"c) = New PDFCodeSymbol("y"c, 89, New [Byte]() {2, 1, 2, 1, 4, 1})
			Me.barcodeSymbols("z"c) = New PDFCodeSymbol("z"c, 90, New [Byte]() {2, 1, 4, 1, 2, 1})
			Me.barcodeSymbols("{"c) = New PDFCodeSymbol("{"c, 91, New [Byte]() {4, 1, 2, 1, 2, 1})
			Me.barcodeSymbols("|"c) = New PDFCodeSymbol("|"c, 92, New [Byte]() {1, 1, 1, 1, 4, 3})
			Me.barcodeSymbols("}"c) = New PDFCodeSymbol("}"c, 93, New [Byte]() {1, 1, 1, 3, 4, 1})
			Me.barcodeSymbols("~"c) = New PDFCodeSymbol("~"c, 94, New [Byte]() {1, 3, 1, 1, 4, 1})
			Me.barcodeSymbols(ChrW(127)) = New PDFCodeSymbol(ChrW(127), 95, New [Byte]() {1, 1, 4, 1, 1, 3})
			Me.barcodeSymbols(ChrW(&HF2)) = New PDFCodeSymbol(ChrW(&HF2), 96, New [Byte]() {1, 1, 4, 3, 1, 1}) ' FNC3
			Me.barcodeSymbols(ChrW(&HF1)) = New PDFCodeSymbol(ChrW(&HF1), 97, New [Byte]() {4, 1, 1, 1, 1, 3}) ' FNC2
			Me.barcodeSymbols(ChrW(&HF4)) = New PDFCodeSymbol(ChrW(&HF4), 98, New [Byte]() {4, 1, 1, 3, 1, 1}) ' SHIFT
			Me.barcodeSymbols(ChrW(&HFC)) = New PDFCodeSymbol(ChrW(&HFC), 99, New [Byte]() {1, 1, 3, 1, 4, 1}) ' CODE C
			Me.barcodeSymbols(ChrW(&HF3)) = New PDFCodeSymbol(ChrW(&HF3), 100, New [Byte]() {1, 1, 4, 1, 3, 1}) ' FNC4
			Me.barcodeSymbols(ChrW(&HFA)) = New PDFCodeSymbol(ChrW(&HFA), 101, New [Byte]() {3, 1, 1, 1, 4, 1}) ' CODE A
			Me.barcodeSymbols(ChrW(&HF0)) = New PDFCodeSymbol(ChrW(&HF0), 102, New [Byte]() {4, 1, 1, 1, 3, 1}) ' FNC1
			Me.barcodeSymbols(ChrW(&HFE)) = New PDFCodeSymbol(ChrW(&HFE), 104, New [Byte]() {2, 1, 1, 2, 1, 4}) ' START B
			Me.barcodeSymbols(ChrW(&HFF)) = New PDFCodeSymbol(ChrW(&HFF), -1, New [Byte]() {2, 3, 3, 1, 1, 1, 2}) ' STOP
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
