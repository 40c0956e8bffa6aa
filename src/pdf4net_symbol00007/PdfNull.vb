' Represents the PDF null value and stores nothing. ToString gives "null", and the stream override
' passes that same text to pdf4net_symbol00004.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security


Namespace pdf4net_symbol00007
Friend Class PdfNull
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008

	Sub New()
		MyBase.New()
	End Sub

#Region "object override methods"
    Public Overloads Overrides Function ToString() As String
        Return "null"
    End Function
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        Me.pdf4net_symbol00004(stream, Me.ToString())
    End Sub
#End Region

End Class
End Namespace
