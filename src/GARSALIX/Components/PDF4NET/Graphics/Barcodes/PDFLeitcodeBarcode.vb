' Builds a Leitcode on the interleaved 2 of 5 base. Initialize fixes the data at 13 digits and
' shows the check digit. GetCheckSumSymbols derives that digit with alternating weights 4 and 9,
' and GetBarcodeText splits the text into dotted, space-separated groups.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a Leitcode unidimensional (Interleaved 2 of 5) PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFLeitcodeBarcode
        Inherits PDFCode25InterleavedBarcode
        Public Sub New()
        End Sub
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        ''' <summary>
        ''' The base setup runs first, so the length and display flag set below take precedence over
        ''' it.
        ''' </summary>
        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            Me.requiredLength = New Integer() {13}
            displayCheckSum = True
        End Sub

        ''' <summary>
        ''' Weights alternate 4, 9 starting at index 0. Thirteen 1s sum to 7×4 + 6×9 = 82, giving
        ''' (10 - 2) Mod 10 = 8. The outer Mod 10 maps a remainder of 0 to digit 0.
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            Dim checkSum(0) As Char
            Dim sum As Integer = 0
            Dim weights() As Integer = {4, 9}
            For j As Integer = 0 To data.Length - 1
                sum += ((AscW(data.Chars(j)) - AscW("0"c)) * weights(j Mod 2))
            Next
            sum = (10 - sum Mod 10) Mod 10
            checkSum(0) = ChrW(AscW("0"c) + sum)
            Return checkSum
        End Function

        ''' <summary>
        ''' Needs at least 14 characters, or Substring throws ArgumentOutOfRangeException;
        ''' 11111111111118 becomes 11111.111 111.11 8.
        ''' </summary>
        Protected Overrides Function GetBarcodeText() As String
            Dim text As String = MyBase.GetBarcodeText()
            Return text.Substring(0, 5) + "." + text.Substring(5, 3) + " " + text.Substring(8, 3) + "." + text.Substring(11, 2) + " " + text.Substring(13, 1)
        End Function
    End Class
End Namespace
