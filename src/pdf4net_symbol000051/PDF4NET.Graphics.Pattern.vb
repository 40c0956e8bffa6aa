' Models a PDF pattern and writes it as an indirect /Pattern object; the tiling subclass builds
' the dictionary text. PatternObject holds the pattern settings, using -1 to mark a value as
' unset, and records which stream it was last saved to. TilingPatternObject reads those fields and
' asks GetPatternContent for optional stream bytes. It then writes the dictionary, the stream and
' endobj, in that order. pdf4net_symbol00003 depends on the Document property and on per-stream
' flags, while SaveObject takes the document as an argument, guards by save session and reports
' the object's byte size to the cross-reference list.
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol000051
Friend Class PatternObject
    Inherits PDFObject
#Region "Fields"
    ''' <summary>
    ''' Read by the tiling writer's pdf4net_symbol00003 for color space, compression and security
    ''' manager, so it must be set through Document before that call.
    ''' </summary>
    Protected pdfDocument As PDFDocument
    ''' <summary>
    ''' Starts at 1 and has no setter, so the /PatternType entry is always written.
    ''' </summary>
    Protected intPatternType As Integer = 1
    ''' <summary>
    ''' A value of -1 means unset, and the writers then leave out /PaintType; the same sentinel
    ''' governs the fields below, so -1 itself can never be written.
    ''' </summary>
    Protected intPaintType As Integer = -1
    Protected intTilingType As Integer = -1
    ''' <summary>
    ''' XPos and YPos form the upper-right corner of /BBox, whose lower-left is fixed at 0 0; the
    ''' box is written only when both are set.
    ''' </summary>
    Protected sngXPos As Single = -1
    Protected sngYPos As Single = -1
    Protected sngXStep As Single = -1
    Protected sngYStep As Single = -1
    ''' <summary>
    ''' Built once per instance from a GUID in "N" format, which is 32 hex digits with no dashes,
    ''' upper-cased and prefixed, so each instance gets a distinct name.
    ''' </summary>
    Protected patternName As String = "Pattern_" + Guid.NewGuid.ToString("N").ToUpper
#End Region

    Friend Sub New()
    End Sub

#Region "Properties"
    Friend Property Document() As PDFDocument
        Get
            Return pdfDocument
        End Get
        Set(ByVal value As PDFDocument)
            pdfDocument = value
        End Set
    End Property

    Friend ReadOnly Property PatternType() As Integer
        Get
            Return intPatternType
        End Get
    End Property

    Friend Property PaintType() As Integer
        Get
            Return intPaintType
        End Get
        Set(ByVal value As Integer)
            intPaintType = value
        End Set
    End Property

    Friend Property TilingType() As Integer
        Get
            Return intTilingType
        End Get
        Set(ByVal value As Integer)
            intTilingType = value
        End Set
    End Property

    Friend Property XPos() As Single
        Get
            Return sngXPos
        End Get
        Set(ByVal value As Single)
            sngXPos = value
        End Set
    End Property
    Friend Property YPos() As Single
        Get
            Return sngYPos
        End Get
        Set(ByVal value As Single)
            sngYPos = value
        End Set
    End Property

    Friend Property XStep() As Single
        Get
            Return sngXStep
        End Get
        Set(ByVal value As Single)
            sngXStep = value
        End Set
    End Property

    Friend Property YStep() As Single
        Get
            Return sngYStep
        End Get
        Set(ByVal value As Single)
            sngYStep = value
        End Set
    End Property

    Friend ReadOnly Property Name() As String
        Get
            Return patternName
        End Get
    End Property

#End Region

#Region "Public Methods"
    Friend Overrides Sub pdf4net_symbol00002(ByRef objectID As Integer)
        MyBase.pdf4net_symbol00002(objectID)
    End Sub
    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef objectID As Integer)
        MyBase.pdf4net_symbol00003(pdfStream, objectID)
        ' These flags are what the subclass checks, so a second save to the same stream is
        ' skipped.
        Me.isObjectSaved = True
        Me.lastSaveObjectStream = pdfStream
    End Sub
    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As System.IO.Stream)
        MyBase.pdf4net_symbol00004(pdfStream)
    End Sub
#End Region
End Class
End Namespace

Namespace pdf4net_symbol00004
Friend Class TilingPatternObject
    Inherits Global.pdf4net_symbol000051.PatternObject

    Friend Sub New()
    End Sub

#Region "Protected Methods"
    ''' <summary>
    ''' The base returns Nothing, so a plain tiling pattern is written as a dictionary with no
    ''' /Length and no stream section; subclasses supply the bytes.
    ''' </summary>
    Friend Overridable Function GetPatternContent(ByVal colorSpace As ColorSpace) As Byte()
        Return Nothing
    End Function
#End Region

#Region "Public Methods"

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef objectID As Integer)
        ' Skips the write when this object has already gone to this exact stream; the flags are
        ' set by the base call below, before the body is written.
        If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
            Return
        End If

        MyBase.pdf4net_symbol00003(pdfStream, objectID)
        Dim sb As New System.Text.StringBuilder
        sb.AppendFormat("{0} 0 obj" + vbLf + "<</Type /Pattern" + vbLf, Me.objectID)

        ' /Length is computed after any transform below, so it matches the bytes actually written.
        Dim content As Byte() = GetPatternContent(pdfDocument.ColorSpace)
        If Not content Is Nothing Then
            If pdfDocument.UseCompression Then
                content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(content, pdfDocument.SecurityManager, CInt(Me.objectID))
                sb.Append("/Filter /FlateDecode" + vbLf)
            End If
            sb.AppendFormat("/Length {0}" + vbLf, content.Length)
        End If

        If Not (intPatternType = -1) Then
            sb.AppendFormat("/PatternType {0}" + vbLf, intPatternType)
        End If
        If Not (intPaintType = -1) Then
            sb.AppendFormat("/PaintType {0}" + vbLf, intPaintType)
        End If
        If Not (intTilingType = -1) Then
            sb.AppendFormat("/TilingType {0}" + vbLf, intTilingType)
        End If
        ' With XPos = 10 and YPos = 20.5, this writes "/BBox [0 0 10.000 20.500]";
        ' InvariantCulture keeps a dot as the decimal separator under any locale.
        If Not (sngXPos = -1) AndAlso Not (sngYPos = -1) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BBox [0 0 {0:0.000} {1:0.000}]" + vbLf, sngXPos, sngYPos)
        End If
        If Not (sngXStep = -1) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/XStep {0:0.000}" + vbLf, sngXStep)
        End If
        If Not (sngYStep = -1) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/YStep {0:0.000}" + vbLf, sngYStep)
        End If

        sb.Append("/Resources <</ProcSet [/PDF]>>" + vbLf)
        sb.Append(">>" + vbLf)

        ' The dictionary must be closed before the stream keyword, and the content goes out as raw
        ' bytes between stream and endstream.
        Me.writeStringToStream(pdfStream, sb.ToString)
        If Not content Is Nothing Then
            Me.writeStringToStream(pdfStream, "stream" + vbLf)
            pdfStream.Write(content, 0, content.Length)
            Me.writeStringToStream(pdfStream, vbLf + "endstream" + vbLf)
        End If
        Me.writeStringToStream(pdfStream, "endobj" + vbLf)
    End Sub

    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As System.IO.Stream)
        ' Same per-stream guard as the object write, but for the cross-reference entry; the flags
        ' are set only after the base call succeeds.
        If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is pdfStream Then
            Return
        End If
        MyBase.pdf4net_symbol00004(pdfStream)

        Me.lastSaveXrefStream = pdfStream
        Me.isXrefSaved = True
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' Guards by save session rather than by stream, so the object is written once per document
        ' save.
        If Me.IsSaved(doc.GetSaveSessionID()) Then
            Return
        End If
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New System.Text.StringBuilder
        sb.AppendFormat("{0} 0 obj" + vbLf + "<</Type /Pattern" + vbLf, Me.objectID)
        Dim content As Byte() = Me.GetPatternContent(doc.ColorSpace)
        If Not (content Is Nothing) Then
            ' When compression is on, /FlateDecode is declared. In either branch, the bytes go
            ' through an EncryptBytes overload keyed by the object number.
            If doc.UseCompression Then
                content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(content, doc.SecurityManager, CInt(Me.objectID))
                sb.Append("/Filter /FlateDecode" + vbLf)
            Else
                content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(Me.objectID), 0, content)
            End If
            sb.AppendFormat("/Length {0}" + vbLf, content.Length)
        End If
        If Not (Me.intPatternType = -1) Then
            sb.AppendFormat("/PatternType {0}" + vbLf, Me.intPatternType)
        End If
        If Not (Me.intPaintType = -1) Then
            sb.AppendFormat("/PaintType {0}" + vbLf, Me.intPaintType)
        End If
        If Not (Me.intTilingType = -1) Then
            sb.AppendFormat("/TilingType {0}" + vbLf, Me.intTilingType)
        End If
        If ((Me.sngXPos <> -1) AndAlso (Me.sngYPos <> -1)) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BBox [0 0 {0:0.000} {1:0.000}]" + vbLf, Me.sngXPos, Me.sngYPos)
        End If
        If Not (Me.sngXStep = -1) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/XStep {0:0.000}" + vbLf, Me.sngXStep)
        End If
        If Not (Me.sngYStep = -1) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/YStep {0:0.000}" + vbLf, Me.sngYStep)
        End If
        sb.Append("/Resources <</ProcSet [/PDF]>>" + vbLf)
        sb.Append(">>" + vbLf)
        ' The offsets before and after the write give the object's total byte size, which is
        ' passed to UpdateCrossRefList.
        Dim startOffset As Long = pdfStream.Position
        Me.WriteObjectToStream(pdfStream, sb)
        If Not (content Is Nothing) Then
            Me.WriteObjectToStream(pdfStream, "stream" + vbLf)
            pdfStream.Write(content, 0, content.Length)
            Me.WriteObjectToStream(pdfStream, vbLf + "endstream" + vbLf)
        End If
        Me.WriteObjectToStream(pdfStream, "endobj" + vbLf)
        Dim endOffset As Long = pdfStream.Position
        doc.UpdateCrossRefList(Me.objectID, (endOffset - startOffset))
    End Sub

#End Region
End Class
End Namespace
