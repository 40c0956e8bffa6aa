' Draws Code 128 subset C barcodes by turning digit strings into one symbol per pair of digits.
' Initialize fills the inherited barcodeSymbols table so that every value from 0 to 99 is keyed by
' ChrW of that value, and adds the start, ChrW(&HF0), code-switch and ChrW(&HFF) entries.
' GetDataToEncode and GetCheckSumSymbols both pass the data through PadDigitRuns, so they read the
' same pairs: the first emits one character per pair, and the second sums the values of those
' characters, weighted by position. GetDataForChecksum chooses which part of the data the checksum
' covers. Initialize must have run before either method, since both look up barcodeSymbols.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFileStructure
Imports GARSALIX.Components.PDF4NET.Fonts
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
#Region " Code128C Barcode "
	''' <summary>
	''' Defines method to draw Code 128 (Subset C) barcode in a PDF document.
	''' </summary>
	''' <remarks><p>In the Subset C the barcode encodes pairs of digits '00' - '99'.</p>
	''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class [PDFCode128CBarcode]
		Inherits [PDFCode128Barcode]

		''' <summary>
		''' Keys of the entry valued 101 in the table built by Initialize; the character is above
		''' ChrW(99), so it cannot collide with a digit-pair key.
		''' </summary>
		Friend Const CodeASymbol As Char = ChrW(&HFA)
		''' <summary>
		''' Keys of the entry valued 100, again above the range used by digit pairs.
		''' </summary>
		Friend Const CodeBSymbol As Char = ChrW(&HFB)

		''' <summary>
		''' Default constructor.
		''' </summary>
		Public Sub New()
			' Leaves data and position to the base class defaults.
			MyBase.New()
		End Sub

		Public Sub New(ByVal data As [String], ByVal left As [Single], ByVal top As [Single])
			' Data, left and top are stored by the base class; the digit pairing happens later in
			' GetDataToEncode.
			MyBase.New(data, left, top)
		End Sub

		''' <summary>
		''' Constructor to draw the barcode having only the string to encode.
		''' </summary>
		''' <param name="data">The string for which to create the corresponding Code 128 (Subset C) barcode.</param>
		Public Sub New(ByVal data As [String])
			' Chains to the three-argument constructor with the barcode placed at left 0, top 0.
			Me.New(data, 0, 0)
		End Sub

		''' <summary>
		''' Initializes, characteristics, checksum, human-readable symbols.
		''' </summary>
		Protected Overrides Sub Initialize()
			' Running the base setup first lets every assignment below replace whatever the base
			' put under the same keys or fields.
			MyBase.Initialize()

			' The checksum in GetCheckSumSymbols starts from this symbol's value, 105 as set in
			' the table below.
			Me.startSymbol = ChrW(&HFE)
			' Only digits and ChrW(&HF0) are accepted as input; the punctuation and letter keys in
			' the table are reached solely as ChrW of a pair value produced by GetDataToEncode.
			Me.allowedSymbols = "0123456789" & ChrW(&HF0)

			' Keys 0 to 31 are control characters so that ChrW(pair value) finds them, the same
			' lookup GetDataToEncode and GetCheckSumSymbols use.
			Me.barcodeSymbols(ChrW(0)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(0), 0, New [Byte]() {2, 1, 2, 2, 2, 2})
			Me.barcodeSymbols(ChrW(1)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(1), 1, New [Byte]() {2, 2, 2, 1, 2, 2})
			Me.barcodeSymbols(ChrW(2)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(2), 2, New [Byte]() {2, 2, 2, 2, 2, 1})
			Me.barcodeSymbols(ChrW(3)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(3), 3, New [Byte]() {1, 2, 1, 2, 2, 3})
			Me.barcodeSymbols(ChrW(4)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(4), 4, New [Byte]() {1, 2, 1, 3, 2, 2})
			Me.barcodeSymbols(ChrW(5)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(5), 5, New [Byte]() {1, 3, 1, 2, 2, 2})
			Me.barcodeSymbols(ChrW(6)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(6), 6, New [Byte]() {1, 2, 2, 2, 1, 3})
			Me.barcodeSymbols(ChrW(7)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(7), 7, New [Byte]() {1, 2, 2, 3, 1, 2})
			Me.barcodeSymbols(ChrW(8)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(8), 8, New [Byte]() {1, 3, 2, 2, 1, 2})
			Me.barcodeSymbols(ChrW(9)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(9), 9, New [Byte]() {2, 2, 1, 2, 1, 3})
			Me.barcodeSymbols(ChrW(10)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(10), 10, New [Byte]() {2, 2, 1, 3, 1, 2})
			Me.barcodeSymbols(ChrW(11)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(11), 11, New [Byte]() {2, 3, 1, 2, 1, 2})
			Me.barcodeSymbols(ChrW(12)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(12), 12, New [Byte]() {1, 1, 2, 2, 3, 2})
			Me.barcodeSymbols(ChrW(13)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(13), 13, New [Byte]() {1, 2, 2, 1, 3, 2})
			Me.barcodeSymbols(ChrW(14)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(14), 14, New [Byte]() {1, 2, 2, 2, 3, 1})
			Me.barcodeSymbols(ChrW(15)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(15), 15, New [Byte]() {1, 1, 3, 2, 2, 2})
			Me.barcodeSymbols(ChrW(16)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(16), 16, New [Byte]() {1, 2, 3, 1, 2, 2})
			Me.barcodeSymbols(ChrW(17)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(17), 17, New [Byte]() {1, 2, 3, 2, 2, 1})
			Me.barcodeSymbols(ChrW(18)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(18), 18, New [Byte]() {2, 2, 3, 2, 1, 1})
			Me.barcodeSymbols(ChrW(19)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(19), 19, New [Byte]() {2, 2, 1, 1, 3, 2})
			Me.barcodeSymbols(ChrW(20)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(20), 20, New [Byte]() {2, 2, 1, 2, 3, 1})
			Me.barcodeSymbols(ChrW(21)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(21), 21, New [Byte]() {2, 1, 3, 2, 1, 2})
			Me.barcodeSymbols(ChrW(22)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(22), 22, New [Byte]() {2, 2, 3, 1, 1, 2})
			Me.barcodeSymbols(ChrW(23)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(23), 23, New [Byte]() {3, 1, 2, 1, 3, 1})
			Me.barcodeSymbols(ChrW(24)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(24), 24, New [Byte]() {3, 1, 1, 2, 2, 2})
			Me.barcodeSymbols(ChrW(25)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(25), 25, New [Byte]() {3, 2, 1, 1, 2, 2})
			Me.barcodeSymbols(ChrW(26)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(26), 26, New [Byte]() {3, 2, 1, 2, 2, 1})
			Me.barcodeSymbols(ChrW(27)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(27), 27, New [Byte]() {3, 1, 2, 2, 1, 2})
			Me.barcodeSymbols(ChrW(28)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(28), 28, New [Byte]() {3, 2, 2, 1, 1, 2})
			Me.barcodeSymbols(ChrW(29)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(29), 29, New [Byte]() {3, 2, 2, 2, 1, 1})
			Me.barcodeSymbols(ChrW(30)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(30), 30, New [Byte]() {2, 1, 2, 1, 2, 3})
			Me.barcodeSymbols(ChrW(31)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(31), 31, New [Byte]() {2, 1, 2, 3, 2, 1})
			' From here to "c"c the key character's code equals the symbol value (" " is 32, "0"
			' is 48, "c" is 99), so ChrW(n) still finds value n.
			Me.barcodeSymbols(" "c) = New PDFCode128Barcode.PDFCodeSymbol(" "c, 32, New [Byte]() {2, 3, 2, 1, 2, 1})
			Me.barcodeSymbols("!"c) = New PDFCode128Barcode.PDFCodeSymbol("!"c, 33, New [Byte]() {1, 1, 1, 3, 2, 3})
			Me.barcodeSymbols(""""c) = New PDFCode128Barcode.PDFCodeSymbol(""""c, 34, New [Byte]() {1, 3, 1, 1, 2, 3})
			Me.barcodeSymbols("#"c) = New PDFCode128Barcode.PDFCodeSymbol("#"c, 35, New [Byte]() {1, 3, 1, 3, 2, 1})
			Me.barcodeSymbols("$"c) = New PDFCode128Barcode.PDFCodeSymbol("$"c, 36, New [Byte]() {1, 1, 2, 3, 1, 3})
			Me.barcodeSymbols("%"c) = New PDFCode128Barcode.PDFCodeSymbol("%"c, 37, New [Byte]() {1, 3, 2, 1, 1, 3})
			Me.barcodeSymbols("&"c) = New PDFCode128Barcode.PDFCodeSymbol("&"c, 38, New [Byte]() {1, 3, 2, 3, 1, 1})
			Me.barcodeSymbols("'"c) = New PDFCode128Barcode.PDFCodeSymbol("'"c, 39, New [Byte]() {2, 1, 1, 3, 1, 3})
			Me.barcodeSymbols("("c) = New PDFCode128Barcode.PDFCodeSymbol("("c, 40, New [Byte]() {2, 3, 1, 1, 1, 3})
			Me.barcodeSymbols(")"c) = New PDFCode128Barcode.PDFCodeSymbol(")"c, 41, New [Byte]() {2, 3, 1, 3, 1, 1})
			Me.barcodeSymbols("*"c) = New PDFCode128Barcode.PDFCodeSymbol("*"c, 42, New [Byte]() {1, 1, 2, 1, 3, 3})
			Me.barcodeSymbols("+"c) = New PDFCode128Barcode.PDFCodeSymbol("+"c, 43, New [Byte]() {1, 1, 2, 3, 3, 1})
			Me.barcodeSymbols(","c) = New PDFCode128Barcode.PDFCodeSymbol(","c, 44, New [Byte]() {1, 3, 2, 1, 3, 1})
			Me.barcodeSymbols("-"c) = New PDFCode128Barcode.PDFCodeSymbol("-"c, 45, New [Byte]() {1, 1, 3, 1, 2, 3})
			Me.barcodeSymbols("."c) = New PDFCode128Barcode.PDFCodeSymbol("."c, 46, New [Byte]() {1, 1, 3, 3, 2, 1})
			Me.barcodeSymbols("/"c) = New PDFCode128Barcode.PDFCodeSymbol("/"c, 47, New [Byte]() {1, 3, 3, 1, 2, 1})
			Me.barcodeSymbols("0"c) = New PDFCode128Barcode.PDFCodeSymbol("0"c, 48, New [Byte]() {3, 1, 3, 1, 2, 1})
			Me.barcodeSymbols("1"c) = New PDFCode128Barcode.PDFCodeSymbol("1"c, 49, New [Byte]() {2, 1, 1, 3, 3, 1})
			Me.barcodeSymbols("2"c) = New PDFCode128Barcode.PDFCodeSymbol("2"c, 50, New [Byte]() {2, 3, 1, 1, 3, 1})
			Me.barcodeSymbols("3"c) = New PDFCode128Barcode.PDFCodeSymbol("3"c, 51, New [Byte]() {2, 1, 3, 1, 1, 3})
			Me.barcodeSymbols("4"c) = New PDFCode128Barcode.PDFCodeSymbol("4"c, 52, New [Byte]() {2, 1, 3, 3, 1, 1})
			Me.barcodeSymbols("5"c) = New PDFCode128Barcode.PDFCodeSymbol("5"c, 53, New [Byte]() {2, 1, 3, 1, 3, 1})
			Me.barcodeSymbols("6"c) = New PDFCode128Barcode.PDFCodeSymbol("6"c, 54, New [Byte]() {3, 1, 1, 1, 2, 3})
			Me.barcodeSymbols("7"c) = New PDFCode128Barcode.PDFCodeSymbol("7"c, 55, New [Byte]() {3, 1, 1, 3, 2, 1})
			Me.barcodeSymbols("8"c) = New PDFCode128Barcode.PDFCodeSymbol("8"c, 56, New [Byte]() {3, 3, 1, 1, 2, 1})
			Me.barcodeSymbols("9"c) = New PDFCode128Barcode.PDFCodeSymbol("9"c, 57, New [Byte]() {3, 1, 2, 1, 1, 3})
			Me.barcodeSymbols(":"c) = New PDFCode128Barcode.PDFCodeSymbol(":"c, 58, New [Byte]() {3, 1, 2, 3, 1, 1})
			Me.barcodeSymbols(";"c) = New PDFCode128Barcode.PDFCodeSymbol(";"c, 59, New [Byte]() {3, 3, 2, 1, 1, 1})
			Me.barcodeSymbols("<"c) = New PDFCode128Barcode.PDFCodeSymbol("<"c, 60, New [Byte]() {3, 1, 4, 1, 1, 1})
			Me.barcodeSymbols("="c) = New PDFCode128Barcode.PDFCodeSymbol("="c, 61, New [Byte]() {2, 2, 1, 4, 1, 1})
			Me.barcodeSymbols(">"c) = New PDFCode128Barcode.PDFCodeSymbol(">"c, 62, New [Byte]() {4, 3, 1, 1, 1, 1})
			Me.barcodeSymbols("?"c) = New PDFCode128Barcode.PDFCodeSymbol("?"c, 63, New [Byte]() {1, 1, 1, 2, 2, 4})
			Me.barcodeSymbols("@"c) = New PDFCode128Barcode.PDFCodeSymbol("@"c, 64, New [Byte]() {1, 1, 1, 4, 2, 2})
			Me.barcodeSymbols("A"c) = New PDFCode128Barcode.PDFCodeSymbol("A"c, 65, New [Byte]() {1, 2, 1, 1, 2, 4})
			Me.barcodeSymbols("B"c) = New PDFCode128Barcode.PDFCodeSymbol("B"c, 66, New [Byte]() {1, 2, 1, 4, 2, 1})
			Me.barcodeSymbols("C"c) = New PDFCode128Barcode.PDFCodeSymbol("C"c, 67, New [Byte]() {1, 4, 1, 1, 2, 2})
			Me.barcodeSymbols("D"c) = New PDFCode128Barcode.PDFCodeSymbol("D"c, 68, New [Byte]() {1, 4, 1, 2, 2, 1})
			Me.barcodeSymbols("E"c) = New PDFCode128Barcode.PDFCodeSymbol("E"c, 69, New [Byte]() {1, 1, 2, 2, 1, 4})
			Me.barcodeSymbols("F"c) = New PDFCode128Barcode.PDFCodeSymbol("F"c, 70, New [Byte]() {1, 1, 2, 4, 1, 2})
			Me.barcodeSymbols("G"c) = New PDFCode128Barcode.PDFCodeSymbol("G"c, 71, New [Byte]() {1, 2, 2, 1, 1, 4})
			Me.barcodeSymbols("H"c) = New PDFCode128Barcode.PDFCodeSymbol("H"c, 72, New [Byte]() {1, 2, 2, 4, 1, 1})
			Me.barcodeSymbols("I"c) = New PDFCode128Barcode.PDFCodeSymbol("I"c, 73, New [Byte]() {1, 4, 2, 1, 1, 2})
			Me.barcodeSymbols("J"c) = New PDFCode128Barcode.PDFCodeSymbol("J"c, 74, New [Byte]() {1, 4, 2, 2, 1, 1})
			Me.barcodeSymbols("K"c) = New PDFCode128Barcode.PDFCodeSymbol("K"c, 75, New [Byte]() {2, 4, 1, 2, 1, 1})
			Me.barcodeSymbols("L"c) = New PDFCode128Barcode.PDFCodeSymbol("L"c, 76, New [Byte]() {2, 2, 1, 1, 1, 4})
			Me.barcodeSymbols("M"c) = New PDFCode128Barcode.PDFCodeSymbol("M"c, 77, New [Byte]() {4, 1, 3, 1, 1, 1})
			Me.barcodeSymbols("N"c) = New PDFCode128Barcode.PDFCodeSymbol("N"c, 78, New [Byte]() {2, 4, 1, 1, 1, 2})
			Me.barcodeSymbols("O"c) = New PDFCode128Barcode.PDFCodeSymbol("O"c, 79, New [Byte]() {1, 3, 4, 1, 1, 1})
			Me.barcodeSymbols("P"c) = New PDFCode128Barcode.PDFCodeSymbol("P"c, 80, New [Byte]() {1, 1, 1, 2, 4, 2})
			Me.barcodeSymbols("Q"c) = New PDFCode128Barcode.PDFCodeSymbol("Q"c, 81, New [Byte]() {1, 2, 1, 1, 4, 2})
			Me.barcodeSymbols("R"c) = New PDFCode128Barcode.PDFCodeSymbol("R"c, 82, New [Byte]() {1, 2, 1, 2, 4, 1})
			Me.barcodeSymbols("S"c) = New PDFCode128Barcode.PDFCodeSymbol("S"c, 83, New [Byte]() {1, 1, 4, 2, 1, 2})
			Me.barcodeSymbols("T"c) = New PDFCode128Barcode.PDFCodeSymbol("T"c, 84, New [Byte]() {1, 2, 4, 1, 1, 2})
			Me.barcodeSymbols("U"c) = New PDFCode128Barcode.PDFCodeSymbol("U"c, 85, New [Byte]() {1, 2, 4, 2, 1, 1})
			Me.barcodeSymbols("V"c) = New PDFCode128Barcode.PDFCodeSymbol("V"c, 86, New [Byte]() {4, 1, 1, 2, 1, 2})
			Me.barcodeSymbols("W"c) = New PDFCode128Barcode.PDFCodeSymbol("W"c, 87, New [Byte]() {4, 2, 1, 1, 1, 2})
			Me.barcodeSymbols("X"c) = New PDFCode128Barcode.PDFCodeSymbol("X"c, 88, New [Byte]() {4, 2, 1, 2, 1, 1})
			Me.barcodeSymbols("Y"c) = New PDFCode128Barcode.PDFCodeSymbol("Y"c, 89, New [Byte]() {2, 1, 2, 1, 4, 1})
			Me.barcodeSymbols("Z"c) = New PDFCode128Barcode.PDFCodeSymbol("Z"c, 90, New [Byte]() {2, 1, 4, 1, 2, 1})
			Me.barcodeSymbols("["c) = New PDFCode128Barcode.PDFCodeSymbol("["c, 91, New [Byte]() {4, 1, 2, 1, 2, 1})
			Me.barcodeSymbols("\"c) = New PDFCode128Barcode.PDFCodeSymbol("\"c, 92, New [Byte]() {1, 1, 1, 1, 4, 3})
			Me.barcodeSymbols("]"c) = New PDFCode128Barcode.PDFCodeSymbol("]"c, 93, New [Byte]() {1, 1, 1, 3, 4, 1})
			Me.barcodeSymbols("^"c) = New PDFCode128Barcode.PDFCodeSymbol("^"c, 94, New [Byte]() {1, 3, 1, 1, 4, 1})
			Me.barcodeSymbols("_"c) = New PDFCode128Barcode.PDFCodeSymbol("_"c, 95, New [Byte]() {1, 1, 4, 1, 1, 3})
			Me.barcodeSymbols("`"c) = New PDFCode128Barcode.PDFCodeSymbol("`"c, 96, New [Byte]() {1, 1, 4, 3, 1, 1})
			Me.barcodeSymbols("a"c) = New PDFCode128Barcode.PDFCodeSymbol("a"c, 97, New [Byte]() {4, 1, 1, 1, 1, 3})
			Me.barcodeSymbols("b"c) = New PDFCode128Barcode.PDFCodeSymbol("b"c, 98, New [Byte]() {4, 1, 1, 3, 1, 1})
			Me.barcodeSymbols("c"c) = New PDFCode128Barcode.PDFCodeSymbol("c"c, 99, New [Byte]() {1, 1, 3, 1, 4, 1})
			' ChrW(&HF0) passes through encoding unpaired and takes part in the checksum with
			' value 102 at its own position.
			Me.barcodeSymbols(ChrW(&HF0)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(&HF0), 102, New [Byte]() {4, 1, 1, 1, 3, 1})
			Me.barcodeSymbols(CodeASymbol) = New PDFCode128Barcode.PDFCodeSymbol(CodeASymbol, 101, New [Byte]() {3, 1, 1, 1, 4, 1})
			Me.barcodeSymbols(CodeBSymbol) = New PDFCode128Barcode.PDFCodeSymbol(CodeBSymbol, 100, New [Byte]() {1, 1, 4, 1, 3, 1})
			' The start character is kept outside the 0 to 99 key range so no digit pair can
			' produce it.
			Me.barcodeSymbols(ChrW(&HFE)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(&HFE), 105, New [Byte]() {2, 1, 1, 2, 3, 2})
			' Its value -1 lies outside the 0 to 102 range that the Mod 103 checksum can produce,
			' so a checksum lookup by value can never return this entry; its pattern array has
			' seven entries instead of six.
			Me.barcodeSymbols(ChrW(&HFF)) = New PDFCode128Barcode.PDFCodeSymbol(ChrW(&HFF), -1, New [Byte]() {2, 3, 3, 1, 1, 1, 2})
		End Sub

		''' <summary>
		''' Computes and returns the cheksum symbols
		''' </summary>
		''' <returns>The checksum symbols vector</returns>
		Protected Friend Overrides Function GetCheckSumSymbols() As [Char]()
			' When checksums are disabled, control falls through to return Nothing.
			If Me.enableCheckSum Then
				Dim barcodeSymbol As PDFCodeSymbol = CType(Me.barcodeSymbols(Me.startSymbol), PDFCodeSymbol)
				' The weighted sum begins with the start symbol's value and gives it no position
				' weight.
				Dim checksumValue As Integer = barcodeSymbol.Value()

				' Subclasses can narrow this; padding is applied here, not inside
				' GetDataForChecksum.
				Dim checkSumData As [String] = Me.GetDataForChecksum()
				' Odd digit runs are padded the same way as in GetDataToEncode so that checksum pairs
				' line up with the drawn pairs. Without the padding, "123" would leave a single
				' character at the end, and Substring would throw on that last pair.
				checkSumData = PadDigitRuns(checkSumData)

				' Counts output symbols, with both pairs and ChrW(&HF0) counting, so each weight
				' matches the symbol's place after the start.
				Dim position As Integer = 0
				For i As Integer = 0 To checkSumData.Length - 1 Step 2
					position += 1
					If checkSumData(i) = ChrW(&HF0) Then
						barcodeSymbol = CType(Me.barcodeSymbols(ChrW(&HF0)), PDFCodeSymbol)
						checksumValue += barcodeSymbol.Value() * position
						' Reading ChrW(&HF0) consumes one character; decrementing i makes the Step
						' 2 advance move only one place, onto the next pair.
						i -= 1
						Continue For
					End If
					' A pair that Integer.Parse cannot read throws FormatException here.
					Dim num As [String] = checkSumData.Substring(i, 2)
					Dim intCode As Integer = Integer.Parse(num)
					' ChrW(intCode) is the key under which Initialize stored value intCode, so the
					' value added equals the number the pair spells.
					barcodeSymbol = CType(Me.barcodeSymbols(ChrW(intCode)), PDFCodeSymbol)
					If barcodeSymbol IsNot Nothing Then
						checksumValue += barcodeSymbol.Value() * position
					End If
				Next

				' Example: "123" pads to "0123", giving 105 + 1*1 + 23*2 = 152, and 152 Mod 103 =
				' 49; empty data gives 105 Mod 103 = 2.
				checksumValue = checksumValue Mod 103
				' GetSymbolByValue is inherited; for 49 the table above holds "1"c.
				Dim checkSumSymbol As Char = Me.GetSymbolByValue(checksumValue)

				' Subset C produces exactly one checksum character, hence the one-element array.
				Dim symbols As [Char]() = New [Char](0) {}
				symbols(0) = checkSumSymbol
				Return symbols
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Returns the section of the original data to be considered when computing the checksum.
		''' </summary>
		''' <remarks>
		''' <p>By default the checksum is computed on all the data.</p>
		''' </remarks>
		''' <returns>The section of data to compute checksum with.</returns>
		Protected Friend Overridable Function GetDataForChecksum() As String
			' Returns the raw, unpadded data; GetCheckSumSymbols pads it afterwards.
			Return Me.data
		End Function

		''' <summary>
		''' Gives each run of digits between FNC1 characters with an odd length a leading zero, so
		''' it splits into whole pairs without changing the number. Example: "123" becomes "0123"
		''' and encodes as ChrW(1), ChrW(23).
		''' </summary>
		Private Shared Function PadDigitRuns(ByVal data As [String]) As [String]
			' Consecutive ChrW(&HF0) characters give empty runs, which have even length and stay
			' empty, so every separator survives the Join below.
			Dim runs As [String]() = data.Split(ChrW(&HF0))
			For r As Integer = 0 To runs.Length - 1
				' Each run is padded on its own. "12" & ChrW(&HF0) & "345" becomes "12" &
				' ChrW(&HF0) & "0345".
				If runs(r).Length Mod 2 = 1 Then runs(r) = "0" & runs(r)
			Next
			' Joins with the same separator used to split, so only the added zeros change the
			' string.
			Return [String].Join(ChrW(&HF0), runs)
		End Function

		''' <summary>
		''' Tranforms the input string in the one having always even number of digits.
		''' </summary>
		''' <param name="originalData">The input string.</param>
		''' <returns>The data char sequence where each pair of digits is coded in one byte.</returns>
		Protected Overrides Function GetDataToEncode(ByVal originalData As [String]) As [String]
			Dim stringBuilder As New System.Text.StringBuilder()

			' The same padding as in GetCheckSumSymbols keeps the encoded pairs and the
			' checksummed pairs identical.
			Dim dataString As [String] = PadDigitRuns(originalData)

			' Empty data skips the loop and encodes to an empty string.
			For i As Integer = 0 To dataString.Length - 1 Step 2
				If dataString(i) = ChrW(&HF0) Then
					stringBuilder.Append(dataString(i))
					' As in the checksum loop, this makes the next step land one character on, at
					' the start of the following pair.
					i -= 1
					Continue For
				End If
				Dim num As [String] = dataString.Substring(i, 2)
				' Two digits always parse to 0 to 99, which are exactly the keys Initialize
				' stores.
				Dim intCode As Integer = Integer.Parse(num)
				Dim c As [Char] = ChrW(intCode)
				' Example: "12" & ChrW(&HF0) & "0345" yields ChrW(12), ChrW(&HF0), ChrW(3) and
				' "-"c (ChrW(45)).
				stringBuilder.Append(c)
			Next

			' The result holds one character per drawn symbol, not one per input digit.
			Return stringBuilder.ToString()
		End Function
	End Class 'PDFCode128CBarcode

#End Region
End Namespace
