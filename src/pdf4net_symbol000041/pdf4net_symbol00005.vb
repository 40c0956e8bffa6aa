Imports System.Text

Namespace pdf4net_symbol000041
    ''' <summary>
    ''' A dictionary as PDFSyntacticParser.ParseDictionary reads it: each key with its leading
    ''' slash ("/Type") maps to the raw bytes of its value ("/Page", "12 0 R", "[0 0 612 792]",
    ''' "&lt;&lt;...&gt;&gt;"). Keys keep the order they were read in; a repeated key replaces the
    ''' earlier value.
    ''' </summary>
    Friend Class pdf4net_symbol00005

        Private ReadOnly m_keys As New List(Of String)
        Private ReadOnly m_values As New Dictionary(Of String, Byte())(StringComparer.Ordinal)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets the value of a key.
        ''' </summary>
        Public Sub pdf4net_symbol00001(ByVal key As String, ByVal value As Byte())
            If Not m_values.ContainsKey(key) Then
                m_keys.Add(key)
            End If
            m_values(key) = value
        End Sub

        ''' <summary>
        ''' The raw value of a key, or Nothing when the key is absent.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal key As String) As Byte()
            Get
                Dim value As Byte() = Nothing
                If m_values.TryGetValue(key, value) Then Return value
                Return Nothing
            End Get
        End Property

        Public Function ContainsKey(ByVal key As String) As Boolean
            Return m_values.ContainsKey(key)
        End Function

        Public ReadOnly Property Keys() As List(Of String)
            Get
                Return m_keys
            End Get
        End Property

        ''' <summary>
        ''' The value of a key as text (names keep their slash), or "" when the key is absent.
        ''' </summary>
        Public Function GetText(ByVal key As String) As String
            Dim value As Byte() = Me.Item(key)
            If value Is Nothing Then Return ""
            Return Encoding.ASCII.GetString(value).Trim()
        End Function

    End Class
End Namespace
