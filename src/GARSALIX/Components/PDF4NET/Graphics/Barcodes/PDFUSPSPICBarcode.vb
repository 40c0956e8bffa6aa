' Builds a USPS PIC barcode on the Code 128C encoder from 21 or 29 digits. GetDataForChecksum
' returns the data with a modulo-10 check digit appended. GetBarcodeText splits that string into
' space-separated groups for display. GetBarcodeSymbols encodes the same string after U+00F0. It
' then appends the first element of GetCheckSumSymbols, a separate value from the check digit
' already inside the encoded data.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region "PDFUSPSPICBarcode"
    ''' <summary>
    ''' Represents a USPS PIC Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFUSPSPICBarcode
        Inherits PDFCode128CBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        ''' <summary>
        ''' Construct a USPS_PIC barcode object
        ''' </summary>
        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub
        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            allowedSymbols = "0123456789"
            requiredLength = New Integer() {21, 29}
            displayCheckSum = True
            enableCheckSum = True
        End Sub

        Protected Overrides Function GetBarcodeText() As String
            Dim fullText As String = GetDataForChecksum()
            ' A "91" string or any string shorter than 30 characters (22 characters with the check
            ' digit) is grouped as 4-4-4-4-4-2. Any other string must be the 29-digit form
            ' (30 characters), grouped as 3-5-4-4-4-4-4-2.
            If fullText.StartsWith("91") OrElse fullText.Length < 30 Then
                Return fullText.Substring(0, 4) & " " & fullText.Substring(4, 4) & " " & fullText.Substring(8, 4) & " " & fullText.Substring(12, 4) & _
                " " & fullText.Substring(16, 4) & " " & fullText.Substring(20)
            End If
            Return fullText.Substring(0, 3) & " " & fullText.Substring(3, 5) & " " & fullText.Substring(8, 4) & " " & fullText.Substring(12, 4) & _
            " " & fullText.Substring(16, 4) & " " & fullText.Substring(20, 4) & " " & fullText.Substring(24, 4) & " " & fullText.Substring(28)
        End Function

        Protected Friend Overrides Function GetDataForChecksum() As String

            Dim newData As String = data
            ' When the data begins with "420", the first eight characters are left out of the sum.
            ' The check digit is still appended to the full data at the end.
            If newData.StartsWith("420") Then
                newData = newData.Substring(8)
            End If
            Dim sum As Integer = 0
            Dim evenPositionSum As Integer = 0
            ' Digits at even indexes from the left are weighted 3 and the others 1. For "123": 3*1
            ' + 2 + 3*3 = 14, 14 Mod 10 = 4, and (10 - 4) Mod 10 = 6.
            For i As Integer = 0 To newData.Length - 1
                If i Mod 2 = 0 Then
                    evenPositionSum += 3 * (AscW(newData(i)) - AscW("0"c))
                Else
                    sum += (AscW(newData(i)) - AscW("0"c))
                End If
            Next

            Dim checkDigit As Integer = (sum + evenPositionSum) Mod 10
            ' The final Mod 10 turns a remainder of 0 into a check digit of 0 instead of 10.
            checkDigit = (10 - checkDigit) Mod 10

            Return data & ChrW(checkDigit + AscW("0"c))
        End Function
        ''' <summary>
        ''' Returns the final string containing barcode symbols, concatenating
        ''' start symbol, checksum symbol and stop symbol
        ''' </summary>
        ''' <returns>String containing the barcode symbols</returns>
        Protected Overrides Function GetBarcodeSymbols() As String
            Dim cStart As String = If(startSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(startSymbol, 1), "")
            Dim cStop As String = If(stopSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(stopSymbol, 1), "")

            Dim special As New String(ChrW(&HF0), 1)

            ' Both calls recompute their values from the current data. The first element of
            ' checkSumSymbols is indexed directly, so GetCheckSumSymbols must return at least one
            ' element.
            Dim checkSumSymbols As Char() = GetCheckSumSymbols()
            Dim dataForChecksum As String = GetDataForChecksum()
            ' Order is start symbol, U+00F0, encoded data with its check digit, checksum symbol,
            ' stop symbol.
            dataForChecksum = cStart & special & GetDataToEncode(dataForChecksum) & checkSumSymbols(0) & cStop

            Return dataForChecksum
        End Function

    End Class
#End Region

End Namespace
