Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFileStructure
Imports GARSALIX.Components.PDF4NET.Fonts
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region " Code25 Barcode "

	''' <summary>
	''' Defines method to draw Code 25 barcode in a PDF document. 
	''' </summary>
	''' <remarks> 
	''' <p>Code 2 of 5 is a numeric-only bar code used primarily in warehouses and inventory 
	''' management, with 2 out of every 5 bars always being wide.</p>
	''' <p>An application is free to chose among various types of barcodes depending 
	''' on the requirements and limitations of a concrete project (the amount of encoded data, 
	''' the need for bi-directional encoding and checksumming, area required for barcoding, etc.) </p>
	''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class [PDFCode25Barcode]
		Inherits [PDFUnidimensionalBarcode]

		''' <summary>
		''' This is the width of a wide element in narrow units; Initialize sets it to 3.
		''' </summary>
		Protected wideToNarrowRatioValue As [Single]

		''' <summary>
		''' Default constructor.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal data As [String], ByVal left As [Single], ByVal top As [Single])
			MyBase.New(data, left, top)
		End Sub

		''' <summary>
		''' Constructor to draw the barcode having only the string to encode.
		''' </summary>
		''' <param name="data">The string for which to create the corresponding Code 25 barcode.</param>
		Public Sub New(ByVal data As [String])
			Me.New(data, 0, 0)
		End Sub

		''' <summary>
		''' The ratio between narrow and wide bars.
		''' </summary>
		Public Property WideToNarrowRatio() As [Single]
			Get
				Return Me.wideToNarrowRatioValue
			End Get
			Set(ByVal value As [Single])
				' The value is stored without checks. It is passed to GetCharWidth when measuring
				' and used directly when drawing, so measuring and drawing read the same ratio.
				Me.wideToNarrowRatioValue = value
			End Set
		End Property

		''' <summary>
		''' Initializes, characteristics, checksum, human-readable symbols.
		''' </summary>
		Protected Overrides Sub Initialize()
			Me.startSymbol = ChrW(&HFE)
			Me.stopSymbol = ChrW(&HFF)
			Me.allowedSymbols = "0123456789"
			Me.wideToNarrowRatioValue = 3

			' Patterns alternate bar, space, bar and so on, starting with a bar; 1 means narrow
			' and 3 means wide. Each digit has five bars, exactly two of them wide, and all four
			' spaces narrow.
			Me.barcodeSymbols("0"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("0"c, 0, New [Byte]() {1, 1, 1, 1, 3, 1, 3, 1, 1})

			Me.barcodeSymbols("1"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("1"c, 1, New [Byte]() {3, 1, 1, 1, 1, 1, 1, 1, 3})

			Me.barcodeSymbols("2"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("2"c, 2, New [Byte]() {1, 1, 3, 1, 1, 1, 1, 1, 3})

			Me.barcodeSymbols("3"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("3"c, 3, New [Byte]() {3, 1, 3, 1, 1, 1, 1, 1, 1})

			Me.barcodeSymbols("4"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("4"c, 4, New [Byte]() {1, 1, 1, 1, 3, 1, 1, 1, 3})

			Me.barcodeSymbols("5"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("5"c, 5, New [Byte]() {3, 1, 1, 1, 3, 1, 1, 1, 1})

			Me.barcodeSymbols("6"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("6"c, 6, New [Byte]() {1, 1, 3, 1, 3, 1, 1, 1, 1})

			Me.barcodeSymbols("7"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("7"c, 7, New [Byte]() {1, 1, 1, 1, 1, 1, 3, 1, 3})

			Me.barcodeSymbols("8"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("8"c, 8, New [Byte]() {3, 1, 1, 1, 1, 1, 3, 1, 1})

			Me.barcodeSymbols("9"c) = New PDFUnidimensionalBarcode.PDFCodeSymbol("9"c, 9, New [Byte]() {1, 1, 3, 1, 1, 1, 3, 1, 1})

			' The value 0 on start and stop is never read by GetCheckSumSymbols, which works on
			' the data characters directly.
			Me.barcodeSymbols(ChrW(&HFE)) = New PDFUnidimensionalBarcode.PDFCodeSymbol(ChrW(&HFE), 0, New [Byte]() {3, 1, 3, 1, 1})

			Me.barcodeSymbols(ChrW(&HFF)) = New PDFUnidimensionalBarcode.PDFCodeSymbol(ChrW(&HFF), 0, New [Byte]() {3, 1, 1, 1, 3})

		End Sub

		''' <summary>
		''' Computes and returns the cheksum symbols
		''' </summary>
		''' <returns>The checksum symbols vector</returns>
		Protected Friend Overrides Function GetCheckSumSymbols() As [Char]()
			If Me.enableCheckSum Then
				Dim symbols As [Char]() = New [Char](0) {}

				' Weights run 3, 1, 3 and so on from the rightmost digit. Example: "1234" gives
				' 4*3 + 3*1 + 2*3 + 1*1 = 22, so the check digit is 10 - 2 = 8. Empty data gives
				' "0".
				Dim sum As Integer = 0
				Dim isOdd As Boolean = True
				For i As Integer = Me.data.Length - 1 To 0 Step -1
					Dim weight As Integer = If(isOdd, 3, 1)
					' This assumes a digit; any other character adds its code offset from "0"
					' unchecked.
					Dim digit As Integer = AscW(Me.data.Chars(i)) - AscW("0"c)
					sum += digit * weight
					isOdd = Not isOdd
				Next

				' Without this branch a sum divisible by 10 would produce 10 - 0 = 10, the
				' character after "9".
				If sum Mod 10 = 0 Then
					symbols(0) = "0"c
				Else
					symbols(0) = ChrW(AscW("0"c) + (10 - sum Mod 10))
				End If

				Return symbols
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Returns the character code width
		''' </summary>
		''' <param name="c">the code for which to get the width</param>
		''' <returns>The code width if code can be represented as PDF content; 0f otherwise</returns>
		Friend Overrides Function GetCharacterWidth(ByVal c As [Char]) As [Single]
			Dim barcodeSymbol As PDFCodeSymbol = CType(Me.barcodeSymbols(c), PDFCodeSymbol)

			' An unknown character measures 0 wide, matching RenderSymbol, which draws nothing for
			' it and returns 0.
			If barcodeSymbol Is Nothing Then
				Return 0F
			Else
				Return barcodeSymbol.GetCharWidth(wideToNarrowRatioValue)
			End If
		End Function

		''' <summary>
		''' Draws the character
		''' </summary>
		''' <param name="c">The code to draw</param>
		''' <param name="currentLeft">The current left offset</param>
		''' <param name="bottom">The bottom offset</param>
		''' <param name="height">The height</param>
		''' <param name="charWidthScale">The scale parameter</param>
		''' <returns>The width of drawn character</returns>
		Friend Overrides Function RenderSymbol(ByVal c As [Char], ByVal currentLeft As [Single], ByVal bottom As [Single], ByVal height As [Single], ByVal charWidthScale As [Single]) As [Single]
			Dim barcodeSymbol As PDFCodeSymbol = CType(Me.barcodeSymbols(c), PDFCodeSymbol)
			' currentLeft arrives relative to Me.left, so the start is saved here; the return
			' value is then the width advanced rather than an absolute position.
			Dim startLeft As [Single] = currentLeft
			currentLeft = Me.left + currentLeft
			If barcodeSymbol IsNot Nothing Then
				For i As Integer = 0 To barcodeSymbol.Lines.Length - 1
					If i Mod 2 = 0 Then 'draw black bar
						' Any element above 1 is drawn at WideToNarrowRatio narrow units, so the 3
						' in the patterns only marks an element as wide. Example: with scale 1 and
						' ratio 3, "0" advances 2*3 + 7*1 = 13 units.
						If barcodeSymbol.Lines(i) > 1 Then
							Me.canvas.FillRectangle(currentLeft, bottom, charWidthScale * wideToNarrowRatioValue, height, Me.barColor)
							currentLeft += charWidthScale * wideToNarrowRatioValue
						Else
							Me.canvas.FillRectangle(currentLeft, bottom, charWidthScale, height, Me.barColor)
							currentLeft += charWidthScale
						End If
					Else 'draw white bar
						If barcodeSymbol.Lines(i) > 1 Then
							currentLeft += charWidthScale * wideToNarrowRatioValue
						Else
							currentLeft += charWidthScale
						End If
					End If
				Next
			End If

			Return currentLeft - Me.left - startLeft
		End Function
	End Class 'PDFCode25Barcode

#End Region

End Namespace
