' Defines a PLANET height-modulated barcode. Initialize runs the base setup and then sets the
' asterisk start and stop, digit-only data, allowed lengths of 12 or 14, and the per-digit
' patterns, and it enables the check digit. GetCheckSumSymbols derives that digit from the plain
' sum of the data digits, and it returns Nothing once enableCheckSum has been turned off.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a PLANET high-density numeric PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFPlanetBarcode
        Inherits PDFHeightModulatedBarcode
        Public Sub New()
        End Sub
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' Called first, so the assignments that follow replace any values the base gave the
            ' same fields.
            MyBase.Initialize()
            ' The PLANET start and stop symbols are asterisks (*)
            Me.startSymbol = "*"c
            ' Both ends use the single-element * entry defined at the end of the table.
            Me.stopSymbol = "*"c
            ' Enable CheckSum calculation
            Me.enableCheckSum = True
            ' Allowed symbols
            Me.allowedSymbols = "0123456789"
            ' Required length of the data to encode
            Me.requiredLength = New Integer() {12, 14}

            ' Each digit pattern has five entries with exactly three 2s.
            barcodeSymbols("0"c) = New pdf4net_symbol00004.d("0"c, 0, New Byte() {1,1,2,2,2})
            barcodeSymbols("1"c) = New pdf4net_symbol00004.d("1"c, 1, New Byte() {2,2,2,1,1})
            barcodeSymbols("2"c) = New pdf4net_symbol00004.d("2"c, 2, New Byte() {2,2,1,2,1})
            barcodeSymbols("3"c) = New pdf4net_symbol00004.d("3"c, 3, New Byte() {2,2,1,1,2})
            barcodeSymbols("4"c) = New pdf4net_symbol00004.d("4"c, 4, New Byte() {2,1,2,2,1})
            barcodeSymbols("5"c) = New pdf4net_symbol00004.d("5"c, 5, New Byte() {2,1,2,1,2})
            barcodeSymbols("6"c) = New pdf4net_symbol00004.d("6"c, 6, New Byte() {2,1,1,2,2})
            barcodeSymbols("7"c) = New pdf4net_symbol00004.d("7"c, 7, New Byte() {1,2,2,2,1})
            barcodeSymbols("8"c) = New pdf4net_symbol00004.d("8"c, 8, New Byte() {1,2,2,1,2})
            barcodeSymbols("9"c) = New pdf4net_symbol00004.d("9"c, 9, New Byte() {1,2,1,2,2})
            ' The * entry holds value 0 and a one-element pattern, unlike the five-element digit
            ' patterns.
            barcodeSymbols("*"c) = New pdf4net_symbol00004.d("*"c, 0, New Byte() {2})
        End Sub

        ''' <summary>
        ''' Uses a plain sum of the digits, so the backward loop order does not change the result.
        ''' For 123456789012 the sum is 48, and 48 Mod 10 = 8, so the check digit is 10 - 8 = 2.
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If enableCheckSum Then
                Dim checkSum(0) As Char
                Dim sum As Integer = 0
                For j As Integer = data.Length - 1 To 0 Step -1
                    Dim digit As Integer = AscW(data.Chars(j)) - AscW("0"c)
                    sum += digit
                Next
                ' A sum divisible by 10 is handled separately, so the digit becomes 0 and never
                ' 10.
                If sum Mod 10 = 0 Then
                    checkSum(0) = "0"c
                Else
                    checkSum(0) = ChrW(AscW("0"c) + (10 - sum Mod 10))
                End If
                Return checkSum
            End If
            ' Returned when the check sum is switched off, which means no check symbols are added.
            Return Nothing
        End Function
    End Class
End Namespace
