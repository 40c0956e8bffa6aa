' Decodes PDF stream data, undoes row predictors, encrypts and decrypts bytes, converts strings
' and maps text or rectangle coordinates on pages. Stream bytes pass through DecodeStream, which
' runs the ASCII85, Flate and LZW decoders in the order the filter names appear. ApplyPredictor or
' ApplyLZWPredictor can then rebuild rows that were stored as differences. The encrypt and decrypt
' helpers hand data to a PDFSecurityManager keyed by object and generation number, and the string
' helpers wrap the result as a hex string. MeasureText, MapRectangle and MapPoint share the same
' crop-box and orientation logic, and every member is Shared with no state kept between calls.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Util

''' <summary>
''' Holds only Shared helpers and no fields, so calls never depend on each other or on an instance.
''' </summary>
Friend Class PDFUtil

    ''' <summary>
    ''' The empty constructor is never needed to reach any member, since each member is Shared.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Writes a string to the given stream, using the given encoding.
    ''' </summary>
    Friend Shared Sub WriteToStream(ByVal stream As Stream, ByVal s As String, ByVal encoding As Encoding)
        ' The whole string is encoded into one array and written with a single Write call, so the
        ' byte count depends on the encoding, e.g. two bytes per char for UTF-16.
        Dim enc() As Byte = encoding.GetBytes(s)
        stream.Write(enc, 0, enc.Length)
    End Sub

    ''' <summary>
    ''' Writes a number to a stream, with the specified length(size).
    ''' </summary>
    Friend Shared Sub WriteToStream(ByVal stream As MemoryStream, ByVal number As Long, ByVal lengthInBytes As Integer)
        ' Writes the top lengthInBytes bytes of the low 32 bits, high byte first: for &H12345678 a
        ' length of 4 writes 12 34 56 78 and a length of 2 writes 12 34. Any other length writes
        ' nothing, and bits above 31 are ignored.
        Select Case lengthInBytes
            Case 4
                stream.WriteByte(CByte((number >> 24) And &HFF))
                stream.WriteByte(CByte((number >> 16) And &HFF))
                stream.WriteByte(CByte((number >> 8) And &HFF))
                stream.WriteByte(CByte(number And &HFF))
            Case 3
                stream.WriteByte(CByte((number >> 24) And &HFF))
                stream.WriteByte(CByte((number >> 16) And &HFF))
                stream.WriteByte(CByte((number >> 8) And &HFF))
            Case 2
                stream.WriteByte(CByte((number >> 24) And &HFF))
                stream.WriteByte(CByte((number >> 16) And &HFF))
            Case 1
                stream.WriteByte(CByte((number >> 24) And &HFF))
        End Select
    End Sub

    '-------------------------------------------------------------------------------------
    ' Filters used to encode/decode data
    '-------------------------------------------------------------------------------------

    Friend Shared Function DecodeASCII85(ByVal contents As Byte()) As Byte()
        ' A Nothing input gives Nothing; otherwise the result is a new array, empty if no complete
        ' group was decoded.
        If contents Is Nothing Then Return Nothing
        ' The weights are the powers of 85 from 85^4 down to 85^0, one per character position in a
        ' five-char group.
        Dim w As Long() = New Long() {52200625, 614125, 7225, 85, 1}
        Dim outstream As MemoryStream = New MemoryStream
        ' cnt accumulates the value of the current group and count is how many chars of it have
        ' been read so far (0 to 4).
        Dim cnt As Long = 0
        Dim count As Integer = 0
        Dim eos As Boolean = False
        Dim d As Byte
        Dim z As Byte = Asc("z"c)
        Dim tilde As Byte = Asc("~"c)
        Dim y As Integer

        For x As Integer = 0 To contents.Length - 1
            d = contents(x)
            y = d
            ' The listed control and space codes are skipped without touching count or cnt, so a
            ' group may be split across line breaks.
            Select Case d
                ' whitespace
                Case 0, 8, 9, 10, 12, 13, 32, 177
                    Exit Select
                Case z
                    ' exactly 4x "!"
                    If (count <> 0) Then Throw New PDFParserException("z inside ASCII85 5bytes packet")
                    ' A "z" stands for four zero bytes; it is accepted only between groups, so a
                    ' "z" after a partial group throws.
                    WriteToStream(outstream, 0L, 4)
                    Exit Select
                Case tilde
                    ' end of stream ~>
                    ' write last bytes
                    If count > 0 Then
                        ' The tail of count chars yields count - 1 bytes. Adding the next weight
                        ' rounds the value up before truncation: with two chars left, count
                        ' becomes 1, cnt gains 85^3 and one byte, the top one, is written.
                        count -= 1
                        cnt += w(count)
                        WriteToStream(outstream, cnt, count)
                    End If
                    ' Reading stops at the first "~", so anything after it is ignored. A partial
                    ' group with no following "~" is not written.
                    eos = True
                Case Else
                    ' Only codes 33 to 117 carry a digit; the digit is the code minus 33.
                    If (Not ((y >= 33 AndAlso y <= 117))) Then Throw New PDFParserException(String.Format("Bad character in ASCII85 stream: {0:c}", y))
                    ' Each digit is multiplied by the weight for its position, so "!!!!!" sums to
                    ' 0 and gives four zero bytes.
                    cnt += CType((y - 33) * w(count), Long)
                    count += 1
                    If (count = 5) Then
                        ' A full group of five digits becomes four bytes, high byte first, and the
                        ' accumulators start over.
                        WriteToStream(outstream, cnt, 4)
                        count = 0
                        cnt = 0
                    End If
                    Exit Select
            End Select
            If (eos) Then
                Exit For
            End If
        Next
        Return outstream.ToArray
    End Function

    ''' <summary>
    ''' Decodes the given data with RLE algorithm.
    ''' </summary>
    Friend Shared Function DecodeRunLength(ByVal contents As Byte()) As Byte()
        ' A Nothing input gives Nothing; an empty array gives an empty result.
        If contents Is Nothing Then Return Nothing

        Dim outbuf As MemoryStream = New MemoryStream
        Dim i As Integer = 0
        While i < contents.Length
            ' The length byte chooses the run kind: 0 to 127 is a literal run, 129 to 255 a
            ' repeat, and 128 ends decoding.
            Dim length As Integer = (CType(contents(i), Integer) And &HFF)
            ' get length of next char
            ' is the next char a single char?
            If length < 128 Then
                ' A literal run of length+1 bytes follows the header; the Math.Min clamps the copy
                ' when the data ends early, e.g. header 5 copies the next six bytes.
                length += 1
                outbuf.Write(contents, (i + 1), Math.Min(length, contents.Length - i - 1))
                ' Together with the i += 1 at the loop end this skips the header and all literal
                ' bytes.
                i += length
            ElseIf length > 128 AndAlso i + 1 < contents.Length Then
                ' A repeat header gives 257 - length copies of the next byte, e.g. header 254
                ' writes that byte three times.
                length = 257 - length
                Dim data As Byte = contents((i + 1))

                Dim j As Integer = 0
                While j < length
                    outbuf.WriteByte(data)
                    j += 1
                End While
                ' Moves past the repeated byte; the loop end then moves past the header, so a
                ' repeat run uses two input bytes.
                i += 1
            Else
                ' Reached for the 128 marker or for a repeat header that is the last input byte;
                ' decoding ends and the bytes so far are returned.
                Exit While
            End If
            i += 1
        End While
        Return outbuf.ToArray
    End Function

    ''' <summary>
    ''' Unpacks a [Hexadecimal string - Pdf reference 3.2.3].
    ''' Warning: Make sure that the bytes are a real hex string.
    ''' </summary>
    Friend Shared Function DecodeHexString(ByVal contents As Byte()) As Byte()
        ' A Nothing input gives Nothing.
        If contents Is Nothing Then Return Nothing
        ' Each output byte takes two input chars; an odd trailing char is dropped and an empty
        ' input gives an empty array.
        Dim hexStrings(contents.Length \ 2 - 1) As Byte
        For i As Integer = 0 To hexStrings.Length - 1
            ' High nibble first: "4F" gives 4 * 16 + 15 = 79. Chars that are not hex digits count
            ' as 0, and whitespace is not skipped.
            hexStrings(i) = ConvHexaChar(contents(2 * i)) * 16 + ConvHexaChar(contents(2 * i + 1))
        Next
        Return hexStrings
    End Function

    ''' <summary>
    ''' Maps 0-9, A-F and a-f to their digit value; any other byte maps to 0 rather than failing.
    ''' </summary>
    Private Shared Function ConvHexaChar(ByVal c As Byte) As Byte
        Dim a As Byte = 0
        If c >= Asc("0"c) AndAlso c <= Asc("9"c) Then
            a = c - Asc("0"c)
        ElseIf c >= Asc("A"c) AndAlso c <= Asc("F"c) Then
            a = c - Asc("A"c) + 10
        ElseIf c >= Asc("a"c) AndAlso c <= Asc("f"c) Then
            a = c - Asc("a"c) + 10
        End If
        Return a
    End Function

    Friend Shared Function DecodeFlateDecode(ByVal contents As Byte()) As Byte()
        ' A Nothing input gives Nothing.
        If contents Is Nothing Then Return Nothing
        Try

            Dim outputStream As MemoryStream = New MemoryStream
            ' Decompressed data read from InflaterInputStream over the input is copied to the
            ' output in chunks of up to 2048 bytes until a read returns zero or less.
            Dim input As InflaterInputStream = New InflaterInputStream(New MemoryStream(contents))
            Dim cnt As Integer = 2048
            Dim buf(cnt - 1) As Byte
            Do
                cnt = input.Read(buf, 0, cnt)

                If cnt <= 0 Then Exit Do
                outputStream.Write(buf, 0, cnt)
            Loop

            input.Close()

            Return outputStream.ToArray()
        Catch ex As Exception
            ' Any failure while reading gives Nothing instead of an exception, so callers such as
            ' DecodeStream must handle a Nothing result.
            Return Nothing
        End Try
    End Function

    Friend Shared Function DecodeLZWDecode(ByVal contents As Byte()) As Byte()
        If contents Is Nothing Then Return Nothing
        ' A fresh decoder is made for each call, so no decoding state carries over between
        ' streams.
        Dim decoder As LZWDecoder = New LZWDecoder
        Return decoder.Decode(contents)
    End Function

    Friend Shared Function DecodeStream(ByVal contents As Byte(), ByVal filter As String) As Byte()
        ' A Nothing input gives Nothing.
        If contents Is Nothing Then Return Nothing
        ' Splitting on spaces, brackets and slashes turns a name or array such as "[/ASCII85Decode
        ' /FlateDecode]" into tokens, some empty, which are then applied in the order they appear.
        Dim filters() As String = filter.Split(New Char() {" "c, "["c, "]"c, "/"c})
        For i As Integer = 0 To filters.Length - 1
            ' Names are compared after trimming and lowercasing; any filter other than these three
            ' leaves the data as it is, and a decoder that returns Nothing passes Nothing to later
            ' ones.
            If (filters(i).Trim.ToLower = "ascii85decode") Then
                contents = DecodeASCII85(contents)
            End If

            If (filters(i).Trim.ToLower = "flatedecode") Then
                contents = DecodeFlateDecode(contents)
            End If

            If (filters(i).Trim.ToLower = "lzwdecode") Then
                contents = DecodeLZWDecode(contents)
            End If
        Next
        Return contents
    End Function

    '---------------------------------------------------------------
    ' Predictors: Table 3.7 [PDF 1.5 Reference].
    '---------------------------------------------------------------

    Friend Shared Function ApplyPredictor(ByVal contents As Byte(), ByVal predictor As Integer, ByVal bitsPerComponent As Integer, ByVal height As Integer, ByVal width As Integer, ByVal colors As Integer) As Byte()
        ' outputData starts as the input array, so a predictor other than 2 or 10 and up, or a PNG
        ' predictor with bitsPerComponent other than 1 or 8, returns the input itself.
        Dim outputData As Byte() = contents

        ' Predictor 2 rebuilds each row by adding every byte to the byte one pixel to its left,
        ' with wraparound at 256.
        If (predictor = &H2) Then
            ' TIFF
            outputData = New Byte((contents.Length) - 1) {}
            ' A row holds width * colors bytes; the Long keeps the product from overflowing.
            Dim rowLength As Long = CLng(width) * colors
            Dim x As Integer = 0
            ' A row is processed only while it fits in the input; rows past that, or past height,
            ' stay zero in the new array.
            While x < height AndAlso width > 0 AndAlso colors > 0 AndAlso x * rowLength + Math.Max(rowLength, 3L) <= contents.Length
                ' The first three bytes of each row are copied unchanged as the starting pixel.
                outputData(x * width * colors) = contents(x * width * colors)
                outputData(x * width * colors + 1) = contents(x * width * colors + 1)
                outputData(x * width * colors + 2) = contents(x * width * colors + 2)
                Dim i As Integer = 1
                ' For colors = 3, the row 10,20,30,1,2,3 becomes 10,20,30,11,22,33: component 0 is
                ' always summed, components 1 and 2 only when colors >= 3, component 3 only when
                ' colors >= 4.
                While i < width
                    outputData(x * width * colors + colors * i) = CByte((CInt(contents(x * width * colors + colors * i)) _
                                    + outputData(x * width * colors + colors * (i - 1))) And &HFF)
                    If (colors >= 3) Then
                        outputData(x * width * colors + colors * i + 1) = CByte((CInt(contents(x * width * colors + colors * i + 1)) _
                                        + outputData(x * width * colors + colors * (i - 1) + 1)) And &HFF)
                        outputData(x * width * colors + colors * i + 2) = CByte((CInt(contents(x * width * colors + colors * i + 2)) _
                                        + outputData(x * width * colors + colors * (i - 1) + 2)) And &HFF)
                    End If
                    If (colors >= 4) Then
                        outputData(x * width * colors + colors * i + 3) = CByte((CInt(contents(x * width * colors + colors * i + 3)) _
                                        + outputData(x * width * colors + colors * (i - 1) + 3)) And &HFF)
                    End If
                    i += 1
                End While
                x += 1
            End While
        End If

        ' PNG
        If predictor >= 10 AndAlso width > 0 AndAlso colors > 0 AndAlso CLng(width) * colors + 8 <= Integer.MaxValue Then
            ' Reached only for predictors 10 and up with a positive width and colors and a row
            ' size that fits in an Integer. Each input line here is one filter byte followed by
            ' width * colors bits.
            If (bitsPerComponent = 1) Then
                ' For width 16 and colors 1 this is 24 bits, which rounds to a 3-byte line: the
                ' filter byte and two data bytes.
                Dim bitsPerPixel As Integer = (width * colors) + 8
                Dim bytesPerPixel As Integer = (width * colors)

                ' align bytesPerLine to a byte boundary
                Dim bytesPerLine As Integer = bitsPerPixel \ 8
                If (bytesPerLine * 8) < bitsPerPixel Then
                    bytesPerLine += 1
                End If
                Dim pos As Integer = 0
                ' Rows are the input lines rounded up, capped at height and never negative.
                Dim rows As Long = Math.Max(0L, Math.Min(CLng(height), (CLng(contents.Length) + bytesPerLine - 1) \ bytesPerLine))
                ' The output allots width * colors bytes per row, more than the packed bits need,
                ' and any bytes not written stay zero.
                outputData = New Byte(CInt(rows * bytesPerPixel) - 1) {}
                Dim first As Boolean = False
                For i As Integer = 0 To contents.Length - 1
                    ' The byte at the start of each line is the filter type for that line; it
                    ' replaces predictor and is not copied to the output.
                    If ((i Mod bytesPerLine) = 0) Then
                        ' Read filter type
                        predictor = contents(i)
                        first = True
                        Continue For
                    End If

                    ' Only filter type 1 writes output here; a line with any other filter writes
                    ' nothing and pos does not advance.
                    Select Case predictor
                        Case 1
                            Dim value As Integer = 0
                            Dim raw As Short = contents(i)

                            ' The first data byte of a line is taken as is; each later one adds
                            ' the previous output byte, wrapping at 256.
                            If Not first AndAlso pos - 1 < outputData.Length Then
                                value = outputData(pos - 1)
                            Else
                                first = False
                            End If
                            value += raw
                            ' 8 bit
                            ' put into new array
                            If pos < outputData.Length Then
                                outputData(pos) = CByte(value And &HFF)
                            End If
                            pos += 1
                            Exit Select
                    End Select
                Next i
            End If

            If (bitsPerComponent = 8) Then
                ' Each row is one filter byte followed by width * colors data bytes.
                Dim bitsPerPixel As Integer = (width * colors) + 1
                Dim bytesPerPixel As Integer = (width * colors)

                ' Only whole rows are decoded, capped at height, so a partial last row is dropped.
                Dim rows As Integer = CInt(Math.Max(0L, Math.Min(CLng(height), contents.Length \ CLng(bitsPerPixel))))
                outputData = New Byte(((rows * bytesPerPixel)) - 1) {}
                For hIdx As Integer = 0 To rows - 1
                    ' The first byte of each row selects how that row's bytes are rebuilt from the
                    ' raw value and neighbours already decoded.
                    predictor = contents((hIdx * bitsPerPixel))

                    For i As Integer = 0 To bytesPerPixel - 1
                        Select Case predictor
                            ' Filter 0 copies the raw bytes.
                            Case 0
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                Exit Select
                            ' Filter 1 adds the byte one pixel (colors bytes) to the left: with
                            ' colors 3, raw 10,20,30,5,5,5 gives 10,20,30,15,25,35. The first
                            ' pixel of a row has no left neighbour and uses 0.
                            Case 1
                                Dim value As Integer = 0
                                Dim raw As Short = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                If i >= colors Then
                                    value = outputData(((hIdx * bytesPerPixel) _
                                                    + (i - colors)))
                                End If
                                value += raw
                                Dim valueByte As Byte = CByte(value And &HFF)
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = valueByte
                                Exit Select
                            ' Filter 2 adds the byte at the same spot in the row above; the first
                            ' row uses 0, e.g. above 10 and raw 5 gives 15.
                            Case 2
                                Dim raw As Short = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                Dim value As Integer = 0
                                ' anything above the current line
                                If hIdx > 0 Then
                                    value = outputData((((hIdx - 1) * bytesPerPixel) + i))
                                End If
                                value += raw
                                Dim valueByte As Byte = CByte(value And &HFF)
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = valueByte
                                Exit Select
                            ' Filter 3 adds the floor of the mean of left and above, each 0 when
                            ' missing: left 100, up 51 and raw 1 give 1 + 75 = 76.
                            Case 3
                                Dim left As Short
                                Dim up As Short
                                If i >= colors Then
                                    left = outputData(((hIdx * bytesPerPixel) _
                                                    + (i - colors)))
                                Else
                                    left = 0
                                End If

                                If hIdx > 0 Then
                                    up = outputData((((hIdx - 1) * bytesPerPixel) _
                                                    + i))
                                Else
                                    up = 0
                                End If
                                Dim raw As Short = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                Dim value As Integer

                                ' Only the first byte group of the first row has neither
                                ' neighbour; the raw value is used there, which equals adding a
                                ' mean of 0.
                                If (i >= colors) OrElse (hIdx > 0) Then
                                    value = raw + ((left + up) \ 2)
                                Else
                                    value = raw
                                End If
                                Dim valueByte As Byte = CByte(value And &HFF)
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = valueByte
                                Exit Select
                            ' Filter 4 adds the PaethPredictor choice among left, above and
                            ' upper-left, each 0 when missing.
                            Case 4
                                Dim left As Byte
                                Dim up As Byte
                                Dim upLeft As Byte
                                If i >= colors Then
                                    left = outputData(((hIdx * bytesPerPixel) _
                                                    + (i - colors)))
                                Else
                                    left = 0
                                End If
                                If hIdx > 0 Then
                                    up = outputData((((hIdx - 1) * bytesPerPixel) _
                                                    + i))
                                Else
                                    up = 0
                                End If

                                If (hIdx > 0) AndAlso (i >= colors) Then
                                    upLeft = outputData((((hIdx - 1) * bytesPerPixel) _
                                                    + (i - colors)))
                                Else
                                    upLeft = 0
                                End If
                                Dim raw As Byte = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                Dim value As Integer = PaethPredictor(left, up, upLeft)
                                value += raw
                                ' The sum wraps at 256, e.g. 250 + 10 becomes 4.
                                Dim valueByte As Byte = CByte(value And &HFF)
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = valueByte
                                Exit Select
                            ' Any unknown filter type copies the raw bytes as filter 0 does.
                            Case Else
                                outputData(((hIdx * bytesPerPixel) _
                                                + i)) = contents(((hIdx * bitsPerPixel) _
                                                + (i + 1)))
                                Exit Select
                        End Select
                    Next i
                Next hIdx
            End If
        End If

        Return outputData
    End Function

    ''' <summary>
    ''' Picks whichever of left, up or up_left is closest to left + up - up_left, preferring left,
    ''' then up, on ties.
    ''' </summary>
    Private Shared Function PaethPredictor(ByVal left As Integer, ByVal up As Integer, ByVal up_left As Integer) As Integer
        Dim p As Integer = (left + up) - up_left
        Dim pa As Integer = Math.Abs(p - left)
        Dim pb As Integer = Math.Abs(p - up)
        Dim pc As Integer = Math.Abs(p - up_left)
        ' For left 10, up 20, up_left 15: p is 15, pa 5, pb 5, pc 0, so neither of the first two
        ' tests holds and up_left (15) is returned.
        If (pa <= pb) AndAlso (pa <= pc) Then
            Return left
        End If
        If pb <= pc Then
            Return up
        End If
        Return up_left
    End Function

    Friend Shared Function ApplyLZWPredictor(ByVal contents As Byte(), ByVal predictor As Integer, ByVal colors As Integer) As Byte()
        Dim outputData As Byte() = contents
        ' Only predictor 12 is handled; every other value returns the input array itself.
        If predictor = &HC AndAlso colors >= 0 AndAlso colors < Integer.MaxValue Then
            ' PNG
            Dim bytesPerRow As Integer = contents.Length \ (colors + 1)
            Dim result As Integer = bytesPerRow * colors
            outputData = New Byte(result - 1) {}
            ' The first row's data bytes are copied as they are, skipping its filter byte.
            If bytesPerRow > 0 Then
                For i As Integer = 1 To colors
                    outputData(i - 1) = contents(i)
                Next i
            End If
            ' Filter bytes of later rows are not read; every row adds the decoded byte above. With
            ' colors 2, input 2,1,2,2,3,4 gives 1,2,4,6.
            For row As Integer = 1 To bytesPerRow - 1
                For col As Integer = 0 To colors - 1
                    outputData(row * colors + col) = CByte((CInt(contents(row * (colors + 1) + col + 1)) + outputData(((row - 1) * colors) + col)) Mod 256)
                Next col
            Next row
        End If
        Return outputData
    End Function

    Friend Shared Function EncryptBytes(ByVal data As Byte(), ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objNum As Integer) As Byte()
        ' A Nothing input gives Nothing.
        If data Is Nothing Then Return Nothing

        Dim ms As MemoryStream = New MemoryStream
        Dim enc As EncryptedStream =
            New EncryptedStream(ms, (New PDFEncryptionAction))
        enc.Write(data, 0, data.Length)
        enc.Flush()
        ' Flush and SetFinished come before the bytes are read, so all data written through the
        ' stream reaches ms first.
        enc.SetFinished()

        ' MemoryStream.ToArray returns the whole buffer whatever the position, so the Seek does
        ' not change the result.
        ms.Seek(0, SeekOrigin.Begin)
        Dim result As Byte() = ms.ToArray
        ' Generation 0 is used, so the result matches the four-argument EncryptBytes called with
        ' genNum 0.
        result = EncryptBytes(securityManager, objNum, 0, result)
        Return result
    End Function

    ''' <summary>
    ''' Encrypts the data based on the security manager, or returns the same data
    ''' if no encryption is needed.
    ''' </summary>
    Public Shared Function EncryptBytes(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
        ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As Byte()
        ' With no security manager or no data, returns the same array unchanged. DecryptBytes
        ' makes the same encryptData call.
        If (securityManager Is Nothing) OrElse (data Is Nothing) Then
            ' This is the input array itself, not a copy.
            Return data
        End If

        Return securityManager.encryptData(data, objNum, genNum)
    End Function

    Public Shared Function DecryptBytes(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
        ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As Byte()
        ' With no security manager or no data the input array itself comes back, as in
        ' EncryptBytes.
        If (securityManager Is Nothing) OrElse (data Is Nothing) Then
            Return data
        End If

        Return securityManager.encryptData(data, objNum, genNum)
    End Function

    Public Shared Function DecryptStateInfo(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
    ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As Byte()
        If (securityManager Is Nothing) OrElse (data Is Nothing) Then
            Return data
        End If

        ' This is the only helper here that calls decryptData; the results of
        ' DecryptedStateStreamBytesToString come from it.
        Return securityManager.decryptData(data, objNum, genNum)
    End Function


    Public Shared Function StreamBytesToFilteredString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
     ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As String
        ' The data goes through EncryptBytes and then becomes a hex string; with no security
        ' manager it is just hex-formatted.
        Dim decBytes As Byte() = EncryptBytes(securityManager, objNum, genNum, data)
        Return StreamBytesToString(decBytes)
    End Function


    Public Shared Function DecryptedStreamBytesToString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
     ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As String
        ' Same as StreamBytesToFilteredString but routed through DecryptBytes.
        Dim decBytes As Byte() = DecryptBytes(securityManager, objNum, genNum, data)
        Return StreamBytesToString(decBytes)
    End Function

    Public Shared Function DecryptedStateStreamBytesToString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, _
        ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As String
        ' Uses DecryptStateInfo, so the manager's decryptData result is what gets hex-formatted.
        Dim decBytes As Byte() = DecryptStateInfo(securityManager, objNum, genNum, data)
        Return StreamBytesToString(decBytes)
    End Function

    Friend Shared Function StreamBytesToString(ByVal data As Byte()) As String
        ' Line breaks are added by default.
        Return StreamBytesToString(data, True)
    End Function

    Friend Shared Function StreamBytesToString(ByVal data As Byte(), ByVal addNewLine As Boolean) As String
        Dim sb As StringBuilder = New StringBuilder
        ' The result is a PDF hex string: {10, 255} gives "<0AFF>" and an empty array gives "<>".
        sb.Append("<")
        For i As Integer = 0 To data.Length - 1
            ' Each byte becomes two uppercase hex digits.
            sb.AppendFormat("{0:X2}", data(i))
            If i <> 0 AndAlso (i Mod 32) = 0 Then
                If addNewLine Then
                    sb.Append(vbLf)
                End If

            End If
        Next
        sb.Append(">")
        Return sb.ToString
    End Function

    Friend Shared Function StringToAsciiBytes(ByVal contents As String) As Byte()
        If contents Is Nothing Then Return Nothing
        ' Gives exactly one byte per char, so the result length always equals the string length;
        ' Nothing gives Nothing.
        Dim result As Byte() = New Byte((contents.Length) - 1) {}
        ' The windows-1252 bytes are used only at the same index as a char above 255, for which
        ' the direct code cannot fit in a byte.
        Dim windows1252 As Encoding = Encoding.GetEncoding("windows-1252")
        Dim windows1252bc As Byte() = windows1252.GetBytes(contents)
        For index As Integer = 0 To result.Length - 1
            ' Chars up to 255 keep their own code, e.g. "é" gives 233; higher chars take the
            ' windows-1252 byte at the same index.
            If AscW(contents(index)) > 255 Then
                result(index) = windows1252bc(index)
            Else
                result(index) = CByte(AscW(contents(index)))
            End If
        Next
        Return result
    End Function

    Friend Shared Function StringToUnicodeBytes(ByVal contents As String) As Byte()
        ' Big-endian UTF-16 puts each char's high byte first, so the low byte of char n sits at
        ' index 2n + 1.
        Dim chars As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(contents)
        Dim withBom As Boolean = IsUnicodeString(contents)
        ' With a char above 255 the result is the FE FF marker plus two bytes per char; otherwise
        ' it is one byte per char.
        Dim result As Byte() = New Byte(If(withBom, chars.Length + 2, chars.Length \ 2) - 1) {}
        If withBom Then
            result(0) = &HFE
            result(1) = &HFF
            Array.Copy(chars, 0, result, 2, chars.Length)
        Else
            ' Without wide chars every high byte is zero, so only the odd-index bytes are kept,
            ' e.g. "é" gives the single byte 233.
            For index As Integer = 1 To chars.Length - 1 Step 2
                result((index - 1) \ 2) = chars(index)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Nothing and empty strings give False; any char code above 255 gives True.
    ''' </summary>
    Friend Shared Function IsUnicodeString(ByVal str As String) As Boolean
        If str Is Nothing Then Return False
        For i As Integer = 0 To str.Length - 1

            If (AscW(str(i)) > 255) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Obtains a PDF string.
    ''' Given a string, escapes it using PDF escape characters.
    ''' </summary>
    Public Shared Function ToPDFString(ByVal st As String) As String
        Dim sb As StringBuilder = New StringBuilder
        For i As Integer = 0 To st.Length - 1
            ' Only the low 8 bits of each char code are tested and written, so the high byte of a
            ' char above 255 is lost.
            If PDFTokenizer.IsWhitespace(CByte(AscW(st(i)) And &HFF)) OrElse PDFTokenizer.IsDelimiter(CByte(AscW(st(i)) And &HFF)) OrElse _
                (AscW(st(i)) And &HFF) > &H7F OrElse st(i) = "#"c OrElse st(i) = "%"c Then
                ' Whitespace, delimiters, "#", "%" and codes above 7F become "#" plus two hex
                ' digits, e.g. "a#b" gives "a#23b" and "é" gives "#E9".
                sb.AppendFormat("#{0:X2}", CByte(AscW(st(i)) And &HFF))
            Else
                sb.Append(st(i))
            End If
        Next
        Return sb.ToString
    End Function

    Public Shared Function FromPDFString(ByVal st As String) As String
        ' A Nothing input gives an empty string rather than Nothing.
        If st Is Nothing Then Return ""
        Dim sb As StringBuilder = New StringBuilder
        Dim i As Integer = 0
        While i < st.Length
            If st(i) = "#"c Then
                ' Each "#" must be followed by two hex digits; "A#E9" gives "Aé".
                Dim s1 As String = st.Substring((i + 1), 2)
                Dim j As Integer = Int32.Parse(s1, NumberStyles.HexNumber)
                sb.Append(ChrW(j))
                ' Skips the two hex digits; the loop end then moves past the last of them.
                i += 2
            Else
                sb.Append(st(i))
            End If
            i += 1
        End While
        Return sb.ToString
    End Function

    Public Shared Function UnsignedShiftRight(ByVal number As Integer, ByVal bits As Integer) As Integer
        ' A count below 1 returns the value unchanged.
        If bits < 1 Then Return number
        ' Only the low five bits of the count are used, so 32 leaves the value unchanged and 33
        ' shifts by 1.
        If (bits And 31) = 0 Then Return number
        ' Widening to Long and masking with FFFFFFFF treats the value as unsigned 32 bits, so -16
        ' shifted by 28 gives 15 instead of -1.
        Return CInt((CLng(number) And &HFFFFFFFFL) >> (bits And 31))
    End Function

    Public Shared Function UnsignedShiftRight(ByVal number As Long, ByVal bits As Integer) As Integer
        ' Only the first four bytes of BitConverter's output are used, which on a little-endian
        ' machine are the low 32 bits of number.
        If bits < 1 Then Return BitConverter.ToInt32(BitConverter.GetBytes(number), 0)
        Return UnsignedShiftRight(BitConverter.ToInt32(BitConverter.GetBytes(number), 0), bits)
    End Function

    ''' <summary>
    ''' Checks whether the key is one of the keys of a page dictionary.
    ''' </summary>
    Public Shared Function IsPageKey(ByVal key As String) As Boolean
        ' Matching is exact and case-sensitive, and each key must carry its leading slash, e.g.
        ' "/MediaBox" matches but "MediaBox" does not.
        Return key = "/Type" OrElse key = "/Parent" OrElse key = "/LastModified" OrElse key = "/Resources" OrElse _
            key = "/MediaBox" OrElse key = "/CropBox" OrElse key = "/BleedBox" OrElse key = "/TrimBox" OrElse _
            key = "/ArtBox" OrElse key = "/BoxColorInfo" OrElse key = "/Contents" OrElse key = "/Rotate" OrElse _
            key = "/Group" OrElse key = "/Thumb" OrElse key = "/B" OrElse key = "/Dur" OrElse key = "/Trans" OrElse _
            key = "/Annots" OrElse key = "/AA" OrElse key = "/Metadata" OrElse key = "/PieceInfo" OrElse _
            key = "/StructParents" OrElse key = "/ID" OrElse key = "/PZ" OrElse key = "/Tabs" OrElse _
            key = "/SeparationInfo"
    End Function

    Friend Shared Function HTMLEncode(ByVal text As String) As String
        ' Entries alternate entity and char. The first loop turns the named entities for chars 160
        ' to 255 back into chars. Replace is case-sensitive, so "&Agrave;" and "&agrave;" stay
        ' distinct.
        Dim temp As String() = New String() {"&nbsp;", ChrW(160), "&iexcl;", ChrW(161), "&cent;", ChrW(162), "&pound;", ChrW(163), "&curren;", _
                             ChrW(164), "&yen;", ChrW(165), "&brvbar;", ChrW(166), "&sect;", ChrW(167), _
                             "&uml;", ChrW(168), "&copy;", ChrW(169), "&ordf;", ChrW(170), "&laquo;", _
                             ChrW(171), "&not;", ChrW(172), "&shy;", ChrW(173), "&reg;", ChrW(174), _
                             "&macr;", ChrW(175), "&deg;", ChrW(176), "&plusmn;", ChrW(177), "&sup2;", _
                             ChrW(178), "&sup3;", ChrW(179), "&acute;", ChrW(180), "&micro;", ChrW(181), _
                             "&para;", ChrW(182), "&middot;", ChrW(183), "&cedil;", ChrW(184), "&sup1;", _
                             ChrW(185), "&ordm;", ChrW(186), "&raquo;", ChrW(187), "&frac14;", ChrW(188), _
                             "&frac12;", ChrW(189), "&frac34;", ChrW(190), "&iquest;", ChrW(191), "&Agrave;", _
                             ChrW(192), "&Aacute;", ChrW(193), "&Acirc;", ChrW(194), "&Atilde;", _
                             ChrW(195), "&Auml;", ChrW(196), "&Aring;", ChrW(197), "&AElig;", ChrW(198), _
                             "&Ccedil;", ChrW(199), "&Egrave;", ChrW(200), "&Eacute;", ChrW(201), "&Ecirc;", _
                             ChrW(202), "&Euml;", ChrW(203), "&Igrave;", ChrW(204), "&Iacute;", ChrW(205), _
                             "&Icirc;", ChrW(206), "&Iuml;", ChrW(207), "&ETH;", ChrW(208), "&Ntilde;", _
                             ChrW(209), "&Ograve;", ChrW(210), "&Oacute;", ChrW(211), "&Ocirc;", ChrW(212), _
                             "&Otilde;", ChrW(213), "&Ouml;", ChrW(214), "&times;", ChrW(215), "&Oslash;", _
                             ChrW(216), "&Ugrave;", ChrW(217), "&Uacute;", ChrW(218), "&Ucirc;", ChrW(219), _
                             "&Uuml;", ChrW(220), "&Yacute;", ChrW(221), "&THORN;", ChrW(222), "&szlig;", _
                             ChrW(223), "&agrave;", ChrW(224), "&aacute;", ChrW(225), "&acirc;", ChrW(226), _
                             "&atilde;", ChrW(227), "&auml;", ChrW(228), "&aring;", ChrW(229), "&aelig;", _
                             ChrW(230), "&ccedil;", ChrW(231), "&egrave;", ChrW(232), "&eacute;", ChrW(233), _
                             "&ecirc;", ChrW(234), "&euml;", ChrW(235), "&igrave;", ChrW(236), "&iacute;", _
                             ChrW(237), "&icirc;", ChrW(238), "&iuml;", ChrW(239), "&eth;", ChrW(240), _
                             "&ntilde;", ChrW(241), "&ograve;", ChrW(242), "&oacute;", ChrW(243), "&ocirc;", _
                             ChrW(244), "&otilde;", ChrW(245), "&ouml;", ChrW(246), "&divide;", ChrW(247), _
                             "&oslash;", ChrW(248), "&ugrave;", ChrW(249), "&uacute;", ChrW(250), "&ucirc;", _
                             ChrW(251), "&uuml;", ChrW(252), "&yacute;", ChrW(253), "&thorn;", ChrW(254), _
                             "&yuml;", ChrW(255)}
        ' Replacements run in table order over the whole text, and chars below 160 such as "<" are
        ' never turned into entities here.
        Dim output As System.Text.StringBuilder = New System.Text.StringBuilder(text)
        Dim i As Integer

        For i = 0 To (temp.Length \ 2) - 1
            output.Replace(temp(2 * i), temp(2 * i + 1))
        Next

        ' Now, escape the ampersands that do not start an entity
        Dim decoded As String = output.ToString
        output = New System.Text.StringBuilder
        Dim noamp As Boolean = False
        ' An '&' stays as it is only when followed by quot;, amp;, gt; or lt;. Every other one,
        ' including numeric references, becomes "&amp;", so "a & b &lt;" gives "a &amp; b &lt;".
        For n As Integer = 0 To decoded.Length - 1
            ' Each char is copied first; for an "&" the entity test that follows only decides
            ' whether "amp;" is appended after it.
            output.Append(decoded(n))
            If decoded(n) = "&"c Then
                noamp = False
                ' n + 5 keeps the six-char "&quot;" test inside the string; the shorter tests use
                ' n + 4 and n + 3.
                If n + 5 < decoded.Length AndAlso decoded(n + 1) = "q"c AndAlso decoded(n + 2) = "u"c AndAlso decoded(n + 3) = "o"c AndAlso _
                    decoded(n + 4) = "t"c AndAlso decoded(n + 5) = ";"c Then
                    noamp = True
                End If
                If n + 4 < decoded.Length AndAlso (Not noamp) AndAlso decoded(n + 1) = "a"c AndAlso decoded(n + 2) = "m"c AndAlso _
                    decoded(n + 3) = "p"c AndAlso decoded(n + 4) = ";"c Then
                    noamp = True
                End If
                If n + 3 < decoded.Length AndAlso (Not noamp) Then
                    If decoded(n + 1) = "g"c AndAlso decoded(n + 2) = "t"c AndAlso decoded(n + 3) = ";"c OrElse decoded(n + 1) = "l"c AndAlso _
                        decoded(n + 2) = "t"c AndAlso decoded(n + 3) = ";"c Then
                        noamp = True
                    End If
                End If
                ' Appending "amp;" right after the copied "&" turns it into "&amp;" while the rest
                ' of the text follows unchanged.
                If (Not noamp) Then
                    output.Append("amp;")
                End If
            End If
        Next

        Return output.ToString
    End Function

    Friend Shared Function ByteArrayToIntHi(ByVal buf As Byte(), ByVal offset As Integer, ByVal len As Integer) As Integer
        ' Reads len bytes starting at offset as one big-endian number.
        Dim res As Long = 0
        Dim mult As Long = 1
        For i As Integer = len - 1 To 0 Step -1
            ' Each step adds one byte times its place value, kept to 32 bits: bytes 0,1,0 give
            ' 256.
            res = (res + buf((offset + i)) * mult) And &HFFFFFFFFL
            ' After four bytes mult wraps to 0, so for len above 4 only the last four bytes count.
            mult = (mult * 256) And &HFFFFFFFFL
        Next
        ' The low 32 bits are read back as a signed Integer, so four FF bytes give -1.
        Return BitConverter.ToInt32(BitConverter.GetBytes(res), 0)
    End Function

    Friend Shared Function IsNullOrEmtpy(ByVal text As String) As Boolean
        ' True for Nothing or a zero-length string.
        Return text Is Nothing OrElse text.Length = 0
    End Function

    Public Shared Function MeasureText(ByVal v As String) As RectangleF

        Dim llx As Single, lly As Single, urx As Single, ury As Single
        ' The text is passed as ASCII bytes, and the four bounds come from what the tokenizer
        ' reports through llx, lly, urx and ury.
        PDFTokenizer.Tokenize(System.Text.Encoding.ASCII.GetBytes(v), llx, lly, urx, ury)
        Dim x As Single = llx
        ' The rectangle's Y is the larger of the two vertical bounds and its size is the absolute
        ' span, so the order of the bounds does not matter.
        Dim y As Single = If(ury > lly, ury, lly)

        Dim w As Single = Math.Abs(urx - llx)
        Dim h As Single = Math.Abs(ury - lly)

        Dim r As RectangleF = New RectangleF(x, y, w, h)
        Return r
    End Function

    Public Shared Function MeasureText(ByVal text As String, ByVal p As PDFPage) As RectangleF


        Dim tx As Single = 0
        Dim ty As Single = 0
        Dim W As Single = 0
        Dim H As Single = 0
        'detect actual page orientation
        Dim pg_or As Integer = 0
        Dim mx As Single = 0
        Dim my As Single = 0
        Dim Mx2 As Single = 0
        Dim my2 As Single = 0

        ' A page with no logical unit is treated as using points.
        Dim lu As PDFLogicalUnitBase = If(p.LogicalUnit Is Nothing, New PDFPointLogicalUnit, p.LogicalUnit)


        ' Page size in PDF units; for an imported page both values are replaced below by the crop
        ' box size.
        Dim ph As Single = lu.ToPDFUnitY(p.Height)
        Dim pw As Single = lu.ToPDFUnitY(p.Width)


        ' Only imported pages bring a crop-box offset and an orientation; for other pages the
        ' offset stays 0 and orientation 0.
        Dim impPage As PDFFile.PDFImportedPage = TryCast(p, PDFFile.PDFImportedPage)

        If impPage IsNot Nothing Then

            mx = impPage.cropBox.LLX
            my = impPage.cropBox.LLY

            Mx2 = impPage.cropBox.URX
            my2 = impPage.cropBox.URY

            pg_or = impPage.Orientation

            ' At 90 and 270 degrees the crop box's width and height swap roles.
            If pg_or = 0 OrElse pg_or = 180 Then
                ph = my2 - my
                pw = Mx2 - mx
            Else
                ph = Mx2 - mx
                pw = my2 - my
            End If

        End If

        Dim llx As Single, lly As Single, urx As Single, ury As Single
        PDFTokenizer.Tokenize(System.Text.Encoding.ASCII.GetBytes(text), llx, lly, urx, ury)
        ' At orientation 0 the top edge is flipped to measure down from the page top. With crop
        ' box 0,0,612,792 and bounds 100,700 to 200,720 the result is (100, 72, 100, 20).
        If pg_or = 0 Then
            tx = (If((llx < urx), llx, urx)) - mx
            ty = (If((ury > lly), ury, lly)) - my

            ty = ph - ty
            W = Math.Abs(urx - llx)
            H = Math.Abs(ury - lly)
        End If

        ' At 90 degrees the vertical bounds give X and width, and the horizontal bounds give Y and
        ' height, both relative to the crop box.
        If pg_or = 90 Then

            W = Math.Abs(ury - lly)
            H = Math.Abs(urx - llx)

            tx = (If((lly < ury), lly, ury)) - my
            ty = (If((llx < urx), llx, urx)) - mx

        End If

        ' At 180 degrees X is measured back from the right edge using the larger horizontal bound.
        If pg_or = 180 Then
            tx = (If((llx > urx), llx, urx)) - mx
            tx = pw - tx

            ty = (If((lly < ury), lly, ury)) - my

            W = Math.Abs(urx - llx)
            H = Math.Abs(ury - lly)
        End If

        ' At 270 or -90 degrees both axes swap and are measured back from the far edges.
        If pg_or = 270 OrElse pg_or = -90 Then

            W = Math.Abs(ury - lly)
            H = Math.Abs(urx - llx)

            tx = (If((ury > lly), ury, lly)) - my
            tx = pw - tx

            ty = (If((urx > llx), urx, llx)) - mx
            ty = ph - ty

        End If

        ' An orientation other than 0, 90, 180, 270 or -90 gives an empty rectangle at the origin.
        Dim rect As RectangleF = New RectangleF(tx, ty, W, H)

        Return rect
    End Function

    Public Shared Function MapRectangle(ByVal R As RectangleF, ByVal p As PDFPage, ByVal PGN As Integer) As PDFRect
        Dim tx As Single = 0
        Dim ty As Single = 0
        Dim Tx2 As Single = 0
        Dim Ty2 As Single = 0
        Dim mx As Single = 0
        Dim my As Single = 0
        Dim Mx2 As Single = 0
        Dim My2 As Single = 0

        ' A page with no logical unit is treated as using points.
        Dim lu As PDFLogicalUnitBase = If(p.LogicalUnit Is Nothing, New PDFPointLogicalUnit, p.LogicalUnit)

        Dim ph As Single = lu.ToPDFUnitY(p.Height)
        Dim pw As Single = lu.ToPDFUnitY(p.Width)

        Dim _pageOrientation As Integer = 0


        Dim impPage As PDFFile.PDFImportedPage = TryCast(p, PDFFile.PDFImportedPage)
        ' For imported pages the crop box gives both the offset added at the end and the page
        ' size; at 90 and 270 degrees width and height swap.
        If impPage IsNot Nothing Then
            mx = impPage.cropBox.LLX
            my = impPage.cropBox.LLY
            Mx2 = impPage.cropBox.URX
            My2 = impPage.cropBox.URY

            _pageOrientation = impPage.Orientation

            If _pageOrientation = 0 OrElse _pageOrientation = 180 Then
                ph = My2 - my
                pw = Mx2 - mx
            Else
                ph = Mx2 - mx
                pw = My2 - my
            End If
        End If


        ' Maps a top-left rectangle back to PDF coordinates. With ph 792, R (100, 72, 100, 20)
        ' gives (100, 700, 200, 720), the bounds MeasureText started from.
        If _pageOrientation = 0 Then
            tx = R.Left
            ty = ph - R.Top - R.Height

            Tx2 = tx + R.Width
            Ty2 = ty + R.Height

        End If

        ' At 90 degrees the axes swap, so R's height spans X and its width spans Y.
        If _pageOrientation = 90 Then
            tx = R.Top
            ty = R.Left


            Tx2 = tx + R.Height
            Ty2 = ty + R.Width

        End If

        ' At 180 degrees X is mirrored from the right edge while Y keeps R.Top.
        If _pageOrientation = 180 Then
            tx = pw - (R.Left + R.Width)

            ty = R.Top

            Tx2 = tx + R.Width
            Ty2 = ty + R.Height

        End If

        ' At 270 or -90 degrees both axes swap and are mirrored from the far edges.
        If _pageOrientation = 270 OrElse _pageOrientation = -90 Then
            tx = ph - (R.Top + R.Height)
            ty = pw - (R.Left + R.Width)


            Tx2 = tx + R.Height
            Ty2 = ty + R.Width
        End If

        ' The crop box's lower-left corner is added so the result lands in the page's own
        ' coordinate space.
        Dim result As New PDFRect(tx + mx, ty + my, Tx2 + mx, Ty2 + my)

        Return result


    End Function


    Public Shared Function MapPoint(ByVal pt As PointF, ByVal p As PDFPage) As PointF
        Dim x As Single = 0
        Dim y As Single = 0

        Dim mx As Single = 0
        Dim my As Single = 0
        Dim mx2 As Single = 0
        Dim my2 As Single = 0

        ' A page with no logical unit is treated as using points.
        Dim lu As PDFLogicalUnitBase = If(p.LogicalUnit Is Nothing, New PDFPointLogicalUnit, p.LogicalUnit)


        Dim ph As Single = lu.ToPDFUnitY(p.Height)
        Dim pw As Single = lu.ToPDFUnitY(p.Width)

        'detect actual page orientation
        Dim pg_or As Integer = 0

        Dim impPage As PDFFile.PDFImportedPage = TryCast(p, PDFFile.PDFImportedPage)

        If impPage IsNot Nothing Then
            mx = impPage.cropBox.LLX
            my = impPage.cropBox.LLY

            mx2 = impPage.cropBox.URX
            my2 = impPage.cropBox.URY

            pg_or = impPage.Orientation

            If pg_or = 0 OrElse pg_or = 180 Then
                ph = my2 - my
                pw = mx2 - mx
            Else
                ph = mx2 - mx
                pw = my2 - my
            End If

        End If


        ' At orientation 0 Y is flipped from the top, so (100, 72) on a 792-high page maps to
        ' (100, 720).
        If pg_or = 0 Then
            x = pt.X
            y = ph - pt.Y
        End If

        If pg_or = 90 Then
            x = pt.Y
            y = pt.X
        End If

        ' At 180 degrees X is mirrored from the right edge and Y is left as given.
        If pg_or = 180 Then
            x = pw - pt.X
            y = pt.Y
        End If

        ' At 270 degrees the axes swap and both are mirrored from the far edges.
        If pg_or = 270 Then
            x = ph - pt.Y
            y = pw - pt.X
        End If

        ' The crop-box offset is added last, as in MapRectangle.
        Dim pt0 As PointF = New PointF(x + mx, y + my)
        Return pt0

    End Function

    ''' <summary>
    ''' Reads the color set by the rg, k or g operator in the given content.
    ''' </summary>
    Friend Shared Function ParseColor(ByVal text As String) As PDFColor
        ' Splitting on spaces, line breaks and slashes leaves the operands just before the
        ' operator token, with empty tokens where separators repeat.
        Dim tokens As String() = text.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, "/"c})
        Dim color As PDFColor = Nothing
        Dim value As Double
        For i As Integer = 0 To tokens.Length - 1
            ' The first token starting with rg, g or k decides the color; text with no such token
            ' gives Nothing.
            If tokens(i).StartsWith("rg") OrElse tokens(i).StartsWith("g") OrElse tokens(i).StartsWith("k") Then
                color = New PDFColor

                ' Operands are read backwards, so the nearest number is blue: "0.5 0 1 rg" gives B
                ' 255, G 0 and R Fix(127.5) = 127.
                If tokens(i).StartsWith("rg") Then
                    Dim component As Integer = 2
                    For j As Integer = i - 1 To 0 Step -1
                        If tokens(j).Length > 0 Then
                            ' The checks run from component 0 upward, so a token that lowers the
                            ' counter is not matched again in the same pass; non-numbers are
                            ' skipped.
                            If component = 0 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.R = CByte(Fix(255 * value))
                                component -= 1
                                Exit For
                            End If
                            If component = 1 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.G = CByte(Fix(255 * value))
                                component -= 1
                            End If
                            If component = 2 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.B = CByte(Fix(255 * value))
                                component -= 1
                            End If
                        End If
                    Next
                End If

                ' The nearest number is K, then Y, M and C; values are stored as read, not scaled
                ' to 0-255.
                If tokens(i).StartsWith("k") Then
                    Dim component As Integer = 3
                    For j As Integer = i - 1 To 0 Step -1
                        If tokens(j).Length > 0 Then
                            If component = 0 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.C = CSng(value)
                                component -= 1
                                Exit For
                            End If
                            If component = 1 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.M = CSng(value)
                                component -= 1
                            End If
                            If component = 2 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.Y = CSng(value)
                                component -= 1
                            End If
                            If component = 3 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                                color.K = CSng(value)
                                component -= 1
                            End If
                        End If
                    Next
                End If

                ' rg and k stop the search after the first operator; only a g token goes on to
                ' read a gray value.
                If Not tokens(i).StartsWith("g") Then
                    Exit For
                End If

                ' The nearest number before the operator becomes the gray level and the color is
                ' returned at once.
                For j As Integer = i - 1 To 0 Step -1
                    If tokens(j).Length > 0 AndAlso Double.TryParse(tokens(j), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                        color.Gray = CSng(value)
                        Return color
                    End If
                Next
                ' With no number before g the color keeps only its defaults.
                Exit For
            End If
        Next
        Return color
    End Function

    Public Shared Function GetFontLanguage(ByVal text As String) As PDFFontCharset
        ' Text with none of the checked ranges, including empty text, stays Western.
        Dim charset As PDFFontCharset = PDFFontCharset.Western
        Dim i As Integer = 0

        ' Hangul jamo, compatibility jamo and syllables return Korean at once, and kana returns
        ' Japanese at once.
        While i < text.Length
            ' Hangul range in Unicode
            If (AscW(text(i)) >= &H1100) AndAlso (AscW(text(i)) <= &H11FF) OrElse (AscW(text(i)) >= &H3130) _
                    AndAlso (AscW(text(i)) <= &H318F) OrElse (AscW(text(i)) >= &HAC00) AndAlso _
                    (AscW(text(i)) <= &HD7A3) Then
                charset = PDFFontCharset.Korean
                Exit While
            End If

            ' CJK Ideographs range in Unicode
            If (AscW(text(i)) >= &H3400) AndAlso (AscW(text(i)) <= &H9FFF) Then
                ' Ideographs set Chinese but scanning goes on, so a later kana or Hangul char
                ' still wins, e.g. an ideograph followed by hiragana gives Japanese.
                charset = PDFFontCharset.Chinese
            End If

            ' Hiragana and Katakana range in Unicode
            If (AscW(text(i)) >= &H3040) AndAlso (AscW(text(i)) <= &H30FF) Then
                charset = PDFFontCharset.Japanese
                Exit While
            End If
            i += 1
        End While

        Return charset
    End Function

    ''' <summary>
    ''' Checks that 2 arrays are equals.
    ''' </summary>
    Public Shared Function ArraysEqual(ByVal a As Array, ByVal b As Array) As Boolean
        ' Two Nothing arrays count as equal.
        If a Is Nothing AndAlso b Is Nothing Then
            Return True
        End If

        ' Exactly one Nothing array counts as unequal.
        If a Is Nothing AndAlso (Not b Is Nothing) OrElse b Is Nothing AndAlso (Not a Is Nothing) Then
            Return False
        End If

        ' Lengths must match before any element is compared.
        If a.Length <> b.Length Then
            Return False
        End If

        For index As Integer = 0 To a.Length - 1
            ' Elements are compared as boxed objects with Equals, so a Byte 1 and an Integer 1
            ' count as different.
            If (Not a.GetValue(index).Equals(b.GetValue(index))) Then
                Return False
            End If
        Next

        Return True

    End Function

End Class
End Namespace
