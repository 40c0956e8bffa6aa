Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00010
    ''' <summary>
    ''' A PDF boolean; ans holds its value.
    ''' </summary>
    Friend Class pdf4net_symbol00002
        Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008

        Public Sub New()
        End Sub

        Public Property ans() As Boolean

        Public Overrides Function ToString() As String
            Return If(Me.ans, "true", "false")
        End Function

        Public Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
            Me.pdf4net_symbol00004(stream, Me.ToString())
        End Sub

    End Class
End Namespace
