Imports System
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
''' -----------------------------------------------------------------------------
''' <summary>
''' Implements the Code 93 barcode.
''' </summary>
''' -----------------------------------------------------------------------------
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFCode93Barcode
    Inherits PDFUnidimensionalBarcode


#Region "Contructor(s)"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Constructor
    ''' </summary>
    ''' <param name="data">The data to encode</param>
    ''' <param name="left">The left position of the barcode</param>
    ''' <param name="top">The top position of the barcode</param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)

        MyClass.New()
        Me.Data = data
        Me.left = left
        Me.top = top
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Constructor
    ''' </summary>
    ''' <param name="data">The data to encode</param>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal data As String)
        ' Left and top both default to 0.
        MyClass.New(data, 0, 0)
    End Sub


#End Region

#Region "Overrides"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Initializes the symbols table and the other vars of this instance.
    ''' </summary>
    ''' <remarks>Each character is represented by an array of bytes.</remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub Initialize()

        startSymbol = "*"c
        stopSymbol = "ÿ"c
        allowedSymbols = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"
        enableCheckSum = True
        ' No gap is added between characters because each six-width pattern begins with a bar and
        ' ends with a space, so the characters can be placed directly next to each other.
        intercharacterGapSize = 0

        'NOTE: These are not true weights; while true weights are 1 through 6, these values are equivalent 
        'in computing checksum values and give an easy way to compute: (value of symbol * each symbols weight)
        barcodeSymbols("0"c) = New pdf4net_symbol000051.pdf4net_symbol00002("0"c, 0, New Byte() {1, 3, 1, 1, 1, 2})
        ' Each pattern is six widths that alternate bar and space, starting with a bar, and
        ' together they make 9 modules. For "1": 1+1+1+2+1+3 = 9.
        barcodeSymbols("1"c) = New pdf4net_symbol000051.pdf4net_symbol00002("1"c, 1, New Byte() {1, 1, 1, 2, 1, 3})
        barcodeSymbols("2"c) = New pdf4net_symbol000051.pdf4net_symbol00002("2"c, 2, New Byte() {1, 1, 1, 3, 1, 2})
        barcodeSymbols("3"c) = New pdf4net_symbol000051.pdf4net_symbol00002("3"c, 3, New Byte() {1, 1, 1, 4, 1, 1})
        barcodeSymbols("4"c) = New pdf4net_symbol000051.pdf4net_symbol00002("4"c, 4, New Byte() {1, 2, 1, 1, 1, 3})
        barcodeSymbols("5"c) = New pdf4net_symbol000051.pdf4net_symbol00002("5"c, 5, New Byte() {1, 2, 1, 2, 1, 2})
        barcodeSymbols("6"c) = New pdf4net_symbol000051.pdf4net_symbol00002("6"c, 6, New Byte() {1, 2, 1, 3, 1, 1})
        barcodeSymbols("7"c) = New pdf4net_symbol000051.pdf4net_symbol00002("7"c, 7, New Byte() {1, 1, 1, 1, 1, 4})
        barcodeSymbols("8"c) = New pdf4net_symbol000051.pdf4net_symbol00002("8"c, 8, New Byte() {1, 3, 1, 2, 1, 1})
        barcodeSymbols("9"c) = New pdf4net_symbol000051.pdf4net_symbol00002("9"c, 9, New Byte() {1, 4, 1, 1, 1, 1})
        barcodeSymbols("A"c) = New pdf4net_symbol000051.pdf4net_symbol00002("A"c, 10, New Byte() {2, 1, 1, 1, 1, 3})
        barcodeSymbols("B"c) = New pdf4net_symbol000051.pdf4net_symbol00002("B"c, 11, New Byte() {2, 1, 1, 2, 1, 2})
        barcodeSymbols("C"c) = New pdf4net_symbol000051.pdf4net_symbol00002("C"c, 12, New Byte() {2, 1, 1, 3, 1, 1})
        barcodeSymbols("D"c) = New pdf4net_symbol000051.pdf4net_symbol00002("D"c, 13, New Byte() {2, 2, 1, 1, 1, 2})
        barcodeSymbols("E"c) = New pdf4net_symbol000051.pdf4net_symbol00002("E"c, 14, New Byte() {2, 2, 1, 2, 1, 1})
        barcodeSymbols("F"c) = New pdf4net_symbol000051.pdf4net_symbol00002("F"c, 15, New Byte() {2, 3, 1, 1, 1, 1})
        barcodeSymbols("G"c) = New pdf4net_symbol000051.pdf4net_symbol00002("G"c, 16, New Byte() {1, 1, 2, 1, 1, 3})
        barcodeSymbols("H"c) = New pdf4net_symbol000051.pdf4net_symbol00002("H"c, 17, New Byte() {1, 1, 2, 2, 1, 2})
        barcodeSymbols("I"c) = New pdf4net_symbol000051.pdf4net_symbol00002("I"c, 18, New Byte() {1, 1, 2, 3, 1, 1})
        barcodeSymbols("J"c) = New pdf4net_symbol000051.pdf4net_symbol00002("J"c, 19, New Byte() {1, 2, 2, 1, 1, 2})
        barcodeSymbols("K"c) = New pdf4net_symbol000051.pdf4net_symbol00002("K"c, 20, New Byte() {1, 3, 2, 1, 1, 1})
        barcodeSymbols("L"c) = New pdf4net_symbol000051.pdf4net_symbol00002("L"c, 21, New Byte() {1, 1, 1, 1, 2, 3})
        barcodeSymbols("M"c) = New pdf4net_symbol000051.pdf4net_symbol00002("M"c, 22, New Byte() {1, 1, 1, 2, 2, 2})
        barcodeSymbols("N"c) = New pdf4net_symbol000051.pdf4net_symbol00002("N"c, 23, New Byte() {1, 1, 1, 3, 2, 1})
        barcodeSymbols("O"c) = New pdf4net_symbol000051.pdf4net_symbol00002("O"c, 24, New Byte() {1, 2, 1, 1, 2, 2})
        barcodeSymbols("P"c) = New pdf4net_symbol000051.pdf4net_symbol00002("P"c, 25, New Byte() {1, 3, 1, 1, 2, 1})
        barcodeSymbols("Q"c) = New pdf4net_symbol000051.pdf4net_symbol00002("Q"c, 26, New Byte() {2, 1, 2, 1, 1, 2})
        barcodeSymbols("R"c) = New pdf4net_symbol000051.pdf4net_symbol00002("R"c, 27, New Byte() {2, 1, 2, 2, 1, 1})
        barcodeSymbols("S"c) = New pdf4net_symbol000051.pdf4net_symbol00002("S"c, 28, New Byte() {2, 1, 1, 1, 2, 2})
        barcodeSymbols("T"c) = New pdf4net_symbol000051.pdf4net_symbol00002("T"c, 29, New Byte() {2, 1, 1, 2, 2, 1})
        barcodeSymbols("U"c) = New pdf4net_symbol000051.pdf4net_symbol00002("U"c, 30, New Byte() {2, 2, 1, 1, 2, 1})
        barcodeSymbols("V"c) = New pdf4net_symbol000051.pdf4net_symbol00002("V"c, 31, New Byte() {2, 2, 2, 1, 1, 1})
        barcodeSymbols("W"c) = New pdf4net_symbol000051.pdf4net_symbol00002("W"c, 32, New Byte() {1, 1, 2, 1, 2, 2})
        barcodeSymbols("X"c) = New pdf4net_symbol000051.pdf4net_symbol00002("X"c, 33, New Byte() {1, 1, 2, 2, 2, 1})
        barcodeSymbols("Y"c) = New pdf4net_symbol000051.pdf4net_symbol00002("Y"c, 34, New Byte() {1, 2, 2, 1, 2, 1})
        barcodeSymbols("Z"c) = New pdf4net_symbol000051.pdf4net_symbol00002("Z"c, 35, New Byte() {1, 2, 3, 1, 1, 1})
        barcodeSymbols("-"c) = New pdf4net_symbol000051.pdf4net_symbol00002("-"c, 36, New Byte() {1, 2, 1, 1, 3, 1})
        barcodeSymbols("."c) = New pdf4net_symbol000051.pdf4net_symbol00002("."c, 37, New Byte() {3, 1, 1, 1, 1, 2})
        barcodeSymbols(" "c) = New pdf4net_symbol000051.pdf4net_symbol00002(" "c, 38, New Byte() {3, 1, 1, 2, 1, 1})
        barcodeSymbols("$"c) = New pdf4net_symbol000051.pdf4net_symbol00002("$"c, 39, New Byte() {3, 2, 1, 1, 1, 1})
        barcodeSymbols("/"c) = New pdf4net_symbol000051.pdf4net_symbol00002("/"c, 40, New Byte() {1, 1, 2, 1, 3, 1})
        barcodeSymbols("+"c) = New pdf4net_symbol000051.pdf4net_symbol00002("+"c, 41, New Byte() {1, 1, 3, 1, 2, 1})
        barcodeSymbols("%"c) = New pdf4net_symbol000051.pdf4net_symbol00002("%"c, 42, New Byte() {2, 1, 1, 1, 3, 1})

        ' The start character is given value 0, the same as "0".
        barcodeSymbols("*"c) = New pdf4net_symbol000051.pdf4net_symbol00002("*"c, 0, New Byte() {1, 1, 1, 1, 4, 1})
        ' The stop pattern is the start pattern plus one extra trailing bar. This is why it has
        ' seven widths and ends the symbol on a bar. It is keyed by its own character so that it
        ' does not replace the start entry.
        barcodeSymbols("ÿ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("ÿ"c, 0, New Byte() {1, 1, 1, 1, 4, 1, 1})
        barcodeSymbols("û"c) = New pdf4net_symbol000051.pdf4net_symbol00002("û"c, 43, New Byte() {1, 2, 1, 2, 2, 1})
        barcodeSymbols("ü"c) = New pdf4net_symbol000051.pdf4net_symbol00002("ü"c, 44, New Byte() {3, 1, 2, 1, 1, 1})
        barcodeSymbols("ý"c) = New pdf4net_symbol000051.pdf4net_symbol00002("ý"c, 45, New Byte() {3, 1, 1, 1, 2, 1})
        barcodeSymbols("þ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("þ"c, 46, New Byte() {1, 2, 2, 2, 1, 1})
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Returns the check sum symbols.
    ''' </summary>
    ''' <returns>An array that contains the checksum symbols, in the correct order.
    ''' </returns>
    ''' <remarks>NOTE: It is expected that all necessary encoding/decoding has already taken
    ''' place.</remarks>
    ''' -----------------------------------------------------------------------------
    Protected Friend Overrides Function GetCheckSumSymbols() As Char()

        If Me.enableCheckSum Then

            ' The upper bound is 1, so the array holds exactly two characters.
            Dim symbols(1) As Char
            Dim checkSum As Integer = 0

            'obtain and encode data.
            Dim encodedData As String = Me.GetDataToEncode(Me.data)

            'Get the first weighted sum Sum1

            Dim encodedDataLength As Integer = encodedData.Length
            'generate the sum
            For index As Integer = 0 To encodedDataLength - 1

                'get the weight of the character at the current index
                Dim weight As Integer = (encodedDataLength - index) Mod 20
                ' Weights count up from 1 at the rightmost character and wrap after 20. For "AB",
                ' "A" gets weight 2 and "B" gets weight 1, so the sum is 10*2 + 11*1 = 31. Mod
                ' gives 0 at every 20th position, which is turned into 20 so that no character is
                ' weighted 0.
                If (weight = 0) Then
                    weight = 20
                End If

                'get the symbol at the current index
                Dim symbol As pdf4net_symbol000051.pdf4net_symbol00002 = DirectCast(barcodeSymbols(encodedData.Chars(index)), pdf4net_symbol000051.pdf4net_symbol00002)

                'make sure the symbol is valid for the CODE 93 implementation
                'if not skip the checksum
                If Not symbol Is Nothing Then
                    ' Values run from 0 to 46, so the remainder Mod 47 always falls inside the
                    ' value range of the table. An entry that is Nothing adds nothing to the sum.
                    checkSum += symbol.Value * weight
                End If
            Next

            'Calculate check value
            checkSum = checkSum Mod 47

            'get check value ~ note that it is possible the value generated is not in the table
            Dim checkValue As Char = Me.GetSymbolByValue(checkSum)

            'add check symbol to encoded data and symbols array
            'NOTE: it is possible the check symbol is not in the table (returns null value in GetSymbolByValue)
            If (Not checkValue = Nothing) Then
                ' If no symbol matches, slot 0 keeps the default Char and nothing is appended, so
                ' the second sum then runs over the data alone.
                symbols(0) = checkValue
                ' The second sum must cover the data plus the first check character, so that
                ' character is appended here before the second loop. For "AB", the first check
                ' value is 31 ("V"), so the second loop runs over "ABV".
                encodedData &= checkValue
            End If

            'get the second weighted sum Sum2

            checkSum = 0
            ' The length is read again because the string may have grown by one character. Reusing
            ' the old length would drop the rightmost character and shift every weight.
            encodedDataLength = encodedData.Length
            'generate the sum
            For index As Integer = 0 To encodedDataLength - 1

                'get the weight of the character at the current index
                Dim weight As Integer = (encodedDataLength - index) Mod 15
                ' Same weighting as the first sum, but the weights wrap after 15. For "ABV" the
                ' sum is 10*3 + 11*2 + 31*1 = 83, and 83 Mod 47 = 36, which is "-".
                If (weight = 0) Then
                    weight = 15
                End If

                'get the symbol at the current index
                Dim symbol As pdf4net_symbol000051.pdf4net_symbol00002 = DirectCast(barcodeSymbols(encodedData.Chars(index)), pdf4net_symbol000051.pdf4net_symbol00002)

                'make sure the symbol is valid for the CODE 93 implementation
                'if not skip the checksum
                If Not symbol Is Nothing Then
                    checkSum += symbol.Value * weight
                End If
            Next

            'calcuate check value
            checkSum = checkSum Mod 47

            'get check value ~ note that it is possible the value generated is not in the table
            checkValue = Me.GetSymbolByValue(checkSum)

            'add check symbol to encoded data and symbols array
            'NOTE: it is possible the check symbol is not in the table (returns null value in GetSymbolByValue)
            If (Not checkValue = Nothing) Then
                symbols(1) = checkValue
            End If

            ' The checksum symbols are returned in the order they were computed: the modulo 20
            ' check character first, then the modulo 15 one.
            Return symbols

        End If

        ' When the checksum is disabled, the caller receives Nothing rather than an empty array.
        Return Nothing

    End Function

#End Region

End Class
End Namespace
