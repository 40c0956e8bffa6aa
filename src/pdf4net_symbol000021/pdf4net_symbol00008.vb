Namespace pdf4net_symbol000021
    ''' <summary>
    ''' StringTokenizer under the name its callers use: pdf4net_symbol00001 returns the next token.
    ''' </summary>
    Friend Class pdf4net_symbol00008
        Inherits StringTokenizer

        Friend Sub New(ByVal data As String)
            MyBase.New(data)
        End Sub

        Friend Sub New(ByVal data As String, ByVal separator As Char)
            MyBase.New(data, separator)
        End Sub

        Friend Sub New(ByVal data As String, ByVal separators() As Char)
            MyBase.New(data, separators)
        End Sub

        Friend Function pdf4net_symbol00001() As String
            Return Me.NextToken()
        End Function
    End Class
End Namespace
