' Holds two barcodes built on the EAN encoder. UPC-A takes 11 digits, appends the check digit to
' its text when checksums are enabled, and encodes "0" plus that text. UPC-E takes 7 digits: a
' number system of 0 or 1, then six digits. It expands them into an 11-digit UPC-A form only to
' compute the check digit. The check digit and number system then select one of 20 parity rows,
' which offset each encoded digit. The number system and check digit are not encoded as digits
' themselves; they appear only through the choice of parity row.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes


#Region " PDFUPCABarcode "
    ''' <summary>
    ''' Represents an UPC-A Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFUPCABarcode
        Inherits PDFEANBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.Initialize()

            separateCheckDigit = True
            splitData = True
            requiredLength = New Integer() {11}
            groupEncodeCount = 6
            groupDisplayCount = 5
        End Sub

        Protected Overrides Function GetBarcodeText() As String
            Dim check As Char() = Nothing
            Dim text As String = ""
            ' When checksums are enabled, the first element returned by GetCheckSumSymbols is
            ' appended. When they are disabled, the text is the 11 data digits alone.
            If Me.enableCheckSum Then
                check = GetCheckSumSymbols()
                text &= check(0)
            End If

            Return Me.data & text
        End Function

        Protected Overrides Function GetBarcodeSymbols() As String
            Dim cStart As String = If(startSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(startSymbol, 1), "")
            Dim cStop As String = If(stopSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(stopSymbol, 1), "")
            Dim text As String = GetBarcodeText()

            ' The leading "0" is added before GetDataToEncode. Because GetBarcodeText supplies the
            ' text, the enableCheckSum setting also changes the length of what is encoded.
            Return cStart & GetDataToEncode("0" & text) & cStop

        End Function

    End Class

#End Region

#Region " PDFUPCEBarcode"

    ''' <summary>
    ''' Represents an UPCE Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFUPCEBarcode
        Inherits PDFEANBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            separateCheckDigit = True
            splitData = False
            requiredLength = New Integer() {7}
            ' parity patterns, selected by the check digit and the number system
            checkDigitParity = New Byte(19)() {}

            ' Rows 0-9 serve number system '0' and rows 10-19 serve number system '1', each
            ' indexed by check digit. Each row in 10-19 is the complement of the row ten lower:
            ' row 0 is {16,16,16,0,0,0} and row 10 is {0,0,0,16,16,16}.
            checkDigitParity(0) = New Byte() {16, 16, 16, 0, 0, 0}
            checkDigitParity(1) = New Byte() {16, 16, 0, 16, 0, 0}
            checkDigitParity(2) = New Byte() {16, 16, 0, 0, 16, 0}
            checkDigitParity(3) = New Byte() {16, 16, 0, 0, 0, 16}
            checkDigitParity(4) = New Byte() {16, 0, 16, 16, 0, 0}
            checkDigitParity(5) = New Byte() {16, 0, 0, 16, 16, 0}
            checkDigitParity(6) = New Byte() {16, 0, 0, 0, 16, 16}
            checkDigitParity(7) = New Byte() {16, 0, 16, 0, 16, 0}
            checkDigitParity(8) = New Byte() {16, 0, 16, 0, 0, 16}
            checkDigitParity(9) = New Byte() {16, 0, 0, 16, 0, 16}
            checkDigitParity(10) = New Byte() {0, 0, 0, 16, 16, 16}
            checkDigitParity(11) = New Byte() {0, 0, 16, 0, 16, 16}
            checkDigitParity(12) = New Byte() {0, 0, 16, 16, 0, 16}
            checkDigitParity(13) = New Byte() {0, 0, 16, 16, 16, 0}
            checkDigitParity(14) = New Byte() {0, 16, 0, 0, 16, 16}
            checkDigitParity(15) = New Byte() {0, 16, 16, 0, 0, 16}
            checkDigitParity(16) = New Byte() {0, 16, 16, 16, 0, 0}
            checkDigitParity(17) = New Byte() {0, 16, 0, 16, 0, 16}
            checkDigitParity(18) = New Byte() {0, 16, 0, 16, 16, 0}
            checkDigitParity(19) = New Byte() {0, 16, 16, 0, 16, 0}

            ' Adds an entry for character U+00FF to the inherited symbol table, with value 0 and
            ' the seven-element pattern shown.
            barcodeSymbols(ChrW(&HFF)) = New SymbolLine(ChrW(&HFF), 0, New Byte() {0, 1, 1, 1, 1, 1, 1})
        End Sub

        Protected Overrides Function GetBarcodeText() As String
            ' The check digit comes from the expanded form built by ExpandToUpcA, not from the
            ' seven digits themselves.
            Dim upcAData As String = ExpandToUpcA(data)
            Dim checkSumSymbols As Char() = GetCheckSumSymbols(upcAData)
            Dim text As String = New String(checkSumSymbols)

            ' Returns the 7 data digits followed by the check digit, 8 characters in all.
            Return data & text
        End Function

        Protected Overrides Function GetBarcodeSymbols() As String

            Dim cStart As String = If(startSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(startSymbol, 1), "")
            Dim cStop As String = If(stopSymbol <> ControlChars.NullChar AndAlso displayStartStopSymbols, New String(stopSymbol, 1), "")

            ' Drops the number-system digit so only six digits are encoded. GetDataToEncode still
            ' reads that digit from data to pick the parity row.
            Return cStart & GetDataToEncode(data.Substring(1)) & cStop

        End Function

        Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
            Dim buff As New System.Text.StringBuilder
            ' The parity row comes from the data field, not from originalData. originalData must
            ' have at most six characters, because each parity row has six entries.
            Dim upcAData As String = ExpandToUpcA(data)
            Dim checkSumSymbols As Char() = GetCheckSumSymbols(upcAData)

            Dim parityRow As Integer = AscW(checkSumSymbols(0)) - AscW("0"c)
            parityRow = If(data(0) = "0"c, parityRow, parityRow + 10)
            Dim parity As Byte() = checkDigitParity(parityRow)
            For k As Integer = 0 To originalData.Length - 1
                Dim digit As Integer = AscW(originalData(k)) - AscW("0"c)
                ' Adds 0 or 16 to the digit value, not to its character code. With check digit 3
                ' and number system 0, row 3 is {16,16,0,0,0,16}, so digits 1,2,3,4,5,5 become
                ' codes 17,18,3,4,5,21.
                buff.Append(ChrW(digit + parity(k)))
            Next

            Return buff.ToString()
        End Function

        ''' <summary>
        ''' Needs at least seven characters; the seventh (index 6) chooses how the six digits expand
        ''' to ten. Each digit branch yields 10 characters, and the number system is put in front,
        ''' giving 11. If the seventh character is not a digit, only that leading character is
        ''' returned.
        ''' </summary>
        Private Function ExpandToUpcA(ByVal upcEData As String) As String
            Dim expanded As String = ""

            ' Case 0-2. "0123452" expands to "12" & "2" & "0000" & "345", returning "01220000345".
            If upcEData(6) = "0"c OrElse upcEData(6) = "1"c OrElse upcEData(6) = "2"c Then
                expanded = upcEData.Substring(1, 2) & upcEData.Substring(6, 1) & "0000" & upcEData.Substring(3, 3)
            End If

            ' Case 3. "0123453" becomes "123" & "00000" & "45", returning "01230000045".
            If upcEData(6) = "3"c Then
                expanded = upcEData.Substring(1, 3) & "00000" & upcEData.Substring(4, 2)
            End If

            ' Case 4. "0123454" becomes "1234" & "00000" & "5", returning "01234000005".
            If upcEData(6) = "4"c Then
                expanded = upcEData.Substring(1, 4) & "00000" & upcEData.Substring(5, 1)
            End If

            ' Case 5-9. The five digits are kept, followed by "0000" and the selector digit
            ' itself, so "0123455" returns "01234500005".
            If upcEData(6) = "5"c OrElse upcEData(6) = "6"c OrElse upcEData(6) = "7"c OrElse upcEData(6) = "8"c OrElse upcEData(6) = "9"c Then
                expanded = upcEData.Substring(1, 5) & "0000" & upcEData.Substring(6, 1)
            End If

            Return upcEData.Substring(0, 1) & expanded
        End Function

        Protected Friend Overrides Function ValidateData(ByVal rawData As String) As Boolean
            Dim result As Boolean = MyBase.ValidateData(rawData)
            ' AndAlso means rawData(0) is read only after the base validation passes. Limiting the
            ' first digit to '0' or '1' keeps the parity row in GetDataToEncode within 0-19.
            If result AndAlso rawData(0) <> "0"c AndAlso rawData(0) <> "1"c Then
                result = False
            End If

            Return result
        End Function
        ''' <summary>
        ''' Twenty parity rows of six offsets each, filled in Initialize and read by
        ''' GetDataToEncode.
        ''' </summary>
        Private checkDigitParity As Byte()()
    End Class
#End Region
End Namespace
