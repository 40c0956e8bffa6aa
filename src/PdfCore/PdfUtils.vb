' Converts between raw PDF token bytes and .NET values: little-endian integer reads, the PDF date
' format, hex string output, text strings with or without a UTF-16 byte-order mark, and string
' tokens in hex or literal form. The helpers are stateless and share no data. EncodeText relies on
' IsUnicode to choose between one-byte and two-byte output, and DecodeText reverses either form by
' looking at the first two bytes. DecodeStringToken relies on IsHexDigit to pick the digits out of
' a hex token.
Imports System.Text
Imports System.Globalization

Namespace PdfCore
    Friend Class PdfUtils
        ''' <summary>
        ''' Nothing and empty text give False; a single character above code 255 is enough to send
        ''' the whole text to the two-byte form in EncodeText.
        ''' </summary>
        Friend Shared Function IsUnicode(ByVal text As String) As Boolean
            If text Is Nothing Then Return False
            For index As Integer = 0 To text.Length - 1
                If AscW(text(index)) > 255 Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Function IsHexDigit(ByVal value As Byte) As Boolean
            Select Case value
                ' Codes 48 to 57, 65 to 70 and 97 to 102 are the ASCII digits 0 to 9 and the
                ' letters A to F in upper and lower case.
                Case 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 65, 66, 67, 68, 69, 70, 97, 98, 99, 100, 101, 102
                    Return True
            End Select
            Return False
        End Function

        Public Shared Function ReadInt16(ByVal data As Byte(), ByVal offset As Integer) As Int32
            ' Low byte first; shifting left then arithmetically right by 16 copies bit 15 into the
            ' upper bits, so bytes &H34,&H12 give 4660 while &HFF,&HFF give -1 rather than 65535.
            Return (data(offset) + data(offset + 1) * &H100) << 16 >> 16
        End Function

        Public Shared Function ReadInt32(ByVal data As Byte(), ByVal offset As Integer) As Int32
            ' Low byte first; a fourth byte of &H80 or more lands in the sign bit, so bytes 00 00
            ' 00 80 give Integer.MinValue.
            Return CInt(data(offset)) Or (CInt(data(offset + 1)) << 8) Or (CInt(data(offset + 2)) << 16) Or (CInt(data(offset + 3)) << 24)
        End Function

        Public Shared Function FormatPdfDate(ByVal value As DateTime) As String
            ' DateTime.MinValue stands for no date and is replaced by the current time.
            If value = DateTime.MinValue Then
                value = DateTime.Now
            End If
            Dim result As String = "D:" & value.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)
            ' The offset is taken for the given moment, so daylight saving at that time is
            ' reflected.
            Dim utcOffset As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(value)
            Dim sign As String = If(utcOffset.Ticks < 0, "-", "+")
            ' Both parts of a negative offset are negative, so each is made positive and the sign
            ' goes in front: an offset of -5:30 yields "-05'30'", and zero yields "+00'00'".
            Dim hours As Integer = If(utcOffset.Hours < 0, -utcOffset.Hours, utcOffset.Hours)
            Dim minutes As Integer = If(utcOffset.Minutes < 0, -utcOffset.Minutes, utcOffset.Minutes)
            result &= sign & hours.ToString("00", CultureInfo.InvariantCulture) & "'" & minutes.ToString("00", CultureInfo.InvariantCulture) & "'"
            Return result
        End Function

        Public Shared Function ParsePdfDate(ByVal text As String) As DateTime
            Return ParsePdfDate(text, False)
        End Function

        Public Shared Function ParsePdfDate(ByVal text As String, ByVal ignoreOffset As Boolean) As DateTime
            Dim result As DateTime = DateTime.MinValue
            ' In VB, Nothing compares equal to "", so both empty and Nothing return MinValue.
            If text = "" OrElse text Is Nothing Then Return result
            If text.StartsWith("D:") Then text = text.Substring(2)
            ' Everything from the first '+', '-' or 'Z' is the zone part; what comes before it
            ' must be the full 14-digit yyyyMMddHHmmss value.
            Dim zoneIndex As Integer = text.IndexOfAny(New Char() {"+"c, "-"c, "Z"c})
            Dim zone As String = ""
            If zoneIndex <> -1 Then
                zone = text.Substring(zoneIndex)
                text = text.Substring(0, zoneIndex)
            End If
            Dim zoneSign As Integer = 1
            ' "Z" and a missing zone are both treated as UTC; otherwise the sign is kept and the
            ' apostrophes of HH'mm' are removed, leaving four digits such as "0200".
            If zone.Length > 0 AndAlso Not zone.StartsWith("Z") Then
                If zone.StartsWith("-") Then
                    zoneSign = -1
                End If
                zone = zone.Substring(1)
                zone = zone.Replace("'", "")
            Else
                zone = "0000"
            End If
            Try
                ' All exceptions are swallowed. If the date part fails, the result stays MinValue;
                ' if the zone part fails after the date parsed, the unshifted date is returned.
                result = Date.ParseExact(text, "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
                If ignoreOffset = False Then
                    Dim offsetHours As Integer = zoneSign * Integer.Parse(zone.Substring(0, 2))
                    Dim offsetMinutes As Integer = zoneSign * Integer.Parse(zone.Substring(2, 2))
                    ' Subtracting the offset gives UTC, and ToLocalTime treats the
                    ' unspecified-kind value as UTC: 10:30 with "+02'00'" becomes 08:30 UTC, then
                    ' local time. With ignoreOffset set, the clock time is returned as written.
                    result = result.AddHours(-offsetHours)
                    result = result.AddMinutes(-offsetMinutes)
                    result = result.ToLocalTime()
                End If
            Catch
            End Try
            Return result
        End Function

        Public Shared Function ToHexString(ByVal data As Byte()) As String
            Return ToHexString(data, 0, data.Length)
        End Function

        Public Shared Function ToHexString(ByVal data As Byte(), ByVal start As Int32, ByVal count As Int32) As String
            Dim builder As New StringBuilder
            For index As Int32 = start To start + count - 1
                ' Each byte becomes exactly two uppercase digits, so 10 gives "0A".
                builder.AppendFormat("{0:X02}", data(index))
            Next
            Return builder.ToString
        End Function

        Public Shared Function ToHexLiteral(ByVal data As Byte()) As String
            Return ToHexLiteral(data, 0, data.Length)
        End Function

        Public Shared Function ToHexLiteral(ByVal data As Byte(), ByVal start As Int32, ByVal count As Int32) As String
            Dim builder As New StringBuilder
            ' The angle brackets make the PDF hex string form: bytes &HAB,&H01 give "<AB01>".
            builder.AppendFormat("<{0}>", ToHexString(data, start, count))
            Return builder.ToString
        End Function

        Public Shared Function DecodeText(ByVal data As Byte()) As String
            If data IsNot Nothing Then
                If data.Length >= 2 Then
                    ' FE FF marks big-endian UTF-16 and FF FE little-endian, and the two mark
                    ' bytes are skipped. Anything else, including arrays shorter than two bytes,
                    ' is read one byte per character as windows-1252.
                    If data(0) = &HFE AndAlso data(1) = &HFF Then
                        Dim text As String = System.Text.Encoding.BigEndianUnicode.GetString(data, 2, data.Length - 2)
                        Return text
                    End If
                    If data(0) = &HFF AndAlso data(1) = &HFE Then
                        Dim text As String = System.Text.Encoding.Unicode.GetString(data, 2, data.Length - 2)
                        Return text
                    End If
                    Return System.Text.Encoding.GetEncoding("windows-1252").GetString(data)
                Else
                    Return System.Text.Encoding.GetEncoding("windows-1252").GetString(data)
                End If
            Else
                Return ""
            End If
        End Function

        Public Shared Function EncodeText(ByVal text As String) As Byte()
            Dim needsUnicode As Boolean = IsUnicode(text)
            Dim result As Byte() = Nothing
            If needsUnicode = True Then
                ' The buffer holds two bytes per character plus the FE FF mark, the form
                ' DecodeText recognizes, so a three-character string takes eight bytes.
                result = New Byte(text.Length * 2 + 2 - 1) {}
                result(0) = &HFE
                result(1) = &HFF
                System.Text.Encoding.BigEndianUnicode.GetBytes(text, 0, text.Length, result, 2)
            Else
                ' Every character here is at most code 255, so each takes one byte.
                result = New Byte(text.Length - 1) {}
                Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
                encoding.GetBytes(text, 0, text.Length, result, 0)
            End If
            Return result
        End Function

        Public Shared Function DecodeStringToken(ByVal data As Byte()) As Byte()
            Dim result As Byte() = Nothing
            ' A first byte of '<' (60) starts a hex token. Any other first byte is taken as the
            ' opening '(' of a literal token and is skipped by starting at position 1.
            If data(0) = &H3C Then
                Dim digits As Byte() = New Byte(data.Length - 1) {}
                Dim digitCount As Int32 = 0
                Dim index As Int32
                For index = 0 To data.Length - 1
                    ' Only hex digits are kept, so the brackets and any white space inside the
                    ' token drop out.
                    If IsHexDigit(data(index)) Then
                        digits(digitCount) = data(index)
                        digitCount += 1
                    End If
                Next
                ' An odd count gets a trailing '0', so "<414>" decodes like "<4140>" to &H41,&H40.
                ' There is room for it because the '<' itself is never counted.
                If digitCount Mod 2 = 1 Then
                    digits(digitCount) = 48
                    digitCount += 1
                End If
                result = New Byte(digitCount \ 2 - 1) {}
                Dim high As Byte = 0
                Dim low As Byte = 0
                For pairIndex As Int32 = 0 To digitCount \ 2 - 1
                    high = Byte.Parse(CStr(ChrW(digits(2 * pairIndex))), NumberStyles.AllowHexSpecifier)
                    low = Byte.Parse(CStr(ChrW(digits(2 * pairIndex + 1))), NumberStyles.AllowHexSpecifier)
                    result(pairIndex) = CType(high * 16 + low, Byte)
                Next
            Else
                ' The output is never longer than the input, so a buffer of the input length
                ' suffices; outIndex counts the bytes written.
                Dim buffer As Byte() = New Byte(data.Length - 1) {}
                Dim position As Integer = 1
                Dim outIndex As Integer = 0
                Dim depth As Integer = 0
                While position < data.Length
                    If data(position) <> 92 Then
                        ' An unescaped ')' (41) that closes no earlier unescaped '(' ends the
                        ' token, and bytes after it are ignored.
                        If data(position) = 41 AndAlso depth = 0 Then
                            Exit While
                        Else
                            ' depth counts unescaped '(' still open, so balanced inner parentheses
                            ' are kept as data.
                            If data(position) = 40 Then depth += 1
                            If data(position) = 41 Then depth -= 1
                            buffer(outIndex) = data(position)
                        End If
                    Else
                        If position + 1 < data.Length Then
                            ' \(, \) and \\ yield the second character literally.
                            If data(position + 1) = 40 OrElse data(position + 1) = 41 OrElse data(position + 1) = 92 Then
                                position += 1
                                buffer(outIndex) = data(position)
                            ElseIf Char.IsDigit(ChrW(data(position + 1))) Then
                                Dim octalLength As Int32 = position + 2
                                ' Up to two more digits from 0 to 7 may follow the first, so an
                                ' octal escape has one to three digits.
                                While octalLength < data.Length AndAlso Char.IsDigit(ChrW(data(octalLength))) AndAlso data(octalLength) >= &H30 AndAlso data(octalLength) <= &H37 AndAlso octalLength - (position + 2) < 2
                                    octalLength += 1
                                End While
                                octalLength = octalLength - (position + 2) + 1
                                Dim octalValue As Byte = 0
                                Dim digitIndex As Int32 = octalLength
                                While digitIndex > 0
                                    ' Digits are weighted from the last one backward: "\101" gives
                                    ' 1*64 + 0*8 + 1*1 = 65.
                                    octalValue += CByte((data(position + digitIndex) - &H30) * CByte(Math.Pow(8, octalLength - digitIndex)))
                                    digitIndex -= 1
                                End While
                                ' This leaves position on the last digit; the shared position += 1
                                ' below steps past it.
                                position += octalLength
                                buffer(outIndex) = octalValue

                            ElseIf data(position + 1) = 13 OrElse data(position + 1) = 10 Then
                                ' A backslash before CR, LF or CRLF is a line continuation. The
                                ' break is skipped, and outIndex -= 1 cancels the increment below,
                                ' so nothing is written.
                                If data(position + 1) = 13 AndAlso position + 2 <= data.Length - 1 Then
                                    If data(position + 2) = 10 Then
                                        position += 1
                                    End If
                                End If
                                position += 1
                                outIndex -= 1
                            ElseIf data(position + 1) = &H6E OrElse data(position + 1) = &H72 Then
                                buffer(outIndex) = If(data(position + 1) = &H6E, CByte(10), CByte(13))
                                position += 1
                            Else
                                Select Case ChrW(data(position + 1))
                                    Case "b"c
                                        position += 1
                                        buffer(outIndex) = 8
                                    Case "f"c
                                        position += 1
                                        buffer(outIndex) = 12
                                    Case "t"c
                                        position += 1
                                        buffer(outIndex) = 9
                                    ' Any other escaped character loses only its backslash; the
                                    ' character itself is read on the next pass.
                                    Case Else
                                        outIndex -= 1
                                End Select
                            End If
                        End If
                    End If
                    position += 1
                    outIndex += 1
                End While
                ' The result is trimmed to the bytes actually written, since escapes and line
                ' continuations shrink the output.
                result = New Byte(outIndex - 1) {}
                Array.Copy(buffer, 0, result, 0, result.Length)
            End If
            Return result
        End Function

    End Class
End Namespace
