' Builds a PZN barcode on top of the Code 39 encoder. Initialize limits the data to six digits and
' turns on check digit display. GetCheckSumSymbols computes a weighted modulo-11 check symbol from
' the stored symbol values. GetBarcodeSymbols takes the inherited symbol string and inserts a dash
' at index 1. GetBarcodeText builds the readable "PZN-" text, which carries the check symbol only
' when one exists.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region "PDFPZNBarcode"
    ''' <summary>
    ''' Represents a PZN Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPZNBarcode
        Inherits PDFCode39Barcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            Me.New()
            Me.Data = data
            Me.left = left
            Me.top = top
        End Sub

        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            allowedSymbols = "0123456789"
            requiredLength = New Integer() {6}
            displayCheckSum = True
        End Sub

        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            ' Weights start at 2 and rise by one per symbol. If the stored values equal the
            ' digits, then "123456" gives 1*2+2*3+3*4+4*5+5*6+6*7 = 112, and 112 Mod 11 = 2.
            Dim sum As Integer = 0
            Dim weight As Integer = 2
            Dim dataToEncode As String = GetDataToEncode(data)

            For i As Integer = 0 To dataToEncode.Length - 1
                ' Looks up each character of the encoded data in barcodeSymbols and uses its
                ' stored Value, not the character code.
                Dim symbol As SymbolLine = DirectCast(barcodeSymbols(dataToEncode(i)), SymbolLine)
                sum += symbol.Value * weight
                weight += 1
            Next

            sum = sum Mod 11

            ' A remainder of 10 has no check symbol, so the method returns Nothing and
            ' GetBarcodeText shows only "PZN-" and the data. The same happens when
            ' GetSymbolByValue returns a null character.
            If sum <> 10 Then
                Dim checkSymbol As Char = GetSymbolByValue(sum)
                If checkSymbol <> ControlChars.NullChar Then
                    Dim checkSymbols As Char() = New Char(0) {}
                    checkSymbols(0) = checkSymbol
                    Return checkSymbols
                End If
            End If

            Return Nothing
        End Function

        Protected Overrides Function GetBarcodeSymbols() As String
            Dim symbols As String = MyBase.GetBarcodeSymbols()

            ' String.Insert needs the inherited string to hold at least one character; with an
            ' empty string, index 1 is out of range and Insert throws.
            symbols = symbols.Insert(1, "-")

            Return symbols
        End Function
        Protected Overrides Function GetBarcodeText() As String
            Dim checkSymbol As Char = ControlChars.NullChar, checkSymbols As Char()
            If displayCheckSum Then
                checkSymbols = Me.GetCheckSumSymbols()
                If checkSymbols IsNot Nothing Then
                    checkSymbol = checkSymbols(0)
                End If
            End If
            ' For data "123456" with check symbol '2', the text becomes "PZN-1234562".
            Dim text As String = "PZN-" & data

            If checkSymbol <> ControlChars.NullChar Then
                text &= checkSymbol
            End If

            Return text
        End Function

    End Class
#End Region

End Namespace
