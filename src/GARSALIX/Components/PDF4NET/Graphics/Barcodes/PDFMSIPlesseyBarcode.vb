Imports GARSALIX.Components.PDF4NET.Graphics.Barcodes

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a MSI/Plessey PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFMSIPlesseyBarcode
        Inherits PDFUnidimensionalBarcode
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Passes data and position unchanged to the base constructor; nothing specific to this
        ''' symbology happens here.
        ''' </summary>
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        ''' <summary>
        ''' Places the barcode at (0, 0) by delegating to the three-argument constructor.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        ''' <summary>
        ''' Does not call MyBase.Initialize, so every setting this symbology uses is assigned here.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ' The start and stop characters are registered below as barcodeSymbols keys under
            ' these same characters, but they are not part of allowedSymbols.
            Me.startSymbol = "þ"c
            Me.stopSymbol = "ÿ"c
            Me.enableCheckSum = True
            ' GetCheckSumSymbols turns each data character into a digit by subtracting the code of
            ' "0", which yields 0 to 9 only for the characters listed here.
            Me.allowedSymbols = "0123456789"
            ' Zero adds no gap between adjacent symbol patterns.
            Me.intercharacterGapSize = 0.0F
            ' The second argument equals the digit's numeric value, yet the checksum does not read
            ' it and derives digits from character codes instead. Each digit pattern has eight
            ' entries.
            barcodeSymbols("0"c) = New pdf4net_symbol000051.pdf4net_symbol00002("0"c, 0, New Byte() {1,2,1,2,1,2,1,2})
            barcodeSymbols("1"c) = New pdf4net_symbol000051.pdf4net_symbol00002("1"c, 1, New Byte() {1,2,1,2,1,2,2,1})
            barcodeSymbols("2"c) = New pdf4net_symbol000051.pdf4net_symbol00002("2"c, 2, New Byte() {1,2,1,2,2,1,1,2})
            barcodeSymbols("3"c) = New pdf4net_symbol000051.pdf4net_symbol00002("3"c, 3, New Byte() {1,2,1,2,2,1,2,1})
            barcodeSymbols("4"c) = New pdf4net_symbol000051.pdf4net_symbol00002("4"c, 4, New Byte() {1,2,2,1,1,2,1,2})
            barcodeSymbols("5"c) = New pdf4net_symbol000051.pdf4net_symbol00002("5"c, 5, New Byte() {1,2,2,1,1,2,2,1})
            barcodeSymbols("6"c) = New pdf4net_symbol000051.pdf4net_symbol00002("6"c, 6, New Byte() {1,2,2,1,2,1,1,2})
            barcodeSymbols("7"c) = New pdf4net_symbol000051.pdf4net_symbol00002("7"c, 7, New Byte() {1,2,2,1,2,1,2,1})
            barcodeSymbols("8"c) = New pdf4net_symbol000051.pdf4net_symbol00002("8"c, 8, New Byte() {2,1,1,2,1,2,1,2})
            barcodeSymbols("9"c) = New pdf4net_symbol000051.pdf4net_symbol00002("9"c, 9, New Byte() {2,1,1,2,1,2,2,1})
            ' The start pattern has two entries and the stop pattern three, and both carry value
            ' 0.
            barcodeSymbols("þ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("þ"c, 0, New Byte() {2,1})
            barcodeSymbols("ÿ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("ÿ"c, 0, New Byte() {1,2,1})
        End Sub
        ''' <summary>
        ''' Weights 2 to 7 repeat from the rightmost digit. A remainder of 0 gives "0", otherwise
        ''' the check is 11 minus the remainder. Example "1234": 4×2 + 3×3 + 2×4 + 1×5 = 30, 30 Mod
        ''' 11 = 8, check "3".
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If enableCheckSum Then
                Dim checkSum(0) As Char
                Dim sum As Integer = 0
                Dim factor As Integer = 2
                ' Walks from the rightmost digit, so a digit's weight depends on its position from
                ' the right; with seven digits the leftmost gets weight 2 again after 2 to 7.
                For j As Integer = data.Length - 1 To 0 Step -1
                    Dim digit As Integer = AscW(data.Chars(j)) - AscW("0"c)
                    sum += digit * factor
                    factor += 1
                    If factor > 7 Then
                        factor = 2
                    End If
                Next
                ' Empty data leaves sum at 0 and therefore yields the check "0".
                If sum Mod 11 = 0 Then
                    checkSum(0) = "0"c
                ElseIf sum Mod 11 = 1 Then
                    ' A remainder of 1 would need 11 - 1 = 10, which is not one digit, so the two
                    ' characters "1" and "0" are returned; for example "6": 6×2 = 12, 12 Mod 11 =
                    ' 1, check "10".
                    Return New Char() {"1"c, "0"c}
                Else
                    ' Remainders 2 to 10 give check digits 9 down to 1; for example remainder 8
                    ' gives ChrW(48 + 3) = "3".
                    checkSum(0) = ChrW(AscW("0"c) + (11 - sum Mod 11))
                End If
                Return checkSum
            End If
            ' Nothing means no check character when enableCheckSum is False.
            Return Nothing
        End Function
    End Class
End Namespace
