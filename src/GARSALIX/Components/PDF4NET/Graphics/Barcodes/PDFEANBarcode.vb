' Draws EAN-13 and EAN-8 barcodes with an optional 2- or 5-digit supplement, a FedEx Ground 96
' variant of Code 128C, and a base for height-modulated barcodes. For EAN, GetBarcodeText appends
' a mod-10 check digit to the data. GetDataToEncode maps each digit to a barcodeSymbols key chosen
' by its position and parity, and GetBarcodeSymbols wraps that with start and stop keys. Render
' draws the keyed symbols left to right, places the readable digits in or around the bars, and
' then calls RenderSupplement to right-align the supplement. Initialize must fill the parity and
' symbol tables before these run; subclasses then set group sizes and required lengths.
Imports System.Runtime.InteropServices
Imports System.Text

Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents the base class for EAN barcodes.
    ''' </summary>
    <ComVisible(True)>
    Public MustInherit Class PDFEANBarcode
        Inherits PDFUnidimensionalBarcode

        ' The supplement of the EAN barcode
        Protected _supplement As String

        ' The text location for the supplement
        Protected _supplementDisplayLocation As BarcodeTextLocation

        ' The supplement YDimension
        Protected _supplementYDimension As Single

        ' The group encode length for the EAN barcode
        Protected groupEncodeCount As Integer

        ' The group display length for the EAN barcode
        Protected groupDisplayCount As Integer

        ' The width of a data symbol, in modules
        Private symbolWidth As Integer

        ' If the check digit is displayed separately or together with the data
        Protected separateCheckDigit As Boolean

        ' If the barcode is split in the display
        Protected splitData As Boolean

        ' The middle symbol
        Protected middleSymbol As Char

        ' The parity patterns selected by the first digit
        Private parityPatterns As Byte()()

        ' The parity patterns of the 2-digit supplement
        Private twoDigitSupplementParity As Byte()()

        ' The parity patterns of the 5-digit supplement
        Private fiveDigitSupplementParity As Byte()()

        ' The gap between the barcode and the supplement, in modules
        Private supplementGap As Single

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFEANBarcode"/> class.
        ''' </summary>
        Public Sub New()
            ' No EAN state is set here; the tables and defaults come from the Initialize override.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFEANBarcode"/> class.
        ''' </summary>
        ''' <param name="data">The data to be encoded.</param>
        ''' <param name="left">The left of the barcode.</param>
        ''' <param name="top">The top of the barcode.</param>
        Public Sub New(data As String, left As Single, top As Single)
            MyBase.New(data, left, top)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFEANBarcode"/> class.
        ''' </summary>
        ''' <param name="data">The data to be encoded.</param>
        Public Sub New(data As String)
            ' Places the barcode at the origin (0, 0).
            Me.New(data, 0.0F, 0.0F)
        End Sub

        ' Gets or sets the supplement.
        Public Property Supplement() As String
            Get
                Return _supplement
            End Get
            Set(value As String)

                ' Nothing or an empty string skips validation and clears the supplement, so
                ' GetSupplementWidth and RenderSupplement then add nothing.
                If [value] IsNot Nothing AndAlso [value].Length > 0 Then
                    For i As Integer = 0 To value.Length - 1
                        ' Each character must appear in allowedSymbols, which Initialize sets to
                        ' the ten digits. The character check runs before the length check, so
                        ' "1a" fails here rather than on length.
                        If allowedSymbols.IndexOf([value](i)) = -1 Then
                            Throw New ArgumentOutOfRangeException("Supplement", [value], "Supplement contains characters that are not accepted by the barcode specification")
                        End If
                    Next
                    ' Only 2 and 5 are accepted because GetSupplementCheckDigit computes a digit
                    ' only for these lengths and GetSupplementSymbols picks its parity table by
                    ' them.
                    If [value].Length <> 2 AndAlso [value].Length <> 5 Then
                        Throw New ArgumentOutOfRangeException("Supplement", [value], "Supplement length must be 2 or 5 digits.")
                    End If
                End If
                Me._supplement = [value]
            End Set
        End Property

        ' Gets or sets the supplement display location.
        Public Property SupplementDisplayLocation() As BarcodeTextLocation
            Get
                Return _supplementDisplayLocation
            End Get
            Set(value As BarcodeTextLocation)
                Me._supplementDisplayLocation = [value]
            End Set
        End Property

        ' Gets or sets the YDimension of the supplement.
        Public Property SupplementYDimension() As Single
            Get
                Return _supplementYDimension
            End Get
            Set(value As Single)
                ' Zero or negative heights are rejected; RenderSupplement uses this value directly
                ' as the bar height of the supplement symbols.
                If [value] <= 0.0F Then
                    Throw New ArgumentOutOfRangeException("SupplementYDimension", "SupplementYDimension can not be less than or equal to zero.")
                End If
                Me._supplementYDimension = [value]
            End Set
        End Property

        ' Initializes the EAN barcode
        Protected Overrides Sub Initialize()
            ' Sets the EAN defaults and fills the lookup tables. Every key that GetDataToEncode,
            ' GetSupplementSymbols and GetBarcodeSymbols emit needs an entry in barcodeSymbols
            ' here. The symbolWidth of 7 modules is used by Render to size each digit group's text
            ' box.
            symbolWidth = 7
            ' The supplement sits 10 modules to the right of the main bars. GetSupplementWidth
            ' adds this gap, and RenderSupplement subtracts it again to get the drawn width.
            Me.supplementGap = 10.0F
            ' Font size also drives layout: GetActualHeight adds all or half of it, and Render
            ' shortens inner bars by half of it for embedded text.
            font.Size = 8
            ' initialize the start and stop symbols
            startSymbol = ChrW(253)
            ' GetDataToEncode inserts the middle key between the left and right halves. Like the
            ' start and stop keys, it lies outside the ranges used for data digits, so it cannot
            ' collide with a data key.
            middleSymbol = ChrW(254)
            stopSymbol = ChrW(255)
            ' initialize the allowed symbols
            allowedSymbols = "0123456789"
            ' the ean barcode does not use an intercharacter gap
            intercharacterGapSize = 0.0F
            ' the checksum is enabled
            enableCheckSum = True
            ' With the checksum enabled, GetBarcodeText ends with the check digit, and Render
            ' relies on that when it strips or separately draws the last character.
            displayCheckSum = True
            ' set the dataDisplayLocation in case that is not set
            dataDisplayLocation = BarcodeTextLocation.BelowEmbedded
            ' The supplement text defaults to sitting above its bars, so RenderSupplement pushes
            ' those bars down by one font size.
            _supplementDisplayLocation = BarcodeTextLocation.Above
            ' the supplement's bars start as tall as the barcode's bars
            _supplementYDimension = Me.yDimension
            ' build the pattern array
            parityPatterns = New Byte(9)() {}
            ' Rows are indexed by the first digit of the barcode text, and each row's six entries
            ' are added to the six left-half digit values. An entry of 0 keeps a digit in the
            ' ChrW(0)-ChrW(9) keys, while 16 moves it to ChrW(16)-ChrW(25). Row 0 stays all zero,
            ' so a leading 0 uses only the first set.
            parityPatterns(0) = New Byte(5) {}
            parityPatterns(1) = New Byte(5) {0, 0, 16, 0, 16,
                16}
            parityPatterns(2) = New Byte(5) {0, 0, 16, 16, 0,
                16}
            parityPatterns(3) = New Byte(5) {0, 0, 16, 16, 16,
                0}
            parityPatterns(4) = New Byte(5) {0, 16, 0, 0, 16,
                16}
            parityPatterns(5) = New Byte(5) {0, 16, 16, 0, 0,
                16}
            parityPatterns(6) = New Byte(5) {0, 16, 16, 16, 0,
                0}
            parityPatterns(7) = New Byte(5) {0, 16, 0, 16, 0,
                16}
            parityPatterns(8) = New Byte(5) {0, 16, 0, 16, 16,
                0}
            parityPatterns(9) = New Byte(5) {0, 16, 16, 0, 16,
                0}
            ' The two-digit supplement row is picked by the supplement value mod 4, which is why
            ' there are four rows; row 0 is all zero.
            Me.twoDigitSupplementParity = New Byte(3)() {}
            Me.twoDigitSupplementParity(0) = New Byte(1) {}
            Me.twoDigitSupplementParity(1) = New Byte(1) {0, 16}
            Me.twoDigitSupplementParity(2) = New Byte(1) {16, 0}
            Me.twoDigitSupplementParity(3) = New Byte(1) {16, 16}
            ' The five-digit row is picked by the supplement check digit 0-9. Each entry offsets
            ' one supplement digit in the same way as parityPatterns does.
            Me.fiveDigitSupplementParity = New Byte(9)() {}
            Me.fiveDigitSupplementParity(0) = New Byte(4) {16, 16, 0, 0, 0}
            Me.fiveDigitSupplementParity(1) = New Byte(4) {16, 0, 16, 0, 0}
            Me.fiveDigitSupplementParity(2) = New Byte(4) {16, 0, 0, 16, 0}
            Me.fiveDigitSupplementParity(3) = New Byte(4) {16, 0, 0, 0, 16}
            Me.fiveDigitSupplementParity(4) = New Byte(4) {0, 16, 16, 0, 0}
            Me.fiveDigitSupplementParity(5) = New Byte(4) {0, 0, 16, 16, 0}
            Me.fiveDigitSupplementParity(6) = New Byte(4) {0, 0, 0, 16, 16}
            Me.fiveDigitSupplementParity(7) = New Byte(4) {0, 16, 0, 16, 0}
            Me.fiveDigitSupplementParity(8) = New Byte(4) {0, 16, 0, 0, 16}
            Me.fiveDigitSupplementParity(9) = New Byte(4) {0, 0, 16, 0, 16}
            ' initialize the singles
            barcodeSymbols(ChrW(0)) = New DigitPattern(ChrW(0), 0, New Byte(4) {0, 3, 2, 1, 1})
            barcodeSymbols(ChrW(1)) = New DigitPattern(ChrW(1), 1, New Byte(4) {0, 2, 2, 2, 1})
            barcodeSymbols(ChrW(2)) = New DigitPattern(ChrW(2), 2, New Byte(4) {0, 2, 1, 2, 2})
            barcodeSymbols(ChrW(3)) = New DigitPattern(ChrW(3), 3, New Byte(4) {0, 1, 4, 1, 1})
            barcodeSymbols(ChrW(4)) = New DigitPattern(ChrW(4), 4, New Byte(4) {0, 1, 1, 3, 2})
            barcodeSymbols(ChrW(5)) = New DigitPattern(ChrW(5), 5, New Byte(4) {0, 1, 2, 3, 1})
            barcodeSymbols(ChrW(6)) = New DigitPattern(ChrW(6), 6, New Byte(4) {0, 1, 1, 1, 4})
            barcodeSymbols(ChrW(7)) = New DigitPattern(ChrW(7), 7, New Byte(4) {0, 1, 3, 1, 2})
            barcodeSymbols(ChrW(8)) = New DigitPattern(ChrW(8), 8, New Byte(4) {0, 1, 2, 1, 3})
            barcodeSymbols(ChrW(9)) = New DigitPattern(ChrW(9), 9, New Byte(4) {0, 3, 1, 1, 2})
            ' Keys ChrW(16)-ChrW(25) carry digit values 0-9 again with other bar patterns.
            ' GetDataToEncode and GetSupplementSymbols reach them by adding 16 to a digit value.
            barcodeSymbols(ChrW(16)) = New DigitPattern(ChrW(16), 0, New Byte(4) {0, 1, 1, 2, 3})
            barcodeSymbols(ChrW(17)) = New DigitPattern(ChrW(17), 1, New Byte(4) {0, 1, 2, 2, 2})
            barcodeSymbols(ChrW(18)) = New DigitPattern(ChrW(18), 2, New Byte(4) {0, 2, 2, 1, 2})
            barcodeSymbols(ChrW(19)) = New DigitPattern(ChrW(19), 3, New Byte(4) {0, 1, 1, 4, 1})
            barcodeSymbols(ChrW(20)) = New DigitPattern(ChrW(20), 4, New Byte(4) {0, 2, 3, 1, 1})
            barcodeSymbols(ChrW(21)) = New DigitPattern(ChrW(21), 5, New Byte(4) {0, 1, 3, 2, 1})
            barcodeSymbols(ChrW(22)) = New DigitPattern(ChrW(22), 6, New Byte(4) {0, 4, 1, 1, 1})
            barcodeSymbols(ChrW(23)) = New DigitPattern(ChrW(23), 7, New Byte(4) {0, 2, 1, 3, 1})
            barcodeSymbols(ChrW(24)) = New DigitPattern(ChrW(24), 8, New Byte(4) {0, 3, 1, 2, 1})
            barcodeSymbols(ChrW(25)) = New DigitPattern(ChrW(25), 9, New Byte(4) {0, 2, 1, 1, 3})
            ' The ASCII digit keys serve the right half: GetDataToEncode appends those characters
            ' of the text unchanged, so they are looked up as they are.
            barcodeSymbols("0"C) = New DigitPattern("0"C, 0, New Byte(3) {3, 2, 1, 1})
            barcodeSymbols("1"C) = New DigitPattern("1"C, 1, New Byte(3) {2, 2, 2, 1})
            barcodeSymbols("2"C) = New DigitPattern("2"C, 2, New Byte(3) {2, 1, 2, 2})
            barcodeSymbols("3"C) = New DigitPattern("3"C, 3, New Byte(3) {1, 4, 1, 1})
            barcodeSymbols("4"C) = New DigitPattern("4"C, 4, New Byte(3) {1, 1, 3, 2})
            barcodeSymbols("5"C) = New DigitPattern("5"C, 5, New Byte(3) {1, 2, 3, 1})
            barcodeSymbols("6"C) = New DigitPattern("6"C, 6, New Byte(3) {1, 1, 1, 4})
            barcodeSymbols("7"C) = New DigitPattern("7"C, 7, New Byte(3) {1, 3, 1, 2})
            barcodeSymbols("8"C) = New DigitPattern("8"C, 8, New Byte(3) {1, 2, 1, 3})
            barcodeSymbols("9"C) = New DigitPattern("9"C, 9, New Byte(3) {3, 1, 1, 2})
            ' GetSupplementSymbols places ChrW(240) at the start of every supplement and ChrW(241)
            ' between supplement digits.
            barcodeSymbols(ChrW(240)) = New DigitPattern(ChrW(240), 0, New Byte(2) {1, 1, 2})
            barcodeSymbols(ChrW(241)) = New DigitPattern(ChrW(241), 1, New Byte(2) {0, 1, 1})
            ' ChrW(253), ChrW(254) and ChrW(255) are the start, middle and stop keys assigned
            ' above.
            barcodeSymbols(ChrW(253)) = New DigitPattern(ChrW(253), 0, New Byte(2) {1, 1, 1})
            barcodeSymbols(ChrW(254)) = New DigitPattern(ChrW(254), 0, New Byte(5) {0, 1, 1, 1, 1,
                1})
            barcodeSymbols(ChrW(255)) = New DigitPattern(ChrW(255), 0, New Byte(2) {1, 1, 1})
        End Sub

        ' Gets the first digit for the barcode text.
        Protected Overridable Function GetFirstDigit() As String
            ' Returns the first character of the full text, which is the data plus the check
            ' digit. EAN-8 overrides this with an empty string, so no leading digit is measured or
            ' drawn.
            Dim barcodeText As String = GetBarcodeText()
            Return barcodeText.Substring(0, 1)
        End Function

        ' Gets the actual width of the barcode
        Protected Overrides Function GetActualWidth() As Single
            ' Starts from the base width, then adds room outside the bars for embedded text and
            ' for the supplement.
            Dim width As Single = MyBase.GetActualWidth()
            If Me.dataDisplayLocation = BarcodeTextLocation.AboveEmbedded OrElse Me.dataDisplayLocation = BarcodeTextLocation.BelowEmbedded Then

                Dim firstDigit As String = Me.GetFirstDigit()

                If firstDigit.Length > 0 Then
                    width += Me.font.MeasureString(firstDigit)
                End If

                ' Without a separate check digit, the first digit's width is added a second time,
                ' giving equal margins on both sides. For EAN-8, both additions are zero because
                ' its first digit is empty.
                If Me.separateCheckDigit Then
                    Dim checkSumSymbols As Char() = Me.GetCheckSumSymbols()
                    width += Me.font.MeasureString(New String(checkSumSymbols))
                Else
                    If firstDigit.Length > 0 Then
                        width += Me.font.MeasureString(firstDigit)
                    End If
                End If
            End If

            ' Adds zero when there is no supplement.
            width += Me.GetSupplementWidth()
            Return width
        End Function

        ' Gets the actual height of the barcode.
        Protected Overrides Function GetActualHeight() As Single
            ' Example: yDimension 50, zero quiet zones and font size 8 give 58 for Above or Below
            ' text. Embedded text gives 54, because the embedded digits overlap the bars by half a
            ' font size.
            Dim barHeight As Single = Me.yDimension + (Me.topQuietZone + Me.bottomQuietZone) * Me.xDimension
            If Me.dataDisplayLocation <> BarcodeTextLocation.None Then
                Dim fontSize As Single = Me.font.Size
                If Me.dataDisplayLocation = BarcodeTextLocation.Above OrElse Me.dataDisplayLocation = BarcodeTextLocation.Below Then
                    barHeight += fontSize
                End If
                If Me.dataDisplayLocation = BarcodeTextLocation.AboveEmbedded OrElse Me.dataDisplayLocation = BarcodeTextLocation.BelowEmbedded Then
                    barHeight += fontSize / 2.0F
                End If
            End If
            Return barHeight
        End Function

        ' Gets the check sum symbols for the barcode
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            ' Applies the overload below to the current data.
            Return Me.GetCheckSumSymbols(Me.data)
        End Function

        ' Gets the check sum symbols for the barcode
        Protected Overloads Function GetCheckSumSymbols(data As String) As Char()
            ' Weights run from the rightmost digit as 3, 1, 3, 1, and so on, and the check digit
            ' lifts the weighted sum to a multiple of 10. Example: "123456789012" weighs to 92, so
            ' the result is "8". Characters are read as AscW minus 48, so they must be digits.
            ' GetDataPrefix is prepended, so a subclass prefix is included in the sum.
            Dim result As Char() = New Char(0) {}
            Dim sum As Integer = 0
            Dim alternator As Boolean = True
            Dim newData As String = Me.GetDataPrefix() & data
            For i As Integer = newData.Length - 1 To 0 Step -1
                Dim factor As Integer = If(alternator, 3, 1)
                Dim value As Integer = AscW(newData(i)) - 48
                sum += value * factor
                alternator = Not alternator
            Next
            ' A sum already divisible by 10 gives '0'; otherwise 10 - 0 would yield 10, which is
            ' not one digit.
            If sum Mod 10 = 0 Then
                result(0) = ChrW(48)
            Else
                result(0) = ChrW(48 + (10 - sum Mod 10))
            End If
            Return result
        End Function

        ' Gets the barcode text.
        Protected Overrides Function GetBarcodeText() As String
            Dim checkSumSymbols As Char() = Nothing
            Dim symbols As String = ""
            ' The text ends with a check digit only when enableCheckSum is set; Render's substring
            ' logic assumes the digit is there.
            If Me.enableCheckSum Then
                checkSumSymbols = Me.GetCheckSumSymbols()
                For i As Integer = 0 To checkSumSymbols.Length - 1
                    symbols &= checkSumSymbols(i)
                Next
            End If
            ' For EAN-13 with data "123456789012", this returns "1234567890128".
            Return Me.GetDataPrefix() & Me.data & symbols
        End Function

        ' Gets the data prefix for this encoding.
        Protected Overridable Function GetDataPrefix() As String
            ' Returns empty for both EAN types here. Whatever an override returns is counted in
            ' the check-digit sum and also appears in the text.
            Return ""
        End Function

        ' Gets the barcode symbols.
        Protected Overrides Function GetBarcodeSymbols() As String
            ' Start and stop keys are added only when displayStartStopSymbols is set, and ChrW(0)
            ' counts as no symbol.
            Dim startSymbolText As String = If(Me.startSymbol <> ChrW(0) AndAlso Me.displayStartStopSymbols, New String(Me.startSymbol, 1), "")
            Dim stopSymbolText As String = If(Me.stopSymbol <> ChrW(0) AndAlso Me.displayStartStopSymbols, New String(Me.stopSymbol, 1), "")
            Dim barcodeText As String = Me.GetBarcodeText()
            ' For "1234567890128" with start and stop on, this gives 15 keys: start, six left-half
            ' keys, middle, six ASCII digits and stop.
            barcodeText = startSymbolText & Me.GetDataToEncode(barcodeText) & stopSymbolText
            Return barcodeText
        End Function

        ' Gets the symbols that encode the data
        Protected Overrides Function GetDataToEncode(originalData As String) As String
            Dim buffer As New StringBuilder()
            ' The first digit is not encoded as bars. It only selects the parity row, so it must
            ' be 0-9.
            Dim numberSystem As Integer = AscW(originalData(0)) - 48
            Dim parity As Byte() = Me.parityPatterns(numberSystem)

            ' For a 13-character text, middle is 6: characters 1-6 form the left half and
            ' characters 7-12 the right half.
            Dim middle As Integer = (originalData.Length - 1) \ 2
            ' Example: "1234567890128" uses parity row 1, {0,0,16,0,16,16}, which turns
            ' 2,3,4,5,6,7 into ChrW(2), ChrW(3), ChrW(20), ChrW(5), ChrW(22), ChrW(23).
            For i As Integer = 1 To middle
                Dim value As Integer = AscW(originalData(i)) - 48
                value += parity(i - 1)
                buffer.Append(ChrW(value))
            Next

            buffer.Append(Me.middleSymbol)

            ' Right-half digits stay as ASCII characters and are matched by the "0"C-"9"C keys.
            buffer.Append(originalData.Substring(middle + 1))
            Return buffer.ToString()
        End Function

        ' Gets the check digit of the supplement.
        Private Function GetSupplementCheckDigit() As Integer
            Dim checkDigit As Integer = 0
            ' Two-digit supplements use the value mod 4; for example, "12" gives 0, which selects
            ' the all-zero row.
            If _supplement.Length = 2 Then
                Dim value As Integer = Int32.Parse(_supplement)
                checkDigit = value Mod 4
            End If
            If _supplement.Length = 5 Then
                Dim firstDigit As Integer = AscW(_supplement.Chars(0)) - 48
                Dim secondDigit As Integer = AscW(_supplement.Chars(1)) - 48
                Dim thirdDigit As Integer = AscW(_supplement.Chars(2)) - 48
                Dim fourthDigit As Integer = AscW(_supplement.Chars(3)) - 48
                Dim fifthDigit As Integer = AscW(_supplement.Chars(4)) - 48
                ' Five-digit supplements weight positions 1, 3 and 5 by 3 and positions 2 and 4 by
                ' 9. Example: "52495" gives 42 + 99 = 141, so the check digit is 1, which selects
                ' parity row {16,0,16,0,0}. The check digit only chooses parity and is never
                ' drawn.
                Dim firstSum As Integer = (firstDigit + thirdDigit + fifthDigit) * 3
                Dim secondSum As Integer = (secondDigit + fourthDigit) * 9
                checkDigit = (firstSum + secondSum) Mod 10
            End If

            Return checkDigit
        End Function

        ' Gets the supplement symbols.
        Private Function GetSupplementSymbols() As String
            Dim buffer As New StringBuilder()
            ' The output is ChrW(240), then each digit offset by its parity entry, with ChrW(241)
            ' between digits but not after the last. For example, "12" becomes ChrW(240), ChrW(1),
            ' ChrW(241), ChrW(2), and five digits give ten keys.
            buffer.Append(ChrW(240))
            Dim checkDigit As Integer = Me.GetSupplementCheckDigit()
            ' Any length other than 2 takes the five-digit table, so this depends on the setter
            ' allowing only 2 and 5.
            Dim parity As Byte() = If(_supplement.Length = 2, Me.twoDigitSupplementParity(checkDigit), Me.fiveDigitSupplementParity(checkDigit))
            For i As Integer = 0 To _supplement.Length - 1
                Dim value As Integer = AscW(_supplement.Chars(i)) - 48
                value += parity(i)
                buffer.Append(ChrW(value))
                If i <> _supplement.Length - 1 Then
                    buffer.Append(ChrW(241))
                End If
            Next
            Return buffer.ToString()
        End Function

        ' Gets the supplement width.
        Private Function GetSupplementWidth() As Single
            Dim supplementWidth As Single = 0.0F
            ' A missing or empty supplement contributes nothing, so GetActualWidth is unchanged.
            If (_supplement IsNot Nothing) AndAlso _supplement.Length > 0 Then
                Dim symbols As String = Me.GetSupplementSymbols()
                For i As Integer = 0 To symbols.Length - 1
                    ' Each key is sized at a module width of 1 and then scaled by xDimension, so
                    ' the sum is in the same units as the main bars.
                    Dim symbol As DigitPattern = CType(barcodeSymbols(symbols.Chars(i)), DigitPattern)
                    supplementWidth += symbol.GetWidth(1.0F) * xDimension
                Next
                ' Adds the 10-module gap before the supplement and a right quiet zone after it.
                supplementWidth = supplementWidth + supplementGap * xDimension + rightQuietZone * xDimension
            End If
            Return supplementWidth
        End Function

        ' Renders the barcode to the PDFContents stream.
        Protected Friend Overrides Sub Render()
            ' These locals shadow the fields for the rest of this method.
            Dim xDimension As Single = Me.xDimension
            Dim yDimension As Single = Me.yDimension
            Dim actualHeight As Single = GetActualHeight()
            Dim actualWidth As Single = Width
            Dim textWidth As Single = 0
            Dim fontSize As Single = 0
            Dim barcodeText As String = GetBarcodeText()
            textWidth = font.MeasureString(barcodeText)
            fontSize = font.Size
            ' Only the embedded layouts are drawn here. Above, Below and None go to the base
            ' renderer, and the supplement is then centred on the bar area, which is the height
            ' minus the quiet zones.
            If dataDisplayLocation <> BarcodeTextLocation.AboveEmbedded AndAlso dataDisplayLocation <> BarcodeTextLocation.BelowEmbedded Then
                MyBase.Render()
                RenderSupplement(actualHeight - (topQuietZone + bottomQuietZone) * xDimension, fontSize)
                Return
            End If

            Dim symbols As String = GetBarcodeSymbols()
            Dim barcodeWidth As Single = GetBarcodeWidth()
            ' Nothing is drawn for a zero-width barcode.
            If barcodeWidth = 0 Then
                Return
            End If
            Dim barTop As Single = top + topQuietZone * xDimension
            If backColor IsNot Nothing Then
                canvas.FillRectangle(Me.left, Me.top, actualWidth, actualHeight, backColor)
            End If

            ' From here on, actualHeight is the bar area only; the text boxes and RenderSupplement
            ' use this value.
            actualHeight -= (topQuietZone + bottomQuietZone) * xDimension

            ' This is empty for EAN-8, giving width 0, so the bars start right after the quiet
            ' zone and no leading digit is drawn.
            Dim firstDigitWidth As Single = font.MeasureString(Me.GetFirstDigit())


            Dim checkDigitWidth As Single = 0.0F

            Dim checksum As Char()
            ' EAN-13 and EAN-8 both clear separateCheckDigit, so for them checkDigitWidth stays 0.
            If separateCheckDigit Then
                checksum = GetCheckSumSymbols()
                checkDigitWidth = font.MeasureString(New String(checksum))
            End If

            ' start after the left quiet zone and the first digit
            Dim symbolLeft As Single = firstDigitWidth + leftQuietZone * xDimension

            Dim cellWidth As Single = 0
            Dim symbolHeightDifference As Single = 0 ' used in text embedment
            Dim verticalOffset As Single = 0 ' used in text embedment

            ' draw the data
            For i As Integer = 0 To symbols.Length - 1
                ' The start, stop and, with splitData, middle symbols keep full height. Every
                ' other symbol is shortened by half a font size to leave room for the digits. With
                ' start and stop present, EAN-13 has 15 keys, so index 15 \ 2 = 7 is the middle
                ' symbol; EAN-8 has 11 keys and index 5.
                If i = 0 OrElse i = symbols.Length - 1 OrElse (splitData AndAlso (i = symbols.Length \ 2)) Then
                    symbolHeightDifference = 0.0F
                Else
                    symbolHeightDifference = fontSize / 2.0F
                End If

                ' For text above, the bars move down: full-height guards by half a font size and
                ' shortened bars by a full font size. Both therefore end at the same bottom edge,
                ' while the shortened bars leave room on top. For BelowEmbedded the offset stays
                ' 0, so the shortened bars end higher instead.
                If dataDisplayLocation = BarcodeTextLocation.AboveEmbedded Then
                    verticalOffset = (symbolHeightDifference + fontSize / 2.0F)
                End If
                ' RenderSymbol takes an offset relative to Me.left and returns the width it drew,
                ' which advances the position of the next symbol.
                cellWidth = RenderSymbol(symbols(i), symbolLeft, barTop + verticalOffset, yDimension - symbolHeightDifference, xDimension)
                symbolLeft += cellWidth
            Next

            Dim digitAlignment As TextAlign

            ' draw the first digit
            If (firstDigitWidth > 0) Then
                ' The leading digit sits in the left margin that GetActualWidth reserves, in a box
                ' inset by half a font size from the top and bottom of the bar area.
                digitAlignment = If(dataDisplayLocation = BarcodeTextLocation.AboveEmbedded, TextAlign.Top Or TextAlign.Left, TextAlign.Bottom Or TextAlign.Left)
                canvas.DrawText(Me.GetFirstDigit(), Me.font, Me.left + leftQuietZone * xDimension, barTop + fontSize / 2.0F, firstDigitWidth, actualHeight - fontSize, firstDigitWidth, digitAlignment, Me.textColor, Nothing)
            End If

            ' draw the data text
            Dim textAlignment As TextAlign = If(dataDisplayLocation = BarcodeTextLocation.AboveEmbedded, TextAlign.Top Or TextAlign.Right, TextAlign.Bottom Or TextAlign.Right)
            ' A three-module spacing separates the text from the start guard.
            Dim spacing As Single = 3.0F * xDimension

            If splitData Then
                ' starts skips the leading digit, which is drawn on its own; EAN-8 has no leading
                ' digit, so it starts at 0.
                Dim starts As Integer = If(firstDigitWidth > 0, 1, 0)
                ' Each text box spans one group of symbols, for example 7 × xDimension × 6 for
                ' EAN-13.
                Dim groupWidth As Single = symbolWidth * xDimension * groupEncodeCount


                ' Example: "1234567890128" gives "234567" here and "890128" below, and EAN-8
                ' "12345670" gives "1234" and "5670".
                Dim firstPart As String = barcodeText.Substring(starts, Me.groupDisplayCount)
                textWidth = Me.font.MeasureString(firstPart)
                canvas.DrawText(firstPart, Me.font, Me.left + leftQuietZone * xDimension + firstDigitWidth + spacing, barTop, groupWidth, actualHeight, textWidth, textAlignment, Me.textColor, Nothing)


                Dim secondPart As String = barcodeText.Substring(Me.groupDisplayCount + starts)
                If (separateCheckDigit) Then
                    secondPart = secondPart.Substring(0, secondPart.Length - 1)
                End If

                textWidth = Me.font.MeasureString(secondPart)
                ' The second group is shifted by one group width, a second spacing and one extra
                ' module to clear the middle symbol.
                canvas.DrawText(secondPart, Me.font, Me.left + leftQuietZone * xDimension + firstDigitWidth + spacing + groupWidth + spacing + xDimension, barTop, groupWidth, actualHeight, textWidth, textAlignment, Me.textColor, Nothing)
            Else

                ' Without splitting, one box spans all required digits plus the spacing.
                textWidth = symbolWidth * xDimension * Me.requiredLength(0) + spacing
                Dim text As String = barcodeText
                If (firstDigitWidth > 0) Then
                    text = text.Substring(1)
                End If
                If (separateCheckDigit) Then
                    text = text.Substring(0, text.Length - 1)
                End If
                canvas.DrawText(text, Me.font, Me.left + leftQuietZone * xDimension + firstDigitWidth + 1.0F + spacing, barTop, textWidth, actualHeight, textWidth, textAlignment, Me.textColor, Nothing)
            End If

            ' draw the check digit
            If separateCheckDigit Then
                ' A separately drawn check digit goes just past the bars, in the right margin that
                ' GetActualWidth reserves for it.
                Dim newWidth As Single = MyBase.GetActualWidth() - (leftQuietZone + rightQuietZone) * xDimension
                Dim text As String = barcodeText.Substring(barcodeText.Length - 1)
                canvas.DrawText(text, Me.font, Me.left + leftQuietZone * xDimension + firstDigitWidth + newWidth, barTop + fontSize / 2.0F, checkDigitWidth, actualHeight - fontSize, checkDigitWidth, textAlignment, Me.textColor, Nothing)
            End If
            ' draw the supplement
            RenderSupplement(actualHeight, fontSize)
        End Sub

        ' Renders the supplement symbols.
        Private Sub RenderSupplement(contentsEndOffset As Single, fontSize As Single)
            If (_supplement IsNot Nothing) AndAlso _supplement.Length > 0 Then

                Dim xDimension As Single = Me.xDimension
                Dim supplementYDimension As Single = Me._supplementYDimension
                Dim supplementSymbolHeight As Single = supplementYDimension
                If Me._supplementDisplayLocation <> BarcodeTextLocation.None Then
                    supplementSymbolHeight += fontSize
                End If
                ' The drawn width leaves out the 10-module gap, so the supplement and its right
                ' quiet zone end at the right edge of Width.
                Dim supplementWidth As Single = Me.GetSupplementWidth() - supplementGap * xDimension
                ' Symbol offsets are relative to Me.left, as in Render's loop, whereas the
                ' DrawText call below adds Me.left itself.
                Dim symbolLeft As Single = Me.Width - supplementWidth
                Dim cellWidth As Single = 0.0F
                ' Centres the supplement, bars plus text, vertically within the main bar area
                ' passed in as contentsEndOffset.
                Dim barTop As Single = top + topQuietZone * xDimension + (contentsEndOffset - supplementSymbolHeight) / 2.0F
                Dim symbolTop As Single = barTop
                ' Text above pushes the bars down by one font size; text below leaves them at
                ' barTop and uses the space beneath.
                If (Me._supplementDisplayLocation = BarcodeTextLocation.AboveEmbedded) OrElse (Me._supplementDisplayLocation = BarcodeTextLocation.Above) Then
                    symbolTop += fontSize
                End If
                Dim symbols As String = GetSupplementSymbols()
                For i As Integer = 0 To symbols.Length - 1
                    cellWidth = RenderSymbol(symbols(i), symbolLeft, symbolTop, supplementYDimension, xDimension)
                    symbolLeft += cellWidth
                Next

                ' draw the data over or under the symbols
                If Me._supplementDisplayLocation <> BarcodeTextLocation.None Then
                    Dim textAlignment As TextAlign = If(_supplementDisplayLocation = BarcodeTextLocation.AboveEmbedded OrElse _supplementDisplayLocation = BarcodeTextLocation.Above, (TextAlign.Top Or TextAlign.Right), (TextAlign.Bottom Or TextAlign.Right))
                    ' The supplement digits are drawn in the same box as its bars, aligned right
                    ' and to the top or bottom.
                    Dim textWidth As Single = font.MeasureString(_supplement)
                    canvas.DrawText(_supplement, Me.font, Me.left + Me.Width - supplementWidth, _
                    barTop, supplementWidth, supplementSymbolHeight, textWidth, textAlignment, _
                    Me.textColor, Nothing)
                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Represents an EAN 13 barcode.
    ''' </summary>
    <ComVisible(True)>
    Public Class PDFEAN13Barcode
        Inherits PDFEANBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(data As String, left As Single, top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(data As String)
            Me.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' Twelve data digits are required. With the check digit, the text has 13 characters,
            ' which GetDataToEncode splits into a selector digit and two groups of six.
            MyBase.Initialize()
            ' the check digit is joined to the rest of the barcode and the barcode is
            ' groupped (6+6)
            Me.separateCheckDigit = False
            Me.splitData = True
            Me.requiredLength = {12}
            Me.groupEncodeCount = 6
            Me.groupDisplayCount = 6
        End Sub

    End Class

    ''' <summary>
    ''' Represents the EAN8 barcode.
    ''' </summary>
    <ComVisible(True)>
    Public Class PDFEAN8Barcode
        Inherits PDFEANBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(data As String, left As Single, top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(data As String)
            Me.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' Seven data digits plus the check digit make 8 characters, split into two groups of
            ' four with no selector digit.
            MyBase.Initialize()
            ' the check digit is joined to the rest of the barcode and the barcode is
            ' split into two groups (4+4)
            Me.separateCheckDigit = False
            Me.splitData = True
            Me.requiredLength = {7}
            Me.groupEncodeCount = 4
            Me.groupDisplayCount = 4
        End Sub

        Protected Overrides Function GetFirstDigit() As String
            ' There is no leading digit, so EAN-8 draws all eight digits within its two groups.
            Return ""
        End Function

        ' Gets the symbols that encode the data
        Protected Overrides Function GetDataToEncode(originalData As String) As String
            ' Unlike EAN-13, no parity row applies here: the first four digits map straight to
            ' keys ChrW(0)-ChrW(9), the middle key follows, and the last four stay ASCII. For
            ' example, "12345670" becomes ChrW(1), ChrW(2), ChrW(3), ChrW(4), the middle key, then
            ' "5670".
            Dim buffer As New StringBuilder()
            For i As Integer = 0 To 3
                Dim value As Integer = AscW(originalData(i)) - 48
                buffer.Append(ChrW(value))
            Next

            buffer.Append(Me.middleSymbol)

            buffer.Append(originalData.Substring(4))
            Return buffer.ToString()
        End Function
    End Class


    <ComVisible(True)>
    Public Class PDFFedExGround96Barcode
        Inherits PDFCode128CBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(data As String, left As Single, top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(data As String)
            Me.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' The base Code 128C setup runs first, and then the digit-only alphabet and checksum
            ' settings override it.
            MyBase.Initialize()
            Me.allowedSymbols = "0123456789"
            ' Exactly 21 digits are required; the check digit computed below makes 22.
            Me.requiredLength = {21}
            Me.displayCheckSum = True
            Me.enableCheckSum = True
        End Sub

        Protected Overrides Function GetBarcodeText() As String
            Dim output As String = Me.GetDataForChecksum()
            ' Formats the 22 digits as a parenthesised group of 7, a group of 7 and a group of 8,
            ' separated by spaces.
            Return "(" & output.Substring(0, 7) & ") " & output.Substring(7, 7) & " " & output.Substring(14)
        End Function

        Protected Friend Overrides Function GetDataForChecksum() As String
            ' Only the 14 digits at positions 7-20 feed the check digit; the first seven are left
            ' out.
            Dim checkedDigits As String = Me.data.Substring(7, 14)
            Dim even As Integer = 0
            Dim odd As Integer = 0
            For i As Integer = 0 To checkedDigits.Length - 1
                ' Even positions weigh 1 and odd positions weigh 3. For example, "12345678901234"
                ' gives 29 + 78 = 107, so the check digit is 3.
                If i Mod 2 = 0 Then
                    even += AscW(checkedDigits.Chars(i)) - 48
                Else
                    odd += 3 * (AscW(checkedDigits.Chars(i)) - 48)
                End If
            Next
            Dim checksum As Integer = (even + odd) Mod 10
            ' The outer Mod 10 turns a remainder of 0 into check digit 0 instead of 10.
            checksum = (10 - checksum) Mod 10


            Return data & ChrW(checksum + 48)
        End Function

        Protected Overrides Function GetBarcodeSymbols() As String
            Dim startSymbolText As String = If(Me.startSymbol <> ChrW(0) AndAlso Me.displayStartStopSymbols, New String(Me.startSymbol, 1), "")
            Dim stopSymbolText As String = If(Me.stopSymbol <> ChrW(0) AndAlso Me.displayStartStopSymbols, New String(Me.stopSymbol, 1), "")

            ' A ChrW(240) key goes right after the start symbol, ahead of the encoded digits. The
            ' first symbol from the inherited GetCheckSumSymbols goes just before the stop symbol.
            Dim startUCC As String = New String(ChrW(240), 1)
            Dim checksums As Char() = GetCheckSumSymbols()
            Dim fullText As String = GetDataForChecksum()

            fullText = startSymbolText & startUCC & GetDataToEncode(fullText) & checksums(0).ToString() & stopSymbolText

            Return fullText
        End Function
    End Class

    ''' <summary>
    ''' Represents a height modulated barcode.
    ''' </summary>
    <ComVisible(True)>
    Public MustInherit Class PDFHeightModulatedBarcode
        Inherits PDFUnidimensionalBarcode

        ''' <summary>
        ''' Initializes a new instance of the PDFHeightModulatedBarcode class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the PDFHeightModulatedBarcode class.
        ''' </summary>
        ''' <param name="data">The data to be encoded.</param>
        ''' <param name="left">The left of the barcode.</param>
        ''' <param name="top">The top of the barcode.</param>
        Public Sub New(data As String, left As Single, top As Single)
            MyBase.New(data, left, top)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the PDFHeightModulatedBarcode class.
        ''' </summary>
        ''' <param name="data">The data to be encoded.</param>
        Public Sub New(data As String)
            Me.New(data, 0.0F, 0.0F)
        End Sub

        ' Initializes the shared resources for all barcodes of this type.
        Protected Overrides Sub Initialize()
            ' the checksum is enabled
            enableCheckSum = True
        End Sub

        ' Renders the barcode to the PDFContents stream.
        Protected Friend Overrides Sub Render()
            ' All bars share one height, and RenderSymbol chooses which part of that height each
            ' bar covers.
            Dim symbols As String = GetBarcodeSymbols()
            Dim barcodeWidth As Single = GetBarcodeWidth()
            If barcodeWidth = 0 Then
                Return
            End If
            Dim fontSize As Single = 0
            Dim textWidth As Single = 0

            Dim barHeight As Single = Height - (topQuietZone + bottomQuietZone) * xDimension
            Dim barWidth As Single = Width
            Dim barTop As Single = top + Me.topQuietZone * Me.xDimension
            Dim barcodeText As String = GetBarcodeText()
            If dataDisplayLocation <> BarcodeTextLocation.None Then
                textWidth = font.MeasureString(barcodeText)
                fontSize = font.Size
                ' Visible text reserves its font size plus one unit of the bar height. Text above
                ' also moves the bar top down by the same amount.
                barHeight = barHeight - fontSize - 1.0F
                If dataDisplayLocation = BarcodeTextLocation.Above OrElse dataDisplayLocation = BarcodeTextLocation.AboveEmbedded Then
                    barTop = top + Me.topQuietZone * Me.xDimension + fontSize + 1.0F
                End If
            End If

            If backColor IsNot Nothing Then
                canvas.FillRectangle(left, top, barWidth, Height, backColor)
            End If
            ' Offsets are relative to left, because RenderSymbol adds Me.left.
            Dim symbolLeft As Single = leftQuietZone * xDimension

            For i As Integer = 0 To symbols.Length - 1
                Dim digitWidth As Single = Me.RenderSymbol(symbols.Chars(i), symbolLeft, barTop, barHeight, xDimension)
                ' Each symbol is followed by the configured intercharacter gap, in modules.
                symbolLeft += digitWidth + intercharacterGapSize * xDimension
            Next

            If dataDisplayLocation <> BarcodeTextLocation.None Then
                Dim textAlignment As TextAlign = If(dataDisplayLocation = BarcodeTextLocation.Above OrElse dataDisplayLocation = BarcodeTextLocation.AboveEmbedded, (TextAlign.Top Or TextAlign.Right), (TextAlign.Bottom Or TextAlign.Right))
                ' The text spans the full width over the area between the quiet zones,
                ' right-aligned, with backColor passed as the last argument.
                canvas.DrawText(barcodeText, font, left, top + topQuietZone * xDimension, Width, Height - (topQuietZone + bottomQuietZone) * xDimension, textWidth, textAlignment, textColor, backColor)
            End If
        End Sub

        ' Renders the digit to the PDFContents stream.
        Friend Overrides Function RenderSymbol(digit As Char, symbolLeft As Single, barTop As Single, barHeight As Single, moduleWidth As Single) As Single
            ' Each Lines value selects a bar shape within barHeight: 2 is full height, 1 the lower
            ' half, 3 the top 62.5%, 0 the band from 37.5% to 62.5%, and 6 from 37.5% to the
            ' bottom. Any other value draws nothing but still takes its slot.
            Dim digitPattern As HeightModulatedSymbol = CType(barcodeSymbols(digit), HeightModulatedSymbol)

            Dim startLeft As Single = symbolLeft
            ' mantain the digit left position
            symbolLeft = Me.left + symbolLeft
            ' When the lookup gives Nothing, nothing is drawn and the returned width is 0.
            If (digitPattern IsNot Nothing) Then
                For i As Integer = 0 To digitPattern.Lines.Length - 1
                    If (digitPattern.Lines(i) = 1) Then
                        canvas.FillRectangle(symbolLeft, barTop + barHeight / 2.0F, moduleWidth, barHeight / 2.0F, barColor)
                    End If
                    If (digitPattern.Lines(i) = 2) Then
                        canvas.FillRectangle(symbolLeft, barTop, moduleWidth, barHeight, barColor)
                    End If
                    If (digitPattern.Lines(i) = 3) Then
                        canvas.FillRectangle(symbolLeft, barTop, moduleWidth, 0.625F * barHeight, barColor)
                    End If

                    If (digitPattern.Lines(i) = 0) Then
                        canvas.FillRectangle(symbolLeft, barTop + 0.375F * barHeight, moduleWidth, 0.25F * barHeight, barColor)
                    End If

                    If (digitPattern.Lines(i) = 6) Then
                        canvas.FillRectangle(symbolLeft, barTop + 0.375F * barHeight, moduleWidth, 0.625F * barHeight, barColor)
                    End If
                    ' Each bar is one module wide and is followed by a one-module space, except
                    ' after the last, so three lines take five modules.
                    symbolLeft += moduleWidth
                    If (i <> digitPattern.Lines.Length - 1) Then
                        symbolLeft += moduleWidth
                    End If
                Next
            End If
            ' Returns the width drawn, measured from the relative start position.
            Return symbolLeft - Me.left - startLeft
        End Function

    End Class


End Namespace
