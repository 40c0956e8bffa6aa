Imports System.IO
Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET.Util

    ''' <summary>
    ''' The script a text's characters mostly belong to, which picks a CJK font.
    ''' </summary>
    Friend Enum PDFFontCharset
        Western = 0
        Chinese
        Japanese
        Korean
    End Enum

    ''' <summary>
    ''' Reads Flate (zlib) data: the two-byte zlib header, when present, is skipped and the deflated
    ''' data that follows is inflated.
    ''' </summary>
    Friend Class InflaterInputStream
        Inherits Stream

        Private m_Inflater As System.IO.Compression.DeflateStream

        ''' <summary>
        ''' The first byte's low four bits must be 8 (deflate) and the two bytes read as a 16-bit
        ''' number must divide by 31; for 78 9C hex, 0x789C is 30876 = 31 × 996, so both are skipped
        ''' as a header.
        ''' </summary>
        Friend Sub New(ByVal input As Stream)
            Dim cmf As Integer = input.ReadByte()
            Dim flg As Integer = input.ReadByte()
            Dim hasHeader As Boolean = cmf >= 0 AndAlso flg >= 0 AndAlso (cmf And &HF) = 8 AndAlso ((cmf << 8) Or flg) Mod 31 = 0
            ' Without a header, a seekable input is moved back by the bytes actually read (2, 1 at
            ' a one-byte input, 0 at an empty one), so DeflateStream starts at the first data
            ' byte.
            If Not hasHeader AndAlso input.CanSeek Then input.Position -= If(flg >= 0, 2, If(cmf >= 0, 1, 0))
            m_Inflater = New System.IO.Compression.DeflateStream(input, System.IO.Compression.CompressionMode.Decompress)
        End Sub

        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            Return m_Inflater.Read(buffer, offset, count)
        End Function

        ''' <summary>
        ''' Closing the DeflateStream also closes the input stream it wraps, since it was created
        ''' without leaveOpen.
        ''' </summary>
        Public Overrides Sub Close()
            m_Inflater.Close()
            MyBase.Close()
        End Sub

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The stream reads forward only: length, position, seeking and writing all throw
        ''' NotSupportedException.
        ''' </summary>
        Public Overrides ReadOnly Property Length() As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub

    End Class

    ''' <summary>
    ''' How an EncryptedStream packs its data (Flate, at the default level).
    ''' </summary>
    Friend Class PDFEncryptionAction
    End Class

    ''' <summary>
    ''' Collects what is written and, on SetFinished, writes it to the underlying stream as Flate
    ''' (zlib) data: header, deflated data, Adler-32 checksum.
    ''' </summary>
    Friend Class EncryptedStream
        Inherits Stream

        Private m_Output As Stream
        Private m_Buffer As New MemoryStream
        Private m_Finished As Boolean

        Friend Sub New(ByVal output As Stream, ByVal action As PDFEncryptionAction)
            m_Output = output
        End Sub

        ''' <summary>
        ''' Nothing reaches the output here; the bytes are held in memory until SetFinished, and a
        ''' write after it throws.
        ''' </summary>
        Public Overrides Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            If m_Finished Then Throw New InvalidOperationException("The stream is finished.")
            m_Buffer.Write(buffer, offset, count)
        End Sub

        ''' <summary>
        ''' A second call returns at once, so the data is compressed and written once; only this
        ''' method writes to the output, so without a call to it the output stays empty even after
        ''' Flush or Close.
        ''' </summary>
        Friend Sub SetFinished()
            If m_Finished Then Return
            m_Finished = True
            Dim data As Byte() = PDFDocument.Compress(m_Buffer.ToArray())
            m_Output.Write(data, 0, data.Length)
            m_Output.Flush()
        End Sub

        Public Overrides Sub Flush()
        End Sub

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return Not m_Finished
            End Get
        End Property

        ''' <summary>
        ''' Length and Position give the count of raw bytes buffered so far, not the size of the
        ''' compressed output.
        ''' </summary>
        Public Overrides ReadOnly Property Length() As Long
            Get
                Return m_Buffer.Length
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Return m_Buffer.Length
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

    End Class

    ''' <summary>
    ''' Decodes LZWDecode data (ISO 32000-1, 7.4.4) with the default early change: codes of 9 to 12
    ''' bits, 256 clears the table and 257 ends the data.
    ''' </summary>
    Friend Class LZWDecoder

        ''' <summary>
        ''' Bytes enter bitBuffer most significant bit first and each code is its top codeLength
        ''' bits; for input 80 0B hex the buffer holds 0x800B, and shifting right by 7 gives 256,
        ''' the clear code, leaving 7 bits (value 11).
        ''' </summary>
        Friend Function Decode(ByVal data As Byte()) As Byte()
            Dim output As New MemoryStream
            Dim table As New List(Of Byte())
            Dim codeLength As Integer = 9
            Dim previous As Byte() = Nothing
            Dim bitBuffer As Integer = 0
            Dim bitCount As Integer = 0
            Dim position As Integer = 0
            ResetTable(table)
            Do
                While bitCount < codeLength AndAlso position < data.Length
                    bitBuffer = (bitBuffer << 8) Or data(position)
                    position += 1
                    bitCount += 8
                End While
                ' Fewer bits left than a code needs means the data ran out without an end code;
                ' the trailing padding bits are dropped and decoding stops.
                If bitCount < codeLength Then Exit Do
                Dim code As Integer = (bitBuffer >> (bitCount - codeLength)) And ((1 << codeLength) - 1)
                bitCount -= codeLength
                ' Only the unread low bits are kept, so bitBuffer never holds more than codeLength
                ' + 7 bits, at most 19, and cannot overflow.
                bitBuffer = bitBuffer And ((1 << bitCount) - 1)
                If code = 257 Then Exit Do
                If code = 256 Then
                    ResetTable(table)
                    codeLength = 9
                    ' After a clear there is no previous entry, so the first code that follows
                    ' adds nothing to the table.
                    previous = Nothing
                    Continue Do
                End If
                Dim entry As Byte()
                If code < table.Count Then
                    entry = table(code)
                ElseIf previous IsNot Nothing AndAlso code = table.Count Then
                    entry = Append(previous, previous(0))
                Else
                    ' Any other code (beyond the table, or that case with no previous entry) ends
                    ' decoding, and the bytes decoded so far are returned.
                    Exit Do
                End If
                output.Write(entry, 0, entry.Length)
                ' Each new entry is the previous string plus the current one's first byte; with
                ' 9-bit codes, the length test below switches to 10 bits once the table holds 511
                ' entries.
                If previous IsNot Nothing Then table.Add(Append(previous, entry(0)))
                previous = entry
                ' Early change: the code length grows one code before the table fills it.
                If table.Count + 1 >= (1 << codeLength) AndAlso codeLength < 12 Then codeLength += 1
            Loop
            Return output.ToArray()
        End Function

        ''' <summary>
        ''' Indices 0 to 255 hold their single byte and 256 and 257 hold Nothing, so codes map
        ''' straight to indices and the first added string gets code 258.
        ''' </summary>
        Private Shared Sub ResetTable(ByVal table As List(Of Byte()))
            table.Clear()
            For i As Integer = 0 To 255
                table.Add(New Byte() {CByte(i)})
            Next
            table.Add(Nothing)
            table.Add(Nothing)
        End Sub

        ''' <summary>
        ''' A new array is built, so table entries shared with previous or entry are never changed.
        ''' </summary>
        Private Shared Function Append(ByVal head As Byte(), ByVal last As Byte) As Byte()
            Dim result(head.Length) As Byte
            Array.Copy(head, result, head.Length)
            result(head.Length) = last
            Return result
        End Function

    End Class

    ''' <summary>
    ''' The character classes of the PDF syntax (ISO 32000-1, 7.2.2), and the reading of the four
    ''' numbers of a rectangle.
    ''' </summary>
    Friend NotInheritable Class PDFTokenizer

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The six PDF whitespace bytes: NUL, tab, line feed, form feed, carriage return and space.
        ''' </summary>
        Friend Shared Function IsWhitespace(ByVal value As Byte) As Boolean
            Select Case value
                Case 0, 9, 10, 12, 13, 32
                    Return True
            End Select
            Return False
        End Function

        Friend Shared Function IsDelimiter(ByVal value As Byte) As Boolean
            ' The byte is taken as the character with the same code, so only the ten ASCII
            ' delimiters match.
            Select Case ChrW(value)
                Case "("c, ")"c, "<"c, ">"c, "["c, "]"c, "{"c, "}"c, "/"c, "%"c
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Reads the first four numbers of data, such as "[10 20 110 70]", as the corners of a
        ''' rectangle; missing numbers stay 0.
        ''' </summary>
        Friend Shared Sub Tokenize(ByVal data As Byte(), ByRef llx As Single, ByRef lly As Single, ByRef urx As Single, ByRef ury As Single)
            Dim numbers(3) As Single
            Dim found As Integer = 0
            Dim i As Integer = 0
            While i < data.Length AndAlso found < 4
                If IsWhitespace(data(i)) OrElse IsDelimiter(data(i)) Then
                    i += 1
                    Continue While
                End If
                Dim start As Integer = i
                While i < data.Length AndAlso Not IsWhitespace(data(i)) AndAlso Not IsDelimiter(data(i))
                    i += 1
                End While
                Dim token As String = System.Text.Encoding.ASCII.GetString(data, start, i - start)
                Dim value As Single
                ' Tokens that do not parse as a number, such as a name after "/", take no slot; a
                ' sign, decimal point and exponent are accepted, with "." as separator under the
                ' invariant culture.
                If Single.TryParse(token, NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                    numbers(found) = value
                    found += 1
                End If
            End While
            ' Slots not filled stay 0, so "[5 6]" gives 5, 6, 0, 0; the numbers are not reordered,
            ' so llx can end up larger than urx.
            llx = numbers(0)
            lly = numbers(1)
            urx = numbers(2)
            ury = numbers(3)
        End Sub

    End Class

End Namespace
