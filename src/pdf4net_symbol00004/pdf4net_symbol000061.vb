Imports System.Text
Imports System.Globalization

Namespace pdf4net_symbol00004
    ''' <summary>
    ''' Shared helpers for PDF string values: text to string bytes, string tokens back to their
    ''' bytes, and dates in the PDF form D:YYYYMMDDHHmmSSOHH'mm'.
    ''' </summary>
    Friend NotInheritable Class pdf4net_symbol000061

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Bytes of a PDF text string: one byte a character, or UTF-16BE behind FE FF when a
        ''' character is above 255.
        ''' </summary>
        Public Shared Function ehi(ByVal text As String) As Byte()
            If text Is Nothing Then text = ""
            Return GARSALIX.Components.PDF4NET.Util.PDFUtil.StringToUnicodeBytes(text)
        End Function

        ''' <summary>
        ''' The bytes a string token stands for: "(a\)b)" gives "a)b" and "&lt;4142&gt;" gives
        ''' "AB". Escapes, octal codes and line continuations of literal strings are resolved.
        ''' Any other token comes back as it is.
        ''' </summary>
        Public Shared Function ehj(ByVal token As Byte()) As Byte()
            If token Is Nothing OrElse token.Length = 0 Then Return token
            Dim result As New IO.MemoryStream(token.Length)
            If token(0) = Asc("<"c) Then
                Dim high As Integer = -1
                For i As Integer = 1 To token.Length - 1
                    Dim v As Integer = HexValue(token(i))
                    If token(i) = Asc(">"c) Then Exit For
                    If v < 0 Then Continue For
                    If high < 0 Then
                        high = v
                    Else
                        result.WriteByte(CByte(high * 16 + v))
                        high = -1
                    End If
                Next
                ' An odd digit count is read as if a 0 followed.
                If high >= 0 Then result.WriteByte(CByte(high * 16))
                Return result.ToArray()
            End If
            If token(0) <> Asc("("c) Then Return token

            Dim last As Integer = token.Length - 1
            If token(last) = Asc(")"c) Then last -= 1
            Dim j As Integer = 1
            While j <= last
                Dim b As Byte = token(j)
                If b = Asc("\"c) AndAlso j < last Then
                    j += 1
                    Dim e As Byte = token(j)
                    Select Case e
                        Case Asc("n"c) : result.WriteByte(10)
                        Case Asc("r"c) : result.WriteByte(13)
                        Case Asc("t"c) : result.WriteByte(9)
                        Case Asc("b"c) : result.WriteByte(8)
                        Case Asc("f"c) : result.WriteByte(12)
                        Case 13
                            ' A backslash at the end of a line continues the string.
                            If j < last AndAlso token(j + 1) = 10 Then j += 1
                        Case 10
                        Case Asc("0"c) To Asc("7"c)
                            Dim code As Integer = e - Asc("0"c)
                            Dim n As Integer = 1
                            While n < 3 AndAlso j < last AndAlso token(j + 1) >= Asc("0"c) AndAlso token(j + 1) <= Asc("7"c)
                                j += 1
                                code = code * 8 + (token(j) - Asc("0"c))
                                n += 1
                            End While
                            result.WriteByte(CByte(code And 255))
                        Case Else
                            result.WriteByte(e)
                    End Select
                ElseIf b = 13 Then
                    ' A line end inside a string reads as a single line feed.
                    result.WriteByte(10)
                    If j < last AndAlso token(j + 1) = 10 Then j += 1
                Else
                    result.WriteByte(b)
                End If
                j += 1
            End While
            Return result.ToArray()
        End Function

        Private Shared Function HexValue(ByVal b As Byte) As Integer
            Select Case b
                Case Asc("0"c) To Asc("9"c) : Return b - Asc("0"c)
                Case Asc("a"c) To Asc("f"c) : Return b - Asc("a"c) + 10
                Case Asc("A"c) To Asc("F"c) : Return b - Asc("A"c) + 10
            End Select
            Return -1
        End Function

        ''' <summary>
        ''' The date as a PDF date string with its offset from UTC, as D:20240131174502+01'00'.
        ''' </summary>
        Public Shared Function pdf4net_symbol00001(ByVal value As Date) As String
            Dim offset As TimeSpan = TimeZoneInfo.Local.GetUtcOffset(value)
            Dim sign As String = If(offset < TimeSpan.Zero, "-", "+")
            offset = offset.Duration()
            Return String.Format(CultureInfo.InvariantCulture, "D:{0:yyyyMMddHHmmss}{1}{2:00}'{3:00}'", value, sign, offset.Hours, offset.Minutes)
        End Function

    End Class
End Namespace
