' Wraps one PDF name as text. ToString returns NameValue exactly as stored, and the stream
' override passes that same text to pdf4net_symbol00004. No slash or escaping is added, so any
' leading slash must already be part of the stored value.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol000041
Friend Class PdfName
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008

	''' <summary>
	''' The parameterless constructor leaves NameValue as Nothing until it is set, for example by
	''' PdfDictionary.SetName.
	''' </summary>
	Sub New()
	End Sub

	Sub New(ByVal _value As String)
        Me._nameValue = _value
	End Sub
#Region "Properties"
    Private _nameValue As String
    Public Property NameValue() As String
        Get
            Return Me._nameValue
        End Get
        Set(ByVal value As String)
            Me._nameValue = value
        End Set
    End Property
#End Region

#Region "object override methods"
    Public Overloads Overrides Function ToString() As String
        Return Me._nameValue
    End Function
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        Me.pdf4net_symbol00004(stream, Me.ToString())
    End Sub
#End Region


End Class
End Namespace
