Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes


#Region " PDFPostNetBarcode"
    ''' <summary>
    ''' Represents a PostNet Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPostNetBarcode
        Inherits PDFHeightModulatedBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(ByVal data As String)
            ' Shorthand for the three-argument constructor, placing the barcode at left 0 and top
            ' 0.
            Me.New(data, 0F, 0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' The base settings are applied first, so every assignment below replaces whatever the
            ' base class put in the same fields.
            MyBase.Initialize()
            ' The same single 2-level bar frames both ends.
            stopSymbol = "*"c
            startSymbol = "*"c
            ' GetCheckSumSymbols computes a check digit only while this flag is True; with it
            ' False, that method returns Nothing.
            enableCheckSum = True
            allowedSymbols = "0123456789"
            ' Only 5, 9 or 11 digits pass.
            requiredLength = New Integer() {5, 9, 11}

            ' Each digit is five bars, exactly two of them at level 2.
            barcodeSymbols("0"c) = New HeightModulatedSymbol("0"c, 0, New Byte() {2, 2, 1, 1, 1})
            ' The second argument of each digit symbol matches the digit itself, 0 through 9.
            barcodeSymbols("1"c) = New HeightModulatedSymbol("1"c, 1, New Byte() {1, 1, 1, 2, 2})
            barcodeSymbols("2"c) = New HeightModulatedSymbol("2"c, 2, New Byte() {1, 1, 2, 1, 2})
            barcodeSymbols("3"c) = New HeightModulatedSymbol("3"c, 3, New Byte() {1, 1, 2, 2, 1})
            barcodeSymbols("4"c) = New HeightModulatedSymbol("4"c, 4, New Byte() {1, 2, 1, 1, 2})
            barcodeSymbols("5"c) = New HeightModulatedSymbol("5"c, 5, New Byte() {1, 2, 1, 2, 1})
            barcodeSymbols("6"c) = New HeightModulatedSymbol("6"c, 6, New Byte() {1, 2, 2, 1, 1})
            barcodeSymbols("7"c) = New HeightModulatedSymbol("7"c, 7, New Byte() {2, 1, 1, 1, 2})
            barcodeSymbols("8"c) = New HeightModulatedSymbol("8"c, 8, New Byte() {2, 1, 1, 2, 1})
            barcodeSymbols("9"c) = New HeightModulatedSymbol("9"c, 9, New Byte() {2, 1, 2, 1, 1})

            ' The frame bar gets its own table entry, keyed by the same "*" character that
            ' startSymbol and stopSymbol hold.
            barcodeSymbols("*"c) = New HeightModulatedSymbol("*"c, 0, New Byte() {2})
        End Sub

        ''' <summary>
        ''' Returns one check digit computed from the whole current data string, or Nothing when
        ''' check sums are switched off.
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If enableCheckSum Then
                ' A one-element array, since New Char(0) sets the upper bound, not the length.
                Dim checkSum As Char() = New Char(0) {}
                Dim sum As Integer = 0

                ' The check digit makes the digit sum a multiple of 10. For example, "12345" sums
                ' to 15, so the check digit is 5.
                For i As Integer = data.Length - 1 To 0 Step -1
                    ' Subtracting the code of "0" turns a digit character into its value, so "7"
                    ' becomes 7.
                    Dim value As Integer = AscW(data(i)) - AscW("0"c)
                    sum += value
                Next

                ' A sum that is already a multiple of 10 needs check digit 0, because the general
                ' formula would give 10 - 0 = 10, which is not a single digit.
                If 0 = (sum Mod 10) Then
                    checkSum(0) = "0"c
                Else
                    ' For a digit sum of 23, 23 Mod 10 is 3 and 10 - 3 is 7, so the character "7"
                    ' is returned.
                    checkSum(0) = ChrW(AscW("0"c) + (10 - (sum Mod 10)))
                End If

                Return checkSum
            End If

            ' Reached only when enableCheckSum is False.
            Return Nothing
        End Function

    End Class
#End Region

#Region "PDFUSPSFIMBarcode"
    ''' <summary>
    ''' Represents a USPS FIM Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFUSPSFIMBarcode
        Inherits PDFUnidimensionalBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        ''' <summary>
        ''' Shorthand for the three-argument constructor at position 0, 0.
        ''' </summary>
        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub
        Protected Overrides Sub Initialize()
            ' MyBase.Initialize is not called, so every setting this barcode needs is assigned
            ' here.
            startSymbol = ControlChars.NullChar
            stopSymbol = ControlChars.NullChar
            enableCheckSum = False
            displayCheckSum = False
            allowedSymbols = "ABCD"
            intercharacterGapSize = 0F
            ' A single letter A–D. There is no check symbol and no text.
            requiredLength = New Integer() {1}
            dataDisplayLocation = BarcodeTextLocation.None

            ' Each entry pairs a letter with an index from 0 to 3 and a byte pattern; the patterns
            ' differ in length, from 9 entries for "A" to 13 for "D".
            barcodeSymbols("A"c) = New SymbolLine("A"c, 0, New Byte() {1, 1, 1, 5, 1, 5, 1, 1, 1})
            barcodeSymbols("B"c) = New SymbolLine("B"c, 1, New Byte() {1, 3, 1, 1, 1, 3, 1, 1, 1, 3, 1})
            barcodeSymbols("C"c) = New SymbolLine("C"c, 2, New Byte() {1, 1, 1, 3, 1, 3, 1, 3, 1, 1, 1})
            barcodeSymbols("D"c) = New SymbolLine("D"c, 3, New Byte() {1, 1, 1, 1, 1, 3, 1, 3, 1, 1, 1, 1, 1})
        End Sub

    End Class
#End Region

End Namespace
