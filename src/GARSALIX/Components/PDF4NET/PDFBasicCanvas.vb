' Collects drawing primitives for a page or form XObject and writes them out as PDF content plus
' the name entries of its resource dictionaries. Each public Draw, Set and Reset call builds a
' PDFGraphic and hands it to AddDictionarySources. That method inserts the graphic into the
' ordered graphics list and registers what it needs (patterns, colour spaces, image streams,
' fonts, graphic states) in per-canvas lists, reusing matching entries. Clips, transforms, origins
' and graphic states are entries in that same list, so they take effect in call order. SaveObject
' emits raw content, a top-origin translation and the device colour space, then lets each graphic
' write itself in list order, while the Get...DictionaryEntries methods turn the resource lists
' into "/Name n 0 R" lines.
Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Barcodes
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' Base class for other types of canvas.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFBasicCanvas
        Inherits PDFObject

#Region "Protected fields"
        ''' <summary>
        ''' Overprint flags, set False by the constructor. Overprint requests in this class are
        ''' turned into graphic-state objects by SetStrokeOverprint and inserted into the drawing
        ''' list.
        ''' </summary>
        Protected isStrokeOverprint As Boolean
        Protected isFillOverprint As Boolean
        'Transform count
        Protected transformCount As Integer
        'Defines that is a field widget that uses the canvas
        Protected isFieldWidget As Boolean
        'Defines raw content
        Protected rawMatrix As String
        ''' <summary>
        ''' Pre-built content bytes that SaveObject writes verbatim, wrapped in q and Q, ahead of
        ''' every graphic in the list; Nothing means there is no raw block. When rawMatrix is not
        ''' empty, it must hold at least six numbers, which become a cm operator placed in front of
        ''' the bytes.
        ''' </summary>
        Protected rawContent As Byte()
        'Contains the XObject contents of the canvas
        Private pdfXOContents As PDFCanvasXObjectContents
        'Defines the form XObject data
        Private xObjectData As FormXObjectData
        'Defines that the canvas is in clip mode
        Protected isClipMode As Boolean
        'Represents the used images
        Protected Friend images As ArrayList
        'Represents the used fonts
        Protected usedFonts As Hashtable
        'Represents the used patterns
        Protected Friend patterns As ArrayList
        'Represents the used graphic states
        Protected Friend graphicStates As ArrayList
        'Represents the used color spaces
        Protected Friend colorSpaces As ArrayList
        'Represents the graphic objects
        Protected graphics As ArrayList
        'Represents the default pen
        Protected strokePen As PDFPen
        'Represents the default brush
        Protected fillBrush As PDFBrush
        'Represents a pointer to the container page
        Protected ownerPage As PDFPage
        'Represent the x-axis direction
        Protected xAxisDirection As Integer
        'Represent the y-axis direction
        Protected yAxisDirection As Integer
        'Represents the origin on x-axis
        Protected absoluteXOrigin As Single
        'Represents the origin on the y-axis
        Protected absoluteYOrigin As Single
        'Defines the logical unit
        Protected lub As PDFLogicalUnitBase
        ''' <summary>
        ''' Both indexes start at -1 and are only stored and returned here, through EvaluationIndex
        ''' and PageNumberIndex. The two colour-space names start as empty strings.
        ''' </summary>
        Protected evaluationObjectIndex As Integer = -1
        Protected pageNumberObjectIndex As Integer = -1
        Protected strokeColorspace As String = ""
        Protected fillColorspace As String = ""
        ''' <summary>
        ''' Starts at 1.0 and is only read and written through CurrentTransparency; SetTransparency
        ''' adds a graphic state and leaves this field as it is.
        ''' </summary>
        Protected transparencyLevel As Single = 1.0F
#End Region

#Region "Constructors"

        ''' <summary>
        ''' Builds an empty canvas: the lists are empty, the default pen and brush are set, the unit
        ''' is the point, the origin is 0,0 and the axis directions are x = 1 and y = -1. The
        ''' form-data constructor chains here, so both kinds of canvas start from the same state.
        ''' </summary>
        Friend Sub New()
            'The list of graphic objects drawn on the canvas
            graphics = New ArrayList(32)

            'Creates the default pen
            strokePen = New PDFPen(New PDFColor(255, 255, 255), 99.0F)

            'Creates the default brush
            fillBrush = New PDFBrush(New PDFColor(255, 255, 255))

            'Creates the collection of	used	fonts
            usedFonts = New Hashtable
            ' No clip region is active, so the first SetClipRegion is allowed; a second one before
            ' a reset throws InvalidOperationException.
            isClipMode = False

            'Creates the logical unit
            lub = New PDFPointLogicalUnit
            ' Stored origin values exposed through XOrigin and YOrigin; SetOrigin changes the
            ' origin by adding a graphic to the list, not by writing these fields.
            absoluteXOrigin = 0.0F
            absoluteYOrigin = 0.0F

            'Initializes the coordinates system
            xAxisDirection = 1
            ' The y direction of -1 and x direction of 1 are stored defaults read through
            ' CurrentYAxisDirection and CurrentXAxisDirection; SetAxesDirection queues an
            ' AxisDirectionGraphic instead of changing them.
            yAxisDirection = -1

            'Creates the collection of used patterns
            patterns = New ArrayList

            'Creates the collection of used graphic states
            graphicStates = New ArrayList
            'Creates the collection of	used	color spaces
            colorSpaces = New ArrayList

            ' Receives the PDFImageStream definitions created by AddDictionarySources, including
            ' the streams built for image masks, so its count can exceed the number of distinct
            ' pictures.
            images = New ArrayList

            ' SaveObject tests rawContent for Nothing and reads rawMatrix.Length, so rawMatrix has
            ' to stay a string; an empty string means no matrix is written.
            rawContent = Nothing
            rawMatrix = ""

            ' When False, SaveObject wraps the graphics in q ... Q with a top-origin translation
            ' and colour-space operators; a field widget gets only the raw block and the graphics'
            ' own output.
            isFieldWidget = False

            isStrokeOverprint = False
            isFillOverprint = False
        End Sub

        ''' <summary>
        ''' A canvas that carries form XObject data takes its Width and Height from that form, and
        ''' CacheFont also registers every font in the form's font collection.
        ''' </summary>
        Friend Sub New(ByVal formXObjectData As FormXObjectData)
            Me.New()
            Me.xObjectData = formXObjectData
        End Sub

#End Region

#Region "Protected/Friend Properties"
        Friend Property FieldWidget() As Boolean
            Get
                Return Me.isFieldWidget
            End Get
            Set(ByVal value As Boolean)
                Me.isFieldWidget = value
            End Set
        End Property

        ''' <summary>
        ''' Expected to hold six space-separated numbers. For example "1 0 0 1 50 100" is parsed by
        ''' SaveObject and written back as "1 0 0 1 50 100 cm" before the raw bytes.
        ''' </summary>
        Friend Property RawContentMatrix() As String
            Get
                Return Me.rawMatrix
            End Get
            Set(ByVal value As String)
                Me.rawMatrix = value
            End Set
        End Property

        ''' <summary>
        ''' Stores and returns the array reference itself, so changes a caller makes to the array
        ''' after setting it show up in the saved output.
        ''' </summary>
        Friend Property RawContentData() As Byte()
            Get
                Return Me.rawContent
            End Get
            Set(ByVal value As Byte())
                Me.rawContent = value
            End Set
        End Property

        ''' <summary>
        ''' Extra resource entries whose names and object numbers each Get...DictionaryEntries
        ''' method appends after the canvas's own entries; Nothing means there are no extras.
        ''' </summary>
        Friend Property XObjectContents() As PDFCanvasXObjectContents
            Get
                Return Me.pdfXOContents
            End Get
            Set(ByVal value As PDFCanvasXObjectContents)
                Me.pdfXOContents = value
            End Set
        End Property

        Friend Property EvaluationIndex() As Integer
            Get
                Return Me.evaluationObjectIndex
            End Get
            Set(ByVal value As Integer)
                Me.evaluationObjectIndex = value
            End Set
        End Property

        Friend Property PageNumberIndex() As Integer
            Get
                Return Me.pageNumberObjectIndex
            End Get
            Set(ByVal value As Integer)
                Me.pageNumberObjectIndex = value
            End Set
        End Property

        Friend Property StrokeColorspaceName() As String
            Get
                Return Me.strokeColorspace
            End Get
            Set(ByVal value As String)
                Me.strokeColorspace = value
            End Set
        End Property

        Friend Property FillColorspaceName() As String
            Get
                Return Me.fillColorspace
            End Get
            Set(ByVal value As String)
                Me.fillColorspace = value
            End Set
        End Property

        Friend Property CurrentTransparency() As Single
            Get
                Return Me.transparencyLevel
            End Get
            Set(ByVal value As Single)
                Me.transparencyLevel = value
            End Set
        End Property

        'Gets the form XObject data
        Friend ReadOnly Property FormData() As FormXObjectData
            Get
                ' Nothing for a plain page canvas; only the form-data constructor sets it, and no
                ' setter is exposed.
                Return Me.xObjectData
            End Get
        End Property
#End Region

#Region "Internal properties"
        ''' <summary>
        ''' True from a successful SetClipRegion until ResetClipRegion or EndClipObject clears the
        ''' flag.
        ''' </summary>
        Friend ReadOnly Property ClipModeActive() As Boolean
            Get
                Return isClipMode
            End Get
        End Property
        'Gets if the collection of graphic primitives is empty
        Friend ReadOnly Property IsEmpty() As Boolean
            Get
                ' Counts every entry in the list, including state entries such as graphic states,
                ' transforms and clip markers, so a canvas that has only had SetTransparency
                ' called on it is not empty.
                Return Me.graphics.Count = 0
            End Get
        End Property

        'Gets the collection of images
        Friend ReadOnly Property UsedImages() As ArrayList
            Get
                ' Holds PDFImageStream definitions, not the PDFImage placements in the graphics
                ' list. One definition can back several placements, and mask streams are listed
                ' here as well.
                Return images
            End Get
        End Property

        'Gets the collection of used fonts
        Friend ReadOnly Property CachedFonts() As Hashtable
            Get
                ' Keyed by the underlying font's FontKey; the values are the underlying fonts,
                ' which GetFontDictionaryEntries turns into the font resource names.
                Return Me.usedFonts
            End Get
        End Property

        'Gets the collection of used patterns
        Friend ReadOnly Property UsedPatterns() As ArrayList
            Get
                Return Me.patterns
            End Get
        End Property

        'Gets the collection of used graphic states
        Friend ReadOnly Property UsedGraphicStates() As ArrayList
            Get
                Return Me.graphicStates
            End Get
        End Property

        'Gets the collection of used color spaces
        Friend ReadOnly Property UsedColorSpaces() As ArrayList
            Get
                Return Me.colorSpaces
            End Get
        End Property

        'Gets the number of images on the canvas
        Friend ReadOnly Property GetNoOfImages() As Integer
            Get
                ' Uses an exact type test, so subclasses of PDFImage are not counted, whereas
                ' GetNoOfFormXObjects uses TypeOf and does count subclasses. It counts placements,
                ' so one picture drawn twice counts 2 even when both share one stream.
                Dim no As Integer = 0
                For i As Integer = 0 To graphics.Count - 1
                    Dim graphic As PDFGraphic = graphics.Item(i)
                    If graphic.GetType() Is GetType(PDFImage) Then
                        no += 1
                    End If
                Next
                Return no
            End Get
        End Property

        'Gets the number of form xobjects on the canvas
        Friend ReadOnly Property GetNoOfFormXObjects() As Integer
            Get
                Dim no As Integer = 0
                For i As Integer = 0 To graphics.Count - 1
                    Dim graphic As PDFGraphic = graphics.Item(i)
                    If TypeOf graphic Is PDFFormXObject Then
                        no += 1
                    End If
                Next
                Return no
            End Get
        End Property

        'Gets the collection of graphic primitives
        Friend ReadOnly Property GraphicObjects() As ArrayList
            Get
                ' Returns the live list; inserting into it directly skips the pattern,
                ' colour-space, image and font registration that AddDictionarySources performs.
                Return graphics
            End Get
        End Property

        'Gets or sets the default pen
        Friend Property DefaultPen() As PDFPen
            Get
                Return strokePen
            End Get
            Set(ByVal Value As PDFPen)
                strokePen = Value
            End Set
        End Property

        'Gets or sets the default brush
        Friend Property DefaultBrush() As PDFBrush
            Get
                Return fillBrush
            End Get
            Set(ByVal Value As PDFBrush)
                fillBrush = Value
            End Set
        End Property

        'Gets or sets the owner page
        Friend Property ContainerPage() As PDFPage
            Get
                Return ownerPage
            End Get
            Set(ByVal Value As PDFPage)
                ownerPage = Value
            End Set
        End Property

        'Gets the canvas width
        Friend ReadOnly Property Width() As Single
            Get
                ' A page canvas reads its owner page, so ContainerPage must be set before Width or
                ' Height is read (SaveObject reads Height); a form canvas reads the form XObject's
                ' size instead.
                If Me.xObjectData Is Nothing Then
                    Return ownerPage.Width
                Else
                    Return Me.xObjectData.FormXObject.Width
                End If
            End Get
        End Property

        'Gets the canvas height
        Friend ReadOnly Property Height() As Single
            Get
                If Me.xObjectData Is Nothing Then
                    Return ownerPage.Height
                Else
                    Return Me.xObjectData.FormXObject.Height
                End If
            End Get
        End Property

        'Gets or sets the	x-axis direction
        Friend Property CurrentXAxisDirection() As Integer
            Get
                Return xAxisDirection
            End Get
            Set(ByVal Value As Integer)
                xAxisDirection = Value
            End Set
        End Property

        'Gets or sets the	y-axis direction
        Friend Property CurrentYAxisDirection() As Integer
            Get
                Return yAxisDirection
            End Get
            Set(ByVal Value As Integer)
                yAxisDirection = Value
            End Set
        End Property

        'Gets or	sets the	origin on	the	x-axis
        Friend Property XOrigin() As Single
            Get
                Return absoluteXOrigin
            End Get
            Set(ByVal Value As Single)
                absoluteXOrigin = Value
            End Set
        End Property

        'Gets or	sets the	origin on	the	y-axis
        Friend Property YOrigin() As Single
            Get
                Return absoluteYOrigin
            End Get
            Set(ByVal Value As Single)
                absoluteYOrigin = Value
            End Set
        End Property

        'Gets or sets the logical unit
        Friend Property LogicalUnit() As PDFLogicalUnitBase
            Get
                ' Holds a stored unit; SetLogicalUnit queues a LogicalUnitGraphic in the list and
                ' does not assign this field.
                Return lub
            End Get
            Set(ByVal Value As PDFLogicalUnitBase)
                lub = Value
            End Set
        End Property
#End Region

#Region "Protected methods"

        'Searches the images already drawn on the canvas for an identical image
        Friend Function CacheImage(ByVal key As String, ByVal fileName As String, ByVal stream As Stream, ByVal image As Image, ByVal activeFrame As Integer) As PDFImageStream
            ' Walks the graphics list in order and returns the definition of the first earlier
            ' placement that IsSameImage matches against the given key, file, stream, bitmap and
            ' frame, so the same picture data can be shared by several placements.
            Dim img As PDFImageStream = Nothing
            For i As Integer = 0 To graphics.Count - 1
                Dim pdfImage As PDFImage = TryCast(graphics.Item(i), PDFImage)
                ' Placements whose definition has not been assigned are skipped.
                ' AddDictionarySources inserts the new image into the list before calling this and
                ' only assigns its definition afterwards.
                If pdfImage IsNot Nothing AndAlso pdfImage.imageDefinition IsNot Nothing Then
                    img = pdfImage.imageDefinition
                    If img.IsSameImage(key, fileName, stream, image, activeFrame) Then
                        Return img
                    End If
                End If
            Next
            ' No match: the caller goes on to create and register a fresh definition.
            Return Nothing
        End Function

        'This method caches the pattern in the param graphic if its brush is gradient 
        Protected Sub CachePattern(ByVal graphic As PDFGraphic)
            ' Only graphics of these types, or types derived from them, are examined; every other
            ' graphic keeps its brush and adds nothing to the pattern list.
            If TypeOf graphic Is PDFEllipse OrElse TypeOf graphic Is PDFHTMLText OrElse TypeOf graphic Is PDFHTMLTextBox OrElse TypeOf graphic Is PDFPie OrElse TypeOf graphic Is PDFPolygon OrElse TypeOf graphic Is PDFPolyPolygon OrElse TypeOf graphic Is PDFPath OrElse TypeOf graphic Is PDFRectangle OrElse TypeOf graphic Is PDFRoundRectangle OrElse TypeOf graphic Is PDFText OrElse TypeOf graphic Is PDFTextBox Then
                ' A gradient is copied for each graphic because the copy's FilledGraphic ties the
                ' pattern to that one shape.
                If TypeOf graphic.Brush Is PDFGradientBrush Then
                    'Get	the gradient brush
                    Dim imgBrush As PDFGradientBrush = graphic.Brush

                    'Create a new PDFGradientBrush that will be used as a pattern
                    Dim pnBrush As PDFGradientBrush = New PDFGradientBrush(imgBrush)

                    'The brush graphic is this object
                    pnBrush.FilledGraphic = graphic

                    ' The graphic now points at its private copy, so the caller's brush is not
                    ' stored in the pattern list and stays reusable. Drawing three shapes with one
                    ' gradient adds three patterns, while a custom brush is added once and then
                    ' shared through the IndexOf check below.
                    graphic.Brush = pnBrush
                    'Add the pattern in the list
                    patterns.Add(pnBrush)
                Else
                    'If the custom brush is not already added in the list
                    If patterns.IndexOf(graphic.Brush) = -1 AndAlso TypeOf graphic.Brush Is PDFCustomBrush Then
                        'Add the pattern in the	list
                        patterns.Add(graphic.Brush)
                    End If
                End If
            End If
        End Sub

        'Adds a graphic state in the container object (page or	form xobject)
        Friend Sub AddGraphicsState(ByVal graphicsState As GraphicStateObject)
            ' Deduplicates graphic states: the new state is compared with each listed one, and on
            ' a match the object is pointed at the listed instance instead of adding a copy.
            Dim added As Boolean = False
            For i As Integer = 0 To graphicStates.Count - 1
                Dim gs As PDFGraphicState = graphicStates.Item(i)
                ' IsEqualTo decides equality. For example, two SetTransparency(50) calls both
                ' build alpha 0.5, so the second reuses the first state and only one resource
                ' entry is written.
                If gs.IsEqualTo(graphicsState.Value) Then
                    ' Repointing Value means the graphic state written for this object is the
                    ' listed one, which keeps the content stream consistent with the single
                    ' dictionary entry.
                    graphicsState.Value = gs
                    added = True
                    Exit For
                End If
            Next

            If Not added Then
                graphicStates.Add(graphicsState.Value)
            End If
        End Sub

        'Adds a color space in the container object (page or	form xobject)
        Friend Sub AddColorSpace(ByVal graphic As PDFGraphic)
            ' The pen colour is checked first and the brush colour second, with the same rules.
            ' Device colour spaces are skipped because they need no resource entry, and other
            ' spaces are listed once.
            If graphic.Pen IsNot Nothing AndAlso TypeOf graphic.Pen.Color Is PDFExtendedColor Then
                Dim extColor As PDFExtendedColor = CType(graphic.Pen.Color, PDFExtendedColor)
                If Not (TypeOf extColor.ColorSpace Is PDFDeviceColorSpace) Then
                    'If not already present in the list of color spaces
                    Dim index As Integer = colorSpaces.IndexOf(extColor.ColorSpace)
                    If index = -1 Then
                        'Add the color space to the list.
                        colorSpaces.Add(extColor.ColorSpace)
                    Else
                        ' IndexOf found an equal colour space already listed, so the colour is
                        ' pointed at that instance and both graphics use one resource entry.
                        extColor.InnerColorSpace = CType(colorSpaces.Item(index), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)
                    End If
                End If
            End If

            ' The brush colour follows the same rules as the pen; when pen and brush share a
            ' colour space, the brush pass finds the entry the pen pass added and reuses it.
            If graphic.Brush IsNot Nothing AndAlso TypeOf graphic.Brush.Color Is PDFExtendedColor Then
                Dim extColor As PDFExtendedColor = CType(graphic.Brush.Color, PDFExtendedColor)

                If Not (TypeOf extColor.ColorSpace Is PDFDeviceColorSpace) Then
                    'If not already present in the list of color spaces
                    Dim index As Integer = colorSpaces.IndexOf(extColor.ColorSpace)
                    If index = -1 Then
                        'Add the color space to the list.
                        colorSpaces.Add(extColor.ColorSpace)
                    Else
                        extColor.InnerColorSpace = CType(colorSpaces.Item(index), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)
                    End If
                End If

            End If

        End Sub

        'Adds a new	font to the collection of	used fonts
        Protected Friend Overridable Sub CacheFont(ByVal cachedFont As PDFFont)
            ' Registration with the form's font collection happens on every call, before the
            ' duplicate check below, so a font is added there even when this canvas already knows
            ' it.
            If xObjectData IsNot Nothing Then
                If xObjectData.FormXObject.FontCollection IsNot Nothing Then
                    'Add the new assigned font in the collection
                    xObjectData.FormXObject.FontCollection.AddFont(cachedFont)
                End If

            End If

            'If the font is not already	present	in the list
            If Me.usedFonts.Item(cachedFont.UnderlyingFont.FontKey) Is Nothing Then

                ' Fonts other than TrueType and PostScript are deduplicated by FontKey alone;
                ' TrueType and PostScript fonts take the Else branch, which matches by the
                ' identity of the underlying font object. When the key already maps to a font,
                ' nothing happens and the font keeps its own underlying font.
                If (Not (TypeOf cachedFont Is TrueTypeFont)) AndAlso (Not (TypeOf cachedFont Is PostScriptFont)) Then
                    If Not (TypeOf cachedFont Is CJKFont) Then
                        ' Runs only for non-CJK standard fonts whose key is not yet registered.
                        cachedFont.CountWords()

                        'determine if an identical standard font is already in the collection
                        For Each e As DictionaryEntry In Me.usedFonts
                            ' Only built-in fonts take part in this match; fonts with another
                            ' FontSource are left unchanged.
                            Dim f As PDFFont = TryCast(e.Value, PDFFont)

                            'If the	font is a standard Adobe font
                            If f.FontSource = "BuiltIn" Then
                                'If an identical	font is already	present	in	the	list
                                If f.UnderlyingFont.FontKey = cachedFont.UnderlyingFont.FontKey Then
                                    ' The font is redirected to the matching built-in font already
                                    ' in the list, so both draw with one resource.
                                    cachedFont.UnderlyingFont = f
                                End If
                            End If
                        Next
                    End If
                    'Add the font in the collection of used fonts (and register it's name)
                    '(TTF fonts are added by key to the collection of used fonts because here we must use the same name for two different fonts if they have different encodings)
                    If Not Me.usedFonts.ContainsKey(cachedFont.UnderlyingFont.FontKey) Then
                        ' The ContainsKey guard keeps Add from throwing when a key is present with
                        ' a Nothing value.
                        Me.usedFonts.Add(cachedFont.UnderlyingFont.FontKey, cachedFont.UnderlyingFont)
                    End If
                Else
                    ' Looks for an entry whose underlying font is the same object and whose
                    ' FontSource is equal; a different object with equal contents does not count
                    ' as a match.
                    Dim fontAlreadyUsed As Boolean = False
                    Dim cachedPDFFont As PDFFont = cachedFont.UnderlyingFont
                    Dim foundPDFFont As PDFFont = Nothing

                    For Each e As DictionaryEntry In Me.usedFonts
                        foundPDFFont = TryCast(e.Value, PDFFont)
                        ' Matching on both the underlying object and the source keeps one embedded
                        ' font from being written twice under two names.
                        If foundPDFFont IsNot Nothing AndAlso foundPDFFont.UnderlyingFont Is cachedPDFFont.UnderlyingFont AndAlso foundPDFFont.FontSource = cachedPDFFont.FontSource Then
                            fontAlreadyUsed = True
                            Exit For
                        End If
                    Next
                    'determine if an identical font is already in the collection
                    If fontAlreadyUsed = False Then
                        'Add the font in the collection of used fonts (and register it's name)
                        '(TTF fonts are added by key to the collection of used fonts 
                        'because here we must use the same name for two different fonts if they have different encodings)
                        Me.usedFonts.Add(cachedFont.UnderlyingFont.FontKey, cachedFont.UnderlyingFont)
                    Else

                        'reuse the names for the found fonts for cached font that has the same list of GID
                        If TypeOf cachedFont Is TrueTypeFont AndAlso cachedPDFFont IsNot foundPDFFont Then
                            ' Two TrueType wrappers over one underlying font each collect their
                            ' own map in FontDescriptor.FontCollection. The wrapper's map is
                            ' merged into the listed font's map so the single embedded font covers
                            ' the entries both of them use.
                            Dim hash As Hashtable = cachedPDFFont.FontDescriptor.FontCollection
                            If hash IsNot Nothing Then

                                Dim fdHash As Hashtable = foundPDFFont.FontDescriptor.FontCollection
                                For Each e As DictionaryEntry In hash
                                    ' Keys and values are stored as Integer; a key already present
                                    ' in the listed font's map is overwritten by the incoming
                                    ' value.
                                    fdHash.Item(CInt(e.Key)) = CInt(e.Value)
                                Next
                            End If
                        End If

                        ' From here on the font writes through the listed font, sharing its
                        ' resource name and its merged map.
                        cachedFont.UnderlyingFont = foundPDFFont
                    End If
                End If
            End If
        End Sub


        'Save this page to a PDF file
        Friend Overridable Overloads Sub SaveObject(ByVal pdfStream As Stream, ByRef objectBase As Integer)
            'Save the first graphic to stream
            If rawContent IsNot Nothing Then
                ' Writes the canvas to the PDF stream: first an optional raw block isolated by
                ' q/Q, then, unless this is a field widget, a q, a translation and colour-space
                ' operators, then each graphic in list order, and finally the matching Q.
                ' objectBase is passed on ByRef to each graphic and incremented once at the end.
                WriteStringToStream(pdfStream, "q" & vbLf)

                'If rawMatrix is not empty,
                If rawMatrix.Length > 0 Then
                    Dim ar As Single()
                    ' The string is parsed as ASCII and the first six numbers are used, so fewer
                    ' than six values would overrun the array.
                    ar = Numeric.ParseNumericArray(System.Text.Encoding.ASCII.GetBytes(Me.rawMatrix))
                    ' Invariant culture keeps the decimal point a dot; "0.####" allows at most
                    ' four decimals and drops trailing zeros, so 2 is written "2" and 12.5 is
                    ' written "12.5".
                    WriteStringToStream(pdfStream, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" & vbLf, ar(0), ar(1), ar(2), ar(3), ar(4), ar(5)))
                End If

                ' The bytes are copied as they are, with no check of their content; the q before
                ' and the Q after stop any state they change from reaching the graphics that
                ' follow.
                pdfStream.Write(Me.rawContent, 0, Me.rawContent.Length)
                WriteStringToStream(pdfStream, vbLf & "Q" & vbLf)
            End If

            Dim sb As New StringBuilder(32)

            ' Field widgets skip the wrapper, so their graphics are written without the
            ' translation or colour-space setup.
            If Not Me.isFieldWidget Then
                sb.Append("q" & vbLf)

                ' PDF user space starts at the bottom-left corner, and this translation moves the
                ' origin up by the canvas height. For example, a Height of 792 gives "1 0 0 1 0
                ' 792.0000 cm", which puts the origin on the top edge.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.0000} cm" & vbLf, Me.Height)

                'Set the color space
                If Me.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.RGB Then
                    ' Exactly one of these three tests can hold for a given value; any other value
                    ' writes no colour-space operator, and the viewer's default applies.
                    sb.Append("/DeviceRGB CS" & vbLf & "/DeviceRGB cs" & vbLf)
                End If
                If Me.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.CMYK Then
                    sb.Append("/DeviceCMYK CS" & vbLf & "/DeviceCMYK cs" & vbLf)
                End If
                If Me.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale Then
                    sb.Append("/DeviceGray CS" & vbLf & "/DeviceGray cs" & vbLf)
                End If
            End If

            WriteStringToStream(pdfStream, sb.ToString())
            ' The default brush is replaced with a fixed colour on every save, so a DefaultBrush
            ' set before saving does not survive the save.
            Me.fillBrush = New PDFBrush(New PDFColor(231, 116, 62))
            'Save the other	graphics	to stream
            For i As Integer = 0 To graphics.Count - 1
                Dim gr As PDFGraphic = graphics.Item(i)
                ' Order matters: clip regions, transforms, origins and graphic states are list
                ' entries, so each one affects only the graphics written after it.
                gr.SaveObject(pdfStream, objectBase)
            Next

            ' Closes the q opened above; it must stay under the same condition as the q, or the
            ' q/Q operators in the stream would not balance.
            If Not Me.isFieldWidget Then
                WriteStringToStream(pdfStream, vbLf & "Q")
            End If

            ' One increment per canvas, whatever the graphics did with objectBase while writing
            ' themselves.
            objectBase += 1
        End Sub

        Friend Function GetXObjectDictionaryEntries() As StringBuilder
            ' Builds one "/Image_n m 0 R" line for each distinct image definition, followed by the
            ' extra XObject entries. Placements that share a definition produce a single line.
            Dim retval As New StringBuilder("")
            ' Seen indexes are kept as "|3|13|". Because the delimiters are part of the search,
            ' looking for "|3|" does not falsely match inside "|13|".
            Dim pageContentIndexes As String = "|"
            Dim i As Integer = 0

            While i < graphics.Count
                Dim gr As PDFGraphic = graphics.Item(i)
                If gr.GetType() Is GetType(PDFImage) Then
                    Dim im As PDFImage = CType(gr, PDFImage)

                    If pageContentIndexes.IndexOf("|" & im.imageDefinition.ObjectIndex & "|") = -1 Then
                        ' For example, an ObjectIndex of 3 and an ObjectBase of 12 produce
                        ' "/Image_3 12 0 R"; the name must match the one the image placement uses
                        ' in the content stream.
                        retval.AppendFormat("/Image_{0} {1} 0 R" & vbLf, im.imageDefinition.ObjectIndex, im.imageDefinition.ObjectBase)
                        pageContentIndexes &= im.imageDefinition.ObjectIndex & "|"
                    End If
                End If

                i += 1
            End While

            ' Extra XObject names are written exactly as stored, with no slash added, so they have
            ' to carry their own leading slash.
            If pdfXOContents IsNot Nothing AndAlso pdfXOContents.XObjects IsNot Nothing AndAlso pdfXOContents.XObjects.Count > 0 Then
                For i = 0 To pdfXOContents.XObjects.Count - 1
                    Dim xobj As XObjectObject = CType(pdfXOContents.XObjects.Item(i), XObjectObject)
                    retval.AppendFormat("{0} {1} 0 R" & vbLf, xobj.XObjectName, xobj.ObjectBase)
                Next
            End If
            Return retval
        End Function

        ''' <summary>
        ''' Emits form XObject entries only when the index is greater than the last one emitted. A
        ''' list with indexes 2, 2, 5, 3 gives entries for 2 and 5, so this relies on form XObjects
        ''' being drawn in ascending index order.
        ''' </summary>
        Friend Function GetXObjectBasicDictionaryEntries() As StringBuilder
            Dim retval As New StringBuilder("")
            Dim prevIndex As Integer = -1

            For i As Integer = 0 To graphics.Count - 1
                Dim gr As PDFGraphic = graphics.Item(i)

                If TypeOf gr Is PDFFormXObject Then
                    Dim xo As PDFFormXObject = CType(gr, PDFFormXObject)
                    If xo.FormXObjectDictionary.ObjectIndex > prevIndex Then
                        retval.AppendFormat("/{0} {1} 0 R" & vbLf, xo.FormXObjectDictionary.Name, xo.FormXObjectDictionary.ObjectBase)
                        prevIndex = xo.FormXObjectDictionary.ObjectIndex
                    End If
                End If
            Next

            Return retval
        End Function

        Friend Function GetFontDictionaryEntries() As StringBuilder
            ' One line for each registered font, then the extra font entries. Each value is read
            ' as a PDFFontResource for its name and object number.
            Dim retval As New StringBuilder("")
            Dim pdfFont As PDFFontResource = Nothing
            ' Hashtable enumeration order is unspecified, so the order of entries can change
            ' between runs; this does not matter for a PDF dictionary.
            For Each nde As DictionaryEntry In Me.usedFonts
                pdfFont = TryCast(nde.Value, PDFFontResource)
                retval.AppendFormat("/{0} {1} 0 R" & vbLf, pdfFont.Name, pdfFont.ObjectNumber)
            Next

            If pdfXOContents IsNot Nothing AndAlso pdfXOContents.Fonts IsNot Nothing AndAlso pdfXOContents.Fonts.Count > 0 Then
                For i As Integer = 0 To pdfXOContents.Fonts.Count - 1
                    Dim ft As FontObject = CType(pdfXOContents.Fonts.Item(i), FontObject)
                    retval.AppendFormat("{0} {1} 0 R" & vbLf, ft.FontName, ft.ObjectBase)
                Next
            End If

            Return retval
        End Function

        Friend Function GetPatternDictionaryEntries() As StringBuilder
            ' Every listed pattern is converted with CType to PDFCustomBrush, so anything else
            ' added to patterns would throw here.
            Dim retval As New StringBuilder("")
            For i As Integer = 0 To patterns.Count - 1
                Dim pattern As PDFCustomBrush = CType(patterns.Item(i), PDFCustomBrush)
                retval.AppendFormat("/{0} {1} 0 R" & vbLf, pattern.Pattern.Name, pattern.Pattern.ObjectBase)
            Next

            If pdfXOContents IsNot Nothing AndAlso pdfXOContents.Patterns IsNot Nothing AndAlso pdfXOContents.Patterns.Count > 0 Then
                For i As Integer = 0 To pdfXOContents.Patterns.Count - 1
                    Dim pat As PatternObject = CType(pdfXOContents.Patterns.Item(i), PatternObject)
                    retval.AppendFormat("{0} {1} 0 R" & vbLf, pat.PatternName, pat.ObjectBase)
                Next
            End If

            Return retval
        End Function

        Friend Function GetGraphicStateDictionaryEntries() As StringBuilder
            ' Each state appears once because AddGraphicsState deduplicates, and its Name must
            ' match the name the content stream uses for it.
            Dim retval As New StringBuilder("")
            For i As Integer = 0 To graphicStates.Count - 1
                Dim graphicState As PDFGraphicState = CType(graphicStates.Item(i), PDFGraphicState)
                retval.AppendFormat("/{0} {1} 0 R" & vbLf, graphicState.Name, graphicState.ObjectBase)
            Next

            If pdfXOContents IsNot Nothing AndAlso pdfXOContents.GraphicsState IsNot Nothing AndAlso pdfXOContents.GraphicsState.Count > 0 Then
                For i As Integer = 0 To pdfXOContents.GraphicsState.Count - 1
                    Dim gs As GraphicStateObject = CType(pdfXOContents.GraphicsState.Item(i), GraphicStateObject)
                    retval.AppendFormat("{0} {1} 0 R" & vbLf, gs.GraphicsStateName, gs.ObjectBase)
                Next
            End If

            Return retval
        End Function

        Friend Function GetColorSpaceDictionaryEntries() As StringBuilder
            ' Device colour spaces never reach this list, since AddColorSpace skips them, so every
            ' entry here needs a named resource.
            Dim retval As New StringBuilder("")
            For i As Integer = 0 To colorSpaces.Count - 1
                Dim cs As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace = CType(colorSpaces.Item(i), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)
                ' An imported separation refers to the object it was imported from, so its number
                ' is used instead of the colour space's own number.
                If TypeOf cs Is PDFImportedSeparationColorSpace Then
                    Dim ioc As PDFImportedSeparationColorSpace = CType(cs, PDFImportedSeparationColorSpace)
                    retval.AppendFormat("/{0} {1} 0 R" & vbLf, cs.UniqueID, ioc.ImportedObject.ObjectNumber)
                Else
                    retval.AppendFormat("/{0} {1} 0 R" & vbLf, cs.UniqueID, cs.ObjectNumber)
                End If
            Next

            If pdfXOContents IsNot Nothing AndAlso pdfXOContents.ColorSpace IsNot Nothing AndAlso pdfXOContents.ColorSpace.Count > 0 Then
                For i As Integer = 0 To pdfXOContents.ColorSpace.Count - 1
                    Dim cspc As ColorSpaceObject = CType(pdfXOContents.ColorSpace.Item(i), ColorSpaceObject)
                    retval.AppendFormat("{0} {1} 0 R" & vbLf, cspc.ColorSpaceName, cspc.ObjectBase)
                Next
            End If

            Return retval
        End Function

        'Save this page to a PDF file
        Protected Friend Overrides Overloads Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

            'Save the first graphic to stream
            If rawContent IsNot Nothing Then
                ' Same layout as the stream-and-objectBase overload, except that the colour space
                ' comes from the document and objectBase is not advanced.
                WriteObjectToStream(pdfStream, "q" & vbLf)

                'If rawMatrix is not empty,
                If rawMatrix.Length > 0 Then
                    Dim ar As Single()
                    ' Same six-number parsing and invariant formatting as in the other overload.
                    ar = Numeric.ParseNumericArray(System.Text.Encoding.ASCII.GetBytes(Me.rawMatrix))
                    WriteStringToStream(pdfStream, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" & vbLf, ar(0), ar(1), ar(2), ar(3), ar(4), ar(5)))
                End If

                pdfStream.Write(Me.rawContent, 0, Me.rawContent.Length)
                WriteObjectToStream(pdfStream, vbLf & "Q" & vbLf)
            End If

            Dim sb As New StringBuilder(32)

            If Not Me.isFieldWidget Then
                sb.Append("q" & vbLf)

                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.0000} cm" & vbLf, Me.Height)


                'Set the color space
                If doc.ColorSpace = ColorSpace.RGB Then
                    ' The document's colour space is used here, whereas the other overload reads
                    ' the ColorSpace value of this object.
                    sb.Append("/DeviceRGB CS" & vbLf & "/DeviceRGB cs" & vbLf)
                End If
                If doc.ColorSpace = ColorSpace.CMYK Then
                    sb.Append("/DeviceCMYK CS" & vbLf & "/DeviceCMYK cs" & vbLf)
                End If
                If doc.ColorSpace = ColorSpace.Grayscale Then
                    sb.Append("/DeviceGray CS" & vbLf & "/DeviceGray cs" & vbLf)
                End If
            End If

            ' The buffer is handed to WriteObjectToStream directly rather than as a converted
            ' string.
            WriteObjectToStream(pdfStream, sb)

            ' The same fixed default brush is set here as in the other overload.
            Me.fillBrush = New PDFBrush(New PDFColor(231, 116, 62))
            'Save the other	graphics	to stream
            Dim transformCount As Integer = 0
            ' A local transformCount hides the field of the same name, so the counter used by
            ' ResetTransform is left untouched during saving. Every graphic receives the same
            ' local variable by reference.
            For i As Integer = 0 To graphics.Count - 1
                Dim gr As PDFGraphic = graphics.Item(i)
                gr.SaveObject(pdfStream, transformCount)
            Next

            ' Only the graphics block is closed here; the raw block was already closed by its own
            ' Q.
            If Not Me.isFieldWidget Then
                WriteObjectToStream(pdfStream, vbLf & "Q")
            End If
        End Sub

        ''' <summary>
        ''' Releases the canvas at the end of its life: it drops the pen, brush and unit, frees the
        ''' memory held by each font, and empties and drops the lists. Any drawing or saving call
        ''' after this would find a Nothing list.
        ''' </summary>
        Friend Overridable Sub DisposeCanvas()
            lub = Nothing
            strokePen = Nothing
            fillBrush = Nothing

            For Each f As DictionaryEntry In Me.usedFonts
                Dim pdf As PDFFont = TryCast(f.Value, PDFFont)
                ' A page canvas lists font resources, which hold no glyph tables of their own.
                If pdf Is Nothing Then Continue For
                If pdf.FontDescriptor IsNot Nothing Then
                    ' The descriptor is released before the font itself.
                    pdf.FontDescriptor.ReleaseMemory(True)
                End If
                pdf.ReleaseMemory(True)
            Next

            ' Cleared before being dropped, so any other holder of the same Hashtable also sees it
            ' empty.
            usedFonts.Clear()
            usedFonts = Nothing

            graphics.Clear()
            graphics = Nothing

            graphicStates.Clear()
            graphicStates = Nothing

            patterns.Clear()
            patterns = Nothing

            colorSpaces.Clear()

            ' The owner page and form data links are cut, so Width and Height no longer work after
            ' disposal.
            ownerPage = Nothing

            xObjectData = Nothing
        End Sub

        'Adds the graphic to the name	dictionaries,	namely: Font,	XObject, etc
        Friend Overridable Sub AddDictionarySources(ByVal graphic As PDFGraphic)
            ' Public draw calls come through here. If the pen or brush asks for overprint, a
            ' matching graphic state is queued before the graphic and a reset to False after it,
            ' which limits overprint to that one graphic.
            Dim resetOverprint As Boolean = False

            If (graphic.Pen IsNot Nothing AndAlso graphic.Pen.UseOverprint) OrElse (graphic.Brush IsNot Nothing AndAlso graphic.Brush.UseOverprint) Then
                Dim overprintPen As Boolean = (graphic.Pen IsNot Nothing) AndAlso (graphic.Pen.UseOverprint)
                Dim overprintBrush As Boolean = (graphic.Brush IsNot Nothing) AndAlso (graphic.Brush.UseOverprint)

                ' Both flags give stroke and fill overprint. Pen only gives stroke True and fill
                ' False, and brush only gives stroke False and fill True.
                If (overprintPen) AndAlso (overprintBrush) Then
                    SetOverprint(True)
                ElseIf (overprintPen) Then
                    SetStrokeOverprint(True, False)
                ElseIf (overprintBrush) Then
                    SetStrokeOverprint(False, True)
                End If
                resetOverprint = True
            End If
            ' Appends at the end of the list, and the state objects queued above also come back
            ' through this same method.
            AddDictionarySources(graphics.Count, graphic)

            If resetOverprint Then
                ' Turns both stroke and fill overprint off after the graphic, whichever of them
                ' was turned on.
                SetOverprint(False)
            End If
        End Sub

        Friend Sub AddDictionarySources(ByVal insertIndex As Integer, ByVal graphic As PDFGraphic)

            ' The canvas back-reference is set before the graphic is inserted and its resources
            ' registered, so any work the graphic does in the steps below can already reach this
            ' canvas.
            graphic.Canvas = Me
            graphics.Insert(insertIndex, graphic)


            ' Patterns are checked before colour spaces, and a gradient brush is replaced by its
            ' copy here, so AddColorSpace reads the copied brush.
            CachePattern(graphic)

            'Add the color space in the collection of	color	spaces
            AddColorSpace(graphic)

            'Add image in the collection of used images
            If graphic.GetType() Is GetType(PDFImage) Then
                Dim img As PDFImageStream = Nothing
                Dim pdfImage As PDFImage = CType(graphic, PDFImage)

                'Determine if pdfImage uses an embedded alpha channel
                If (pdfImage.Mask IsNot Nothing) AndAlso (TypeOf pdfImage.Mask Is PDFImageMask) Then
                    ' An image with a mask gets a separate stream built from the mask's file,
                    ' stream or bitmap, at frame 0 and quality 100.
                    Dim imgMask As PDFImageMask = CType(pdfImage.Mask, PDFImageMask)

                    ' img was just declared Nothing, so this creates and lists a new mask stream
                    ' for each masked image placement.
                    If img Is Nothing Then
                        img = New PDFImageStream(Me.Document, imgMask.FileName, imgMask.Stream, imgMask.Image, Nothing, Nothing, Nothing, Nothing)
                        img.ActiveFrame = 0
                        img.ImageQuality = 100
                        img.UseEmbeddedAlphaChannel = True

                        images.Add(img)
                    End If
                    ' The flag distinguishes an alpha-channel mask from a plain image mask for the
                    ' same stream type.
                    img.IsAlphaChannel = TypeOf imgMask Is PDFAlphaChannelMask
                    imgMask.ImageRef = img
                End If

                ' An empty key is passed, so IsSameImage matches on file name, stream, bitmap and
                ' frame.
                img = CacheImage("", pdfImage.FileName, pdfImage.Stream, pdfImage.bitmap, pdfImage.ActiveFrame)

                ' A cached definition is reused only when it carries the very same mask object;
                ' the same picture with a different mask gets its own definition.
                If img Is Nothing OrElse img.Mask IsNot pdfImage.Mask Then
                    'Create a new	image
                    img = pdfImage.createImageDefinition()

                    'Set image properties
                    img.ActiveFrame = pdfImage.ActiveFrame
                    img.ImageQuality = pdfImage.ImageQuality
                    img.InvertedCMYK = pdfImage.InvertedCMYK
                    img.UseEmbeddedAlphaChannel = pdfImage.UseEmbeddedAlphaChannel
                    img.Mask = pdfImage.Mask
                    img.Interpolate = pdfImage.Interpolate

                    images.Add(img)
                End If
                ' Compression is written onto the shared definition, so when two placements share
                ' one definition, the one added last decides the compression.
                img.Compression = pdfImage.Compression

                ' Linking the placement to its definition lets a later CacheImage scan find it and
                ' lets GetXObjectDictionaryEntries write its entry.
                pdfImage.imageDefinition = img
            End If

            If graphic.GetType Is GetType(PDFText) Then
                ' Exact type tests: a subclass of one of these text types is not matched by this
                ' test or the ones below, so its font is not registered here.
                CacheFont(CType(graphic, PDFText).Font)
            End If

            If graphic.GetType Is GetType(PDFTextBox) Then
                CacheFont(CType(graphic, PDFTextBox).Font)
            End If

            If graphic.GetType Is GetType(PDFText2) Then
                CacheFont(CType(graphic, PDFText2).Font)
            End If

            If graphic.GetType Is GetType(PDFTextBox2) Then
                CacheFont(CType(graphic, PDFTextBox2).Font)
            End If

            If graphic.GetType Is GetType(PDFHTMLText) Then
                ' HTML text can use several fonts, and each one is registered on its own, so fonts
                ' shared with earlier text are deduplicated by CacheFont.
                Dim fonts As PDFFont() = CType(graphic, PDFHTMLText).Fonts
                For i As Integer = 0 To fonts.Length - 1
                    CacheFont(fonts(i))
                Next
            End If

            'If the graphic object is of PDFHTMLTextBox type
            If graphic.GetType() Is GetType(PDFHTMLTextBox) Then
                Dim fonts As PDFFont() = CType(graphic, PDFHTMLTextBox).Fonts
                For i As Integer = 0 To fonts.Length - 1
                    CacheFont(fonts(i))
                Next
            End If

            'Add graphic state object in the list
            If graphic.GetType Is GetType(GraphicStateObject) Then
                ' Graphic-state objects from SetTransparency, SetBlendMode and the overprint
                ' setters are deduplicated here after they have been inserted.
                AddGraphicsState(CType(graphic, GraphicStateObject))
            End If

            'Attach the clipping graphic to this canvas
            If graphic.GetType Is GetType(PDFClippingRegion) Then
                Dim clipRegion As PDFClippingRegion = CType(graphic, PDFClippingRegion)
                ' The inner clip shape is pointed at this canvas too, since it never passes
                ' through AddDictionarySources itself.
                If clipRegion.ClipGraphic IsNot Nothing Then
                    clipRegion.ClipGraphic.Canvas = Me
                End If
            End If
        End Sub
#End Region

#Region "Public methods"
        'Draws a line
        Public Sub DrawLine(ByVal pen As PDFPen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            ' Every public draw method follows this pattern: it builds the primitive and hands it
            ' to the overridable AddDictionarySources, which appends it after everything drawn so
            ' far.
            Dim line As PDFLine = New PDFLine(pen, x1, y1, x2, y2)
            AddDictionarySources(line)
        End Sub

        Public Sub DrawLine(ByVal pen As PDFPen, ByVal pt1 As PointF, ByVal pt2 As PointF)
            Dim line As PDFLine = New PDFLine(pen, pt1, pt2)
            AddDictionarySources(line)
        End Sub

        Public Sub DrawLine(ByVal pen As PDFPen, ByVal pt1 As PDFPoint, ByVal pt2 As PDFPoint)
            Dim line As PDFLine = New PDFLine(pen, pt1, pt2)
            AddDictionarySources(line)
        End Sub

        Public Sub DrawLines(ByVal pen As PDFPen, ByVal points As PointF())
            Dim lines As PDFLines = New PDFLines(pen, points)
            AddDictionarySources(lines)
        End Sub

        Public Sub DrawLines(ByVal pen As PDFPen, ByVal points As PDFPoint())
            Dim lines As PDFLines = New PDFLines(pen, points)
            AddDictionarySources(lines)
        End Sub

        'Draws a rectangle
        Public Sub DrawRectangle2(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            ' The 2 variants take left before top but pass the same top, left order to the
            ' constructor as the DrawRectangle overloads, so only the caller's argument order
            ' differs between the two families.
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            ' With a Nothing brush only the outline is drawn; the brush-only overloads further
            ' down pass a Nothing pen for a fill with no outline.
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, top, left, width, height, 0)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, top, left, width, height, 0)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal rect As RectangleF)
            ' RectangleF overloads without an orientation pass 0, so the rectangle is not rotated.
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, rect, 0.0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal rect As RectangleF, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, Nothing, rect, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, top, left, width, height, 0)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle2(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, top, left, width, height, 0)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle2(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal brush As PDFBrush, ByVal rect As RectangleF)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, rect, 0.0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(Nothing, brush, rect, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, top, left, width, height, 0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle2(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, top, left, width, height, 0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, top, left, width, height, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, rect, 0.0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal orientation As Single)
            Dim rectangle As PDFRectangle = New PDFRectangle(pen, brush, rect, orientation)
            AddDictionarySources(rectangle)
        End Sub

        'Draws a round-corner rectangle
        Public Sub DrawRoundRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single)
            ' Takes left before top like the 2 rectangle variants and passes top, left to the
            ' constructor; ellipseWidth and ellipseHeight set the corner rounding.
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(pen, brush, top, left, width, height, ellipseWidth, ellipseHeight, 0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRoundRectangle(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single, ByVal orientation As Single)
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(pen, brush, top, left, width, height, ellipseWidth, ellipseHeight, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRoundRectangle(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single)
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(pen, Nothing, top, left, width, height, ellipseWidth, ellipseHeight, 0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRoundRectangle(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single, ByVal orientation As Single)
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(pen, Nothing, top, left, width, height, ellipseWidth, ellipseHeight, orientation)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRoundRectangle(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single)
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(Nothing, brush, top, left, width, height, ellipseWidth, ellipseHeight, 0F)
            AddDictionarySources(rectangle)
        End Sub

        Public Sub DrawRoundRectangle(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single, ByVal orientation As Single)
            Dim rectangle As PDFRoundRectangle = New PDFRoundRectangle(Nothing, brush, top, left, width, height, ellipseWidth, ellipseHeight, orientation)
            AddDictionarySources(rectangle)
        End Sub

        'Draws a polyPolygon
        Public Sub DrawPolyPolygon(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PDFPoint()())
            ' Points are given as one array for each sub-polygon; the overloads without a pen or
            ' brush pass Nothing for it.
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(pen, brush, points)
            AddDictionarySources(polyPolygon)
        End Sub

        Public Sub DrawPolyPolygon(ByVal pen As PDFPen, ByVal points As PointF()())
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(pen, Nothing, points)
            AddDictionarySources(polyPolygon)
        End Sub

        Public Sub DrawPolyPolygon(ByVal brush As PDFBrush, ByVal points As PointF()())
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(Nothing, brush, points)
            AddDictionarySources(polyPolygon)
        End Sub

        Public Sub DrawPolyPolygon(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PointF()())
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(pen, brush, points)
            AddDictionarySources(polyPolygon)
        End Sub

        Public Sub DrawPolyPolygon(ByVal pen As PDFPen, ByVal points As PDFPoint()())
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(pen, Nothing, points)
            AddDictionarySources(polyPolygon)
        End Sub

        Public Sub DrawPolyPolygon(ByVal brush As PDFBrush, ByVal points As PDFPoint()())
            Dim polyPolygon As PDFPolyPolygon = New PDFPolyPolygon(Nothing, brush, points)
            AddDictionarySources(polyPolygon)
        End Sub

        'Draws a polygon
        Public Sub DrawPolygon(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PDFPoint())
            Dim polygon As PDFPolygon = New PDFPolygon(pen, brush, points)
            AddDictionarySources(polygon)
        End Sub

        Public Sub DrawPolygon(ByVal pen As PDFPen, ByVal points As PointF())
            Dim polygon As PDFPolygon = New PDFPolygon(pen, Nothing, points)
            AddDictionarySources(polygon)
        End Sub

        Public Sub DrawPolygon(ByVal brush As PDFBrush, ByVal points As PointF())
            Dim polygon As PDFPolygon = New PDFPolygon(Nothing, brush, points)
            AddDictionarySources(polygon)
        End Sub

        Public Sub DrawPolygon(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PointF())
            Dim polygon As PDFPolygon = New PDFPolygon(pen, brush, points)
            AddDictionarySources(polygon)
        End Sub

        Public Sub DrawPolygon(ByVal pen As PDFPen, ByVal points As PDFPoint())
            Dim polygon As PDFPolygon = New PDFPolygon(pen, Nothing, points)
            AddDictionarySources(polygon)
        End Sub

        Public Sub DrawPolygon(ByVal brush As PDFBrush, ByVal points As PDFPoint())
            Dim polygon As PDFPolygon = New PDFPolygon(Nothing, brush, points)
            AddDictionarySources(polygon)
        End Sub

        'Draws a path (carried in the path parameter)
        Public Sub DrawPath(ByVal pen As PDFPen, ByVal path As PDFPath)
            ' The caller's path object is changed and added as it is, not copied, so drawing one
            ' path twice with different pens leaves both entries using the last pen and brush.
            path.Pen = pen
            path.Brush = Nothing
            AddDictionarySources(path)
        End Sub

        Public Sub DrawPath(ByVal brush As PDFBrush, ByVal path As PDFPath)
            path.Pen = Nothing
            path.Brush = brush
            AddDictionarySources(path)
        End Sub

        Public Sub DrawPath(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal path As PDFPath)
            path.Pen = pen
            path.Brush = brush
            AddDictionarySources(path)
        End Sub

        'Draws an ellipse
        Public Sub DrawEllipse2(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Takes left before top and passes top, left to the constructor, like the rectangle 2
            ' variants.
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, brush, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal pen As PDFPen, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, Nothing, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, Nothing, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal pen As PDFPen, ByVal rect As RectangleF)
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, Nothing, rect)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            Dim ellipse As PDFEllipse = New PDFEllipse(Nothing, brush, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse2(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim ellipse As PDFEllipse = New PDFEllipse(Nothing, brush, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal brush As PDFBrush, ByVal rect As RectangleF)
            Dim ellipse As PDFEllipse = New PDFEllipse(Nothing, brush, rect)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, brush, top, left, width, height)
            AddDictionarySources(ellipse)
        End Sub

        Public Sub DrawEllipse(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF)
            Dim ellipse As PDFEllipse = New PDFEllipse(pen, brush, rect)
            AddDictionarySources(ellipse)
        End Sub

        'Draws a arc
        Public Sub DrawArc2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            ' Overloads without a height pass width twice, so the arc lies on a circle.
            Dim arc As PDFArc = New PDFArc(pen, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(arc)
        End Sub

        Public Sub DrawArc2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim arc As PDFArc = New PDFArc(pen, top, left, width, height, startAngle, sweepAngle)
            AddDictionarySources(arc)
        End Sub

        Public Sub DrawArc(ByVal pen As PDFPen, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim arc As PDFArc = New PDFArc(pen, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(arc)
        End Sub

        Public Sub DrawArc(ByVal pen As PDFPen, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim arc As PDFArc = New PDFArc(pen, rect, startAngle, sweepAngle)
            AddDictionarySources(arc)
        End Sub

        'Draws a pie
        Public Sub DrawPie2(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            ' The single-width pie overloads pass width for both axes, which draws a circular pie.
            Dim pie As PDFPie = New PDFPie(pen, brush, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie2(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, brush, top, left, width, height, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal pen As PDFPen, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, Nothing, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie2(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, Nothing, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal pen As PDFPen, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, Nothing, rect, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(Nothing, brush, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie2(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(Nothing, brush, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(Nothing, brush, rect, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, brush, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        Public Sub DrawPie(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim pie As PDFPie = New PDFPie(pen, brush, rect, startAngle, sweepAngle)
            AddDictionarySources(pie)
        End Sub

        'Draws a chord
        Public Sub DrawChord(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            ' Single-width chord overloads pass width twice, giving a circular chord.
            Dim chord As PDFChord = New PDFChord(pen, brush, left, top, width, width, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        Public Sub DrawChord(ByVal pen As PDFPen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim chord As PDFChord = New PDFChord(pen, Nothing, left, top, width, width, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        Public Sub DrawChord(ByVal pen As PDFPen, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim chord As PDFChord = New PDFChord(pen, Nothing, rect, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        Public Sub DrawChord(ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim chord As PDFChord = New PDFChord(Nothing, brush, top, left, width, width, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        Public Sub DrawChord(ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim chord As PDFChord = New PDFChord(Nothing, brush, rect, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        Public Sub DrawChord(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Dim chord As PDFChord = New PDFChord(pen, brush, rect, startAngle, sweepAngle)
            AddDictionarySources(chord)
        End Sub

        'Draws a bezier curve
        Public Sub DrawBezier(ByVal pen As PDFPen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single, ByVal x4 As Single, ByVal y4 As Single)
            ' Four control points: start, two control handles and end.
            Dim bezier As PDFBezier = New PDFBezier(pen, x1, y1, x2, y2, x3, y3, x4, y4)
            AddDictionarySources(bezier)
        End Sub

        Public Sub DrawBezier(ByVal pen As PDFPen, ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal pt3 As PointF, ByVal pt4 As PointF)
            Dim bezier As PDFBezier = New PDFBezier(pen, pt1, pt2, pt3, pt4)
            AddDictionarySources(bezier)
        End Sub

        Public Sub DrawBezier(ByVal pen As PDFPen, ByVal pt1 As PDFPoint, ByVal pt2 As PDFPoint, ByVal pt3 As PDFPoint, ByVal pt4 As PDFPoint)
            Dim bezier As PDFBezier = New PDFBezier(pen, pt1, pt2, pt3, pt4)
            AddDictionarySources(bezier)
        End Sub

        'Draws a polybezier
        Public Sub DrawPolyBezier(ByVal pen As PDFPen, ByVal points As PointF())
            ' The points are passed to PDFPolyBezier as given.
            Dim polyBezier As PDFPolyBezier = New PDFPolyBezier(pen, points)
            AddDictionarySources(polyBezier)
        End Sub

        Public Sub DrawPolyBezier(ByVal pen As PDFPen, ByVal points As PDFPoint())
            Dim polyBezier As PDFPolyBezier = New PDFPolyBezier(pen, points)
            AddDictionarySources(polyBezier)
        End Sub

        'Draws an image
        Public Function DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio) As Single
            ' The image is registered with AddDictionarySources before the return value is read,
            ' so RealWidth and RealHeight are read after registration.
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            ' Compression is chosen from the extension after lowercasing. For example "Photo.JPG"
            ' ends in ".jpg" and gets JPEG compression, while ".jpeg" and every other extension
            ' get Flate.
            image.Compression = If(fileName.ToLower.EndsWith(".jpg"), ImageCompression.JpegCompression, ImageCompression.FlateCompression)
            AddDictionarySources(image)
            ' Returns RealWidth for KeepHeight and RealHeight for KeepWidth; for any other
            ' KeepAspectRatio value it returns -1.
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Sub DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Overloads without keepAspectRatio leave it at the PDFImage default and return
            ' nothing.
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, 0F)
            image.Compression = If(fileName.ToLower.EndsWith(".jpg"), ImageCompression.JpegCompression, ImageCompression.FlateCompression)
            AddDictionarySources(image)
        End Sub

        Public Sub DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, orientation)
            image.Compression = If(fileName.ToLower.EndsWith(".jpg"), ImageCompression.JpegCompression, ImageCompression.FlateCompression)
            AddDictionarySources(image)
        End Sub

        Public Function DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long) As Single
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            ' The quality is set on the placement and copied onto the definition only when
            ' AddDictionarySources creates a new definition; a reused definition keeps its earlier
            ' quality.
            image.ImageQuality = imageQuality
            image.Compression = If(fileName.ToLower.EndsWith(".jpg"), ImageCompression.JpegCompression, ImageCompression.FlateCompression)
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer) As Single
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            image.ImageQuality = imageQuality
            ' The frame is set before registration because CacheImage and the new definition both
            ' read it.
            image.ActiveFrame = activeFrame
            image.Compression = If(fileName.ToLower.EndsWith(".jpg"), ImageCompression.JpegCompression, ImageCompression.FlateCompression)
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer, ByVal compression As ImageCompression) As Single
            Dim image As PDFImage = New PDFImage(fileName, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            image.ImageQuality = imageQuality
            image.ActiveFrame = activeFrame
            ' An explicit compression replaces the extension-based choice.
            image.Compression = compression
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Sub DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Stream overloads do not set Compression unless it is passed, so the PDFImage default
            ' applies.
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, 0F)
            AddDictionarySources(image)
        End Sub

        Public Sub DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, orientation)
            AddDictionarySources(image)
        End Sub

        Public Function DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio) As Single
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long) As Single
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            image.ImageQuality = imageQuality
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer) As Single
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            image.ImageQuality = imageQuality
            image.ActiveFrame = activeFrame
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal imageStream As Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer, ByVal compression As ImageCompression) As Single
            Dim image As PDFImage = New PDFImage(imageStream, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            image.ImageQuality = imageQuality
            image.ActiveFrame = activeFrame
            image.Compression = compression
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Sub DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Bitmap overloads follow the stream overloads: compression is set only when it is
            ' passed.
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, 0F)
            AddDictionarySources(img)
        End Sub

        Public Sub DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, orientation)
            AddDictionarySources(img)
        End Sub

        Public Function DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio) As Single
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, orientation)
            img.KeepAspectRatio = keepAspectRatio
            AddDictionarySources(img)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = img.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = img.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long) As Single
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, orientation)
            img.KeepAspectRatio = keepAspectRatio
            img.ImageQuality = imageQuality
            AddDictionarySources(img)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = img.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = img.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer) As Single
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, orientation)
            img.KeepAspectRatio = keepAspectRatio
            img.ImageQuality = imageQuality
            img.ActiveFrame = activeFrame
            AddDictionarySources(img)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = img.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = img.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio, ByVal imageQuality As Long, ByVal activeFrame As Integer, ByVal compression As ImageCompression) As Single
            Dim img As PDFImage = New PDFImage(image, left, top, width, height, orientation)
            img.KeepAspectRatio = keepAspectRatio
            img.ImageQuality = imageQuality
            img.ActiveFrame = activeFrame
            img.Compression = compression
            AddDictionarySources(img)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = img.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = img.RealHeight
            End If
            Return yScaleFactor
        End Function

        Public Function DrawImage(ByVal image As PDFImage, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single) As Single
            ' Builds a fresh placement from an existing image, taking position and size from the
            ' arguments and orientation from the source, so one prepared image can be placed many
            ' times.
            Dim img As PDFImage = New PDFImage("", left, top, width, height, image.Orientation)
            img.FileName = image.FileName
            img.Stream = image.Stream
            img.bitmap = image.bitmap
            img.ccittData = image.ccittData
            img.Width = image.Width
            img.Height = image.Height
            img.KeepAspectRatio = image.KeepAspectRatio
            img.ImageQuality = image.ImageQuality
            img.ActiveFrame = image.ActiveFrame
            ' The mask object itself is shared, so CacheImage's mask identity check can let this
            ' placement reuse the source's definition.
            img.Mask = image.Mask
            img.Compression = image.Compression
            img.UseEmbeddedAlphaChannel = image.UseEmbeddedAlphaChannel
            img.Interpolate = image.Interpolate
            img.ColorSpace = image.ColorSpace
            AddDictionarySources(img)
            Dim yScaleFactor As Single = -1
            If img.KeepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = img.RealWidth
            End If
            If img.KeepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = img.RealHeight
            End If
            Return yScaleFactor
        End Function

        'Draws a CCITTImage
        Public Function DrawImage(ByVal ccittImage As Byte(), ByVal pixelWidth As Integer, ByVal pixelHeight As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio) As Single
            ' Builds the image from raw CCITT bytes with the given pixel size; the return value
            ' follows the same KeepHeight/KeepWidth rule as the other overloads.
            Dim image As PDFImage = New PDFImage(ccittImage, pixelWidth, pixelHeight, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function
        Friend Function DrawImage(ByVal ccittImage As Byte(), ByVal decode As Boolean, ByVal pixelWidth As Integer, ByVal pixelHeight As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio) As Single
            ' Internal variant built with another PDFImage constructor; the return value follows
            ' the same KeepHeight/KeepWidth rule.
            Dim image As PDFImage = New PDFImage(ccittImage, 1, pixelWidth, pixelHeight, 24, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            AddDictionarySources(image)
            Dim yScaleFactor As Single = -1
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepHeight Then
                yScaleFactor = image.RealWidth
            End If
            If keepAspectRatio = Shapes.KeepAspectRatio.KeepWidth Then
                yScaleFactor = image.RealHeight
            End If
            Return yScaleFactor
        End Function

        'Draws a text
        Friend Sub DrawText(ByVal [text] As String, ByVal font As PDFFont, ByVal brush As PDFBrush, ByVal align As TextAlign, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal characterSpacing As Single, ByVal wordSpacing As Single, ByVal horizontalScaling As Single, ByVal textRise As Single, ByVal horizontalAlignment As Integer, ByVal verticalAlignment As Integer, ByVal characterSet As String, ByVal underline As Boolean)
            ' A Nothing font makes the call return without drawing, and no exception is raised;
            ' every text method below does the same.
            If font Is Nothing Then
                Return
            End If

            ' Internal text path producing PDFText2, whose font AddDictionarySources registers
            ' through its own type test.
            Dim txt As PDFText2 = New PDFText2([text], font, brush, align, x, y, orientation, characterSpacing, wordSpacing, horizontalScaling, textRise, horizontalAlignment, verticalAlignment, characterSet, underline)
            AddDictionarySources(txt)
        End Sub

        Friend Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal brush As PDFBrush, ByVal align As TextAlign, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal lineSpacing As Single, ByVal horizontalAlignment As Integer, ByVal verticalAlignment As Integer, ByVal characterSet As String, ByVal clipText As Boolean, ByVal underline As Boolean)
            If font Is Nothing Then
                Return
            End If

            ' Internal text-box path producing PDFTextBox2, whose font is registered the same way.
            Dim txtBox As PDFTextBox2 = New PDFTextBox2([text], font, brush, x, y, width, height, orientation, lineSpacing, align, horizontalAlignment, verticalAlignment, characterSet, clipText, underline)
            AddDictionarySources(txtBox)
        End Sub

        Friend Sub DrawText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign, ByVal underline As Boolean)
            If font Is Nothing Then
                Return
            End If

            ' This internal overload adds the underline flag to the public PDFText overloads.
            Dim txt As PDFText = New PDFText([text], font, pen, brush, x, y, orientation, align, underline)
            AddDictionarySources(txt)
        End Sub
        'Draws a text
        Public Sub DrawText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign)
            If font Is Nothing Then
                Return
            End If

            Dim txt As PDFText = New PDFText([text], font, pen, brush, x, y, orientation, align)
            AddDictionarySources(txt)
        End Sub

        Public Sub DrawText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single)
            If font Is Nothing Then
                Return
            End If

            ' Defaults: no rotation and TopLeft alignment.
            Dim txt As PDFText = New PDFText([text], font, pen, brush, x, y, 0F, TextAlign.TopLeft)
            AddDictionarySources(txt)
        End Sub

        Public Sub DrawText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single)
            If font Is Nothing Then
                Return
            End If

            Dim txt As PDFText = New PDFText([text], font, pen, brush, x, y, orientation, TextAlign.TopLeft)
            AddDictionarySources(txt)
        End Sub

        Public Sub DrawHTMLText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single)
            If font Is Nothing Then
                Return
            End If

            ' HTML text registers every font it reports, not just the one passed here.
            Dim htmlText As PDFHTMLText = New PDFHTMLText([text], font, pen, brush, x, y, 0F, TextAlign.TopLeft)
            AddDictionarySources(htmlText)
        End Sub

        Public Sub DrawHTMLText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single)
            If font Is Nothing Then
                Return
            End If

            Dim htmlText As PDFHTMLText = New PDFHTMLText([text], font, pen, brush, x, y, orientation, TextAlign.TopLeft)
            AddDictionarySources(htmlText)
        End Sub

        Public Sub DrawHTMLText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign)
            If font Is Nothing Then
                Return
            End If

            Dim htmlText As PDFHTMLText = New PDFHTMLText([text], font, pen, brush, x, y, orientation, align)
            AddDictionarySources(htmlText)
        End Sub

        Public Sub DrawHTMLText(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign, ByVal fontsCollection As Hashtable)
            If font Is Nothing Then
                Return
            End If

            Dim htmlText As PDFHTMLText = New PDFHTMLText([text], font, pen, brush, x, y, orientation, align)
            ' The font collection is set before registration, so the fonts PDFHTMLText reports can
            ' take it into account.
            htmlText.FontsCollection = fontsCollection
            AddDictionarySources(htmlText)
        End Sub

        'Draws a textBox
        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal textFormatOptions As PDFTextFormatOptions)
            If font Is Nothing Then
                Return
            End If

            ' PDFTextFormatOptions carries the layout settings; the overloads below build the box
            ' from explicit values.
            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, textFormatOptions)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            If font Is Nothing Then
                Return
            End If

            ' Defaults: orientation 0, TopLeft alignment, text clipped to the box, and a line
            ' spacing of 0.
            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, 0F, TextAlign.TopLeft, True, 0F)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            If font Is Nothing Then
                Return
            End If

            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, orientation, TextAlign.TopLeft, True, 0F)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal align As TextAlign)
            If font Is Nothing Then
                Return
            End If

            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, orientation, align, True, 0F)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal align As TextAlign, ByVal clipText As Boolean)
            If font Is Nothing Then
                Return
            End If

            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, orientation, align, clipText, 0F)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal align As TextAlign, ByVal clipText As Boolean, ByVal lineSpacing As Single)
            If font Is Nothing Then
                Return
            End If

            Dim textBox As PDFTextBox = New PDFTextBox([text], font, pen, brush, left, top, width, height, orientation, align, clipText, lineSpacing)
            AddDictionarySources(textBox)
        End Sub

        Public Sub DrawHTMLTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            If font Is Nothing Then
                Return
            End If

            ' A new PDFTextFormatOptions and a start value of 0 are used as defaults.
            Dim htmlTextBox As PDFHTMLTextBox = New PDFHTMLTextBox([text], font, pen, brush, left, top, width, height, New PDFTextFormatOptions, 0)
            AddDictionarySources(htmlTextBox)
        End Sub

        Public Sub DrawHTMLTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal textFormatOptions As PDFTextFormatOptions)
            If font Is Nothing Then
                Return
            End If

            Dim htmlTextBox As PDFHTMLTextBox = New PDFHTMLTextBox([text], font, pen, brush, left, top, width, height, textFormatOptions, 0)
            AddDictionarySources(htmlTextBox)
        End Sub

        Public Sub DrawHTMLTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal textFormatOptions As PDFTextFormatOptions, ByVal startDisplayFrom As Integer)
            If font Is Nothing Then
                Return
            End If

            ' startDisplayFrom is passed to PDFHTMLTextBox unchanged.
            Dim htmlTextBox As PDFHTMLTextBox = New PDFHTMLTextBox([text], font, pen, brush, left, top, width, height, textFormatOptions, startDisplayFrom)
            AddDictionarySources(htmlTextBox)
        End Sub

        Public Sub DrawHTMLTextBox(ByVal [text] As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal textFormatOptions As PDFTextFormatOptions, ByVal startDisplayFrom As Integer, ByVal fontsCollection As Hashtable)
            If font Is Nothing Then
                Return
            End If

            Dim htmlTextBox As PDFHTMLTextBox = New PDFHTMLTextBox([text], font, pen, brush, left, top, width, height, textFormatOptions, startDisplayFrom)
            htmlTextBox.FontsCollection = fontsCollection
            AddDictionarySources(htmlTextBox)
        End Sub

        'Sets the clipping region (with the clipGraphic)
        Public Sub SetClipRegion(ByVal clipGraphic As PDFGraphic)
            ' The public call always takes the painting path.
            SetClipRegion(clipGraphic, True)
        End Sub

        'Sets the clipping region (with the clipGraphic)
        Friend Sub SetClipRegion(ByVal clipGraphic As PDFGraphic, ByVal painting As Boolean)
            ' Only one clip region can be active; call ResetClipRegion before setting another.
            If isClipMode Then
                Throw New InvalidOperationException("A clipping region is already active.")
            End If

            ' Only closed shapes of these types, or types derived from them, are accepted;
            ' anything else throws ArgumentException, and the clip state is left unchanged.
            If TypeOf clipGraphic Is PDFRectangle OrElse TypeOf clipGraphic Is PDFRoundRectangle OrElse TypeOf clipGraphic Is PDFPolygon OrElse TypeOf clipGraphic Is PDFPie OrElse TypeOf clipGraphic Is PDFPath OrElse TypeOf clipGraphic Is PDFEllipse Then
                'Create the new clip region graphic
                Dim clipGraph As PDFClippingRegion = New PDFClippingRegion(clipGraphic)
                ' painting is stored in WriteQ on the clip entry; the public overload passes True.
                clipGraph.WriteQ = painting
                AddDictionarySources(clipGraph)
                ' The flag is set only after the clip entry has been queued successfully.
                Me.isClipMode = True
            Else
                Throw New ArgumentException("The graphic object can not be set as a clipping region", "clipGraphic")
            End If
        End Sub

        'Resets the clip region
        Public Sub ResetClipRegion()
            ' Does nothing when no clip region is active, so calling it twice adds only one reset
            ' entry.
            If isClipMode Then
                ResetClipRegion(1)
                isClipMode = False
            End If
        End Sub

        'Resets the clip region
        Friend Sub ResetClipRegion(ByVal setIndex As Integer)
            ' A clip entry with no shape marks a reset; Shift carries how many levels to undo, 1
            ' for a clip reset and the transform count for ResetTransform.
            Dim clipGraph As PDFClippingRegion = New PDFClippingRegion(Nothing)

            clipGraph.Shift = setIndex
            AddDictionarySources(clipGraph)
        End Sub

        Friend Sub SetStrokeOverprint(ByVal strokeOverprint As Boolean, ByVal fillOverprint As Boolean)
            ' A fresh state with only the two overprint flags set; AddGraphicsState merges it with
            ' an identical listed state.
            Dim gs As PDFGraphicState = New PDFGraphicState
            gs.StrokeOverprint = strokeOverprint
            gs.FillOverprint = fillOverprint

            Dim gso As GraphicStateObject = New GraphicStateObject
            gso.Value = gs
            AddDictionarySources(gso)
        End Sub

        Public Sub SetOverprint(ByVal overprint As Boolean)
            ' Sets stroke and fill overprint to the same value.
            SetStrokeOverprint(overprint, overprint)
        End Sub

        Public Sub SetTransparency(ByVal transparency As Single)
            'Make sure the transparency percent value is ranged	in	0	-	100
            If transparency > 100.0F Then
                transparency = 100.0F
            End If
            If transparency < 0.0F Then
                transparency = 0.0F
            End If

            Dim gs As PDFGraphicState = New PDFGraphicState
            ' Alpha is the opacity: transparency 30 gives 0.7, 100 gives 0 (invisible), and 0
            ' gives 1.
            gs.StrokeAlpha = (100.0F - transparency) / 100.0F
            gs.FillAlpha = (100.0F - transparency) / 100.0F

            Dim gso As GraphicStateObject = New GraphicStateObject
            gso.Value = gs
            AddDictionarySources(gso)
        End Sub

        Public Sub SetBlendMode(ByVal blendMode As BlendMode)
            ' The state carries only the blend mode, which affects the graphics added after it.
            Dim gs As PDFGraphicState = New PDFGraphicState
            gs.BlendMode = blendMode

            Dim gso As GraphicStateObject = New GraphicStateObject
            gso.Value = gs
            AddDictionarySources(gso)
        End Sub

        'This method begin object	clipping.
        'It must be followed by DrawXXX and EndClipObject methods
        'Only the area of DrawXXX is displayed
        Friend Sub StartClipObject()
            'Adds clip mode start primitive
            Dim cms As ClipModeStart = New ClipModeStart(True)
            ' Marks the start of object clipping. The drawing calls that follow define the clip
            ' area, and EndClipObject must come after them.
            AddDictionarySources(cms)
        End Sub

        'This method ends	object	clipping
        'It must be preceded by BeginClip and DrawXXX methods
        Friend Sub EndClipObject()
            'Adds clip mode end primitve
            Dim cms As ClipModeStart = New ClipModeStart(False)
            AddDictionarySources(cms)
            ' Clears the clip flag, so a new SetClipRegion is allowed after an object clip.
            isClipMode = False
        End Sub

        'Adds a transformation matrix to the canvas
        Friend Sub Translate(ByVal m11 As Single, ByVal m12 As Single, ByVal m21 As Single, ByVal m22 As Single, ByVal right As Single, ByVal bottom As Single, ByVal isNew As Boolean)
            ' Each matrix raises the counter that ResetTransform passes on to undo them all.
            transformCount += 1
            Dim tx As pdf4net_symbol00006.PDFConcatMatrix = New pdf4net_symbol00006.PDFConcatMatrix(m11, m12, m21, m22, right, bottom, isNew)
            AddDictionarySources(tx)
        End Sub

        Friend Sub Translate(ByVal m11 As Single, ByVal m12 As Single, ByVal m21 As Single, ByVal m22 As Single, ByVal right As Single, ByVal bottom As Single)
            transformCount += 1
            Dim tx As pdf4net_symbol00006.PDFConcatMatrix = New pdf4net_symbol00006.PDFConcatMatrix(m11, m12, m21, m22, right, bottom, False)
            AddDictionarySources(tx)
        End Sub

        Friend Sub AddNewTransform(ByVal m11 As Single, ByVal m12 As Single, ByVal m21 As Single, ByVal m22 As Single, ByVal dx As Single, ByVal dy As Single)
            ' The identity matrix, for example 1, 0, 0, 1, 0, 0, is treated as a request to reset
            ' transforms instead of adding a matrix that does nothing.
            If m11 = 1 AndAlso m12 = 0 AndAlso m21 = 0 AndAlso m22 = 1 AndAlso dx = 0 AndAlso dy = 0 Then
                ResetTransform()
            Else
                Translate(m11, m12, m21, m22, dx, dy, True)
            End If
        End Sub

        Friend Sub AddNewTranslation(ByVal x As Single, ByVal y As Single)
            ' A translation is the matrix 1 0 0 1 x y, marked as new.
            Translate(1, 0, 0, 1, x, y, True)
        End Sub
        Friend Sub AddNewScaling(ByVal x As Single, ByVal y As Single)
            ' Scaling is the matrix x 0 0 y 0 0.
            Translate(x, 0, 0, y, 0, 0, True)
        End Sub
        Friend Sub AddNewRotation(ByVal angle As Single)
            ' Degrees are converted to radians. For 90 degrees, sin is 1 and cos is near 0, giving
            ' the matrix 0 1 -1 0 0 0; the Single conversion leaves cos at a tiny nonzero value
            ' rather than exactly 0.
            Dim sinRadAngle As Single = CSng(Math.Sin(angle * 3.141592653589793 / 180.0))
            Dim cosRadAngle As Single = CSng(Math.Cos(angle * 3.141592653589793 / 180.0))
            Translate(cosRadAngle, sinRadAngle, -sinRadAngle, cosRadAngle, 0.0F, 0.0F, True)
        End Sub

        'Resets the transformation to the identity matrix
        Friend Sub ResetTransform()
            ' Queues a reset entry whose Shift is the number of matrices added since the last
            ' reset, then restarts the count; the clip flag is not changed.
            ResetClipRegion(transformCount)
            transformCount = 0
        End Sub

        Public Sub SetLogicalUnit(ByVal logicalUnit As PDFLogicalUnitBase)
            ' The unit change is queued as a graphic, so it applies to what is drawn after it.
            Dim lu As UnitGraphics.LogicalUnitGraphic = New UnitGraphics.LogicalUnitGraphic(logicalUnit)
            AddDictionarySources(lu)
        End Sub

        Public Sub SetOrigin(ByVal newXAxisOrigin As Single, ByVal newYAxisOrigin As Single)
            ' The new origin is queued as a graphic in call order; the XOrigin and YOrigin fields
            ' are not changed.
            Dim ao As AbsoluteOrigin = New AbsoluteOrigin
            ao.XAxisOrigin = newXAxisOrigin
            ao.YAxisOrigin = newYAxisOrigin
            AddDictionarySources(ao)
        End Sub

        'Sets the origin on	the	x-axis at newXAxisOrigin and	on	y-axis at newYAxisOrigin, before all other graphics
        Friend Sub SetInitialOrigin(ByVal newXAxisOrigin As Single, ByVal newYAxisOrigin As Single)
            Dim ao As AbsoluteOrigin = New AbsoluteOrigin
            ao.XAxisOrigin = newXAxisOrigin
            ao.YAxisOrigin = newYAxisOrigin
            ' Inserted at index 0, ahead of everything already drawn, through the overload that
            ' skips the overprint wrapper.
            AddDictionarySources(0, ao)
        End Sub

        'Resets the origin
        Friend Sub ResetOrigin()
            ' Queued at the end, so it affects only graphics added after it.
            Dim osp As OriginStatePrimitive = New OriginStatePrimitive
            AddDictionarySources(osp)
        End Sub

        Public Sub SetAxesDirection(ByVal xAxisDirection As XAxisDirection, ByVal yAxisDirection As YAxisDirection)
            ' Queued like other state changes; the CurrentXAxisDirection and CurrentYAxisDirection
            ' fields are not changed.
            Dim ad As CoordinateGraphics.AxisDirectionGraphic = New CoordinateGraphics.AxisDirectionGraphic(xAxisDirection, yAxisDirection)
            AddDictionarySources(ad)
        End Sub


        Public Sub DrawBarcode(ByVal barcode As PDFBarcode)
            ' The barcode object is not added to the list itself; whatever Render draws reaches
            ' this canvas through the BasicCanvas reference set first.
            barcode.BasicCanvas = Me
            barcode.Render()
        End Sub

        Public Sub DrawBarcode(ByVal barcode As PDFBarcode, ByVal left As Single, ByVal top As Single)
            ' Sets the position before rendering, then renders exactly as the overload without a
            ' position.
            barcode.Left = left
            barcode.Top = top
            barcode.BasicCanvas = Me
            barcode.Render()
        End Sub

        Public Sub DrawFormXObject(ByVal formXObject As PDFFormXObject, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Metafiles are rejected, with a message that names the method to use instead.
            If TypeOf formXObject Is PDFMetafile Then
                Throw New Exception("Use DrawMetafile method to draw a metafile on the page.")
            End If
            ' A copy is placed, so the same form can be drawn several times with different
            ' positions. Width and Height keep the form's own size, and ScaleWidth and ScaleHeight
            ' carry the requested size.
            Dim frm As PDFFormXObject = New PDFFormXObject(formXObject)
            frm.Left = left
            frm.Top = top
            frm.Width = formXObject.Width
            frm.Height = formXObject.Height
            frm.ScaleWidth = width
            frm.ScaleHeight = height
            AddDictionarySources(frm)
        End Sub

        Public Sub DrawFormXObject(ByVal formXObject As PDFFormXObject, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            If TypeOf formXObject Is PDFMetafile Then
                Throw New Exception("Use DrawMetafile method to draw a metafile on the page.")
            End If
            Dim frm As PDFFormXObject = New PDFFormXObject(formXObject)
            frm.Left = left
            frm.Top = top
            frm.Width = formXObject.Width
            frm.Height = formXObject.Height
            frm.ScaleWidth = width
            frm.ScaleHeight = height
            frm.Orientation = orientation
            AddDictionarySources(frm)
        End Sub

        Public Sub DrawFormXObject(ByVal formXObject As PDFFormXObject, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal contentMirroring As ContentMirroring)
            If TypeOf formXObject Is PDFMetafile Then
                Throw New Exception("Use DrawMetafile method to draw a metafile on the page.")
            End If
            Dim frm As PDFFormXObject = New PDFFormXObject(formXObject)
            frm.Left = left
            frm.Top = top
            frm.Width = formXObject.Width
            frm.Height = formXObject.Height
            frm.ScaleWidth = width
            frm.ScaleHeight = height
            ' With mirroring and no orientation argument, the orientation is set to 0.
            frm.Orientation = 0F
            frm.ContentMirroring = contentMirroring
            AddDictionarySources(frm)
        End Sub

        Public Sub DrawFormXObject(ByVal formXObject As PDFFormXObject, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal contentMirroring As ContentMirroring)
            If TypeOf formXObject Is PDFMetafile Then
                Throw New Exception("Use DrawMetafile method to draw a metafile on the page.")
            End If
            Dim frm As PDFFormXObject = New PDFFormXObject(formXObject)
            frm.Left = left
            frm.Top = top
            frm.Width = formXObject.Width
            frm.Height = formXObject.Height
            frm.ScaleWidth = width
            frm.ScaleHeight = height
            frm.Orientation = orientation
            frm.ContentMirroring = contentMirroring
            AddDictionarySources(frm)
        End Sub
#End Region

    End Class
End Namespace
