' Holds a PDF string as text, as bytes, or as both, and writes it as a literal in parentheses. On
' output, the text is first converted by pdf4net_symbol00009.pdf4net_symbol00001, and that result
' is replaced by BinaryValue when bytes are set. The data is then passed through
' PDFUtil.EncryptBytes with the position value as object number, and finally escaped byte by byte.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00010
Friend Class PdfString
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008
#Region "Constructors"
    Sub New()
    End Sub

    Sub New(ByVal _value As String)
        Me._stringValue = _value
    End Sub
    Sub New(ByVal binaryValue As Byte())
        Me._binaryValue = binaryValue
    End Sub
#End Region

#Region "Properties"
    Private _stringValue As String
    Public Property StringValue() As String
        Get
            Return Me._stringValue
        End Get
        Set(ByVal value As String)
            Me._stringValue = value
        End Set
    End Property
    Private _binaryValue As Byte()
    Public Property BinaryValue() As Byte()
        Get
            Return Me._binaryValue
        End Get
        Set(ByVal value As Byte())
            Me._binaryValue = value
        End Set
    End Property
#End Region

#Region "object override methods"
    ''' <summary>
    ''' Returns only the text, never the bytes, so a value set through SetBytes shows its old text
    ''' or Nothing.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return Me._stringValue
    End Function
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        ' The text conversion runs even when bytes are present; the bytes then replace its result.
        Dim data() As Byte = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me._stringValue)
        If Me._binaryValue IsNot Nothing Then
            data = Me._binaryValue
        End If

        ' position carries the object number passed down by the enclosing PdfIndirectObject
        ' through its dictionary.
        data = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(securityManager, CInt(position), 0, data)
        ' Line feed, carriage return, tab, bytes 8 and 12, the backslash and both parentheses are
        ' written as two-byte escapes, and every other byte goes out unchanged. For example, "a(b"
        ' followed by a line feed becomes (a\(b\n).
        stream.WriteByte(CByte(Asc("(")))
        For Each ch As Byte In data
            If ch = CByte(Asc(ControlChars.Lf)) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("n")))
            ElseIf ch = CByte(Asc(ControlChars.Cr)) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("r")))
            ElseIf ch = CByte(Asc(ControlChars.Tab)) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("t")))
            ElseIf ch = 8 Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("b")))
            ElseIf ch = 12 Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("f")))
            ElseIf ch = CByte(Asc("\")) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("\")))
            ElseIf ch = CByte(Asc("(")) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc("(")))
            ElseIf ch = CByte(Asc(")")) Then
                stream.WriteByte(CByte(Asc("\")))
                stream.WriteByte(CByte(Asc(")")))
            Else
                stream.WriteByte(ch)
            End If
        Next
        stream.WriteByte(CByte(Asc(")")))
    End Sub
#End Region

End Class
End Namespace
