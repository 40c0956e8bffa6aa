Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' A stream as imported content keeps it: the data as stored (FoundBuffer) and the names of
    ''' its filters (HFilters, "" for none).
    ''' </summary>
    Friend Class PDFStreamEx
        Inherits PDFImportedStream

        Friend Sub New()
        End Sub

        Friend ReadOnly Property FoundBuffer() As Byte()
            Get
                Return Me.Contents
            End Get
        End Property

        Friend ReadOnly Property HFilters() As String
            Get
                Return Me.Filter
            End Get
        End Property

        Friend Sub setFoundStreamBuffer(ByVal data As Byte())
            Me.Contents = data
        End Sub

        Friend Sub setFilters(ByVal filters As String)
            Me.Filter = filters
        End Sub

    End Class

    ''' <summary>
    ''' Byte tests and the filters for the streams of imported content.
    ''' </summary>
    Friend NotInheritable Class PDFStreamUtility

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Decodes stored stream data through the filters named.
        ''' </summary>
        Friend Shared Function FilterStream(ByVal data As Byte(), ByVal filters As String) As Byte()
            Return PDFObjectsFunctions.DecodeData(data, filters)
        End Function

        ''' <summary>
        ''' Encodes data for storing with /FlateDecode, encrypted for the object when a security
        ''' manager is given.
        ''' </summary>
        Friend Shared Function FilterStream(ByVal data As Byte(), ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objNum As Integer) As Byte()
            Return PDFObjectsFunctions.FlateEncode(data, securityManager, objNum)
        End Function

        Friend Shared Function IsWhiteSpace(ByVal b As Byte) As Boolean
            Return PDFParser.IsWhitespace(b)
        End Function

        ''' <summary>
        ''' True for a delimiter, a byte that ends a token as whitespace does.
        ''' </summary>
        Friend Shared Function IsOfType_w(ByVal b As Byte) As Boolean
            Return PDFParser.IsDelimiter(b)
        End Function

    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items

    ''' <summary>
    ''' A resource entry as imported content reads it: ObjString is the name ("/F1"),
    ''' ImportedObject the copied object.
    ''' </summary>
    Friend Class PDFNameObject
        Inherits PDFImportedReference

        Friend Sub New(ByVal name As String, ByVal value As PDFImportedObject)
            MyBase.New(name, value)
        End Sub

        Friend ReadOnly Property ObjString() As String
            Get
                Return Me.ReferenceName
            End Get
        End Property

        Friend ReadOnly Property ImportedObject() As PDFImportedObject
            Get
                Return Me.ReferedObject
            End Get
        End Property

    End Class

End Namespace
