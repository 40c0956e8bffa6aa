' Describes one image to be drawn on a page. It keeps a single source (file path, stream, GDI+
' image, CCITT bytes or raw sample arrays) together with placement, rotation, quality,
' compression, color-space and mask settings. createImageDefinition copies the source and settings
' into a new PDFImageStream. The content writer pdf4net_symbol00003 then reads imageRatio, imageId
' and boundingBox from whatever definition is held in imageDefinition, so one must be assigned
' before that call. RealWidth and RealHeight decode the source again to get its aspect ratio, then
' report the size the image takes inside the rectangle under the current KeepAspectRatio mode.
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFImage
        Inherits PDFRectangularObject

        ''' <summary>
        ''' Passed to the definition's interpolate flag by createImageDefinition; it stays False
        ''' unless set through Interpolate.
        ''' </summary>
        Private interpolateValue As Boolean
        ''' <summary>
        ''' Encoded CCITT bytes from the Friend CCITT constructor, handed unchanged to the
        ''' PDFImageStream together with pixelWidth and pixelHeight.
        ''' </summary>
        Private ccittDataValue As Byte()
        ''' <summary>
        ''' The raw-data constructor fills at most one of redDataValue, rawDataValue and
        ''' greenDataValue, chosen by its imageType argument, and leaves the other two Nothing.
        ''' </summary>
        Private redDataValue As Byte()
        Private rawDataValue As Byte()
        Private greenDataValue As Byte()
        ''' <summary>
        ''' Every constructor starts this at Nothing, and only the imageDefinition setter changes
        ''' it; pdf4net_symbol00003 dereferences it for ratio, id and bounding box.
        ''' </summary>
        Private xObjectImageDataValue As PDFImageStream
        ''' <summary>
        ''' Assigned only at the end of pdf4net_symbol00003 from the definition, so it holds the
        ''' default RectangleF until the image content has been written once.
        ''' </summary>
        Private boundingBoxValue As RectangleF
        ''' <summary>
        ''' Only the two Friend byte-array constructors or imagePixelWidth/imagePixelHeight set the
        ''' pixel size; for every other source it stays 0 and is handed to the definition as is.
        ''' </summary>
        Protected pixelWidth As Integer
        Protected pixelHeight As Integer

#Region "constructors"

        ''' <summary>
        ''' Creates a new instance of PDFImage class.
        ''' </summary>
        Public Sub New()
            ' Unlike the other constructors, this one passes no rectangle to the base, and it
            ' leaves every source empty, so a source such as FileName has to be supplied
            ' afterwards.
            fileNameValue = ""
            orientationValue = 0
            ' Every constructor starts at 93; later changes through ImageQuality are clamped to
            ' 1..100.
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = Nothing
            ' Every constructor sets this to True, and createImageDefinition passes it to the
            ' definition's invertedCMYK.
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            ' Deflate is the starting compression whatever the source kind.
            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        Public Sub New(ByVal fileName As String)
            ' A file-based image built this way starts with a zero rectangle, so its position and
            ' size must be given later through the inherited Left, Top, Width and Height.
            MyBase.New(Nothing, Nothing, 0, 0, 0, 0)
            fileNameValue = fileName
            orientationValue = 0
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = Nothing
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <param name="left">The left.</param>
        ''' <param name="top">The top.</param>
        ''' <param name="width">The width.</param>
        ''' <param name="height">The height.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, left, top, width, height)
            fileNameValue = fileName
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = Nothing
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="fileName">Name of the file.</param>
        ''' <param name="rect">The rect.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal fileName As String, ByVal rect As RectangleF, ByVal orientation As Single)
            ' rect.Left and rect.Top become the position, and rect.Width and rect.Height become
            ' the box the image is fitted into.
            MyBase.New(Nothing, Nothing, rect.Left, rect.Top, rect.Width, rect.Height)
            fileNameValue = fileName
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = Nothing
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="stream">The stream.</param>
        Public Sub New(ByVal stream As System.IO.Stream)
            ' The stream reference is stored but not read here; RealWidth, RealHeight and the
            ' definition read it later, so it has to stay open while they do.
            MyBase.New(Nothing, Nothing, 0, 0, 0, 0)
            fileNameValue = ""
            orientationValue = 0
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = stream
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="stream">The stream.</param>
        ''' <param name="left">The left.</param>
        ''' <param name="top">The top.</param>
        ''' <param name="width">The width.</param>
        ''' <param name="height">The height.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal stream As System.IO.Stream, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, left, top, width, height)
            fileNameValue = ""
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            bitmapValue = Nothing
            streamValue = stream
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="stream">The stream.</param>
        ''' <param name="rect">The rect.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal stream As System.IO.Stream, ByVal rect As RectangleF, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, rect.Left, rect.Top, rect.Width, rect.Height)
            fileNameValue = ""
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            bitmapValue = Nothing
            streamValue = stream
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            compressionValue = ImageCompression.Deflate

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="image">The image.</param>
        Public Sub New(ByVal image As Image)
            MyBase.New(Nothing, Nothing, 0, 0, 0, 0)
            fileNameValue = ""
            orientationValue = 0
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            streamValue = Nothing
            compressionValue = ImageCompression.Deflate

            ' For a Bitmap, a Clone over its full pixel bounds in the same pixel format becomes
            ' the working copy, and bitmapReferenceValue keeps the caller's instance. Any other
            ' Image is drawn into a new Bitmap and no reference is kept.
            If TypeOf image Is Bitmap Then
                Dim bitmap As Bitmap = CType(image, Bitmap)
                bitmapValue = bitmap.Clone(bitmap.GetBounds(GraphicsUnit.Pixel), bitmap.PixelFormat)
                bitmapReferenceValue = TryCast(image, Bitmap)
            Else
                bitmapValue = New Bitmap(image)
            End If
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            _colorSpace = Nothing

        End Sub


        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="image">The image.</param>
        ''' <param name="left">The left.</param>
        ''' <param name="top">The top.</param>
        ''' <param name="width">The width.</param>
        ''' <param name="height">The height.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal image As Image, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, left, top, width, height)
            fileNameValue = ""
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            activeFrameValue = 0
            streamValue = Nothing
            compressionValue = ImageCompression.Deflate

            ' Same copy rule as the single-argument Image constructor.
            If TypeOf image Is Bitmap Then
                Dim bitmap As Bitmap = CType(image, Bitmap)
                bitmapValue = bitmap.Clone(bitmap.GetBounds(GraphicsUnit.Pixel), bitmap.PixelFormat)
                bitmapReferenceValue = TryCast(image, Bitmap)
            Else
                bitmapValue = New Bitmap(image)
            End If
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFImage"/> class.
        ''' </summary>
        ''' <param name="image">The image.</param>
        ''' <param name="rect">The rect.</param>
        ''' <param name="orientation">The orientation.</param>
        Public Sub New(ByVal image As Image, ByVal rect As RectangleF, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, rect.Left, rect.Top, rect.Width, rect.Height)
            fileNameValue = ""
            orientationValue = orientation
            _imageQuality = 93
            keepAspectRatioValue = KeepAspectRatio.KeepNone

            compressionValue = ImageCompression.Deflate

            If TypeOf image Is Bitmap Then
                Dim bitmap As Bitmap = CType(image, Bitmap)
                bitmapValue = bitmap.Clone(bitmap.GetBounds(GraphicsUnit.Pixel), bitmap.PixelFormat)
                bitmapReferenceValue = TryCast(image, Bitmap)
            Else
                bitmapValue = New Bitmap(image)
            End If
            streamValue = Nothing
            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            _colorSpace = Nothing

        End Sub

        ''' <summary>
        ''' The CCITT bytes are not decoded here, so the pixel size has to come from the caller; it
        ''' travels to the definition along with the bytes.
        ''' </summary>
        Friend Sub New(ByVal ccittImage As Byte(), ByVal pixelWidth As Integer, ByVal pixelHeight As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, left, top, width, height)
            fileNameValue = ""
            orientationValue = orientation
            Me.pixelWidth = pixelWidth
            Me.pixelHeight = pixelHeight
            ccittDataValue = ccittImage
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            _imageQuality = 93
            activeFrameValue = 0
            streamValue = Nothing
            compressionValue = ImageCompression.Deflate

            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            _colorSpace = Nothing

        End Sub

        Friend Sub New(ByVal rawImage As Byte(), ByVal imageType As Integer, ByVal pixelWidth As Integer, ByVal pixelHeight As Integer, ByVal bitsPerPixel As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
            MyBase.New(Nothing, Nothing, left, top, width, height)
            fileNameValue = ""
            orientationValue = orientation
            Me.pixelWidth = pixelWidth
            Me.pixelHeight = pixelHeight
            ' imageType picks the slot: 0 stores the bytes as rawData, 1 as redData and 2 as
            ' greenData. Any other value leaves all three Nothing, and the definition then gets no
            ' sample arrays.
            Select Case imageType
                Case 0
                    rawDataValue = rawImage
                    redDataValue = Nothing
                    greenDataValue = Nothing
                Case 1
                    redDataValue = rawImage
                    rawDataValue = Nothing
                    greenDataValue = Nothing
                Case 2
                    greenDataValue = rawImage
                    rawDataValue = Nothing
                    redDataValue = Nothing
            End Select
            keepAspectRatioValue = KeepAspectRatio.KeepNone
            _imageQuality = 93
            activeFrameValue = 0
            streamValue = Nothing
            compressionValue = ImageCompression.Deflate

            InvertedCMYK = True
            xObjectImageDataValue = Nothing

            _colorSpace = Nothing

        End Sub

#End Region

#Region "properties"

        ''' <summary>
        ''' Gets or sets a value indicating whether image should be interpolated.
        ''' </summary>
        ''' <value>
        ''' 	<c>true</c> if interpolate; otherwise, <c>false</c>.
        ''' </value>
        Public Property Interpolate() As Boolean
            Get
                Return interpolateValue
            End Get
            Set(ByVal value As Boolean)
                interpolateValue = value
            End Set
        End Property

        ''' <summary>
        ''' The underlying CCITT image.
        ''' </summary>
        Friend Property ccittData() As Byte()
            Get
                Return ccittDataValue
            End Get
            Set(ByVal value As Byte())
                ccittDataValue = value
            End Set
        End Property

        ''' <summary>
        ''' The red image component if the image is RGB or CMYK.
        ''' </summary>
        Friend Property redData() As Byte()
            Get
                Return redDataValue
            End Get
            Set(ByVal value As Byte())
                redDataValue = value
            End Set
        End Property

        ''' <summary>
        ''' The raw data if the image is grayscale or indexed.
        ''' </summary>
        Friend Property rawData() As Byte()
            Get
                Return rawDataValue
            End Get
            Set(ByVal value As Byte())
                rawDataValue = value
            End Set
        End Property

        ''' <summary>
        ''' The green image component if the image is RGB or CMYK.
        ''' </summary>
        Friend Property greenData() As Byte()
            Get
                Return greenDataValue
            End Get
            Set(ByVal value As Byte())
                greenDataValue = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the ImageDefinition object.
        ''' </summary>
        Friend Property imageDefinition() As PDFImageStream
            Get
                Return xObjectImageDataValue
            End Get
            Set(ByVal value As PDFImageStream)
                xObjectImageDataValue = value
            End Set
        End Property

        ''' <summary>
        ''' An image has no fill, so this private brush always reads as Nothing and its setter
        ''' ignores the value.
        ''' </summary>
        Private Overloads Property brush() As PDFBrush
            Get
                Return Nothing
            End Get
            Set(ByVal value As PDFBrush)

            End Set
        End Property

        ''' <summary>
        ''' Likewise there is no outline: the pen always reads as Nothing and assignments are
        ''' dropped.
        ''' </summary>
        Private Overloads Property pen() As PDFPen
            Get
                Return Nothing
            End Get
            Set(ByVal value As PDFPen)
            End Set
        End Property

        ''' <summary>
        ''' Holds the definition's bounding box as it was at the last content write.
        ''' </summary>
        Friend ReadOnly Property boundingBox() As RectangleF
            Get
                Return boundingBoxValue
            End Get
        End Property

        ''' <summary>
        ''' The pixel size reaches a definition only when createImageDefinition runs, so changing it
        ''' afterwards does not alter a definition that already exists.
        ''' </summary>
        Friend Property imagePixelWidth() As Integer
            Get
                Return pixelWidth
            End Get
            Set(ByVal value As Integer)
                pixelWidth = value
            End Set
        End Property

        Friend Property imagePixelHeight() As Integer
            Get
                Return pixelHeight
            End Get
            Set(ByVal value As Integer)
                pixelHeight = value
            End Set
        End Property

        Private useEmbeddedAlphaChannelValue As Boolean = True

        Public Property UseEmbeddedAlphaChannel() As Boolean
            Get
                Return useEmbeddedAlphaChannelValue
            End Get
            Set(value As Boolean)
                useEmbeddedAlphaChannelValue = value
            End Set
        End Property


        ''' <summary>
        ''' AssignObjectToFirstPage forwards the first-page id to this mask when one is set.
        ''' </summary>
        Private maskValue As PDFBaseImageMask
        Public Property Mask() As PDFBaseImageMask
            Get
                Return maskValue
            End Get
            Set(value As PDFBaseImageMask)
                maskValue = value
            End Set
        End Property

        ''' <summary>
        ''' Angle in degrees, converted to radians when the content is written; for example, 90
        ''' gives cos 0 and sin 1.
        ''' </summary>
        Private orientationValue As Single
        ''' <summary>
        ''' Degrees to rotate the image.
        ''' </summary>
        ''' <value>
        '''   angle to rotate image
        ''' </value>
        Public Property Orientation() As Single
            Get
                Return orientationValue
            End Get
            Set(ByVal value As Single)
                orientationValue = value
            End Set
        End Property

        Private invertedCMYKValue As Boolean

        Public Property InvertedCMYK() As Boolean
            Get
                Return invertedCMYKValue
            End Get
            Set(ByVal value As Boolean)
                invertedCMYKValue = value
            End Set
        End Property

        ''' <summary>
        ''' RealWidth and RealHeight test this after Trim, so a name made only of spaces counts as
        ''' no file, just like the empty string the non-file constructors store.
        ''' </summary>
        Private fileNameValue As String

        ''' <summary>
        ''' Gets or sets the name of the file.
        ''' </summary>
        ''' <value>The name of the file.</value>
        Public Property FileName() As String
            Get
                Return fileNameValue
            End Get
            Set(ByVal value As String)
                fileNameValue = value
            End Set
        End Property

        ''' <summary>
        ''' Second in priority when measuring: RealWidth and RealHeight use it only when FileName is
        ''' blank.
        ''' </summary>
        Private streamValue As System.IO.Stream

        ''' <summary>
        ''' The stream to be used for image initialization.
        ''' </summary>
        Friend Property stream() As System.IO.Stream
            Get
                Return streamValue
            End Get
            Set(ByVal value As System.IO.Stream)
                streamValue = value
            End Set
        End Property

        ''' <summary>
        ''' Working pixel copy, used by RealWidth and RealHeight only when both FileName and stream
        ''' are absent.
        ''' </summary>
        Private bitmapValue As Bitmap
        ''' <summary>
        ''' The Bitmap to be used.
        ''' </summary>
        Friend Property bitmap() As Bitmap
            Get
                Return bitmapValue
            End Get
            Set(ByVal value As Bitmap)
                bitmapValue = value
            End Set
        End Property

        ''' <summary>
        ''' Set only by the Image constructors, and only when a Bitmap was passed;
        ''' createImageDefinition hands it over as sourceBitmap.
        ''' </summary>
        Private bitmapReferenceValue As Bitmap
        ''' <summary>
        ''' The original Bitmap the image was created from.
        ''' </summary>
        Friend Property bitmapReference() As Bitmap
            Get
                Return bitmapReferenceValue
            End Get
            Set(ByVal value As Bitmap)
                bitmapReferenceValue = value
            End Set
        End Property

        Private _imageQuality As Long
        ''' <summary>
        ''' Gets or sets the image quality.
        ''' </summary>
        ''' <value>The image quality.</value>
        Public Property ImageQuality() As Long
            Get
                Return _imageQuality
            End Get
            Set(ByVal value As Long)
                ' Out-of-range values are clamped rather than rejected: 0 or -5 become 1, 150
                ' becomes 100, and 93 stays 93.
                _imageQuality = value
                If _imageQuality < 1 Then
                    _imageQuality = 1
                End If
                If _imageQuality > 100 Then
                    _imageQuality = 100
                End If
            End Set
        End Property

        ''' <summary>
        ''' Frame index, passed unchanged to the definition; no range check is made here.
        ''' </summary>
        Private activeFrameValue As Integer
        ''' <summary>
        ''' Gets or sets the active frame.
        ''' </summary>
        ''' <value>
        ''' 	<see cref="Integer"/>Specifies the selected frame for multiple-frame files.
        ''' </value>
        Public Property ActiveFrame() As Integer
            Get
                Return activeFrameValue
            End Get
            Set(ByVal value As Integer)
                activeFrameValue = value
            End Set
        End Property


        Public Property KeepAspectRatio() As KeepAspectRatio
            Get
                Return keepAspectRatioValue
            End Get
            Set(ByVal value As KeepAspectRatio)
                keepAspectRatioValue = value
            End Set
        End Property
        ''' <summary>
        ''' Every constructor starts at KeepNone, where the image is drawn at the full box Width and
        ''' Height regardless of its own ratio.
        ''' </summary>
        Private keepAspectRatioValue As KeepAspectRatio



        ''' <summary>
        ''' Gets or sets the image compression format.
        ''' </summary>
        ''' <value>The compression format.</value>
        Public Property Compression() As ImageCompression
            Get
                Return compressionValue
            End Get
            Set(ByVal value As ImageCompression)
                compressionValue = value
            End Set
        End Property

        Private compressionValue As ImageCompression

        Private _colorSpace As ColorSpaces.PDFColorSpace
        ''' <summary>
        ''' Gets or sets the PDF color space for current image.
        ''' </summary>
        ''' <value>a device colorspace instance or Nothing (Null in VB)</value>
        ''' <remarks>
        '''  <para>If this property is set to Nothing, the colorspace
        '''  is computed based on image data by reading the resoluton and colors number.</para>
        '''  <para>The colorspace can be set to one of device colorspaces (CMYK, RGB, Grayscale) only.</para>
        '''  </remarks>
        Public Property ColorSpace() As ColorSpaces.PDFColorSpace
            Get
                Return _colorSpace
            End Get
            Set(ByVal value As ColorSpaces.PDFColorSpace)
                ' Nothing is accepted. Any other value must be a PDFDeviceColorSpace, otherwise an
                ' ArgumentException is thrown and the previous value is kept.
                If Not value Is Nothing Then

                    If Not TypeOf value Is ColorSpaces.PDFDeviceColorSpace Then
                        Throw New ArgumentException("Only a device colorspace can be set as image colorspace.", "ColorSpace")
                    End If
                End If

                _colorSpace = value
            End Set
        End Property


#End Region


#Region "public methods"

        ''' <summary>
        ''' Gives the width the image occupies inside the Width x Height box. The pixel ratio
        ''' width/height is taken from the first available source: a non-blank FileName (throwing if
        ''' the file is missing), then stream, then bitmap, otherwise 1. The source is decoded again
        ''' on every call.
        ''' </summary>
        Public ReadOnly Property RealWidth() As Single
            Get

                Dim ratio As Single
                If Me.FileName.Trim <> "" Then
                    Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(Me.FileName)
                    If Not fileInfo.Exists Then
                        Throw New Exception("File '" + Me.FileName + "' does not exist.")
                    End If

                    Dim fileBitmap As Bitmap = New Bitmap(Me.FileName)

                    ratio = fileBitmap.Width / fileBitmap.Height
                    fileBitmap.Dispose()
                    fileBitmap = Nothing

                ElseIf Me.Stream IsNot Nothing Then

                    ' the file does not exist, we will use the stream
                    Dim startPosition As Long = If(Me.Stream.CanSeek, Me.Stream.Position, 0)
                    ' The position is remembered before decoding and restored afterwards, so a
                    ' later reader of the same stream starts where it did; a non-seekable stream
                    ' is left wherever the decoder stopped.
                    Dim memBitmap As New Bitmap(Me.Stream)
                    ratio = memBitmap.Width / memBitmap.Height
                    memBitmap.Dispose()
                    memBitmap = Nothing
                    If Me.Stream.CanSeek Then Me.Stream.Position = startPosition

                ElseIf Not Me.bitmap Is Nothing Then

                    ' there are exceptions when using the
                    ' Graphics object if the image is already in use
                    ' so ... we'll use a copy
                    Dim bmp As Bitmap = New Bitmap(Me.bitmap)
                    ratio = bmp.Width / bmp.Height
                    bmp.Dispose()

                Else
                    ratio = 1.0F
                End If

                ' resize the image to fit destination rectangle
                Dim fittedWidth As Single
                fittedWidth = Me.Width
                ' KeepHeight keeps the box height and derives the width from it: Height 100 with a
                ' 300x200 image (ratio 1.5) gives 150.
                If Me.KeepAspectRatio = KeepAspectRatio.KeepHeight Then fittedWidth = Me.Height * ratio

                ' KeepBoth fits inside the box. With Width 200, Height 100 and ratio 1, the
                ' width-driven height would be 200, which exceeds 100, so the width falls back to
                ' 100 * 1 = 100. KeepWidth and KeepNone return Width unchanged.
                If Me.KeepAspectRatio = KeepAspectRatio.KeepBoth Then
                    fittedWidth = Me.Width
                    Dim H As Single = Me.Width / ratio
                    If H > Me.Height Then fittedWidth = Me.Height * ratio
                End If
                Return fittedWidth
            End Get
        End Property

        ''' <summary>
        ''' Counterpart of RealWidth, using the same source order and ratio; only the fitting step
        ''' differs.
        ''' </summary>
        Public ReadOnly Property RealHeight() As Single
            Get
                Dim ratio As Single
                If Me.FileName.Trim <> "" Then
                    Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(Me.FileName)
                    If Not fileInfo.Exists Then
                        Throw New Exception("File '" + Me.FileName + "' does not exist.")
                    End If
                    Dim fileBitmap As Bitmap = New Bitmap(Me.FileName)
                    ratio = fileBitmap.Width / fileBitmap.Height
                    fileBitmap.Dispose()
                    fileBitmap = Nothing

                ElseIf Me.Stream IsNot Nothing Then
                    ' the file does not exist, we will use the stream
                    Dim startPosition As Long = If(Me.Stream.CanSeek, Me.Stream.Position, 0)
                    Dim memBitmap As New Bitmap(Me.Stream)
                    ratio = memBitmap.Width / memBitmap.Height
                    memBitmap.Dispose()
                    memBitmap = Nothing
                    If Me.Stream.CanSeek Then Me.Stream.Position = startPosition

                ElseIf Not Me.bitmap Is Nothing Then
                    ' there are exceptions when using the
                    ' Graphics object if the image is already in use
                    ' so ... we'll use a copy
                    Dim bmp As Bitmap = New Bitmap(Me.bitmap)
                    ratio = bmp.Width / bmp.Height
                    bmp.Dispose()

                Else
                    ratio = 1.0F
                End If

                ' resize the image to fit destination rectangle
                Dim fittedHeight As Single
                fittedHeight = Me.Height
                ' KeepWidth derives the height from the box width: Width 300 with ratio 1.5 gives
                ' 200.
                If Me.KeepAspectRatio = KeepAspectRatio.KeepWidth Then fittedHeight = Me.Width / ratio

                ' Height * ratio is the width the full height would need. With Width 200, Height
                ' 100 and ratio 1 that is 100, not above 200, so the height stays 100, matching
                ' RealWidth's 100. KeepHeight and KeepNone return Height unchanged.
                If Me.KeepAspectRatio = KeepAspectRatio.KeepBoth Then
                    fittedHeight = Me.Height
                    Dim H As Single = Me.Height * ratio
                    If H > Me.Width Then fittedHeight = Me.Width / ratio
                End If
                Return fittedHeight
            End Get
        End Property


        ''' <summary>
        ''' Passes the first-page id to the base, then to the definition and mask when present, so
        ''' both receive the same id as the image.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If xObjectImageDataValue IsNot Nothing Then
                xObjectImageDataValue.AssignObjectToFirstPage(firstPageID)
            End If
            If maskValue IsNot Nothing Then
                maskValue.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Computes the drawn size from the box and imageDefinition.imageRatio, so imageDefinition
        ''' must be set; the results go back through the ByRef width and height.
        ''' </summary>
        Private Sub getRescaleDimensions(ByVal imageRatio As Single, ByRef width As Single, ByRef height As Single)

            Dim destRatio As Single = Me.Width / Me.Height

            Dim ratio As Single = imageDefinition.imageRatio

            ' resize the image to fit destination rectangle
            width = Me.Width
            height = Me.Height

            ' KeepWidth keeps the box width and scales the height, which may end up outside the
            ' box: a 200x100 box with ratio 4 gives height 50, and with ratio 0.5 gives 400.
            If Me.KeepAspectRatio = KeepAspectRatio.KeepWidth Then height = Me.Width / ratio
            If Me.KeepAspectRatio = KeepAspectRatio.KeepHeight Then width = Me.Height * ratio
            ' KeepBoth fits the width first, then the height if it overflows. A 200x100 box with
            ' ratio 2 stays 200x100; with ratio 1 it gives 200x200, which overflows, so the result
            ' is 100x100.
            If Me.KeepAspectRatio = KeepAspectRatio.KeepBoth Then
                width = Me.Width
                height = Me.Width / ratio
                If height > Me.Height Then
                    height = Me.Height
                    width = Me.Height * ratio
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes this image's drawing operators to pdfStream. They are: save state, a
        ''' rotate-and-translate matrix, a scale matrix that stretches the image's unit square to
        ''' the fitted size, a Do naming /Image_ plus the definition's id, and restore state.
        ''' imageDefinition must be non-null. boundingBoxValue is refreshed from it at the end.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef objectNumber As Integer)
            ' Negative sizes are made positive on the object itself before fitting, so a Width of
            ' -100 stays 100 after this call.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)
            ' Orientation is in degrees: 90 gives sin 1 and cos 0, so the first matrix is written
            ' as 0 1 -1 0.
            Dim sinValue As Single = CSng(Math.Sin(Orientation * Math.PI / 180.0))
            Dim cosValue As Single = CSng(Math.Cos(Orientation * Math.PI / 180.0))
            Dim content As System.Text.StringBuilder = New System.Text.StringBuilder(64)
            Dim imageWidth As Single = 0.0F
            Dim imageHeight As Single = 0.0F
            getRescaleDimensions(imageDefinition.imageRatio, imageWidth, imageHeight)
            ' Each number is written with at most four decimals, for example 0.70710678 as 0.7071.
            ' The enclosing q/Q keeps both cm matrices from affecting later drawing.
            Dim formatText As String = "q" & vbLf & "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" & vbLf & "{6:0.####} 0 0 {7:0.####} 0 0 cm" & vbLf & "/Image_{8} Do" & vbLf & "Q" & vbLf
            Dim args(8) As Object
            args(0) = cosValue
            args(1) = sinValue
            args(2) = -sinValue
            args(3) = cosValue
            ' At Orientation 0 the sine term vanishes and the cosine is 1. The x offset is then
            ' the converted Left times the X axis direction, and the y offset is the converted Top
            ' with the converted image height taken off, both scaled by the axis directions.
            args(4) = ownerCanvas.CurrentXAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left) + ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(imageHeight) * sinValue)
            args(5) = ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top) - ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(imageHeight) * cosValue)
            ' The scale uses the fitted width and height in PDF units, not the box size, so
            ' KeepAspectRatio shapes the output only through getRescaleDimensions.
            args(6) = ownerCanvas.LogicalUnit.ToPDFUnitX(imageWidth)
            args(7) = ownerCanvas.LogicalUnit.ToPDFUnitY(imageHeight)
            args(8) = imageDefinition.imageId
            content.AppendFormat(formatText, args)
            writeStringToStream(pdfStream, content.ToString())
            boundingBoxValue = imageDefinition.boundingBox
        End Sub

        ''' <summary>
        ''' Builds a new PDFImageStream from the current source and settings on every call; quality,
        ''' pixel size, frame and similar values changed afterwards do not reach a definition built
        ''' earlier.
        ''' </summary>
        Friend Function createImageDefinition() As PDFImageStream
            Dim definition As PDFImageStream = New PDFImageStream(Nothing, fileNameValue, streamValue, bitmapValue, ccittDataValue, redDataValue, rawDataValue, greenDataValue)
            definition.sourceBitmap = bitmapReferenceValue
            definition.pixelWidth = pixelWidth
            definition.pixelHeight = pixelHeight
            definition.activeFrame = activeFrameValue
            definition.imageQuality = _imageQuality
            definition.invertedCMYK = invertedCMYKValue
            ' The definition is always given no mask and isSoftMask False, regardless of what the
            ' Mask property holds.
            definition.mask = CType(Nothing, PDFBaseImageMask)
            definition.isSoftMask = False
            definition.interpolate = interpolateValue
            definition.colorSpace = _colorSpace
            Return definition
        End Function

#End Region

    End Class
End Namespace
