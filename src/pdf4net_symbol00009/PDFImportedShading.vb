' Carries the entries of a PDF shading read from an imported document and writes them back out: a
' dictionary object, followed by a stream when Data is set. Fields come in groups, one group per
' shading type from 1 to 7. Integer fields use -1 and string fields use the empty string to mean
' absent, and both write paths leave such entries out. AssignObjectID, SaveObject,
' pdf4net_symbol00003 and pdf4net_symbol00004 handle the dependents (color space, single function,
' function list) before this object, so every reference the dictionary writes names an object
' already handled. pdf4net_symbol00003 and SaveObject build identical text; SaveObject
' additionally records the byte length in the document's cross-reference list.
Namespace pdf4net_symbol00009
Friend Class PDFImportedShading
    Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

    ''' <summary>
    ''' Creates an empty shading. Every field keeps its unset value (-1, the empty string or
    ''' Nothing) until its property is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Raw stream bytes. When Nothing, no /Length, stream or endstream is written, and the object
    ''' ends right after its dictionary.
    ''' </summary>
    Private m_data() As Byte
    Public Property Data() As Byte()
        Get
            Return Me.m_data
        End Get
        Set(ByVal value As Byte())
            Me.m_data = value
        End Set
    End Property
    ''' <summary>
    ''' Like every string field here, written verbatim after its key when not empty, so the text
    ''' must already be in PDF syntax, for example a name with its slash.
    ''' </summary>
    Private m_filter As String = ""
    Public Property Filter() As String
        Get
            Return m_filter
        End Get
        Set(ByVal value As String)
            m_filter = value
        End Set
    End Property
    ''' <summary>
    ''' Written as /DecodeParms for any shading type whenever it is not the empty string.
    ''' </summary>
    Private m_decodeParms As String = ""
    Public Property DecodeParms() As String
        Get
            Return m_decodeParms
        End Get
        Set(ByVal value As String)
            m_decodeParms = value
        End Set
    End Property
    ''' <summary>
    ''' -1 means unset: /ShadingType is left out and none of the type 1 to 7 blocks runs. Any other
    ''' value outside 1 to 7 writes /ShadingType but no type-specific keys.
    ''' </summary>
    Private m_shadingType As Integer = -1

    Public Property ShadingType() As Integer
        Get
            Return m_shadingType
        End Get
        Set(ByVal value As Integer)
            m_shadingType = value
        End Set
    End Property
    ''' <summary>
    ''' Families /DeviceGray, /DeviceRGB and /DeviceCMYK are written inline as a name. Any other
    ''' family is written as its own object and referenced by number, and only those non-device
    ''' color spaces are numbered, counted, written and saved along with this shading.
    ''' </summary>
    Private m_colorSpace As Global.pdf4net_symbol000031.pdf4net_symbol00010
    Public Property ColorSpace() As Global.pdf4net_symbol000031.pdf4net_symbol00010
        Get
            Return m_colorSpace
        End Get
        Set(ByVal value As Global.pdf4net_symbol000031.pdf4net_symbol00010)
            Me.m_colorSpace = value
        End Set
    End Property

    ''' <summary>
    ''' Background, BBox and AntiAlias apply to every shading type. They are written ahead of the
    ''' type blocks whenever they are not empty.
    ''' </summary>
    Private m_background As String = ""
    Public Property Background() As String
        Get
            Return Me.m_background
        End Get
        Set(ByVal value As String)
            Me.m_background = value
        End Set
    End Property
    Private m_bbox As String = ""
    Public Property BBox() As String
        Get
            Return m_bbox
        End Get
        Set(ByVal value As String)
            m_bbox = value
        End Set
    End Property
    Private m_antiAlias As String = ""
    Public Property AntiAlias() As String
        Get
            Return m_antiAlias
        End Get
        Set(ByVal value As String)
            m_antiAlias = value
        End Set
    End Property
    ''' <summary>
    ''' Single function. It is referenced by /Function only inside the type 1 to 7 blocks. With any
    ''' other type it is still numbered and written, but no key in this dictionary points to it.
    ''' </summary>
    Private m_function As GARSALIX.Components.PDF4NET.Functions.PDFFunction
    Public Property [Function]() As GARSALIX.Components.PDF4NET.Functions.PDFFunction
        Get
            Return m_function
        End Get
        Set(ByVal value As GARSALIX.Components.PDF4NET.Functions.PDFFunction)
            m_function = value
        End Set
    End Property
    ''' <summary>
    ''' Function list, written as a /Function array of references for any shading type when it holds
    ''' at least one entry. Each entry is numbered, counted and saved exactly like the single
    ''' function.
    ''' </summary>
    Private m_functions As GARSALIX.Components.PDF4NET.Functions.PDFFunctions
    Public Property Functions() As GARSALIX.Components.PDF4NET.Functions.PDFFunctions
        Get
            Return m_functions
        End Get
        Set(ByVal value As GARSALIX.Components.PDF4NET.Functions.PDFFunctions)
            m_functions = value
        End Set
    End Property

    ''' <summary>
    ''' Source of /Domain for type 1 only. Types 2 and 3 write the same key from DomainT2 and
    ''' DomainT3.
    ''' </summary>
    Private m_domain As String = ""
    Public Property Domain() As String
        Get
            Return Me.m_domain
        End Get
        Set(ByVal value As String)
            Me.m_domain = value
        End Set
    End Property
    ''' <summary>
    ''' Type 1 only; written verbatim as /Matrix right after the domain.
    ''' </summary>
    Private m_matrix As String = ""
    Public Property Matrix() As String
        Get
            Return m_matrix
        End Get
        Set(ByVal value As String)
            m_matrix = value
        End Set
    End Property

    Private m_domainT2 As String = ""
    Public Property DomainT2() As String
        Get
            Return m_domainT2
        End Get
        Set(ByVal value As String)
            m_domainT2 = value
        End Set
    End Property
    ''' <summary>
    ''' Written verbatim as /Coords in the type 2 block only; CoordsT3 fills the same key for type
    ''' 3.
    ''' </summary>
    Private m_coordsT2 As String = ""
    Public Property CoordsT2() As String
        Get
            Return m_coordsT2
        End Get
        Set(ByVal value As String)
            m_coordsT2 = value
        End Set
    End Property
    ''' <summary>
    ''' Written as /Extend for type 2. The T2 and T3 groups are separate fields, so changing
    ''' ShadingType between 2 and 3 does not carry values across.
    ''' </summary>
    Private m_extendT2 As String = ""
    Public Property ExtendT2() As String
        Get
            Return m_extendT2
        End Get
        Set(ByVal value As String)
            m_extendT2 = value
        End Set
    End Property

    Private m_domainT3 As String = ""
    Public Property DomainT3() As String
        Get
            Return m_domainT3
        End Get
        Set(ByVal value As String)
            m_domainT3 = value
        End Set
    End Property
    Private m_coordsT3 As String = ""
    Public Property CoordsT3() As String
        Get
            Return m_coordsT3
        End Get
        Set(ByVal value As String)
            m_coordsT3 = value
        End Set
    End Property
    Private m_extendT3 As String = ""
    Public Property ExtendT3() As String
        Get
            Return m_extendT3
        End Get
        Set(ByVal value As String)
            m_extendT3 = value
        End Set
    End Property

    ''' <summary>
    ''' The integer mesh fields skip only -1, so a value of 0 is still written, e.g.
    ''' /BitsPerCoordinate 0.
    ''' </summary>
    Private m_bitsPerCoordinateT4 As Integer = -1
    Public Property BitsPerCoordinateT4() As Integer
        Get
            Return m_bitsPerCoordinateT4
        End Get
        Set(ByVal value As Integer)
            m_bitsPerCoordinateT4 = value
        End Set
    End Property
    Private m_bitsPerComponentT4 As Integer = -1
    Public Property BitsPerComponentT4() As Integer
        Get
            Return m_bitsPerComponentT4
        End Get
        Set(ByVal value As Integer)
            m_bitsPerComponentT4 = value
        End Set
    End Property
    ''' <summary>
    ''' Read by the type 4 block only. Types 6 and 7 use BitsPerFlagT6 and BitsPerFlagT7 for the
    ''' same /BitsPerFlag key.
    ''' </summary>
    Private m_bitsPerFlag As Integer = -1
    Public Property BitsPerFlag() As Integer
        Get
            Return m_bitsPerFlag
        End Get
        Set(ByVal value As Integer)
            m_bitsPerFlag = value
        End Set
    End Property
    Private m_decodeT4 As String = ""
    Public Property DecodeT4() As String
        Get
            Return m_decodeT4
        End Get
        Set(ByVal value As String)
            m_decodeT4 = value
        End Set
    End Property

    ''' <summary>
    ''' Type 5 group. It has no flag width; VerticesPerRow is written in its place.
    ''' </summary>
    Private m_bitsPerCoordinateT5 As Integer = -1
    Public Property BitsPerCoordinateT5() As Integer
        Get
            Return m_bitsPerCoordinateT5
        End Get
        Set(ByVal value As Integer)
            m_bitsPerCoordinateT5 = value
        End Set
    End Property
    Private m_bitsPerComponentT5 As Integer = -1
    Public Property BitsPerComponentT5() As Integer
        Get
            Return m_bitsPerComponentT5
        End Get
        Set(ByVal value As Integer)
            m_bitsPerComponentT5 = value
        End Set
    End Property
    ''' <summary>
    ''' Written as /VerticesPerRow only when ShadingType is 5 and the value is not -1.
    ''' </summary>
    Private m_verticesPerRow As Integer = -1
    Public Property VerticesPerRow() As Integer
        Get
            Return m_verticesPerRow
        End Get
        Set(ByVal value As Integer)
            m_verticesPerRow = value
        End Set
    End Property
    Private m_decodeT5 As String = ""
    Public Property DecodeT5() As String
        Get
            Return m_decodeT5
        End Get
        Set(ByVal value As String)
            m_decodeT5 = value
        End Set
    End Property

    ''' <summary>
    ''' Type 6 group. It is written under the same four keys as types 4 and 7 but from its own
    ''' fields.
    ''' </summary>
    Private m_bitsPerCoordinateT6 As Integer = -1
    Public Property BitsPerCoordinateT6() As Integer
        Get
            Return m_bitsPerCoordinateT6
        End Get
        Set(ByVal value As Integer)
            m_bitsPerCoordinateT6 = value
        End Set
    End Property
    Private m_bitsPerComponentT6 As Integer = -1
    Public Property BitsPerComponentT6() As Integer
        Get
            Return m_bitsPerComponentT6
        End Get
        Set(ByVal value As Integer)
            m_bitsPerComponentT6 = value
        End Set
    End Property
    Private m_bitsPerFlagT6 As Integer = -1
    Public Property BitsPerFlagT6() As Integer
        Get
            Return m_bitsPerFlagT6
        End Get
        Set(ByVal value As Integer)
            m_bitsPerFlagT6 = value
        End Set
    End Property
    Private m_decodeT6 As String = ""
    Public Property DecodeT6() As String
        Get
            Return m_decodeT6
        End Get
        Set(ByVal value As String)
            m_decodeT6 = value
        End Set
    End Property


    ''' <summary>
    ''' Type 7 group, mirroring the type 6 fields one for one.
    ''' </summary>
    Private m_bitsPerCoordinateT7 As Integer = -1
    Public Property BitsPerCoordinateT7() As Integer
        Get
            Return m_bitsPerCoordinateT7
        End Get
        Set(ByVal value As Integer)
            m_bitsPerCoordinateT7 = value
        End Set
    End Property
    Private m_bitsPerComponentT7 As Integer = -1
    Public Property BitsPerComponentT7() As Integer
        Get
            Return m_bitsPerComponentT7
        End Get
        Set(ByVal value As Integer)
            m_bitsPerComponentT7 = value
        End Set
    End Property
    Private m_bitsPerFlagT7 As Integer = -1
    Public Property BitsPerFlagT7() As Integer
        Get
            Return m_bitsPerFlagT7
        End Get
        Set(ByVal value As Integer)
            m_bitsPerFlagT7 = value
        End Set
    End Property
    Private m_decodeT7 As String = ""
    Public Property DecodeT7() As String
        Get
            Return m_decodeT7
        End Get
        Set(ByVal value As String)
            m_decodeT7 = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' cur is passed by reference to every child write and to the base call, so any change they
    ''' make to it reaches the caller.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef cur As Integer)
        ' Returns when this object was already written to this same stream; writing to another
        ' stream proceeds again.
        If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is stream Then Return
        ' Device families are written inline by name further down, so only other color spaces are
        ' written here as separate objects. The color space holds this object's document only for
        ' the length of its own write.
        If Not Me.ColorSpace Is Nothing AndAlso Me.ColorSpace.Family <> "/DeviceGray" AndAlso Me.ColorSpace.Family <> "/DeviceRGB" AndAlso Me.ColorSpace.Family <> "/DeviceCMYK" Then
            Me.ColorSpace.SourceDocument = document
            Me.ColorSpace.pdf4net_symbol00003(stream, cur)
            CType(Me.ColorSpace, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).SourceDocument = Nothing
        End If

        If Not Me.[Function] Is Nothing Then
            ' The function receives the document before its write and Nothing after it, so it
            ' holds the document only while it is being written.
            Me.[Function].pdf4net_symbol00001(document)
            Me.[Function].pdf4net_symbol00003(stream, cur)
            Me.[Function].pdf4net_symbol00001(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
        End If

        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            ' Each list entry goes through the same attach, write and detach sequence as the
            ' single function.
            Do While i < Me.Functions.Count
                Me.Functions(i).pdf4net_symbol00001(document)
                Me.Functions(i).pdf4net_symbol00003(stream, cur)
                Me.Functions(i).pdf4net_symbol00001(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
                i += 1
            Loop
        End If
        MyBase.pdf4net_symbol00003(stream, cur)

        Dim encodedData As Byte() = Me.Data

        If encodedData IsNot Nothing Then
            ' Data is passed through EncryptBytes with this object's number and generation 0.
            ' /Length below is taken from the result of that call, so it matches the bytes
            ' actually written to the stream.
            encodedData = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(document.SecurityManager, CInt(objectID), 0, encodedData)
        End If

        ' The dictionary is built only after all dependents are written, so each non-inline
        ' reference it contains names an object already in the stream.
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + "<<" + ControlChars.Lf, objectID)

        If Me.ShadingType <> -1 Then
            sb.AppendFormat("/ShadingType {0}" + ControlChars.Lf, Me.ShadingType)
        End If

        ' A device family writes its name directly, e.g. /ColorSpace /DeviceRGB. Any other family
        ' writes its object number, e.g. /ColorSpace 12 0 R.
        If Not Me.ColorSpace Is Nothing Then
            If Me.ColorSpace.Family = "/DeviceGray" OrElse Me.ColorSpace.Family = "/DeviceRGB" OrElse Me.ColorSpace.Family = "/DeviceCMYK" Then
                sb.AppendFormat("/ColorSpace {0}" + ControlChars.Lf, Me.ColorSpace.Family)
            Else
                sb.AppendFormat("/ColorSpace {0} 0 R" + ControlChars.Lf, CType(Me.ColorSpace, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' String.Equals against "" leaves out empty strings only. A Nothing value is not equal to
        ' "" and writes the key with nothing after it.
        If Not String.Equals(Me.Filter, "") Then
            sb.AppendFormat("/Filter {0}" + ControlChars.Lf, Me.Filter)
        End If
        ' /Length appears only when a stream follows.
        If encodedData IsNot Nothing Then
            sb.AppendFormat("/Length {0}" + ControlChars.Lf, encodedData.Length)
        End If
        If Not String.Equals(Me.Background, "") Then
            sb.AppendFormat("/Background {0}" + ControlChars.Lf, Me.Background)
        End If
        If Not String.Equals(Me.BBox, "") Then
            sb.AppendFormat("/BBox {0}" + ControlChars.Lf, Me.BBox)
        End If
        If Not String.Equals(Me.AntiAlias, "") Then
            sb.AppendFormat("/AntiAlias {0}" + ControlChars.Lf, Me.AntiAlias)
        End If
        If Not String.Equals(Me.DecodeParms, "") Then
            sb.AppendFormat("/DecodeParms {0}" + ControlChars.Lf, Me.DecodeParms)
        End If
        ' One "N 0 R" reference per entry, each with a trailing space. For example, two functions
        ' numbered 8 and 9 give /Function [8 0 R 9 0 R ].
        If Not Me.Functions Is Nothing AndAlso Me.Functions.Count > 0 Then
            sb.Append("/Function [")

            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                sb.AppendFormat("{0} 0 R ", CType(Me.Functions(i), GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
                i += 1
            Loop
            sb.Append("]" + ControlChars.Lf)
        End If
        ' At most one of the following type blocks matches a given ShadingType, each reading its
        ' own field group. Every block in 1 to 7 ends with the single function reference when one
        ' is set.
        If Me.ShadingType = 1 Then
            If Not String.Equals(Me.Domain, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.Domain)
            End If
            If Not String.Equals(Me.Matrix, "") Then
                sb.AppendFormat("/Matrix {0}" + ControlChars.Lf, Me.Matrix)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' Types 2 and 3 write the same keys, /Domain, /Coords and /Extend, each taken from its own
        ' T2 or T3 field.
        If Me.ShadingType = 2 Then
            If Not String.Equals(Me.DomainT2, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.DomainT2)
            End If
            If Not String.Equals(Me.CoordsT2, "") Then
                sb.AppendFormat("/Coords {0}" + ControlChars.Lf, Me.CoordsT2)
            End If
            If Not String.Equals(Me.ExtendT2, "") Then
                sb.AppendFormat("/Extend {0}" + ControlChars.Lf, Me.ExtendT2)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        If Me.ShadingType = 3 Then
            If Not String.Equals(Me.DomainT3, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.DomainT3)
            End If
            If Not String.Equals(Me.CoordsT3, "") Then
                sb.AppendFormat("/Coords {0}" + ControlChars.Lf, Me.CoordsT3)
            End If
            If Not String.Equals(Me.ExtendT3, "") Then
                sb.AppendFormat("/Extend {0}" + ControlChars.Lf, Me.ExtendT3)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' The mesh types 4 to 7 write their integer entries only when not -1, and /Decode only
        ' when not empty.
        If Me.ShadingType = 4 Then
            If Me.BitsPerCoordinateT4 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT4)
            End If
            If Me.BitsPerComponentT4 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT4)
            End If
            If Me.BitsPerFlag <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlag)
            End If
            If Not String.Equals(Me.DecodeT4, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT4)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' For type 5 the third integer entry is /VerticesPerRow rather than a flag width.
        If Me.ShadingType = 5 Then
            If Me.BitsPerCoordinateT5 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT5)
            End If
            If Me.BitsPerComponentT5 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT5)
            End If
            If Me.VerticesPerRow <> -1 Then
                sb.AppendFormat("/VerticesPerRow {0}" + ControlChars.Lf, Me.VerticesPerRow)
            End If

            If Not String.Equals(Me.DecodeT5, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT5)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If

        If Me.ShadingType = 6 Then
            If Me.BitsPerCoordinateT6 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT6)
            End If
            If Me.BitsPerComponentT6 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT6)
            End If
            If Me.BitsPerFlagT6 <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlagT6)
            End If
            If Not String.Equals(Me.DecodeT6, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT6)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If

        If Me.ShadingType = 7 Then
            If Me.BitsPerCoordinateT7 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT7)
            End If
            If Me.BitsPerComponentT7 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT7)
            End If
            If Me.BitsPerFlagT7 <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlagT7)
            End If
            If Not String.Equals(Me.DecodeT7, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT7)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' The dictionary closes before the stream keyword. endobj follows the stream, or follows
        ' the dictionary directly when Data is Nothing.
        sb.Append(">>" + ControlChars.Lf)
        writeStringToStream(stream, sb.ToString())


        If encodedData IsNot Nothing Then
            ' The stream bytes are framed by line feeds. For example, 4 bytes of data give /Length
            ' 4, and the line feed before endstream is not counted in that length.
            writeStringToStream(stream, "stream" + ControlChars.Lf)
            stream.Write(encodedData, 0, encodedData.Length)
            writeStringToStream(stream, ControlChars.Lf + "endstream" + ControlChars.Lf)
        End If

        writeStringToStream(stream, "endobj" + ControlChars.Lf)
    End Sub

    ''' <summary>
    ''' Forwards pdf4net_symbol00004 to the same dependents the write path handles, using the same
    ''' device-family test, and then calls the base class.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
        If Not Me.ColorSpace Is Nothing AndAlso Me.ColorSpace.Family <> "/DeviceGray" AndAlso Me.ColorSpace.Family <> "/DeviceRGB" AndAlso Me.ColorSpace.Family <> "/DeviceCMYK" Then
            Me.ColorSpace.pdf4net_symbol00004(stream)
        End If
        If Not Me.[Function] Is Nothing Then
            Me.[Function].pdf4net_symbol00004(stream)
        End If

        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                Me.Functions(i).pdf4net_symbol00004(stream)
                i += 1
            Loop
        End If

        MyBase.pdf4net_symbol00004(stream)
    End Sub

    ''' <summary>
    ''' Counts dependents not yet counted for numberingID: each one adds one for itself plus
    ''' whatever its own count returns. Example: a non-device color space returning 0, an uncounted
    ''' single function returning 0, and a two-entry list with one entry already counted give 1 + 1
    ''' + 1 = 3.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal numberingID As Guid) As Integer
        Dim count As Integer = 0
        ' The color space is checked with isObjectSavedToStream, while the functions are checked
        ' with _IsCounted. Device families never add to the count because they are written inline.
        If Not Me.ColorSpace Is Nothing AndAlso Me.ColorSpace.Family <> "/DeviceGray" AndAlso Me.ColorSpace.Family <> "/DeviceRGB" AndAlso Me.ColorSpace.Family <> "/DeviceCMYK" AndAlso Not Me.ColorSpace.isObjectSavedToStream(numberingID) Then
            count += 1
            count += Me.ColorSpace.pdf4net_symbol00005(numberingID)
        End If
        If Not Me.[Function] Is Nothing AndAlso Not Me.[Function]._IsCounted(numberingID) Then
            count += 1
            count += Me.[Function].pdf4net_symbol00001(numberingID)
        End If
        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                If Not Me.Functions(i)._IsCounted(numberingID) Then
                    count += 1
                    count += Me.Functions(i).pdf4net_symbol00001(numberingID)
                End If
                i += 1
            Loop
        End If
        ' Marks this shading as counted once its dependents are tallied. The returned total does
        ' not include this object itself.
        isObjectCounted = True
        Return count
    End Function

    ''' <summary>
    ''' Calls the base first, then reaches every dependent. Unlike the other methods, this includes
    ''' device-family color spaces.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If Not Me.ColorSpace Is Nothing Then
            Me.ColorSpace.AssignObjectToFirstPage(firstPageID)
        End If

        If Not Me.[Function] Is Nothing Then
            Me.[Function].AssignObjectToFirstPage(firstPageID)
        End If

        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                Me.Functions(i).AssignObjectToFirstPage(firstPageID)
                i += 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Dependents take their IDs before the base call numbers this shading; all of them draw on the
    ''' same ByRef pdfObjectID.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

        If Not Me.ColorSpace Is Nothing AndAlso Me.ColorSpace.Family <> "/DeviceGray" AndAlso Me.ColorSpace.Family <> "/DeviceRGB" AndAlso Me.ColorSpace.Family <> "/DeviceCMYK" Then
            Me.ColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If Not Me.[Function] Is Nothing Then
            Me.[Function].AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                Me.Functions(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                i += 1
            Loop
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' A second call in the same save session returns at once, so the object and its dependents
        ' are written only once per session.
        If Me.IsSaved(doc.GetSaveSessionID()) Then Return
        ' Dependents are saved first with the same device-family filter, so every reference in the
        ' dictionary below names an object already saved.
        If Not Me.ColorSpace Is Nothing AndAlso Me.ColorSpace.Family <> "/DeviceGray" AndAlso Me.ColorSpace.Family <> "/DeviceRGB" AndAlso Me.ColorSpace.Family <> "/DeviceCMYK" Then
            Me.ColorSpace.SaveObject(doc, pdfStream)
        End If

        If Not Me.[Function] Is Nothing Then
            Me.[Function].SaveObject(doc, pdfStream)
        End If

        If Not Me.Functions Is Nothing Then
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                Me.Functions(i).SaveObject(doc, pdfStream)
                i += 1
            Loop
        End If

        MyBase.SaveObject(doc, pdfStream)

        Dim encodedData As Byte() = Me.Data

        If encodedData IsNot Nothing Then
            ' Same processing as the stream path, but using doc's security manager. /Length again
            ' reflects the returned bytes.
            encodedData = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, encodedData)
        End If

        ' The dictionary text built from here on matches pdf4net_symbol00003 entry for entry; only
        ' the writer and the cross-reference step differ.
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + "<<" + ControlChars.Lf, objectID)

        If Me.ShadingType <> -1 Then
            sb.AppendFormat("/ShadingType {0}" + ControlChars.Lf, Me.ShadingType)
        End If

        ' Device families again appear inline as names, non-device families as "N 0 R" references.
        If Not Me.ColorSpace Is Nothing Then
            If Me.ColorSpace.Family = "/DeviceGray" OrElse Me.ColorSpace.Family = "/DeviceRGB" OrElse Me.ColorSpace.Family = "/DeviceCMYK" Then
                sb.AppendFormat("/ColorSpace {0}" + ControlChars.Lf, Me.ColorSpace.Family)
            Else
                sb.AppendFormat("/ColorSpace {0} 0 R" + ControlChars.Lf, CType(Me.ColorSpace, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        If Not String.Equals(Me.Filter, "") Then
            sb.AppendFormat("/Filter {0}" + ControlChars.Lf, Me.Filter)
        End If
        If encodedData IsNot Nothing Then
            sb.AppendFormat("/Length {0}" + ControlChars.Lf, encodedData.Length)
        End If
        If Not String.Equals(Me.Background, "") Then
            sb.AppendFormat("/Background {0}" + ControlChars.Lf, Me.Background)
        End If
        If Not String.Equals(Me.BBox, "") Then
            sb.AppendFormat("/BBox {0}" + ControlChars.Lf, Me.BBox)
        End If
        If Not String.Equals(Me.AntiAlias, "") Then
            sb.AppendFormat("/AntiAlias {0}" + ControlChars.Lf, Me.AntiAlias)
        End If
        If Not String.Equals(Me.DecodeParms, "") Then
            sb.AppendFormat("/DecodeParms {0}" + ControlChars.Lf, Me.DecodeParms)
        End If
        ' The function list array is written regardless of ShadingType, while the single function
        ' reference stays inside the type blocks.
        If Not Me.Functions Is Nothing AndAlso Me.Functions.Count > 0 Then
            sb.Append("/Function [")
            Dim i As Integer = 0
            Do While i < Me.Functions.Count
                sb.AppendFormat("{0} 0 R ", CType(Me.Functions(i), GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
                i += 1
            Loop
            sb.Append("]" + ControlChars.Lf)
        End If
        ' The type 1 entries come from Domain, Matrix and the single function.
        If Me.ShadingType = 1 Then
            If Not String.Equals(Me.Domain, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.Domain)
            End If
            If Not String.Equals(Me.Matrix, "") Then
                sb.AppendFormat("/Matrix {0}" + ControlChars.Lf, Me.Matrix)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        If Me.ShadingType = 2 Then
            If Not String.Equals(Me.DomainT2, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.DomainT2)
            End If
            If Not String.Equals(Me.CoordsT2, "") Then
                sb.AppendFormat("/Coords {0}" + ControlChars.Lf, Me.CoordsT2)
            End If
            If Not String.Equals(Me.ExtendT2, "") Then
                sb.AppendFormat("/Extend {0}" + ControlChars.Lf, Me.ExtendT2)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        If Me.ShadingType = 3 Then
            If Not String.Equals(Me.DomainT3, "") Then
                sb.AppendFormat("/Domain {0}" + ControlChars.Lf, Me.DomainT3)
            End If
            If Not String.Equals(Me.CoordsT3, "") Then
                sb.AppendFormat("/Coords {0}" + ControlChars.Lf, Me.CoordsT3)
            End If
            If Not String.Equals(Me.ExtendT3, "") Then
                sb.AppendFormat("/Extend {0}" + ControlChars.Lf, Me.ExtendT3)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' The type 4 block reads BitsPerFlag, the field without a T4 suffix, for its flag width.
        If Me.ShadingType = 4 Then
            If Me.BitsPerCoordinateT4 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT4)
            End If
            If Me.BitsPerComponentT4 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT4)
            End If
            If Me.BitsPerFlag <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlag)
            End If
            If Not String.Equals(Me.DecodeT4, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT4)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        If Me.ShadingType = 5 Then
            If Me.BitsPerCoordinateT5 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT5)
            End If
            If Me.BitsPerComponentT5 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT5)
            End If
            If Me.VerticesPerRow <> -1 Then
                sb.AppendFormat("/VerticesPerRow {0}" + ControlChars.Lf, Me.VerticesPerRow)
            End If

            If Not String.Equals(Me.DecodeT5, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT5)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If

        ' The type 6 and 7 blocks follow the type 4 pattern, each with its own four fields.
        If Me.ShadingType = 6 Then
            If Me.BitsPerCoordinateT6 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT6)
            End If
            If Me.BitsPerComponentT6 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT6)
            End If
            If Me.BitsPerFlagT6 <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlagT6)
            End If
            If Not String.Equals(Me.DecodeT6, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT6)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If

        If Me.ShadingType = 7 Then
            If Me.BitsPerCoordinateT7 <> -1 Then
                sb.AppendFormat("/BitsPerCoordinate {0}" + ControlChars.Lf, Me.BitsPerCoordinateT7)
            End If
            If Me.BitsPerComponentT7 <> -1 Then
                sb.AppendFormat("/BitsPerComponent {0}" + ControlChars.Lf, Me.BitsPerComponentT7)
            End If
            If Me.BitsPerFlagT7 <> -1 Then
                sb.AppendFormat("/BitsPerFlag {0}" + ControlChars.Lf, Me.BitsPerFlagT7)
            End If
            If Not String.Equals(Me.DecodeT7, "") Then
                sb.AppendFormat("/Decode {0}" + ControlChars.Lf, Me.DecodeT7)
            End If
            If Not Me.[Function] Is Nothing Then
                sb.AppendFormat("/Function {0} 0 R" + ControlChars.Lf, CType(Me.[Function], GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber)
            End If
        End If
        ' Closes the dictionary only. The stream and endobj are written separately so that the raw
        ' bytes go straight to pdfStream.
        sb.Append(">>" + ControlChars.Lf)

        ' startPos is taken before the dictionary and endPos after endobj, so the length given to
        ' UpdateCrossRefList covers the dictionary, the stream and endobj together.
        Dim startPos As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)

        If encodedData IsNot Nothing Then
            WriteObjectToStream(pdfStream, "stream" + ControlChars.Lf)
            ' The bytes are written unchanged between the stream and endstream lines, so their
            ' count equals the /Length value written above.
            pdfStream.Write(encodedData, 0, encodedData.Length)
            WriteObjectToStream(pdfStream, ControlChars.Lf + "endstream" + ControlChars.Lf)
        End If

        WriteObjectToStream(pdfStream, "endobj" + ControlChars.Lf)
        Dim endPos As Long = pdfStream.Position
        doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
    End Sub
End Class
End Namespace
