Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' CCITT Group 4 (ITU-T T.6) encoder for bilevel images: rows of width pixels packed 8 to a
    ''' byte, most significant bit first, each row starting on a byte; a 1 bit is a black pixel.
    ''' The output ends with EOFB and is what /CCITTFaxDecode with /K -1 reads.
    ''' </summary>
    Friend NotInheritable Class CCITT4Encoder

        ''' <summary>
        ''' The private constructor means the class is never instantiated; callers use only the
        ''' shared Encode.
        ''' </summary>
        Private Sub New()
        End Sub

        ' Terminating codes (runs 0..63) and make-up codes (64..1728) as bit strings.
        Private Shared ReadOnly WhiteTerm As String() = { _
            "00110101", "000111", "0111", "1000", "1011", "1100", "1110", "1111", "10011", "10100", "00111", "01000", "001000", "000011", "110100", "110101", _
            "101010", "101011", "0100111", "0001100", "0001000", "0010111", "0000011", "0000100", "0101000", "0101011", "0010011", "0100100", "0011000", "00000010", "00000011", "00011010", _
            "00011011", "00010010", "00010011", "00010100", "00010101", "00010110", "00010111", "00101000", "00101001", "00101010", "00101011", "00101100", "00101101", "00000100", "00000101", "00001010", _
            "00001011", "01010010", "01010011", "01010100", "01010101", "00100100", "00100101", "01011000", "01011001", "01011010", "01011011", "01001010", "01001011", "00110010", "00110011", "00110100"}

        ''' <summary>
        ''' Entry k-1 is the white make-up code for a run of 64*k pixels, k from 1 to 27 (64 to
        ''' 1728); WriteRun picks it by length \ 64.
        ''' </summary>
        Private Shared ReadOnly WhiteMakeUp As String() = { _
            "11011", "10010", "010111", "0110111", "00110110", "00110111", "01100100", "01100101", "01101000", "01100111", "011001100", "011001101", "011010010", "011010011", _
            "011010100", "011010101", "011010110", "011010111", "011011000", "011011001", "011011010", "011011011", "010011000", "010011001", "010011010", "011000", "010011011"}

        ''' <summary>
        ''' Entry n is the black terminating code for a run of exactly n pixels, 0 to 63; every run
        ''' ends with one of these, even after a make-up code.
        ''' </summary>
        Private Shared ReadOnly BlackTerm As String() = { _
            "0000110111", "010", "11", "10", "011", "0011", "0010", "00011", "000101", "000100", "0000100", "0000101", "0000111", "00000100", "00000111", "000011000", _
            "0000010111", "0000011000", "0000001000", "00001100111", "00001101000", "00001101100", "00000110111", "00000101000", "00000010111", "00000011000", "000011001010", "000011001011", "000011001100", "000011001101", "000001101000", "000001101001", _
            "000001101010", "000001101011", "000011010010", "000011010011", "000011010100", "000011010101", "000011010110", "000011010111", "000001101100", "000001101101", "000011011010", "000011011011", "000001010100", "000001010101", "000001010110", "000001010111", _
            "000001100100", "000001100101", "000001010010", "000001010011", "000000100100", "000000110111", "000000111000", "000000100111", "000000101000", "000001011000", "000001011001", "000000101011", "000000101100", "000001011010", "000001100110", "000001100111"}

        ''' <summary>
        ''' Laid out like WhiteMakeUp, but with the codes for black runs.
        ''' </summary>
        Private Shared ReadOnly BlackMakeUp As String() = { _
            "0000001111", "000011001000", "000011001001", "000001011011", "000000110011", "000000110100", "000000110101", "0000001101100", "0000001101101", "0000001001010", "0000001001011", "0000001001100", "0000001001101", "0000001110010", _
            "0000001110011", "0000001110100", "0000001110101", "0000001110110", "0000001110111", "0000001010010", "0000001010011", "0000001010100", "0000001010101", "0000001011010", "0000001011011", "0000001100100", "0000001100101"}

        ' Make-up codes 1792..2560, the same for both colours.
        Private Shared ReadOnly ExtendedMakeUp As String() = { _
            "00000001000", "00000001100", "00000001101", "000000010010", "000000010011", "000000010100", "000000010101", "000000010110", "000000010111", "000000011100", "000000011101", "000000011110", "000000011111"}

        ''' <summary>
        ''' Packs codes given as strings of "0" and "1" into bytes, most significant bit first, so
        ''' variable-length codes can follow each other across byte boundaries.
        ''' </summary>
        Private Class BitWriter
            Private ReadOnly m_out As New System.IO.MemoryStream()
            Private m_byte As Integer
            ''' <summary>
            ''' How many bits wait in the low bits of m_byte; this is 0 to 7 between calls.
            ''' </summary>
            Private m_count As Integer

            Friend Sub Write(ByVal bits As String)
                For Each c As Char In bits
                    ' Any character other than "1" is written as a 0 bit.
                    m_byte = (m_byte << 1) Or If(c = "1"c, 1, 0)
                    m_count += 1
                    If m_count = 8 Then
                        m_out.WriteByte(CByte(m_byte))
                        m_byte = 0
                        m_count = 0
                    End If
                Next
            End Sub

            Friend Function ToArray() As Byte()
                ' Pads the last partial byte with zero bits on the right: three waiting bits 101
                ' become 10100000.
                If m_count > 0 Then
                    m_out.WriteByte(CByte((m_byte << (8 - m_count)) And &HFF))
                    m_byte = 0
                    m_count = 0
                End If
                Return m_out.ToArray()
            End Function
        End Class

        ''' <summary>
        ''' Encodes height rows of width pixels.
        ''' </summary>
        Friend Shared Function Encode(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer) As Byte()
            ' Rows start on whole bytes: width 10 gives 2 bytes per row, and the last 6 bits of
            ' the second byte are ignored. data must hold at least height * rowBytes bytes.
            Dim rowBytes As Integer = (width + 7) \ 8
            Dim writer As New BitWriter()
            ' The first row is coded against this all-zero, all-white reference line, which stands
            ' for the imaginary white line above the image.
            Dim reference(width - 1) As Byte
            Dim coding(width - 1) As Byte
            For row As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    ' Pixel x is bit 7 - (x And 7) of byte x >> 3 of the row; x = 10 reads bit 5
                    ' of the row's second byte.
                    Dim b As Integer = data(row * rowBytes + (x >> 3))
                    coding(x) = CByte((b >> (7 - (x And 7))) And 1)
                Next
                EncodeRow(writer, reference, coding, width)
                ' The swap makes the row just coded the reference for the next one and reuses the
                ' old reference array as the buffer to refill, so no arrays are allocated per row.
                Dim t As Byte() = reference
                reference = coding
                coding = t
            Next
            ' EOFB: two EOL codes.
            writer.Write("000000000001000000000001")
            ' ToArray pads the end of EOFB to a byte boundary.
            Return writer.ToArray()
        End Function

        Private Shared Function Pixel(ByVal line As Byte(), ByVal x As Integer) As Integer
            ' Positions left of the row read as white, which gives the imaginary white pixel
            ' before the first one.
            If x < 0 Then Return 0
            Return line(x)
        End Function

        ' The first changing element at or after start: a pixel whose colour differs from the one
        ' before it (white before the first pixel); width when there is none.
        Private Shared Function NextChange(ByVal line As Byte(), ByVal start As Integer, ByVal width As Integer) As Integer
            ' A start of -1 is clamped to 0, so a black first pixel counts as a change because
            ' Pixel(-1) is white.
            Dim x As Integer = Math.Max(start, 0)
            While x < width
                If line(x) <> Pixel(line, x - 1) Then Return x
                x += 1
            End While
            Return width
        End Function

        Private Shared Sub EncodeRow(ByVal writer As BitWriter, ByVal reference As Byte(), ByVal coding As Byte(), ByVal width As Integer)
            ' a0 starts at the imaginary position before the row, with white as its colour. Each
            ' pass codes one mode and moves a0 right until it reaches width.
            Dim a0 As Integer = -1
            Dim color As Integer = 0
            While a0 < width
                Dim a1 As Integer = NextChange(coding, a0 + 1, width)
                Dim b1 As Integer = NextChange(reference, a0 + 1, width)
                ' Skips reference changes to a0's own colour, so b1 is the first change to the
                ' opposite colour; b2 is the change after it.
                While b1 < width AndAlso reference(b1) = color
                    b1 = NextChange(reference, b1 + 1, width)
                End While
                Dim b2 As Integer = NextChange(reference, b1 + 1, width)
                ' Pass mode is used when b2 lies left of a1. For example, reference changes at 3
                ' and 5 with a coding change at 8 give b2 = 5 < 8, so a0 moves to 5.
                If b2 < a1 Then
                    ' Pass mode: a0 moves under b2, the colour stays.
                    writer.Write("0001")
                    a0 = b2
                ElseIf Math.Abs(a1 - b1) <= 3 Then
                    Select Case a1 - b1
                        Case 0 : writer.Write("1")
                        Case 1 : writer.Write("011")
                        Case 2 : writer.Write("000011")
                        Case 3 : writer.Write("0000011")
                        Case -1 : writer.Write("010")
                        Case -2 : writer.Write("000010")
                        Case -3 : writer.Write("0000010")
                    End Select
                    a0 = a1
                    ' Crossing a1 starts a run of the other colour.
                    color = 1 - color
                Else
                    ' Horizontal mode: the runs a0a1 and a1a2.
                    Dim a2 As Integer = NextChange(coding, a1 + 1, width)
                    Dim start As Integer = Math.Max(a0, 0)
                    writer.Write("001")
                    WriteRun(writer, a1 - start, color)
                    WriteRun(writer, a2 - a1, 1 - color)
                    a0 = a2
                End If
            End While
        End Sub

        Private Shared Sub WriteRun(ByVal writer As BitWriter, ByVal length As Integer, ByVal color As Integer)
            ' Each 2560 pixels of a run take one code from the last entry of the shared extended
            ' table.
            While length >= 2560
                writer.Write(ExtendedMakeUp(12))
                length -= 2560
            End While
            If length >= 64 Then
                Dim makeUp As Integer = length \ 64
                ' Make-up multiples from 28 (1792) to 39 use the shared table at makeUp - 28. For
                ' length 2000, makeUp is 31, so ExtendedMakeUp(3) covers 1984 and 16 remain.
                If makeUp >= 28 Then
                    writer.Write(ExtendedMakeUp(makeUp - 28))
                ElseIf color = 0 Then
                    writer.Write(WhiteMakeUp(makeUp - 1))
                Else
                    writer.Write(BlackMakeUp(makeUp - 1))
                End If
                length = length Mod 64
            End If
            ' Every run ends with a terminating code for the remaining 0 to 63 pixels; a run of
            ' length 0 still writes the code for 0.
            If color = 0 Then
                writer.Write(WhiteTerm(length))
            Else
                writer.Write(BlackTerm(length))
            End If
        End Sub

    End Class
End Namespace
