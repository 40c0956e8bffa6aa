Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol000011

    ''' <summary>
    ''' This class represents Pattern dictionary.<br/> 
    ''' <br/> 
    ''' </summary>
    Friend Class pdf4net_symbol00006
        Inherits PDFImportedObject

        ''' <summary>
        ''' Unset markers: -1 for the numeric fields and "" for the string fields. A field still
        ''' holding its marker is left out of the dictionary, so a step of exactly -1 can never be
        ''' written.
        ''' </summary>
        Private _binaryData As Byte()
        Private _resources As Global.pdf4net_symbol00004.pdf4net_symbol000041
        Private _extGState As Global.pdf4net_symbol00004.pdf4net_symbol000031
        Private _shading As Global.pdf4net_symbol00009.pdf4net_symbol00010
        ''' <summary>
        ''' Written verbatim after /Filter, so it must include the leading slash of the name.
        ''' </summary>
        Private _filter As String = ""
        Private _name As String = ""
        Private _patternType As Int32 = -1
        Private _paintType As Int32 = -1
        Private _tilingType As Int32 = -1
        ''' <summary>
        ''' Written verbatim after /BBox, so it must already be a complete PDF array such as "[0 0
        ''' 10 10]".
        ''' </summary>
        Private _boundingBox As String = ""
        Private _xStep As Single = -1.0F
        Private _yStep As Single = -1.0F
        ''' <summary>
        ''' Written verbatim after /Matrix, so it must already be a complete six-number PDF array.
        ''' </summary>
        Private _matrix As String = ""

        ''' <summary>
        ''' Gets or sets the underlying binary stream as an array of bytes.
        ''' </summary>
        Property BinaryData As Byte()
            Get
                Return _binaryData
            End Get
            Set(ByVal Value As Byte())
                _binaryData = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the name of a decode filter.
        ''' </summary>
        Property Filter As String
            Get
                Return _filter
            End Get
            Set(ByVal Value As String)
                _filter = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the name by which this pattern is referenced in the resource dictionary 
        ''' of the content stream that invokes it.
        ''' </summary>
        Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a code identifying the kind of pattern.
        ''' </summary>
        Property PatternType As Int32
            Get
                Return _patternType
            End Get
            Set(ByVal Value As Int32)
                _patternType = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a code that determines how the pattern cell is to be painted.
        ''' </summary>
        Property PaintType As Int32
            Get
                Return _paintType
            End Get
            Set(ByVal Value As Int32)
                _paintType = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a code that controls adjustments to the spacing of tiles relative to the device pixel grid.
        ''' </summary>
        Property TilingType As Int32
            Get
                Return _tilingType
            End Get
            Set(ByVal Value As Int32)
                _tilingType = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the pattern's bounding box, represented as an array of four numbers giving the 
        ''' coordinates of the left, bottom, right, and top edge
        ''' </summary>
        Property BoundingBox As String
            Get
                Return _boundingBox
            End Get
            Set(ByVal Value As String)
                _boundingBox = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the horizontal spacing between pattern cells, measured in the patterns coordinate system.
        ''' </summary>
        Property XStep As Single
            Get
                Return _xStep
            End Get
            Set(ByVal Value As Single)
                _xStep = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the vertical spacing between pattern cells, measured in the patterns coordinate system.
        ''' </summary>
        Property YStep As Single
            Get
                Return _yStep
            End Get
            Set(ByVal Value As Single)
                _yStep = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the resource dictionary
        ''' </summary>
        Property Resources As Global.pdf4net_symbol00004.pdf4net_symbol000041
            Get
                Return _resources
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00004.pdf4net_symbol000041)
                _resources = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the pattern's transformation matrix
        ''' </summary>
        Property Matrix As String
            Get
                Return _matrix
            End Get
            Set(ByVal Value As String)
                _matrix = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the graphic state dictionary
        ''' </summary>
        Property ExtGState As Global.pdf4net_symbol00004.pdf4net_symbol000031
            Get
                Return _extGState
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00004.pdf4net_symbol000031)
                _extGState = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the shading dictionary
        ''' </summary>
        Property Shading As Global.pdf4net_symbol00009.pdf4net_symbol00010
            Get
                Return _shading
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00009.pdf4net_symbol00010)
                _shading = Value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef counter As Integer)
            ' A second call for the same stream returns here, so the pattern and its children are
            ' written only once per output stream. A different stream writes everything again.
            If isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            'Save Shading
            If _shading IsNot Nothing Then
                ' Each child is bound to this document only while it is written and unbound right
                ' after. Children go out before the pattern, so their object numbers already exist
                ' when the references below are built.
                _shading.pdf4net_symbol00006(document)
                _shading.pdf4net_symbol00003(pdfStream, counter)
                DirectCast(_shading, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            'Save Graphic State (only dictionary)
            If _extGState IsNot Nothing Then
                _extGState.pdf4net_symbol00006(document)
                _extGState.pdf4net_symbol00003(pdfStream, counter)
                DirectCast(_extGState, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            'Save resources
            If _resources IsNot Nothing Then
                _resources.pdf4net_symbol00006(document)
                ' Resources go through pdf4net_symbol00002 here, while shading and graphic state
                ' use pdf4net_symbol00003.
                _resources.pdf4net_symbol00002(pdfStream, counter)
                DirectCast(_resources, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            MyBase.pdf4net_symbol00003(pdfStream, counter)

            Dim bin As Byte() = _binaryData
            If bin IsNot Nothing Then
                ' The stream bytes are transformed with the document's security manager, keyed by
                ' this object's number and generation 0. This must happen before the dictionary is
                ' built, because /Length is the length of the transformed bytes, not of
                ' _binaryData.
                bin = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.document.SecurityManager, CInt(Me.objectID), 0, bin)
            End If

            Dim s As New System.Text.StringBuilder
            ' Every line ends in a bare line feed, Chr(10), so the byte layout is the same on
            ' every platform.
            s.AppendFormat("{0} 0 obj" & Chr(10) & "<<" & Chr(10) & "/Type /Pattern" & Chr(10), Me.objectID)
            ' PaintType, TilingType, XStep and YStep only make sense for a tiling pattern. They
            ' are emitted whenever set, whatever PatternType holds.
            If Me._patternType <> -1 Then
                s.AppendFormat("/PatternType {0}" & Chr(10), Me._patternType)
            End If
            If Me._paintType <> -1 Then
                s.AppendFormat("/PaintType {0}" & Chr(10), Me._paintType)
            End If
            If Me._tilingType <> -1 Then
                s.AppendFormat("/TilingType {0}" & Chr(10), Me._tilingType)
            End If
            If Me._boundingBox <> "" Then
                s.AppendFormat("/BBox {0}" & Chr(10), Me._boundingBox)
            End If
            If Me._xStep <> -1.0F Then
                s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/XStep {0}" & Chr(10), Me._xStep)
            End If
            If Me._yStep <> -1.0F Then
                s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/YStep {0}" & Chr(10), Me._yStep)
            End If
            If Me._matrix <> "" Then
                s.AppendFormat("/Matrix {0}" & Chr(10), Me._matrix)
            End If
            'Resources & Shading dictionaries + Graphic state dictionary
            If _resources IsNot Nothing Then
                ' Referenced objects are assumed to be generation 0. The number comes from each
                ' child's own pdf4net_symbol00001, so AssignObjectID must have run on the children
                ' first.
                s.AppendFormat("/Resources {0} 0 R" & Chr(10), DirectCast(_resources, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._shading IsNot Nothing Then
                s.AppendFormat("/Shading {0} 0 R" & Chr(10), DirectCast(_shading, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._extGState IsNot Nothing Then
                s.AppendFormat("/ExtGState {0} 0 R" & Chr(10), DirectCast(_extGState, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._filter <> "" Then
                s.AppendFormat("/Filter {0}" & Chr(10), Me._filter)
            End If
            ' /Length is always paired with the stream body written below. With data it holds the
            ' transformed byte count. For a tiling pattern (PatternType 1) with no data it is 0,
            ' matching the empty stream/endstream pair. Any other type without data gets neither.
            If bin IsNot Nothing Then
                s.AppendFormat("/Length {0}" & Chr(10), bin.Length)
            ElseIf _patternType = 1 Then
                s.Append("/Length 0" & Chr(10))
            End If
            s.Append(">>" & Chr(10))

            writeStringToStream(pdfStream, s.ToString())

            'stream
            If Me._binaryData IsNot Nothing Then
                writeStringToStream(pdfStream, "stream" & Chr(10))
                pdfStream.Write(bin, 0, bin.Length)
                writeStringToStream(pdfStream, Chr(10) & "endstream" & Chr(10))

            ElseIf _patternType = 1 Then 'PDF spec. says that for a tiled pattern the '/Length' should be defined in any case, 
                'even if the BinaryData is not indicated (Length = 0) and the BinaryData is null
                writeStringToStream(pdfStream, "stream" & Chr(10) & "endstream" & Chr(10))

            End If

            writeStringToStream(pdfStream, "endobj" & Chr(10))

        End Sub

        ''' <summary>
        ''' Passed to each existing child before the base call, in the same child order as the save
        ''' paths.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
            If _shading IsNot Nothing Then
                _shading.pdf4net_symbol00004(pdfStream)
            End If
            If _extGState IsNot Nothing Then
                _extGState.pdf4net_symbol00004(pdfStream)
            End If
            If _resources IsNot Nothing Then
                _resources.pdf4net_symbol00002(pdfStream)
            End If
            MyBase.pdf4net_symbol00004(pdfStream)
        End Sub

        ''' <summary>
        ''' Each child for which dua is False for this session adds one for itself plus whatever its
        ''' own count returns. The pattern itself is not included in n. The object is marked counted
        ''' even when n is 0.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As Guid) As Integer
            Dim n As Int32 = 0

            If _shading IsNot Nothing AndAlso Not _shading.dua(sessionID) Then
                n += 1
                n += _shading.pdf4net_symbol00005(sessionID)
            End If

            If _extGState IsNot Nothing AndAlso Not _extGState.dua(sessionID) Then
                n += 1
                n += _extGState.pdf4net_symbol00005(sessionID)
            End If

            If _resources IsNot Nothing AndAlso Not _resources.dua(sessionID) Then
                n += 1
                n += _resources.pdf4net_symbol00005(sessionID)
            End If

            Me.isObjectCounted = True
            Return n
        End Function

        ''' <summary>
        ''' The first-page assignment is passed to every linked child, so shared resources follow
        ''' the pattern.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If _shading IsNot Nothing Then
                _shading.AssignObjectToFirstPage(firstPageID)
            End If
            If _extGState IsNot Nothing Then
                _extGState.AssignObjectToFirstPage(firstPageID)
            End If
            If _resources IsNot Nothing Then
                _resources.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Children take their IDs before the pattern. pdfObjectID is ByRef, so the counter as left
        ''' by each child carries into the next call and then into the pattern's own assignment.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If _shading IsNot Nothing Then
                _shading.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _extGState IsNot Nothing Then
                _extGState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _resources IsNot Nothing Then
                _resources.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Skips the whole object, children included, if it was already saved in this
            ' document's current session.
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Exit Sub
            End If
            'Save Shading (if exist)
            If _shading IsNot Nothing Then
                _shading.SaveObject(doc, pdfStream)
            End If

            'Save Graphic State
            If _extGState IsNot Nothing Then
                _extGState.SaveObject(doc, pdfStream)
            End If

            'Save resources
            If _resources IsNot Nothing Then
                _resources.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim bin As Byte() = _binaryData
            If bin IsNot Nothing Then
                ' Same transform as the other save path: object number, generation 0, then the
                ' result's length is used for /Length.
                bin = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(doc.SecurityManager, CInt(objectID), 0, _binaryData)
            End If

            'Dictionary object
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj" & Chr(10) & "<<" & Chr(10) & "/Type /Pattern" & Chr(10), Me.objectID)
            If Me._patternType <> -1 Then
                sb.AppendFormat("/PatternType {0}" & Chr(10), Me._patternType)
            End If
            If Me._paintType <> -1 Then
                sb.AppendFormat("/PaintType {0}" & Chr(10), Me._paintType)
            End If
            If Me._tilingType <> -1 Then
                sb.AppendFormat("/TilingType {0}" & Chr(10), Me._tilingType)
            End If
            If Me._boundingBox <> "" Then
                sb.AppendFormat("/BBox {0}" & Chr(10), Me._boundingBox)
            End If
            If Me._xStep <> -1.0F Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/XStep {0}" & Chr(10), Me._xStep)
            End If
            If Me._yStep <> -1.0F Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/YStep {0}" & Chr(10), Me._yStep)
            End If
            If Me._matrix <> "" Then
                sb.AppendFormat("/Matrix {0}" & Chr(10), Me._matrix)
            End If
            'Resources & Shading dictionaries + Graphic state dictionary
            If Me._resources IsNot Nothing Then
                sb.AppendFormat("/Resources {0} 0 R" & Chr(10), DirectCast(_resources, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._shading IsNot Nothing Then
                sb.AppendFormat("/Shading {0} 0 R" & Chr(10), DirectCast(_shading, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._extGState IsNot Nothing Then
                sb.AppendFormat("/ExtGState {0} 0 R" & Chr(10), DirectCast(Me._extGState, PDFBaseObject).pdf4net_symbol00001())
            End If
            If Me._filter <> "" Then
                sb.AppendFormat("/Filter {0}" & Chr(10), Me._filter)
            End If
            If bin IsNot Nothing Then
                sb.AppendFormat("/Length {0}" & Chr(10), bin.Length)
            ElseIf _patternType = 1 Then
                'PDF spec. says that for a tiled pattern the '/Length' should be defined in any case, 
                'even if the BinaryData is not indicated (Length = 0) and the BinaryData is null
                sb.Append("/Length 0" & Chr(10))
            End If

            sb.Append(">>" & Chr(10))

            ' Taken after the children and the base call have written, so the recorded size covers
            ' only this object's dictionary, stream and endobj.
            Dim startPosition As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, sb)

            'Stream object
            If bin IsNot Nothing Then
                WriteObjectToStream(pdfStream, "stream" & Chr(10))
                pdfStream.Write(bin, 0, bin.Length)
                WriteObjectToStream(pdfStream, Chr(10) & "endstream" & Chr(10))

            ElseIf _patternType = 1 Then ' PDF spec. says that for a tiled pattern the '/Length' should be defined in any case, 
                'even if the BinaryData is not indicated (Length = 0) and the BinaryData is null
                WriteObjectToStream(pdfStream, "stream" & Chr(10) & "endstream" & Chr(10))

            End If

            WriteObjectToStream(pdfStream, "endobj" & Chr(10))

            Dim endPosition As Long = pdfStream.Position

            ' Records the byte span of this object against its number in the document. Anything
            ' written between startPosition and endPosition must belong to this object.
            doc.pdf4net_symbol00001(objectID, endPosition - startPosition)

        End Sub

    End Class

End Namespace
