Namespace pdf4net_symbol000021
''' <summary>
''' Splits a string into tokens on a set of separator characters, by default tab, space, CR and LF.
''' </summary>
Friend Class StringTokenizer
    Private data As String
    Private idx As Integer
    Private seps() As Char

    Friend Sub New(ByVal data As String)
        Me.data = data
        Me.idx = 0
        Me.seps = New Char() {ChrW(9), ChrW(32), ChrW(13), ChrW(10)}
    End Sub

    Friend Sub New(ByVal data As String, ByVal separator As Char)
        Me.data = data
        Me.idx = 0
        Me.seps = New Char() {separator}
    End Sub

    Friend Sub New(ByVal data As String, ByVal separators() As Char)
        Me.data = data
        Me.idx = 0
        Me.seps = separators
    End Sub

    ''' <summary>
    ''' Skips leading separators and returns the text up to the next one, leaving idx on that
    ''' separator for the next call to skip. For "a  b" it returns "a", then "b", then "" once the
    ''' string is used up.
    ''' </summary>
    Friend Function NextToken() As String
        Dim st As String = data.Substring(idx)
        Dim rest As String = st.TrimStart(seps)
        Dim skippedLength As Integer = st.Length - rest.Length
        Dim res As String = ""
        Dim separatorIndex As Integer = rest.IndexOfAny(seps)
        If separatorIndex = -1 Then
            idx = idx + rest.Length + skippedLength
            res = rest.Trim()
        Else
            res = rest.Substring(0, separatorIndex)
            idx = idx + separatorIndex + skippedLength
        End If
        Return res
    End Function
End Class
End Namespace
