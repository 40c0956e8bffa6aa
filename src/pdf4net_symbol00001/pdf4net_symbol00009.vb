Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.Util

Namespace pdf4net_symbol00001
    ''' <summary>
    ''' Shared helpers the writers use for PDF strings and names: text to bytes, the string and
    ''' hex string forms, encrypted with the document's security manager (PDFUtil does that).
    ''' </summary>
    Friend NotInheritable Class pdf4net_symbol00009

        Private Sub New()
        End Sub

#Region "Text"

        ''' <summary>
        ''' Bytes of a PDF text string: one byte a character, or UTF-16BE behind FE FF when a
        ''' character needs it.
        ''' </summary>
        Public Shared Function pdf4net_symbol00001(ByVal text As String) As Byte()
            If text Is Nothing Then text = ""
            Return PDFUtil.StringToUnicodeBytes(text)
        End Function

        ''' <summary>
        ''' Bytes of a PDF text string, always UTF-16BE behind FE FF.
        ''' </summary>
        Public Shared Function pdf4net_symbol00002(ByVal text As String) As Byte()
            If text Is Nothing Then text = ""
            Dim chars As Byte() = Encoding.BigEndianUnicode.GetBytes(text)
            Dim result(chars.Length + 1) As Byte
            result(0) = &HFE
            result(1) = &HFF
            Array.Copy(chars, 0, result, 2, chars.Length)
            Return result
        End Function

        ''' <summary>
        ''' True when the name is empty, so the caller has to make one up.
        ''' </summary>
        Public Shared Function dwn(ByVal name As String) As Boolean
            Return name Is Nothing OrElse name.Trim().Length = 0
        End Function

        ''' <summary>
        ''' A PDF name for the text: "application/pdf" gives "/application#2Fpdf". Delimiters,
        ''' whitespace, '#' and bytes outside 33..126 are written as #XX.
        ''' </summary>
        Public Shared Function dwh(ByVal text As String) As String
            If text Is Nothing Then Return "/"
            Return "/" & GARSALIX.Components.PDF4NET.PdfUtils.PdfStringUtil.ConvertName(text)
        End Function

#End Region

#Region "String objects"

        ''' <summary>
        ''' The literal string (...) of the bytes, encrypted for the object first. Only ASCII is
        ''' written: ( ) \ get a backslash, other bytes below 32 or above 126 an octal escape.
        ''' </summary>
        Public Shared Function dwd(ByVal securityManager As PDFSecurityManager, ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As String
            If data Is Nothing Then data = New Byte() {}
            data = PDFUtil.EncryptBytes(securityManager, objNum, genNum, data)
            Dim sb As New StringBuilder(data.Length + 2)
            sb.Append("("c)
            For Each b As Byte In data
                Select Case b
                    Case Asc("("c), Asc(")"c), Asc("\"c)
                        sb.Append("\"c).Append(ChrW(b))
                    Case 10
                        sb.Append("\n")
                    Case 13
                        sb.Append("\r")
                    Case 9
                        sb.Append("\t")
                    Case 32 To 126
                        sb.Append(ChrW(b))
                    Case Else
                        sb.Append("\"c).Append(Convert.ToString(b, 8).PadLeft(3, "0"c))
                End Select
            Next
            sb.Append(")"c)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The hex string &lt;...&gt; of the bytes, encrypted for the object first.
        ''' </summary>
        Public Shared Function dwe(ByVal securityManager As PDFSecurityManager, ByVal objNum As Integer, ByVal genNum As Integer, ByVal data As Byte()) As String
            If data Is Nothing Then data = New Byte() {}
            Return pdf4net_symbol00001(PDFUtil.EncryptBytes(securityManager, objNum, genNum, data), False)
        End Function

        ''' <summary>
        ''' The hex string &lt;...&gt; of the bytes as they are; with lineBreaks a line feed
        ''' follows every 32 bytes.
        ''' </summary>
        Public Shared Function pdf4net_symbol00001(ByVal data As Byte(), ByVal lineBreaks As Boolean) As String
            Dim sb As New StringBuilder(data.Length * 2 + 2)
            sb.Append("<"c)
            For i As Integer = 0 To data.Length - 1
                sb.Append(data(i).ToString("X2", CultureInfo.InvariantCulture))
                If lineBreaks AndAlso (i + 1) Mod 32 = 0 AndAlso i < data.Length - 1 Then
                    sb.Append(ControlChars.Lf)
                End If
            Next
            sb.Append(">"c)
            Return sb.ToString()
        End Function

#End Region

    End Class
End Namespace
