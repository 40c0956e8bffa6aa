' Holds a reference to another object by number and generation. ToString produces the text
' "ObjectId Generation R", and the stream override passes that same text to pdf4net_symbol00004.
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00006
Friend Class PdfIndirectReference
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008
	''' <summary>
	''' Leaves both values at 0, which renders as "0 0 R" until they are set.
	''' </summary>
	Public Sub New()

	End Sub
	''' <summary>
	''' Takes the object number first and the generation second, and stores both without checks.
	''' </summary>
	Sub New(ByVal refObjectId As Integer, ByVal refSeqNo As Integer)
		_objectId = refObjectId
		_generation = refSeqNo
	End Sub

#Region "Properties"
    Private _objectId As Integer
    Public Property ObjectId() As Integer
        Get
            Return Me._objectId
        End Get
        Set(ByVal value As Integer)
            Me._objectId = value
        End Set
    End Property
    Private _generation As Integer

    Public Property Generation() As Integer
        Get
            Return Me._generation
        End Get
        Set(ByVal value As Integer)
            Me._generation = value
        End Set
    End Property

#End Region


#Region "object override methods"
    Public Overloads Overrides Function ToString() As String
        ' Invariant culture keeps the numbers in plain digits; ObjectId 12 with Generation 0 gives
        ' "12 0 R".
        Return String.Format(CultureInfo.InvariantCulture, "{0} {1} R", Me._objectId, Me._generation)
    End Function
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        Me.pdf4net_symbol00004(stream, Me.ToString())
    End Sub
#End Region

End Class
End Namespace
