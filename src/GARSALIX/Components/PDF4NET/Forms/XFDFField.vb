Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents an XFDF field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class XFDFField
        ''' <summary>
        ''' Children is not set by the constructor and stays Nothing until assigned.
        ''' </summary>
        Private fieldName As String
        Private fieldValue As String
        Private childFields As XFDFFieldCollection

        ''' <summary>
        ''' Name and value are stored as given, and a Nothing value is allowed.
        ''' </summary>
        Friend Sub New(ByVal fieldName As String, ByVal fieldValue As String)
            Me.fieldName = fieldName
            Me.fieldValue = fieldValue
        End Sub

        ''' <summary>
        ''' Gets the name of this XFDF field.
        ''' </summary>
        Public Property Name() As String
            Get
                Return fieldName
            End Get
            Friend Set(ByVal value As String)
                fieldName = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the value of this XFDF field.
        ''' </summary>
        Public Property Value() As String
            Get
                Return fieldValue
            End Get
            Friend Set(ByVal value As String)
                fieldValue = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the child fields for this field.
        ''' </summary>
        Friend Property Children() As XFDFFieldCollection
            Get
                Return childFields
            End Get
            Set(ByVal value As XFDFFieldCollection)
                childFields = value
            End Set
        End Property
    End Class
End Namespace
