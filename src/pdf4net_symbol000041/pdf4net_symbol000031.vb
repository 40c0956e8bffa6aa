' Holds a text fragment with a size and a willMaintain flag; wordCount counts spaces in text, so
' "a b c" gives 2 and an empty string gives 0.
Namespace pdf4net_symbol000041
    Friend Class pdf4net_symbol000031

#Region "methods"

        Friend ReadOnly Property wordCount() As Integer
            Get
                Dim wordCountValue As Integer = 0
                Dim index As Integer = 0
                While index < text.Length
                    If text(index) = " "c Then
                        wordCountValue += 1
                    End If
                    index += 1
                End While
                Return wordCountValue
            End Get
        End Property

#End Region

        Friend text As String = ""

        Friend size As Integer
        Friend willMaintain As Boolean

    End Class
End Namespace
