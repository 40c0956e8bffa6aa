' Builds an SCC-14 barcode on the Code 128C encoder. Initialize limits the data to 13 digits and
' turns the check digit on, both for display and for computing it. GetCheckSumSymbols derives a
' modulo-10 check digit from the 13 digits alone. GetBarcodeText shows that digit as "(01)" plus
' data plus check. GetBarcodeSymbols encodes the start symbol, the character U+00F0, "01", the
' data, the check digit and the stop symbol. Both output methods call GetCheckSumSymbols, so the
' digit is recomputed from the current data on every call.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region "PDFSCC14Barcode"
    ''' <summary>
    ''' Represents a SCC14 Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSCC14Barcode
        Inherits PDFCode128CBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        ''' <summary>
        ''' Construct a SCC14 barcode object
        ''' </summary>
        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            allowedSymbols = "0123456789"
            requiredLength = New Integer() {13}
            displayCheckSum = True
            enableCheckSum = True
        End Sub

        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If Not enableCheckSum Then
                Return Nothing
            End If
            Dim checkSum As Char()
            Dim sum As Integer = 0
            Dim weight As Integer
            Dim isOdd As Boolean = True

            ' Weights alternate 3,1,3,… starting from the rightmost digit, and the "01" prefix is
            ' not summed. For "1234567890123" the sum is 109, 109 Mod 10 = 9, so the check digit
            ' is 10-9 = 1.
            For i As Integer = data.Length - 1 To 0 Step -1
                weight = If(isOdd, 3, 1)
                ' Relies on each character being 0-9, the set given in allowedSymbols; any other
                ' character adds a value outside that range.
                Dim value As Integer = AscW(data(i)) - AscW("0"c)
                sum += value * weight
                isOdd = Not isOdd
            Next

            checkSum = New Char(0) {}
            ' A sum divisible by 10 yields '0'. Without this branch, 10 - 0 would produce the
            ' character after '9'.
            If sum Mod 10 = 0 Then
                checkSum(0) = "0"c
            Else
                checkSum(0) = ChrW(AscW("0"c) + (10 - (sum Mod 10)))
            End If

            Return checkSum
        End Function
        Protected Overrides Function GetBarcodeText() As String
            Dim checkDigit As String = ""
            If displayCheckSum Then
                Dim checkSumSymbols As Char() = Me.GetCheckSumSymbols()
                If checkSumSymbols IsNot Nothing Then
                    checkDigit = New String(checkSumSymbols(0), 1)
                End If
            End If

            ' For the example data, the result is "(01)12345678901231". It is empty of the digit
            ' only when checksum display is off or the checksum is disabled.
            Return "(01)" & data & checkDigit

        End Function
        ''' <summary>
        ''' Returns the final string containing barcode symbols, concatenating
        ''' start symbol, checksum symbol and stop symbol
        ''' </summary>
        ''' <returns>String containing the barcode symbols</returns>
        Protected Overrides Function GetBarcodeSymbols() As String
            ' Start and stop symbols are emitted only when the symbol is set (not a null
            ' character) and displayStartStopSymbols is True; otherwise they become empty strings.
            Dim cStart As String = If(startSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(startSymbol, 1), "")

            Dim cStop As String = If(stopSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(stopSymbol, 1), "")

            ' U+00F0 is a fixed character written between the start symbol and the "01" prefix.
            Dim special As New String(ChrW(&HF0), 1)

            Dim checkSumSymbols As Char() = GetCheckSumSymbols()

            ' Requires enableCheckSum to be True; otherwise checkSumSymbols is Nothing and indexing it
            ' throws.
            Dim checkDigit As New String(checkSumSymbols(0), 1)

            Return cStart & special & "01" & data & checkDigit & cStop

        End Function

    End Class
#End Region

End Namespace
