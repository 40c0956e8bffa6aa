' Turns a string of decimal digits into barcode symbol characters by packing each two-digit pair
' into one character, and describes each such character's bar pattern. Initialize sets the
' inherited start, stop and allowed-character fields and fills the inherited barcodeSymbols map.
' That map has one entry for every pair value from 0 to 99, plus entries for the start and stop
' characters. GetBarcodeSymbols joins the data with any checksum characters and wraps the result
' in optional start and stop characters. GetDataToEncode produces the pair characters, which are
' exactly the map's keys, so the table and the pairing must change together.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
''' <summary>
''' Digit-pair variant of PDFCode25Barcode. It overrides only the symbol table, the assembly of the
''' symbol string and the conversion of digits to pair characters.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFCode25InterleavedBarcode
    Inherits PDFCode25Barcode

    ''' <summary>
    ''' Parameterless constructor: it implicitly runs the base class's parameterless constructor, so
    ''' the data and position stay at whatever the base class sets.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="data">The data to encode.</param>
    ''' <param name="left">The left coordinate.</param>
    ''' <param name="top">The top coordinate.</param>
    Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
        ' Passes the data and position straight to the base constructor and adds no handling of
        ' its own.
        MyBase.New(data, left, top)
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="data">The data to encode.</param>
    Public Sub New(ByVal data As String)
        ' Delegates to the three-argument constructor with the barcode placed at coordinates 0, 0.
        Me.New(data, 0, 0)
    End Sub

    ''' <summary>
    ''' Fills the inherited fields and the symbol map for this variant. Every key that
    ''' GetBarcodeSymbols can emit must have an entry here.
    ''' </summary>
    Protected Overrides Sub Initialize()
        ' ChrW(254) and ChrW(255) lie above the largest pair value, 99, so the start and stop
        ' characters can never be confused with a data pair. They must equal the keys used for the
        ' last two map entries.
        startSymbol = ChrW(254)
        stopSymbol = ChrW(255)
        ' Only decimal digits are listed, which matches the two-digit numbers that GetDataToEncode
        ' parses.
        allowedSymbols = "0123456789"
        intercharacterGapSize = 0
        wideToNarrowRatio = 3

        ' Each key is the character whose code equals a pair value from GetDataToEncode. For
        ' example, the digits "07" become Chr(7) and "42" become Chr(42). All 100 keys from Chr(0)
        ' to Chr(99) are needed because any pair can occur. Each pair entry carries a ten-element
        ' width list.
        barcodeSymbols(Chr(0)) = New BarcodeSymbol(Chr(0), 0, New Byte() {1, 1, 1, 1, 2, 2, 2, 2, 1, 1})
        barcodeSymbols(Chr(1)) = New BarcodeSymbol(Chr(1), 1, New Byte() {1, 2, 1, 1, 2, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(2)) = New BarcodeSymbol(Chr(2), 2, New Byte() {1, 1, 1, 2, 2, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(3)) = New BarcodeSymbol(Chr(3), 3, New Byte() {1, 2, 1, 2, 2, 1, 2, 1, 1, 1})
        barcodeSymbols(Chr(4)) = New BarcodeSymbol(Chr(4), 4, New Byte() {1, 1, 1, 1, 2, 2, 2, 1, 1, 2})
        barcodeSymbols(Chr(5)) = New BarcodeSymbol(Chr(5), 5, New Byte() {1, 2, 1, 1, 2, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(6)) = New BarcodeSymbol(Chr(6), 6, New Byte() {1, 1, 1, 2, 2, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(7)) = New BarcodeSymbol(Chr(7), 7, New Byte() {1, 1, 1, 1, 2, 1, 2, 2, 1, 2})
        barcodeSymbols(Chr(8)) = New BarcodeSymbol(Chr(8), 8, New Byte() {1, 2, 1, 1, 2, 1, 2, 2, 1, 1})
        barcodeSymbols(Chr(9)) = New BarcodeSymbol(Chr(9), 9, New Byte() {1, 1, 1, 2, 2, 1, 2, 2, 1, 1})
        barcodeSymbols(Chr(10)) = New BarcodeSymbol(Chr(10), 10, New Byte() {2, 1, 1, 1, 1, 2, 1, 2, 2, 1})
        barcodeSymbols(Chr(11)) = New BarcodeSymbol(Chr(11), 11, New Byte() {2, 2, 1, 1, 1, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(12)) = New BarcodeSymbol(Chr(12), 12, New Byte() {2, 1, 1, 2, 1, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(13)) = New BarcodeSymbol(Chr(13), 13, New Byte() {2, 2, 1, 2, 1, 1, 1, 1, 2, 1})
        barcodeSymbols(Chr(14)) = New BarcodeSymbol(Chr(14), 14, New Byte() {2, 1, 1, 1, 1, 2, 1, 1, 2, 2})
        barcodeSymbols(Chr(15)) = New BarcodeSymbol(Chr(15), 15, New Byte() {2, 2, 1, 1, 1, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(16)) = New BarcodeSymbol(Chr(16), 16, New Byte() {2, 1, 1, 2, 1, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(17)) = New BarcodeSymbol(Chr(17), 17, New Byte() {2, 1, 1, 1, 1, 1, 1, 2, 2, 2})
        barcodeSymbols(Chr(18)) = New BarcodeSymbol(Chr(18), 18, New Byte() {2, 2, 1, 1, 1, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(19)) = New BarcodeSymbol(Chr(19), 19, New Byte() {2, 1, 1, 2, 1, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(20)) = New BarcodeSymbol(Chr(20), 20, New Byte() {1, 1, 2, 1, 1, 2, 1, 2, 2, 1})
        barcodeSymbols(Chr(21)) = New BarcodeSymbol(Chr(21), 21, New Byte() {1, 2, 2, 1, 1, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(22)) = New BarcodeSymbol(Chr(22), 22, New Byte() {1, 1, 2, 2, 1, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(23)) = New BarcodeSymbol(Chr(23), 23, New Byte() {1, 2, 2, 2, 1, 1, 1, 1, 2, 1})
        barcodeSymbols(Chr(24)) = New BarcodeSymbol(Chr(24), 24, New Byte() {1, 1, 2, 1, 1, 2, 1, 1, 2, 2})
        barcodeSymbols(Chr(25)) = New BarcodeSymbol(Chr(25), 25, New Byte() {1, 2, 2, 1, 1, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(26)) = New BarcodeSymbol(Chr(26), 26, New Byte() {1, 1, 2, 2, 1, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(27)) = New BarcodeSymbol(Chr(27), 27, New Byte() {1, 1, 2, 1, 1, 1, 1, 2, 2, 2})
        barcodeSymbols(Chr(28)) = New BarcodeSymbol(Chr(28), 28, New Byte() {1, 2, 2, 1, 1, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(29)) = New BarcodeSymbol(Chr(29), 29, New Byte() {1, 1, 2, 2, 1, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(30)) = New BarcodeSymbol(Chr(30), 30, New Byte() {2, 1, 2, 1, 1, 2, 1, 2, 1, 1})
        barcodeSymbols(Chr(31)) = New BarcodeSymbol(Chr(31), 31, New Byte() {2, 2, 2, 1, 1, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(32)) = New BarcodeSymbol(Chr(32), 32, New Byte() {2, 1, 2, 2, 1, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(33)) = New BarcodeSymbol(Chr(33), 33, New Byte() {2, 2, 2, 2, 1, 1, 1, 1, 1, 1})
        barcodeSymbols(Chr(34)) = New BarcodeSymbol(Chr(34), 34, New Byte() {2, 1, 2, 1, 1, 2, 1, 1, 1, 2})
        barcodeSymbols(Chr(35)) = New BarcodeSymbol(Chr(35), 35, New Byte() {2, 2, 2, 1, 1, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(36)) = New BarcodeSymbol(Chr(36), 36, New Byte() {2, 1, 2, 2, 1, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(37)) = New BarcodeSymbol(Chr(37), 37, New Byte() {2, 1, 2, 1, 1, 1, 1, 2, 1, 2})
        barcodeSymbols(Chr(38)) = New BarcodeSymbol(Chr(38), 38, New Byte() {2, 2, 2, 1, 1, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(39)) = New BarcodeSymbol(Chr(39), 39, New Byte() {2, 1, 2, 2, 1, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(40)) = New BarcodeSymbol(Chr(40), 40, New Byte() {1, 1, 1, 1, 2, 2, 1, 2, 2, 1})
        barcodeSymbols(Chr(41)) = New BarcodeSymbol(Chr(41), 41, New Byte() {1, 2, 1, 1, 2, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(42)) = New BarcodeSymbol(Chr(42), 42, New Byte() {1, 1, 1, 2, 2, 1, 1, 1, 2, 2})
        barcodeSymbols(Chr(43)) = New BarcodeSymbol(Chr(43), 43, New Byte() {1, 2, 1, 2, 2, 1, 1, 1, 2, 1})
        barcodeSymbols(Chr(44)) = New BarcodeSymbol(Chr(44), 44, New Byte() {1, 1, 1, 1, 2, 2, 1, 1, 2, 2})
        barcodeSymbols(Chr(45)) = New BarcodeSymbol(Chr(45), 45, New Byte() {1, 2, 1, 1, 2, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(46)) = New BarcodeSymbol(Chr(46), 46, New Byte() {1, 1, 1, 2, 2, 2, 1, 1, 2, 1})
        barcodeSymbols(Chr(47)) = New BarcodeSymbol(Chr(47), 47, New Byte() {1, 1, 1, 1, 2, 1, 1, 2, 2, 2})
        barcodeSymbols(Chr(48)) = New BarcodeSymbol(Chr(48), 48, New Byte() {1, 2, 1, 1, 2, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(49)) = New BarcodeSymbol(Chr(49), 49, New Byte() {1, 1, 1, 2, 2, 1, 1, 2, 2, 1})
        barcodeSymbols(Chr(50)) = New BarcodeSymbol(Chr(50), 50, New Byte() {2, 1, 1, 1, 2, 2, 1, 2, 1, 1})
        barcodeSymbols(Chr(51)) = New BarcodeSymbol(Chr(51), 51, New Byte() {2, 2, 1, 1, 2, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(52)) = New BarcodeSymbol(Chr(52), 52, New Byte() {2, 1, 1, 2, 2, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(53)) = New BarcodeSymbol(Chr(53), 53, New Byte() {2, 2, 1, 2, 2, 1, 1, 1, 1, 1})
        barcodeSymbols(Chr(54)) = New BarcodeSymbol(Chr(54), 54, New Byte() {2, 1, 1, 1, 2, 2, 1, 1, 1, 2})
        barcodeSymbols(Chr(55)) = New BarcodeSymbol(Chr(55), 55, New Byte() {2, 2, 1, 1, 2, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(56)) = New BarcodeSymbol(Chr(56), 56, New Byte() {2, 1, 1, 2, 2, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(57)) = New BarcodeSymbol(Chr(57), 57, New Byte() {2, 1, 1, 1, 2, 1, 1, 2, 1, 2})
        barcodeSymbols(Chr(58)) = New BarcodeSymbol(Chr(58), 58, New Byte() {2, 2, 1, 1, 2, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(59)) = New BarcodeSymbol(Chr(59), 59, New Byte() {2, 1, 1, 2, 2, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(60)) = New BarcodeSymbol(Chr(60), 60, New Byte() {1, 1, 2, 1, 2, 2, 1, 2, 1, 1})
        barcodeSymbols(Chr(61)) = New BarcodeSymbol(Chr(61), 61, New Byte() {1, 2, 2, 1, 2, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(62)) = New BarcodeSymbol(Chr(62), 62, New Byte() {1, 1, 2, 2, 2, 1, 1, 1, 1, 2})
        barcodeSymbols(Chr(63)) = New BarcodeSymbol(Chr(63), 63, New Byte() {1, 2, 2, 2, 2, 1, 1, 1, 1, 1})
        barcodeSymbols(Chr(64)) = New BarcodeSymbol(Chr(64), 64, New Byte() {1, 1, 2, 1, 2, 2, 1, 1, 1, 2})
        barcodeSymbols(Chr(65)) = New BarcodeSymbol(Chr(65), 65, New Byte() {1, 2, 2, 1, 2, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(66)) = New BarcodeSymbol(Chr(66), 66, New Byte() {1, 1, 2, 2, 2, 2, 1, 1, 1, 1})
        barcodeSymbols(Chr(67)) = New BarcodeSymbol(Chr(67), 67, New Byte() {1, 1, 2, 1, 2, 1, 1, 2, 1, 2})
        barcodeSymbols(Chr(68)) = New BarcodeSymbol(Chr(68), 68, New Byte() {1, 2, 2, 1, 2, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(69)) = New BarcodeSymbol(Chr(69), 69, New Byte() {1, 1, 2, 2, 2, 1, 1, 2, 1, 1})
        barcodeSymbols(Chr(70)) = New BarcodeSymbol(Chr(70), 70, New Byte() {1, 1, 1, 1, 1, 2, 2, 2, 2, 1})
        barcodeSymbols(Chr(71)) = New BarcodeSymbol(Chr(71), 71, New Byte() {1, 2, 1, 1, 1, 1, 2, 1, 2, 2})
        barcodeSymbols(Chr(72)) = New BarcodeSymbol(Chr(72), 72, New Byte() {1, 1, 1, 2, 1, 1, 2, 1, 2, 2})
        barcodeSymbols(Chr(73)) = New BarcodeSymbol(Chr(73), 73, New Byte() {1, 2, 1, 2, 1, 1, 2, 1, 2, 1})
        barcodeSymbols(Chr(74)) = New BarcodeSymbol(Chr(74), 74, New Byte() {1, 1, 1, 1, 1, 2, 2, 1, 2, 2})
        barcodeSymbols(Chr(75)) = New BarcodeSymbol(Chr(75), 75, New Byte() {1, 2, 1, 1, 1, 2, 2, 1, 2, 1})
        barcodeSymbols(Chr(76)) = New BarcodeSymbol(Chr(76), 76, New Byte() {1, 1, 1, 2, 1, 2, 2, 1, 2, 1})
        barcodeSymbols(Chr(77)) = New BarcodeSymbol(Chr(77), 77, New Byte() {1, 1, 1, 1, 1, 1, 2, 2, 2, 2})
        barcodeSymbols(Chr(78)) = New BarcodeSymbol(Chr(78), 78, New Byte() {1, 2, 1, 1, 1, 1, 2, 2, 2, 1})
        barcodeSymbols(Chr(79)) = New BarcodeSymbol(Chr(79), 79, New Byte() {1, 1, 1, 2, 1, 1, 2, 2, 2, 1})
        barcodeSymbols(Chr(80)) = New BarcodeSymbol(Chr(80), 80, New Byte() {2, 1, 1, 1, 1, 2, 2, 2, 1, 1})
        barcodeSymbols(Chr(81)) = New BarcodeSymbol(Chr(81), 81, New Byte() {2, 2, 1, 1, 1, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(82)) = New BarcodeSymbol(Chr(82), 82, New Byte() {2, 1, 1, 2, 1, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(83)) = New BarcodeSymbol(Chr(83), 83, New Byte() {2, 2, 1, 2, 1, 1, 2, 1, 1, 1})
        barcodeSymbols(Chr(84)) = New BarcodeSymbol(Chr(84), 84, New Byte() {2, 1, 1, 1, 1, 2, 2, 1, 1, 2})
        barcodeSymbols(Chr(85)) = New BarcodeSymbol(Chr(85), 85, New Byte() {2, 2, 1, 1, 1, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(86)) = New BarcodeSymbol(Chr(86), 86, New Byte() {2, 1, 1, 2, 1, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(87)) = New BarcodeSymbol(Chr(87), 87, New Byte() {2, 1, 1, 1, 1, 1, 2, 2, 1, 2})
        barcodeSymbols(Chr(88)) = New BarcodeSymbol(Chr(88), 88, New Byte() {2, 2, 1, 1, 1, 1, 2, 2, 1, 1})
        barcodeSymbols(Chr(89)) = New BarcodeSymbol(Chr(89), 89, New Byte() {2, 1, 1, 2, 1, 1, 2, 2, 1, 1})
        barcodeSymbols(Chr(90)) = New BarcodeSymbol(Chr(90), 90, New Byte() {1, 1, 2, 1, 1, 2, 2, 2, 1, 1})
        barcodeSymbols(Chr(91)) = New BarcodeSymbol(Chr(91), 91, New Byte() {1, 2, 2, 1, 1, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(92)) = New BarcodeSymbol(Chr(92), 92, New Byte() {1, 1, 2, 2, 1, 1, 2, 1, 1, 2})
        barcodeSymbols(Chr(93)) = New BarcodeSymbol(Chr(93), 93, New Byte() {1, 2, 2, 2, 1, 1, 2, 1, 1, 1})
        barcodeSymbols(Chr(94)) = New BarcodeSymbol(Chr(94), 94, New Byte() {1, 1, 2, 1, 1, 2, 2, 1, 1, 2})
        barcodeSymbols(Chr(95)) = New BarcodeSymbol(Chr(95), 95, New Byte() {1, 2, 2, 1, 1, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(96)) = New BarcodeSymbol(Chr(96), 96, New Byte() {1, 1, 2, 2, 1, 2, 2, 1, 1, 1})
        barcodeSymbols(Chr(97)) = New BarcodeSymbol(Chr(97), 97, New Byte() {1, 1, 2, 1, 1, 1, 2, 2, 1, 2})
        barcodeSymbols(Chr(98)) = New BarcodeSymbol(Chr(98), 98, New Byte() {1, 2, 2, 1, 1, 1, 2, 2, 1, 1})
        barcodeSymbols(Chr(99)) = New BarcodeSymbol(Chr(99), 99, New Byte() {1, 1, 2, 2, 1, 1, 2, 2, 1, 1})

        ' The start and stop entries are keyed by the same characters as startSymbol and
        ' stopSymbol. Both are given the value 0. Their width lists have four and three elements
        ' rather than ten.
        barcodeSymbols(CChar(ChrW(254))) = New BarcodeSymbol(CChar(ChrW(254)), 0, New Byte() {1, 1, 1, 1})
        barcodeSymbols(CChar(ChrW(255))) = New BarcodeSymbol(CChar(ChrW(255)), 0, New Byte() {2, 1, 1})
    End Sub

    ''' <summary>
    ''' Builds the full symbol string in this order: the optional start character, the pair
    ''' characters for the data plus checksum, then the optional stop character.
    ''' </summary>
    Protected Overrides Function GetBarcodeSymbols() As String
        Dim barcode As String


        Dim startSymbolString As String
        Dim stopSymbolString As String
        ' The start character is included only when it is not the null character and
        ' displayStartStopSymbols is set. Otherwise the returned string contains no start key at
        ' all.
        If (Me.startSymbol <> ControlChars.NullChar AndAlso Me.displayStartStopSymbols) Then
            startSymbolString = New String(startSymbol, 1)
        Else
            startSymbolString = ""
        End If
        ' The same rule applies to the stop character. Each of the two is included or omitted on
        ' its own test.
        If (Me.stopSymbol <> ControlChars.NullChar AndAlso Me.displayStartStopSymbols) Then
            stopSymbolString = New String(stopSymbol, 1)
        Else
            stopSymbolString = ""
        End If

        ' The inherited GetCheckSumSymbols may return Nothing. In that case no checksum is added
        ' and only the data is encoded.
        Dim checkSumSymbols() As Char = Nothing
        Dim checkSumStr As String = ""
        checkSumSymbols = Me.GetCheckSumSymbols()
        If (Not checkSumSymbols Is Nothing) Then
            Dim j As Integer
            ' The checksum characters are concatenated in array order. Any checksum characters
            ' must be digits, or the pair parsing fails.
            For j = 0 To checkSumSymbols.Length - 1
                checkSumStr &= checkSumSymbols(j)
            Next j
        End If


        ' The checksum is appended before pairing, so it shares the leading-zero padding. For
        ' example, data "12345" with checksum "6" gives "123456", which yields ChrW(12), ChrW(34),
        ' ChrW(56). The same data without a checksum becomes "012345", which yields ChrW(1),
        ' ChrW(23), ChrW(45). Because VB's & treats Nothing as an empty string, null data with no
        ' checksum gives just the start and stop characters.
        barcode = startSymbolString & GetDataToEncode(Me.data & checkSumStr) & _
            stopSymbolString

        Return barcode
    End Function

    ''' <summary>
    ''' Obtain data to encode.
    ''' </summary>
    ''' <param name="originalData">The original data.</param>
    Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
        Dim dataToEncode As New System.Text.StringBuilder
        Dim tmpData As String
        ' Called directly with Nothing, the Length check below throws. Called from
        ' GetBarcodeSymbols, the argument is never Nothing.
        tmpData = originalData
        ' An odd number of digits gets a leading "0" so that every step reads a full pair. For
        ' example, "123" becomes "0123", which yields codes 1 and 23. The numeric value of the
        ' data is unchanged.
        If (tmpData.Length Mod 2 = 1) Then
            tmpData = "0" & tmpData
        End If

        ' Steps two characters at a time over an even-length string, so Substring never runs past
        ' the end. An empty string skips the loop and returns an empty string.
        For i As Integer = 0 To tmpData.Length - 1 Step 2
            Dim numStr As String
            numStr = tmpData.Substring(i, 2)
            Dim ch As Char
            ' A pair that Int32.Parse cannot read throws a FormatException, and nothing is
            ' returned. The resulting character code is used directly as a key into the map built
            ' in Initialize.
            ch = ChrW(Int32.Parse(numStr))
            dataToEncode.Append(ch)
        Next i

        Return dataToEncode.ToString
    End Function


End Class
End Namespace
