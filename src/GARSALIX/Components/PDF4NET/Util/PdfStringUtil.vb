Imports System.Text
Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Writes text as PDF strings and names, encrypted for the object that holds them when the
    ''' document has a security manager.
    ''' </summary>
    Friend NotInheritable Class PdfUtils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The bytes of a string whose characters are bytes (0 to 255).
        ''' </summary>
        Friend Shared Function ToBytes(ByVal text As String) As Byte()
            If text Is Nothing Then Return New Byte() {}
            Dim data(text.Length - 1) As Byte
            For i As Integer = 0 To text.Length - 1
                data(i) = CByte(AscW(text(i)) And &HFF)
            Next
            Return data
        End Function

        ''' <summary>
        ''' A PDF string of the bytes: a literal string, or a hexadecimal string of the bytes
        ''' encrypted for object objectID when securityManager is set.
        ''' </summary>
        Friend Shared Function EncryptString(ByVal securityManager As PDFSecurityManager, ByVal objectID As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
            If securityManager IsNot Nothing Then
                Return "<" & PdfCore.PdfUtils.ToHexString(securityManager.encryptData(data, objectID, generation)) & ">"
            End If
            Dim sb As New StringBuilder(data.Length + 2)
            sb.Append("("c)
            For Each value As Byte In data
                Select Case value
                    Case 40, 41, 92
                        ' ( ) and the backslash are escaped with a backslash.
                        sb.Append("\"c).Append(ChrW(value))
                    Case 32 To 126
                        sb.Append(ChrW(value))
                    Case Else
                        sb.Append("\"c).Append(Convert.ToString(value, 8).PadLeft(3, "0"c))
                End Select
            Next
            sb.Append(")"c)
            Return sb.ToString()
        End Function

        Friend NotInheritable Class PdfStringUtil

            Private Sub New()
            End Sub

            ''' <summary>
            ''' The PDF string of text, whose characters are bytes as ToUTF16String gives them.
            ''' </summary>
            Friend Shared Function GetSecureString(ByVal securityManager As PDFSecurityManager, ByVal objectID As Integer, ByVal generation As Integer, ByVal text As String) As String
                If text Is Nothing Then text = ""
                For Each c As Char In text
                    If AscW(c) > 255 Then
                        text = DateUtils.DateUtil.ToUTF16String(text)
                        Exit For
                    End If
                Next
                Return EncryptString(securityManager, objectID, generation, ToBytes(text))
            End Function

            ''' <summary>
            ''' The name of a key without its slash: characters outside ! to ~, delimiters and #
            ''' are written as #hh, so "My Key" gives My#20Key.
            ''' </summary>
            Friend Shared Function ConvertName(ByVal key As String) As String
                Dim sb As New StringBuilder
                For Each value As Byte In Encoding.UTF8.GetBytes(key)
                    If value < 33 OrElse value > 126 OrElse "#/()<>[]{}%".IndexOf(ChrW(value)) <> -1 Then
                        sb.Append("#"c).Append(value.ToString("X2"))
                    Else
                        sb.Append(ChrW(value))
                    End If
                Next
                Return sb.ToString()
            End Function

        End Class

    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.DateUtils

    Friend NotInheritable Class DateUtil

        Private Sub New()
        End Sub

        ''' <summary>
        ''' ASCII text as it is; other text as the bytes of UTF-16BE with its byte order mark, one
        ''' character for each byte, as PDF text strings hold it.
        ''' </summary>
        Friend Shared Function ToUTF16String(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Dim ascii As Boolean = True
            For Each c As Char In text
                If AscW(c) > 127 Then
                    ascii = False
                    Exit For
                End If
            Next
            If ascii Then Return text
            Dim sb As New StringBuilder(text.Length * 2 + 2)
            sb.Append(ChrW(&HFE)).Append(ChrW(&HFF))
            For Each value As Byte In Encoding.BigEndianUnicode.GetBytes(text)
                sb.Append(ChrW(value))
            Next
            Return sb.ToString()
        End Function

    End Class

End Namespace
