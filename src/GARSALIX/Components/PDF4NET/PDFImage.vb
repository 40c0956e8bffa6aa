' Turns one image source into a PDF image XObject, with an optional transparency mask, and either
' writes it or hands its parts to an ImageData. The source is picked in a fixed order: a file name
' ending in ".dcx", then CCITT bytes, raw Flate RGB bytes, raw JPEG bytes, raw JPEG 2000 bytes,
' and last a Bitmap opened from the file name, the stream or the supplied Image. A Bitmap is
' either re-encoded as JPEG or unpacked pixel by pixel into RGB, CMYK or gray samples, and 1-bit
' bitmaps go to CCITT Group 4. A fully transparent pixel becomes a color-key mask, and a 32-bit
' alpha channel becomes a soft mask whose object number is held in m_smaskID. SaveObject(stream,
' currentID) writes dictionary text directly, while SaveObject(doc, pdfStream) builds an ImageData
' once through CreateImageData and lets it write, and SaveXRefStream adds the soft mask's xref
' line next to the image's.
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' Holds every source and setting for one image and produces its PDF objects. Properties should
    ''' be set before the first save, because both save paths read them at that moment and the
    ''' ImageData path keeps its first result.
    ''' </summary>
    Friend Class PDFImageData
        Inherits PDFObject

        Private m_interpolate As Boolean
        Private m_imageWidth As Integer
        Private m_imageHeight As Integer
        Private m_colorSpace As PDFColorSpace
        Private m_document As PDFDocument
        Private m_imageMask As Graphics.Shapes.Transparency.PDFBaseImageMask
        Private m_useImageMask As Boolean
        Private _fileName As String
        Private _stream As Stream
        Private _image As Image
        Private m_bitmap As Bitmap
        ''' <summary>
        ''' The four byte-array fields are alternative pre-encoded sources. When more than one is
        ''' set, the first non-null one in the order CCITT, raw, JPEG, JPX is used, and all of them
        ''' are ignored when the file name ends in ".dcx".
        ''' </summary>
        Private ccittImage As Byte()
        Private rawImage As Byte()
        Private rawJpegImage As Byte()
        Private rawJpxImage As Byte()
        ''' <summary>
        ''' When true, CMYK output is declared with the decode pair [1.0 0.0] for every channel, so
        ''' a reader maps the stored samples inverted; the sample bytes themselves are not changed.
        ''' </summary>
        Private m_inverseCMYKImage As Boolean
        Private m_imageCompression As Graphics.Shapes.ImageCompression
        ''' <summary>
        ''' JPEG quality passed to the GDI+ encoder when ImageCompression asks for JPEG; the
        ''' ImageQuality setter keeps it within 1 to 100.
        ''' </summary>
        Private m_imageQuality As Long
        ''' <summary>
        ''' Zero-based frame or page taken from multi-frame bitmaps and DCX files; both DCX readers
        ''' clamp it to the page range and store the clamped value back.
        ''' </summary>
        Private m_imageFrame As Integer
        Private m_aspectRatio As Single
        ''' <summary>
        ''' Marks an image used as a mask; only 1-bit and 8-bit indexed bitmaps are accepted when it
        ''' is set, and any other pixel format throws before anything is written.
        ''' </summary>
        Private m_isMask As Boolean
        Private m_imageBounds As RectangleF
        ''' <summary>
        ''' ImageData built on the first SaveObject(doc, pdfStream) call and reused by every later
        ''' call on this object.
        ''' </summary>
        Private m_imageData As ImageData
        ''' <summary>
        ''' Unique name from PDFObject._NewCodeID; LoadImage matches it when a caller looks up an
        ''' image it already added.
        ''' </summary>
        Private m_name As String = PDFObject._NewCodeID()
        ''' <summary>
        ''' True by default. It lets an ARGB alpha channel become a soft mask and lets a fully
        ''' transparent pixel become a color-key mask.
        ''' </summary>
        Private m_useTransparency As Boolean = True
        ' Object number of the soft mask written for the alpha channel.
        Private m_smaskID As Integer = -1
        ' Position of the soft mask object in the output stream.
        Private m_smaskOffset As Integer = -1

        ''' <summary>
        ''' Only stores the sources as given and reads none of them, so a missing file or an
        ''' unreadable stream fails at save time, not here. objectID stays -1 until an object number
        ''' is assigned.
        ''' </summary>
        Public Sub New(ByVal document As PDFDocument, ByVal fileName As String, ByVal stream As Stream, ByVal image As Image, ByVal ccittImage As Byte(), ByVal rawImage As Byte(), ByVal rawJpegImage As Byte(), ByVal rawJpxImage As Byte())
            m_document = document
            _fileName = fileName
            _stream = stream
            _image = image

            Me.ccittImage = ccittImage
            Me.rawImage = rawImage
            Me.rawJpegImage = rawJpegImage
            Me.rawJpxImage = rawJpxImage

            objectID = -1
            ' Default image quality.
            m_imageQuality = 93
            m_colorSpace = Nothing
        End Sub

        Friend Property Interpolate() As Boolean
            Get
                Return m_interpolate
            End Get
            Set(ByVal value As Boolean)
                m_interpolate = value
            End Set
        End Property

        Friend Property ImageWidth() As Integer
            Get
                Return m_imageWidth
            End Get
            Set(ByVal value As Integer)
                m_imageWidth = value
            End Set
        End Property

        Friend Property ImageHeight() As Integer
            Get
                Return m_imageHeight
            End Get
            Set(ByVal value As Integer)
                m_imageHeight = value
            End Set
        End Property

        Public Property ColorSpace() As PDFColorSpace
            Get
                Return m_colorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                m_colorSpace = value
            End Set
        End Property

        Public Property Document() As PDFDocument
            Get
                Return m_document
            End Get
            Set(ByVal value As PDFDocument)
                m_document = value
            End Set
        End Property

        Friend ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public Property ImageMask() As Graphics.Shapes.Transparency.PDFBaseImageMask
            Get
                Return Me.m_imageMask
            End Get
            Set(ByVal value As Graphics.Shapes.Transparency.PDFBaseImageMask)
                Me.m_imageMask = value
            End Set
        End Property

        Public Property UseImageMask() As Boolean
            Get
                Return Me.m_useImageMask
            End Get
            Set(ByVal value As Boolean)
                Me.m_useImageMask = value
            End Set
        End Property

        Public Property UseTransparency() As Boolean
            Get
                Return Me.m_useTransparency
            End Get
            Set(ByVal value As Boolean)
                Me.m_useTransparency = value
            End Set
        End Property

        Public Property FileName() As String
            Get
                Return Me._fileName
            End Get
            Set(ByVal value As String)
                Me._fileName = value
            End Set
        End Property

        Public Property StreamFile() As Stream
            Get
                Return Me._stream
            End Get
            Set(ByVal value As Stream)
                Me._stream = value
            End Set
        End Property

        Public Property ImageObject() As Image
            Get
                Return Me._image
            End Get
            Set(ByVal value As Image)
                Me._image = value
            End Set
        End Property

        Friend Property BitmapImage() As Bitmap
            Get
                Return Me.m_bitmap
            End Get
            Set(ByVal value As Bitmap)
                Me.m_bitmap = value
            End Set
        End Property

        Friend Property CcittData() As Byte()
            Get
                Return Me.ccittImage
            End Get
            Set(ByVal value As Byte())
                Me.ccittImage = value
            End Set
        End Property

        Friend Property RawData() As Byte()
            Get
                Return Me.rawImage
            End Get
            Set(ByVal value As Byte())
                Me.rawImage = value
            End Set
        End Property

        Friend Property RawJpegData() As Byte()
            Get
                Return Me.rawJpegImage
            End Get
            Set(ByVal value As Byte())
                Me.rawJpegImage = value
            End Set
        End Property

        Friend Property RawJpxData() As Byte()
            Get
                Return Me.rawJpxImage
            End Get
            Set(ByVal value As Byte())
                Me.rawJpxImage = value
            End Set
        End Property

        Friend Property InverseCMYKImage() As Boolean
            Get
                Return Me.m_inverseCMYKImage
            End Get
            Set(ByVal value As Boolean)
                Me.m_inverseCMYKImage = value
            End Set
        End Property

        Public Property ImageCompression() As Graphics.Shapes.ImageCompression
            Get
                Return Me.m_imageCompression
            End Get
            Set(ByVal value As Graphics.Shapes.ImageCompression)
                Me.m_imageCompression = value
            End Set
        End Property

        ''' <summary>
        ''' The setter clamps instead of rejecting: setting 0 stores 1, and setting 150 stores 100.
        ''' </summary>
        Public Property ImageQuality() As Long
            Get
                Return Me.m_imageQuality
            End Get
            Set(ByVal value As Long)
                Me.m_imageQuality = value
                If Me.m_imageQuality < 1 Then
                    Me.m_imageQuality = 1
                End If
                If Me.m_imageQuality > 100 Then
                    Me.m_imageQuality = 100
                End If
            End Set
        End Property

        Public Property ImageFrame() As Integer
            Get
                Return Me.m_imageFrame
            End Get
            Set(ByVal value As Integer)
                Me.m_imageFrame = value
            End Set
        End Property

        Public Property AspectRatio() As Single
            Get
                Return Me.m_aspectRatio
            End Get
            Set(ByVal value As Single)
                Me.m_aspectRatio = value
            End Set
        End Property

        Friend Property IsMask() As Boolean
            Get
                Return Me.m_isMask
            End Get
            Set(ByVal value As Boolean)
                Me.m_isMask = value
            End Set
        End Property

        Friend Property ImageBounds() As RectangleF
            Get
                Return Me.m_imageBounds
            End Get
            Set(ByVal value As RectangleF)
                Me.m_imageBounds = value
            End Set
        End Property

        ''' <summary>
        ''' Passes the first-page assignment on to the mask, so a mask object is grouped with the
        ''' image that refers to it.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If m_imageMask IsNot Nothing Then
                m_imageMask.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Searches the installed GDI+ encoders one by one for a matching MIME type and returns the
        ''' first match, or Nothing when none matches.
        ''' </summary>
        Private Function GetEncoderInfo(ByVal mimeType As String) As ImageCodecInfo
            Dim j As Integer
            Dim encoders() As ImageCodecInfo
            encoders = ImageCodecInfo.GetImageEncoders()
            For j = 0 To encoders.Length - 1
                If encoders(j).MimeType = mimeType Then
                    Return encoders(j)
                End If
            Next j
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes this image straight to the output stream, writing a soft mask object first when
        ''' the bitmap has an alpha channel. Each reserved object number advances currentID. The
        ''' flags set next make a second call with the same stream do nothing, while a different
        ''' stream causes a full rewrite.
        ''' </summary>
        Friend Overrides Sub SaveObject(ByVal stream As Stream, ByRef currentID As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return

            isObjectSaved = True
            lastSaveObjectStream = stream

            ' Color space and decode array start as RGB. A CMYK or grayscale document setting
            ' applies only when no explicit color space was given; otherwise the explicit one's
            ' name decides. Example: a CMYK document with no ColorSpace and InverseCMYKImage true
            ' gives /DeviceCMYK with [1.0 0.0] repeated four times.
            Dim csName As String = "/DeviceRGB"
            Dim decode As String = "[0.0 1.0 0.0 1.0 0.0 1.0]"

            If Me.m_colorSpace Is Nothing Then
                If Me.m_document.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.CMYK Then
                    csName = "/DeviceCMYK"
                    If Me.InverseCMYKImage Then
                        decode = "[1.0 0.0 1.0 0.0 1.0 0.0 1.0 0.0]"
                    Else
                        decode = "[0.0 1.0 0.0 1.0 0.0 1.0 0.0 1.0]"
                    End If
                End If
                If Me.m_document.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale Then
                    csName = "/DeviceGray"
                    decode = "[0.0 1.0]"
                End If
            Else
                ' The explicit color space is cast to PDFDeviceColorSpace, and its name picks the
                ' decode array by the same rules as the document setting above.
                Dim deviceColorSpace As PDFDeviceColorSpace = TryCast(Me.m_colorSpace, PDFDeviceColorSpace)
                csName = deviceColorSpace.ColorSpaceName

                If csName = "/DeviceCMYK" Then
                    If Me.InverseCMYKImage Then
                        decode = "[1.0 0.0 1.0 0.0 1.0 0.0 1.0 0.0]"
                    Else
                        decode = "[0.0 1.0 0.0 1.0 0.0 1.0 0.0 1.0]"
                    End If
                End If

                If csName = "/DeviceGray" Then
                    decode = "[0.0 1.0]"
                End If
            End If

            ' The order matters. A ".dcx" extension, matched ignoring case and surrounding spaces,
            ' wins over every byte-array source, and all byte-array sources are tried before any
            ' bitmap is opened.
            If Me._fileName.Trim().ToLower().EndsWith(".dcx") Then
                Me.SaveDcxImage(stream, currentID)
            ElseIf Me.ccittImage IsNot Nothing Then ' CCITT image data - TIFF group 4 compression
                Me.SaveCcittImage(stream, currentID)
            ElseIf Me.rawImage IsNot Nothing Then
                Me.SaveRawImage(stream, currentID)
            ElseIf Me.rawJpegImage IsNot Nothing Then ' Jpeg image data - 24 bit
                Me.SaveRawJpegImage(stream, currentID)
            ElseIf Me.rawJpxImage IsNot Nothing Then  ' Jpx image data - jpeg2000
                Me.SaveRawJpxImage(stream, currentID)
            Else ' Not CCITT image data

                ' A non-blank file name must name an existing file. It also takes priority over
                ' the stream and the Image object when the bitmap is opened below.
                If Me._fileName.Trim() <> "" Then
                    If Not System.IO.File.Exists(Me._fileName) Then
                        Throw New Exception("File '" & Me._fileName & "' does not exist.")
                    End If
                End If

                Dim image As Bitmap = Nothing

                If Me._fileName.Trim() <> "" Then
                    image = New Bitmap(Me._fileName)
                ElseIf Me._stream IsNot Nothing Then
                    image = New Bitmap(Me._stream)
                ElseIf Me._image IsNot Nothing Then
                    ' The supplied Image is converted with CType to Bitmap, so an Image that is
                    ' not a Bitmap raises InvalidCastException here.
                    image = CType(Me._image, Bitmap)
                ElseIf Me.ccittImage Is Nothing AndAlso Me.rawImage Is Nothing AndAlso Me.rawJpxImage Is Nothing Then
                    Throw New PDFException("Invalid image source.")
                End If

                If Me.IsMask Then
                    If image.PixelFormat <> PixelFormat.Format1bppIndexed AndAlso image.PixelFormat <> PixelFormat.Format8bppIndexed Then
                        Throw New PDFException("Invalid image used as mask. Only grayscale images are allowed to be used as image masks.")
                    End If
                End If

                ' Writing the soft mask here, before the image object, sets m_smaskID and
                ' m_smaskOffset. GetImageData then sees a non-negative m_smaskID and creates no
                ' color-key mask, and the dictionary below emits /SMask with that number.
                If Me.UseTransparency AndAlso image.PixelFormat = PixelFormat.Format32bppArgb Then
                    SavePNGImage(image, stream, currentID)
                End If

                Dim imgStream As MemoryStream = New MemoryStream()
                Dim imgData As Byte() = Nothing
                Dim filter As String = "/DCTDecode"
                Dim decodeParams As String = ""
                Dim bpc As Integer = 8

                ' JPEG output is chosen when the source is already a 24-bit JPEG or JPEG
                ' compression was requested, but never for 1-bit images, which always take the
                ' pixel path to CCITT. A 24-bit JPEG source is re-saved with the default JPEG
                ' settings; every other bitmap is encoded at ImageQuality.
                If ((image.RawFormat.Equals(ImageFormat.Jpeg) AndAlso image.PixelFormat = PixelFormat.Format24bppRgb) OrElse Me.m_imageCompression = Graphics.Shapes.ImageCompression.JPEG) AndAlso image.PixelFormat <> PixelFormat.Format1bppIndexed Then
                    If image.RawFormat.Equals(ImageFormat.Jpeg) AndAlso image.PixelFormat = PixelFormat.Format24bppRgb Then
                        image.Save(imgStream, ImageFormat.Jpeg)
                    Else
                        Dim _codecEncoder As ImageCodecInfo = GetEncoderInfo("image/jpeg")
                        Dim myEncoderParameters As EncoderParameters = New EncoderParameters(1)

                        ' Save the bitmap as JPEG with the configured quality level.
                        myEncoderParameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Me.ImageQuality)
                        image.Save(imgStream, _codecEncoder, myEncoderParameters)
                    End If
                    imgData = imgStream.ToArray()

                    ' For a grayscale document with no explicit color space, the JPEG bytes are
                    ' declared as RGB with a three-pair decode array, which overrides the gray
                    ' choice made earlier.
                    If Me.m_colorSpace Is Nothing AndAlso Me.m_document.ColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale Then
                        csName = "/DeviceRGB"
                        decode = "[0.0 1.0 0.0 1.0 0.0 1.0]"
                    End If
                Else

                    ' Check Frames
                    Dim dms As Guid() = image.FrameDimensionsList
                    ' Frames are selected only when ImageFrame is not 0. Each frame dimension is
                    ' tried in turn, and the first one with more frames than ImageFrame gets that
                    ' frame selected. Otherwise frame 0 of the first dimension is used. Example:
                    ' ImageFrame 3 on a two-page TIFF falls back to page 0.
                    Dim fd As FrameDimension = Nothing
                    Dim frameCount As Integer = -1
                    If dms IsNot Nothing AndAlso Me.ImageFrame <> 0 Then
                        Dim k As Integer
                        Dim frameSelected As Boolean = False
                        For k = 0 To dms.Length - 1
                            fd = New FrameDimension(dms(k))
                            frameCount = image.GetFrameCount(fd)
                            If Me.ImageFrame < frameCount Then
                                image.SelectActiveFrame(fd, Me.ImageFrame)
                                frameSelected = True
                                Exit For
                            End If
                        Next k
                        If Not frameSelected Then
                            fd = New FrameDimension(dms(0))
                            image.SelectActiveFrame(fd, 0)
                        End If
                    End If

                    ' GetImageData can change filter, bpc, csName, decode and decodeParams through
                    ' ByRef. For 1-bit images it switches them to /CCITTFaxDecode, 1 bit,
                    ' /DeviceGray and Group 4 parameters.
                    filter = "/FlateDecode"
                    imgData = GetImageData(image, filter, bpc, csName, decode, decodeParams)
                End If

                ' Width over height as Single: 800 by 600 gives about 1.333. A height of 0 yields
                ' infinity or NaN rather than an exception.
                Me.AspectRatio = CSng(image.Width) / CSng(image.Height)

                ' The base class save runs before encryption and before the header text is built,
                ' and both of those use this object's ID.
                MyBase.SaveObject(stream, currentID)

                ' Each object is encrypted with its own object number and generation 0. /Length
                ' below is taken from the encrypted bytes, so the header can only be built after
                ' this step.
                imgData = PDFEncryptionManager.Encrypt(Me.m_document.SecurityManager, CInt(Me.objectID), 0, imgData)

                ' Image XObject dictionary.
                Dim sb As New System.Text.StringBuilder(64)

                ' /Decode is always written, including for JPEG data, using whatever decode array
                ' the color-space step and the pixel unpacking left behind.
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                    & "<</Type /XObject" & ControlChars.Lf _
                    & "/Subtype /Image" & ControlChars.Lf _
                    & "/Width {1}" & ControlChars.Lf _
                    & "/Height {2}" & ControlChars.Lf _
                    & "/Filter {3}" & ControlChars.Lf _
                    & "/BitsPerComponent {4}" & ControlChars.Lf _
                    & "/Length {5}" & ControlChars.Lf _
                    & "/Decode {6}" & ControlChars.Lf _
                    , ObjectNumber, image.Width, image.Height, filter, bpc, imgData.Length, decode)

                If Me.Interpolate Then
                    sb.Append("/Interpolate true" & ControlChars.Lf)
                End If

                ' An explicit mask, or a color-key mask created during unpacking, takes precedence
                ' over the soft mask that SavePNGImage writes. Only when no mask exists and
                ' m_smaskID is positive is /SMask written as an indirect reference.
                If m_imageMask IsNot Nothing Then
                    Dim maskEntry As String = ""

                    ' Color-key ranges follow the image color space. RGB components are written as
                    ' stored, while gray and CMYK components are multiplied by 255, so a gray of
                    ' 0.5 gives 127.5. If the color space is none of the three, the entry stays
                    ' empty.
                    If TypeOf m_imageMask Is Graphics.Shapes.Transparency.PDFColorImageMask Then
                        ' Color mask
                        Dim cMask As Graphics.Shapes.Transparency.PDFColorImageMask = CType(m_imageMask, Graphics.Shapes.Transparency.PDFColorImageMask)

                        If csName = "/DeviceRGB" Then
                            maskEntry = String.Format("[{0} {1} {2} {3} {4} {5}]", cMask.StartColor.R, cMask.EndColor.R, cMask.StartColor.G, cMask.EndColor.G, cMask.StartColor.B, cMask.EndColor.B)
                        End If

                        If csName = "/DeviceGray" Then
                            maskEntry = String.Format("[{0} {1}]", cMask.StartColor.Gray * 255.0F, cMask.EndColor.Gray * 255.0F)
                        End If

                        If csName = "/DeviceCMYK" Then
                            maskEntry = String.Format("[{0} {1} {2} {3} {4} {5} {6} {7}]", cMask.StartColor.C * 255.0F, cMask.EndColor.C * 255.0F, cMask.StartColor.M * 255.0F, cMask.EndColor.M * 255.0F, cMask.StartColor.Y * 255.0F, cMask.EndColor.Y * 255.0F, cMask.StartColor.K * 255.0F, cMask.EndColor.K * 255.0F)
                        End If
                    End If

                    ' A PDFImageMask contributes an indirect reference to its own image object, so
                    ' that object must already have its number when this text is built.
                    If TypeOf m_imageMask Is Graphics.Shapes.Transparency.PDFImageMask Then
                        Dim iMask As Graphics.Shapes.Transparency.PDFImageMask = CType(m_imageMask, Graphics.Shapes.Transparency.PDFImageMask)

                        ' Image mask
                        maskEntry = iMask.ImageRef.ObjectNumber & " 0 R"
                    End If

                    ' The key depends only on the mask's type: PDFAlphaChannelMask goes under
                    ' /SMask and every other mask under /Mask. The value is the text left by the
                    ' type tests above.
                    If TypeOf m_imageMask Is Graphics.Shapes.Transparency.PDFAlphaChannelMask Then
                        sb.AppendFormat("/SMask {0}" & ControlChars.Lf, maskEntry)
                    Else
                        sb.AppendFormat("/Mask {0}" & ControlChars.Lf, maskEntry)
                    End If
                ElseIf Me.m_smaskID > 0 Then
                    sb.AppendFormat("/SMask {0} 0 R" & ControlChars.Lf, Me.m_smaskID)
                End If

                ' A stencil mask (IsMask without UseImageMask) writes /ImageMask true and no color
                ' space. Every other image writes its color space name.
                If Me.IsMask AndAlso (Not Me.UseImageMask) Then
                    sb.Append("/ImageMask true" & ControlChars.Lf)
                Else
                    sb.AppendFormat("/ColorSpace {0}" & ControlChars.Lf, csName)
                End If

                ' decodeParams is filled only on the 1-bit CCITT path, so other images carry no
                ' /DecodeParms.
                If decodeParams <> "" Then
                    sb.AppendFormat("/DecodeParms {0}" & ControlChars.Lf, decodeParams)
                End If

                sb.Append(">>" & ControlChars.Lf _
                    & "stream" & ControlChars.Lf)

                ' The header text, the encoded bytes and the closing keywords are written in that
                ' order, with the bytes copied unchanged right after the stream line.
                Me.WriteStringToStream(stream, sb.ToString())
                stream.Write(imgData, 0, imgData.Length)
                Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)

                ' Save image bounds ( image size in user units )
                Dim gUnit As GraphicsUnit = GraphicsUnit.Pixel
                Me.ImageBounds = image.GetBounds(gUnit)

                If Me._image Is Nothing Then
                    ' Do not dispose the image object when image object is from user.
                    image.Dispose()
                End If

            End If
        End Sub

        ''' <summary>
        ''' Unpacks the locked pixel buffer into tightly packed samples in the target color space,
        ''' one byte per component and no row padding. Each supported pixel format has its own loop,
        ''' and only the loop matching the bitmap runs. A 1-bit bitmap is instead encoded as CCITT
        ''' Group 4 and returned early. The ByRef arguments report the filter, bits per component,
        ''' color space, decode array and parameters that match the returned bytes.
        ''' </summary>
        Private Function GetImageData(ByVal bmp As Bitmap, ByRef filter As String, ByRef bpc As Integer, ByRef csName As String, ByRef decode As String, ByRef parms As String) As Byte()
            Dim imgData As Byte() = Nothing
            Dim data As BitmapData = Nothing
            Dim rect As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)

            ' Stride is negative for bottom-up bitmaps, so its absolute value is used as the row
            ' pitch. Height times that many bytes are copied from Scan0 into a managed buffer
            ' before any pixel is read.
            data = bmp.LockBits(rect, ImageLockMode.ReadWrite, bmp.PixelFormat)
            Dim stride As Integer = If(data.Stride < 0, -data.Stride, data.Stride)
            Dim pArgb As Byte() = New Byte(bmp.Height * stride - 1) {}
            Marshal.Copy(data.Scan0, pArgb, 0, pArgb.Length)

            ' The output size depends on the color space: a 10 by 2 image needs 60 bytes for RGB,
            ' 80 for CMYK and 20 for gray. 1-bit bitmaps get their own buffer further down.
            If bmp.PixelFormat <> PixelFormat.Format1bppIndexed Then
                If csName = "/DeviceRGB" Then
                    decode = "[0.0 1.0 0.0 1.0 0.0 1.0]"
                    imgData = New Byte(bmp.Width * bmp.Height * 3 - 1) {}
                End If

                If csName = "/DeviceCMYK" Then
                    decode = "[0.0 1.0 0.0 1.0 0.0 1.0 0.0 1.0]"
                    imgData = New Byte(bmp.Width * bmp.Height * 4 - 1) {}
                End If

                If csName = "/DeviceGray" Then
                    decode = "[0.0 1.0]"
                    imgData = New Byte(bmp.Width * bmp.Height - 1) {}
                End If
            End If

            ' 24,32 bit
            Dim wkIdx As Integer = 0
            ' GDI+ stores 32-bit pixels as B, G, R, A bytes. Pixel j of a row starts at rowIdx +
            ' 4j, and its channels are written out in R, G, B order.
            If bmp.PixelFormat = PixelFormat.Format32bppArgb OrElse bmp.PixelFormat = PixelFormat.Format32bppPArgb Then
                For i As Integer = 0 To bmp.Height - 1
                    Dim rowIdx As Integer = i * stride
                    For j As Integer = 0 To bmp.Width - 1
                        Dim cB As Byte = pArgb(rowIdx + 4 * j) ' Pixel b byte
                        Dim cG As Byte = pArgb(rowIdx + 4 * j + 1) ' Pixel g byte
                        Dim cR As Byte = pArgb(rowIdx + 4 * j + 2) ' Pixel r byte
                        Dim cA As Byte = pArgb(rowIdx + 4 * j + 3) ' Pixel a byte

                        ' Use transparency
                        If Me.UseTransparency AndAlso cA = 0 AndAlso Me.m_imageMask Is Nothing AndAlso Me.m_smaskID < 0 Then
                            Dim maskColor As PDFColor = New PDFColor(cR, cG, cB)
                            Me.m_imageMask = New Graphics.Shapes.Transparency.PDFColorImageMask(maskColor, maskColor)
                        End If

                        If csName = "/DeviceRGB" Then
                            imgData(wkIdx) = cR
                            wkIdx += 1
                            imgData(wkIdx) = cG
                            wkIdx += 1
                            imgData(wkIdx) = cB
                            wkIdx += 1
                        End If

                        If csName = "/DeviceCMYK" Then
                            Dim c As Byte = 0
                            Dim m As Byte = 0
                            Dim y As Byte = 0
                            Dim k As Byte = 0

                            Me.RGB2CMYK(cR, cG, cB, c, m, y, k)

                            imgData(wkIdx) = c
                            wkIdx += 1
                            imgData(wkIdx) = m
                            wkIdx += 1
                            imgData(wkIdx) = y
                            wkIdx += 1
                            imgData(wkIdx) = k
                            wkIdx += 1
                        End If

                        If csName = "/DeviceGray" Then
                            ' Gray is the integer average of the three channels: R 10, G 20, B 30
                            ' gives 20.
                            imgData(wkIdx) = CByte((CInt(cR) + CInt(cG) + CInt(cB)) \ 3)
                            wkIdx += 1
                        End If
                    Next
                Next
            End If

            ' Same as the ARGB case, but the fourth byte is never read and no color-key mask is
            ' created.
            If bmp.PixelFormat = PixelFormat.Format32bppRgb Then
                For i As Integer = 0 To bmp.Height - 1
                    Dim rowIdx As Integer = i * stride

                    For j As Integer = 0 To bmp.Width - 1
                        Dim cB As Byte = pArgb(rowIdx + 4 * j) ' Pixel b byte
                        Dim cG As Byte = pArgb(rowIdx + 4 * j + 1) ' Pixel g byte
                        Dim cR As Byte = pArgb(rowIdx + 4 * j + 2) ' Pixel r byte

                        If csName = "/DeviceRGB" Then
                            imgData(wkIdx) = cR
                            wkIdx += 1
                            imgData(wkIdx) = cG
                            wkIdx += 1
                            imgData(wkIdx) = cB
                            wkIdx += 1
                        End If

                        If csName = "/DeviceCMYK" Then
                            Dim c As Byte = 0
                            Dim m As Byte = 0
                            Dim y As Byte = 0
                            Dim k As Byte = 0

                            Me.RGB2CMYK(cR, cG, cB, c, m, y, k)

                            imgData(wkIdx) = c
                            wkIdx += 1
                            imgData(wkIdx) = m
                            wkIdx += 1
                            imgData(wkIdx) = y
                            wkIdx += 1
                            imgData(wkIdx) = k
                            wkIdx += 1
                        End If

                        If csName = "/DeviceGray" Then
                            imgData(wkIdx) = CByte((CInt(cR) + CInt(cG) + CInt(cB)) \ 3)
                            wkIdx += 1
                        End If
                    Next
                Next
            End If

            ' 24-bit rows use 3 bytes per pixel in B, G, R order and are padded to a multiple of
            ' 4. That padding is why rowIdx uses stride: a 3-pixel row fills 9 bytes but has a
            ' stride of 12.
            If bmp.PixelFormat = PixelFormat.Format24bppRgb Then
                For i As Integer = 0 To bmp.Height - 1
                    Dim rowIdx As Integer = i * stride

                    For j As Integer = 0 To bmp.Width - 1
                        Dim cB As Byte = pArgb(rowIdx + 3 * j) ' Pixel b byte
                        Dim cG As Byte = pArgb(rowIdx + 3 * j + 1) ' Pixel g byte
                        Dim cR As Byte = pArgb(rowIdx + 3 * j + 2) ' Pixel r byte

                        If csName = "/DeviceRGB" Then
                            imgData(wkIdx) = cR
                            wkIdx += 1
                            imgData(wkIdx) = cG
                            wkIdx += 1
                            imgData(wkIdx) = cB
                            wkIdx += 1
                        End If

                        If csName = "/DeviceCMYK" Then
                            Dim c As Byte = 0
                            Dim m As Byte = 0
                            Dim y As Byte = 0
                            Dim k As Byte = 0

                            Me.RGB2CMYK(cR, cG, cB, c, m, y, k)

                            imgData(wkIdx) = c
                            wkIdx += 1
                            imgData(wkIdx) = m
                            wkIdx += 1
                            imgData(wkIdx) = y
                            wkIdx += 1
                            imgData(wkIdx) = k
                            wkIdx += 1
                        End If

                        If csName = "/DeviceGray" Then
                            imgData(wkIdx) = CByte((CInt(cR) + CInt(cG) + CInt(cB)) \ 3)
                            wkIdx += 1
                        End If
                    Next
                Next
            End If

            ' 16 bit
            If bmp.PixelFormat = PixelFormat.Format16bppArgb1555 OrElse bmp.PixelFormat = PixelFormat.Format16bppRgb565 OrElse bmp.PixelFormat = PixelFormat.Format16bppRgb555 Then
                ' 16-bit pixels are read little-endian from two bytes. For the 555 layouts red is
                ' bits 10 to 14, green bits 5 to 9 and blue bits 0 to 4, and the top bit is not
                ' read. Each 5-bit value is scaled by /31*255 and truncated, so 31 gives 255 and
                ' 16 gives 131.
                For i As Integer = 0 To bmp.Height - 1

                    Dim rowIdx As Integer = i * stride
                    For j As Integer = 0 To bmp.Width - 1
                        Dim p As Integer = pArgb(rowIdx + 2 * j) + pArgb(rowIdx + 2 * j + 1) * 256
                        Dim cR As Byte = CByte(Fix(((p And 31744) >> 10) / 31.0F * 255.0F)) ' 5 bit red
                        Dim cG As Byte = CByte(Fix(((p And 992) >> 5) / 31.0F * 255.0F)) ' 5 bit green
                        Dim cB As Byte = CByte(Fix((p And 31) / 31.0F * 255.0F)) ' 5 bit blue

                        ' The 565 layout puts a 5-bit red in bits 11 to 15 and a 6-bit green in
                        ' bits 5 to 10, scaled over 63. Blue keeps the low 5 bits read above.
                        ' Example: a green of 32 gives 129.
                        If bmp.PixelFormat = PixelFormat.Format16bppRgb565 Then
                            cR = CByte(Fix(((p And 63488) >> 11) / 31.0F * 255.0F)) ' 5 bit red
                            cG = CByte(Fix(((p And 2016) >> 5) / 63.0F * 255.0F)) ' 6 bit green
                        End If

                        If csName = "/DeviceRGB" Then
                            imgData(wkIdx) = cR
                            wkIdx += 1
                            imgData(wkIdx) = cG
                            wkIdx += 1
                            imgData(wkIdx) = cB
                            wkIdx += 1
                        End If

                        If csName = "/DeviceCMYK" Then
                            Dim c As Byte = 0
                            Dim m As Byte = 0
                            Dim y As Byte = 0
                            Dim k As Byte = 0

                            Me.RGB2CMYK(cR, cG, cB, c, m, y, k)

                            imgData(wkIdx) = c
                            wkIdx += 1
                            imgData(wkIdx) = m
                            wkIdx += 1
                            imgData(wkIdx) = y
                            wkIdx += 1
                            imgData(wkIdx) = k
                            wkIdx += 1
                        End If

                        If csName = "/DeviceGray" Then
                            imgData(wkIdx) = CByte((CInt(cR) + CInt(cG) + CInt(cB)) \ 3)
                            wkIdx += 1
                        End If
                    Next
                Next
            End If

            ' Indexed 8
            If bmp.PixelFormat = PixelFormat.Format8bppIndexed Then
                ' In 8-bit indexed bitmaps each byte is a palette index. An index past the end of
                ' the palette is drawn with the color-key start color when a color mask exists,
                ' and otherwise as white.
                Dim palette As ColorPalette = bmp.Palette

                For i As Integer = 0 To rect.Height - 1
                    Dim rowIdx As Integer = i * stride

                    For j As Integer = 0 To rect.Width - 1
                        Dim pixel As Integer = pArgb(rowIdx + j)
                        Dim pixelColor As Color

                        If pixel < palette.Entries.Length Then
                            pixelColor = palette.Entries(pixel)

                            ' Use transparency
                            If pixelColor.A = 0 AndAlso (Me.m_imageMask Is Nothing) Then
                                Dim maskColor As PDFColor = New PDFColor(pixelColor)
                                Me.m_imageMask = New Graphics.Shapes.Transparency.PDFColorImageMask(maskColor, maskColor)
                            End If
                        Else
                            If Me.m_imageMask IsNot Nothing AndAlso TypeOf Me.m_imageMask Is Graphics.Shapes.Transparency.PDFColorImageMask Then
                                Dim colorImageMask As Graphics.Shapes.Transparency.PDFColorImageMask = CType(Me.m_imageMask, Graphics.Shapes.Transparency.PDFColorImageMask)
                                pixelColor = Color.FromArgb(colorImageMask.StartColor.R, colorImageMask.StartColor.G, colorImageMask.StartColor.B)
                            Else
                                pixelColor = Color.White
                            End If
                        End If

                        If csName = "/DeviceRGB" Then
                            imgData(wkIdx) = pixelColor.R
                            wkIdx += 1
                            imgData(wkIdx) = pixelColor.G
                            wkIdx += 1
                            imgData(wkIdx) = pixelColor.B
                            wkIdx += 1
                        End If

                        If csName = "/DeviceCMYK" Then
                            Dim c As Byte = 0
                            Dim m As Byte = 0
                            Dim y As Byte = 0
                            Dim k As Byte = 0

                            Me.RGB2CMYK(pixelColor.R, pixelColor.G, pixelColor.B, c, m, y, k)

                            imgData(wkIdx) = c
                            wkIdx += 1
                            imgData(wkIdx) = m
                            wkIdx += 1
                            imgData(wkIdx) = y
                            wkIdx += 1
                            imgData(wkIdx) = k
                            wkIdx += 1
                        End If

                        ' Gray output, or any 8-bit bitmap with UseImageMask set, appends one
                        ' averaged byte per pixel and sets decode to [0.0 1.0].
                        If csName = "/DeviceGray" OrElse Me.UseImageMask Then
                            imgData(wkIdx) = CByte((CInt(pixelColor.R) + CInt(pixelColor.G) + CInt(pixelColor.B)) \ 3) ' Only grayscale images
                            wkIdx += 1
                            decode = "[0.0 1.0]"
                        End If
                    Next j
                Next i
            End If

            ' Indexed 4
            If bmp.PixelFormat = PixelFormat.Format4bppIndexed Then
                ' In 4-bit indexed bitmaps two pixels share a byte, high nibble first, so pixel j
                ' is in byte j \ 2 of its row.
                Dim palette As ColorPalette = bmp.Palette

                For i As Integer = 0 To rect.Height - 1
                    Dim rowIdx As Integer = i * stride

                    For j As Integer = 0 To rect.Width - 1 Step 2
                        ' fj is how many pixels the current byte holds. For width 5, j takes the
                        ' values 0, 2 and 4, and at j = 4 only the high nibble is read because j +
                        ' 1 equals the width.
                        Dim fj As Integer = If(j + 1 = rect.Width, 1, 2)

                        For sj As Integer = 0 To fj - 1
                            Dim pixel As Integer = If(sj = 0, (pArgb(rowIdx + (j \ 2)) >> 4) And 15, pArgb(rowIdx + (j \ 2)) And 15)
                            Dim pixelColor As Color

                            If pixel < palette.Entries.Length Then
                                pixelColor = palette.Entries(pixel)

                                ' Use transparency
                                If pixelColor.A = 0 AndAlso (Me.m_imageMask Is Nothing) Then
                                    Dim maskColor As PDFColor = New PDFColor(pixelColor)
                                    Me.m_imageMask = New Graphics.Shapes.Transparency.PDFColorImageMask(maskColor, maskColor)
                                End If
                            Else
                                If Me.m_imageMask IsNot Nothing AndAlso TypeOf Me.m_imageMask Is Graphics.Shapes.Transparency.PDFColorImageMask Then
                                    Dim colorImageMask As Graphics.Shapes.Transparency.PDFColorImageMask = CType(Me.m_imageMask, Graphics.Shapes.Transparency.PDFColorImageMask)
                                    pixelColor = Color.FromArgb(colorImageMask.StartColor.R, colorImageMask.StartColor.G, colorImageMask.StartColor.B)
                                Else
                                    pixelColor = Color.White
                                End If
                            End If

                            If csName = "/DeviceRGB" Then
                                imgData(wkIdx) = pixelColor.R
                                wkIdx += 1
                                imgData(wkIdx) = pixelColor.G
                                wkIdx += 1
                                imgData(wkIdx) = pixelColor.B
                                wkIdx += 1
                            End If

                            If csName = "/DeviceCMYK" Then
                                Dim c As Byte = 0
                                Dim m As Byte = 0
                                Dim y As Byte = 0
                                Dim k As Byte = 0

                                Me.RGB2CMYK(pixelColor.R, pixelColor.G, pixelColor.B, c, m, y, k)

                                imgData(wkIdx) = c
                                wkIdx += 1
                                imgData(wkIdx) = m
                                wkIdx += 1
                                imgData(wkIdx) = y
                                wkIdx += 1
                                imgData(wkIdx) = k
                                wkIdx += 1
                            End If

                            If csName = "/DeviceGray" Then
                                imgData(wkIdx) = CByte((CInt(pixelColor.R) + CInt(pixelColor.G) + CInt(pixelColor.B)) \ 3)
                                wkIdx += 1
                            End If
                        Next
                    Next
                Next
            End If

            ' 1b
            If bmp.PixelFormat = PixelFormat.Format1bppIndexed Then
                ' The decode array follows palette entry 0. If its RGB part is black, samples
                ' decode as [0.0 1.0]; otherwise they decode inverted as [1.0 0.0], so the stored
                ' bits still show the palette's colors.
                Dim palette As ColorPalette = bmp.Palette

                ' Check color:
                ' If default colors (made by bitmap) are inversed
                Dim normal As Boolean = (palette.Entries(0).ToArgb() And &HFFFFFF) = 0

                ' Set decode
                If normal Then
                    decode = "[0.0 1.0]"
                Else
                    decode = "[1.0 0.0]"
                End If

                ' Set color space and image data
                bpc = 1
                ' These ByRef changes override the caller's color space and depth for every 1-bit
                ' image, whatever the document color space is.
                csName = "/DeviceGray"

                ' Bytes per packed row is the width divided by 8, rounded up: width 10 needs 2
                ' bytes while the stride is 4, so each Array.Copy drops the row padding.
                Dim width As Integer = (bmp.Width \ 8) + If(bmp.Width Mod 8 = 0, 0, 1)
                imgData = New Byte(width * bmp.Height - 1) {}

                For i As Integer = 0 To bmp.Height - 1
                    Array.Copy(pArgb, i * stride, imgData, i * width, width)
                Next

                ' Set CCITT group 4 encoding, with CCITT color setting.
                Dim ccittData As Byte() = CCITT4Encoder.Encode(imgData, bmp.Width, bmp.Height)
                imgData = Nothing
                pArgb = Nothing

                filter = "/CCITTFaxDecode"
                ' K -1 selects pure two-dimensional Group 4 coding, and BlackIs1 true declares 1
                ' bits as black. The DCX and pre-encoded CCITT paths write false instead.
                parms = "<</K -1 /Columns " & bmp.Width & " /Rows " & bmp.Height & " /BlackIs1 true>>"

                ' The 1-bit path unlocks and returns here, so the shared unlock below runs only
                ' for the other formats.
                bmp.UnlockBits(data)
                data = Nothing

                Return ccittData
            End If

            pArgb = Nothing
            bmp.UnlockBits(data)
            data = Nothing

            ' The samples of every other format pass through PDFEncryptionManager.Encrypt with no
            ' security manager before return. SaveObject then applies its own per-object
            ' encryption to the result.
            Dim result As Byte() = PDFEncryptionManager.Encrypt(imgData, Nothing, 0)
            imgData = Nothing
            Return result
        End Function

        ''' <summary>
        ''' Gathers the fourth byte of every 4-byte pixel, row by row with no padding, into one gray
        ''' plane; a 2 by 2 image yields 4 bytes. It reads the 32-bit ARGB layout, which is the only
        ''' format its callers pass.
        ''' </summary>
        Private Function GetImageAlpha(ByVal bmp As Bitmap) As Byte()
            Dim alphaStream As MemoryStream = New MemoryStream()
            Dim rect As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim data As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadWrite, bmp.PixelFormat)
            Dim stride As Integer = If(data.Stride < 0, -data.Stride, data.Stride)
            Dim pArgb As Byte() = New Byte(bmp.Height * stride - 1) {}
            Marshal.Copy(data.Scan0, pArgb, 0, pArgb.Length)

            ' 32 - with alpha channel
            For i As Integer = 0 To bmp.Height - 1
                Dim rowIdx As Integer = (i * stride)

                For j As Integer = 0 To bmp.Width - 1
                    Dim cA As Byte = pArgb(rowIdx + (4 * j) + 3)

                    alphaStream.WriteByte(cA)
                Next
            Next

            bmp.UnlockBits(data)
            data = Nothing
            pArgb = Nothing

            Return alphaStream.ToArray()
        End Function

        ''' <summary>
        ''' Writes the alpha plane as its own 8-bit gray image object ahead of the main image. The
        ''' object number comes from currentID, which is then advanced. The stream position is
        ''' recorded so SaveXRefStream can write a matching xref line, and the data is encrypted
        ''' under the soft mask's own number.
        ''' </summary>
        Private Sub SavePNGImage(ByVal bmp As Bitmap, ByVal stream As Stream, ByRef currentID As Integer)
            Me.m_smaskID = currentID
            currentID += 1

            Me.m_smaskOffset = CInt(stream.Position)
            Dim imgData As Byte() = Me.GetImageAlpha(bmp)

            imgData = PDFEncryptionManager.Encrypt(imgData, Me.m_document.SecurityManager, Me.m_smaskID)

            ' Soft mask (alpha channel) image.
            Me.WriteStringToStream(stream, String.Format("{0} 0 obj" & ControlChars.Lf _
                & "<</Type /XObject" & ControlChars.Lf _
                & "/Subtype /Image" & ControlChars.Lf _
                & "/Width {1}" & ControlChars.Lf _
                & "/Height {2}" & ControlChars.Lf _
                & "/Filter /FlateDecode" & ControlChars.Lf _
                & "/BitsPerComponent 8" & ControlChars.Lf _
                & "/Length {3}" & ControlChars.Lf _
                & "/Decode [0 1]" & ControlChars.Lf _
                & "/ColorSpace /DeviceGray" & ControlChars.Lf _
                & ">>" & ControlChars.Lf _
                & "stream" & ControlChars.Lf, Me.m_smaskID, bmp.Width, bmp.Height, imgData.Length))

            stream.Write(imgData, 0, imgData.Length)

            Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        End Sub

        ''' <summary>
        ''' Wraps the caller-supplied CCITT bytes without parsing them. Width and height come from
        ''' ImageWidth and ImageHeight, which must already match the encoded data. The header
        ''' declares Group 4 with BlackIs1 false.
        ''' </summary>
        Private Sub SaveCcittImage(ByVal stream As Stream, ByRef currentID As Integer)
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)
            MyBase.SaveObject(stream, currentID)

            Me.ccittImage = PDFEncryptionManager.Encrypt(Me.m_document.SecurityManager, CInt(Me.objectID), 0, Me.ccittImage)

            ' CCITTFaxDecode encoded image.
            Dim sb As New System.Text.StringBuilder(64)

            sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                & "<</Type /XObject" & ControlChars.Lf _
                & "/Subtype /Image" & ControlChars.Lf _
                & "/Width {1}" & ControlChars.Lf _
                & "/Height {2}" & ControlChars.Lf _
                & "/Filter /CCITTFaxDecode" & ControlChars.Lf _
                & "/BitsPerComponent 1" & ControlChars.Lf _
                & "/Length {3}" & ControlChars.Lf _
                & "/Decode [0 1]" & ControlChars.Lf _
                & "/ColorSpace /DeviceGray" & ControlChars.Lf _
                & "/DecodeParms <</K -1 /Columns {1} /Rows {2} /BlackIs1 false>>" & ControlChars.Lf _
                & ">>" & ControlChars.Lf _
                & "stream" & ControlChars.Lf, Me.ObjectNumber, Me.ImageWidth, Me.ImageHeight, Me.ccittImage.Length)

            Me.WriteStringToStream(stream, sb.ToString())
            stream.Write(Me.ccittImage, 0, Me.ccittImage.Length)
            Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        End Sub

        ''' <summary>
        ''' Declares rawImage as Flate-compressed 8-bit RGB of ImageWidth by ImageHeight. Apart from
        ''' encryption the bytes are passed on as they are, so they must already be in that form.
        ''' This Encrypt overload takes the data as its first argument.
        ''' </summary>
        Private Sub SaveRawImage(ByVal stream As Stream, ByRef currentID As Integer)
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)
            MyBase.SaveObject(stream, currentID)

            ' Flat encoded image - 8 bit
            Dim imgData As Byte() = PDFEncryptionManager.Encrypt(Me.rawImage, Me.m_document.SecurityManager, CInt(Me.objectID))
            Dim sb As New System.Text.StringBuilder(64)

            sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                & "<</Type /XObject" & ControlChars.Lf _
                & "/Subtype /Image" & ControlChars.Lf _
                & "/Width {1}" & ControlChars.Lf _
                & "/Height {2}" & ControlChars.Lf _
                & "/Filter /FlateDecode" & ControlChars.Lf _
                & "/BitsPerComponent 8" & ControlChars.Lf _
                & "/Length {3}" & ControlChars.Lf _
                & "/Decode [0 1 0 1 0 1]" & ControlChars.Lf _
                & "/ColorSpace /DeviceRGB" & ControlChars.Lf _
                & ">>" & ControlChars.Lf _
                & "stream" & ControlChars.Lf, Me.ObjectNumber, Me.ImageWidth, Me.ImageHeight, imgData.Length)

            Me.WriteStringToStream(stream, sb.ToString())
            stream.Write(imgData, 0, imgData.Length)
            Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        End Sub

        ''' <summary>
        ''' Embeds the JPEG bytes unchanged under /DCTDecode and always declares RGB with 8 bits per
        ''' component, without reading the JPEG's own header.
        ''' </summary>
        Private Sub SaveRawJpegImage(ByVal stream As Stream, ByRef currentID As Integer)
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)
            ' DCTDecode encoded image - 24 bit
            MyBase.SaveObject(stream, currentID)

            Dim imgData As Byte() = PDFEncryptionManager.Encrypt(Me.m_document.SecurityManager, CInt(Me.objectID), 0, Me.rawJpegImage)
            Dim sb As New System.Text.StringBuilder(64)

            sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                & "<</Type /XObject" & ControlChars.Lf _
                & "/Subtype /Image" & ControlChars.Lf _
                & "/Width {1}" & ControlChars.Lf _
                & "/Height {2}" & ControlChars.Lf _
                & "/Filter /DCTDecode" & ControlChars.Lf _
                & "/BitsPerComponent 8" & ControlChars.Lf _
                & "/Length {3}" & ControlChars.Lf _
                & "/Decode [0 1 0 1 0 1]" & ControlChars.Lf _
                & "/ColorSpace /DeviceRGB" & ControlChars.Lf _
                & ">>" & ControlChars.Lf _
                & "stream" & ControlChars.Lf, Me.ObjectNumber, Me.ImageWidth, Me.ImageHeight, imgData.Length)

            Me.WriteStringToStream(stream, sb.ToString())
            stream.Write(imgData, 0, imgData.Length)
            Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        End Sub

        ''' <summary>
        ''' Same as the JPEG path, but the bytes are labelled /JPXDecode for JPEG 2000 data.
        ''' </summary>
        Private Sub SaveRawJpxImage(ByVal stream As Stream, ByRef currentID As Integer)
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)
            ' JPXDecode encoded image
            MyBase.SaveObject(stream, currentID)

            Dim imgData As Byte() = PDFEncryptionManager.Encrypt(Me.m_document.SecurityManager, CInt(Me.objectID), 0, Me.rawJpxImage)
            Dim sb As New System.Text.StringBuilder(64)

            sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                & "<</Type /XObject" & ControlChars.Lf _
                & "/Subtype /Image" & ControlChars.Lf _
                & "/Width {1}" & ControlChars.Lf _
                & "/Height {2}" & ControlChars.Lf _
                & "/Filter /JPXDecode" & ControlChars.Lf _
                & "/BitsPerComponent 8" & ControlChars.Lf _
                & "/Length {3}" & ControlChars.Lf _
                & "/Decode [0 1 0 1 0 1]" & ControlChars.Lf _
                & "/ColorSpace /DeviceRGB" & ControlChars.Lf _
                & ">>" & ControlChars.Lf _
                & "stream" & ControlChars.Lf, Me.ObjectNumber, Me.ImageWidth, Me.ImageHeight, imgData.Length)

            Me.WriteStringToStream(stream, sb.ToString())
            stream.Write(imgData, 0, imgData.Length)
            Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        End Sub

        ' Save image as dcx
        Private Sub SaveDcxImage(ByVal stream As Stream, ByRef currentID As Integer)
            Dim dcxHdr As Integer = &H3ADE68B1
            ' Room for 1024 page offsets. The directory is read until a zero entry or until every
            ' slot is filled.
            Dim dcxOffsets As Integer() = New Integer(1023) {}
            ' DCX reading data
            Dim fs As New FileStream(Me._fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim br As BinaryReader = New BinaryReader(fs)

            Dim i As Integer, dcxPages As Integer

            If br.ReadInt32() = dcxHdr Then
                ' read the dcx directory of up to 1024 entries.
                dcxPages = 0
                i = br.ReadInt32()
                While i <> 0 AndAlso dcxPages < dcxOffsets.Length
                    dcxOffsets(dcxPages) = i
                    dcxPages += 1
                    i = br.ReadInt32()
                End While

                ' ImageFrame is clamped into the page range and stored back, so frame 7 of a
                ' 3-page file becomes 2. LoadImage later compares against the clamped value.
                If Me.ImageFrame < 0 Then
                    Me.ImageFrame = 0
                End If
                If Me.ImageFrame >= dcxPages Then
                    Me.ImageFrame = Math.Max(dcxPages - 1, 0)
                End If

                ' Seeks to the chosen page's absolute offset taken from the directory.
                br.BaseStream.Seek(dcxOffsets(Me.ImageFrame), SeekOrigin.Begin)

                ' The header fields read from here total 128 bytes, so the reader ends on the
                ' first run-length byte. Only the bounds, the plane count and the bytes per row
                ' are kept.
                br.ReadByte() ' manufacturer
                br.ReadByte() ' version
                br.ReadByte() ' compression type
                br.ReadByte() ' bits per pixel
                Dim left As Integer = br.ReadInt16() ' left column
                Dim top As Integer = br.ReadInt16() ' first row
                Dim right As Integer = br.ReadInt16() ' last column
                Dim bottom As Integer = br.ReadInt16() ' last row
                br.ReadInt16() ' X resolution in DPI
                br.ReadInt16() ' Y resolution in DPI
                br.ReadBytes(48) ' palette data
                br.ReadByte() ' must be zero
                Dim planes As Integer = br.ReadByte() ' color planes
                Dim bytesperrow As Integer = br.ReadInt16() ' even number
                br.ReadInt16() ' palette info
                br.ReadInt16() ' horizontal screen size
                br.ReadInt16() ' vertical screen size
                br.ReadBytes(54) ' filler

                ' A scanline spans bytes per row times planes. Width and height come from
                ' inclusive bounds, so left 0 and right 1727 give a width of 1728.
                Dim bytesinscanline As Integer = bytesperrow * planes
                Dim width As Integer = right - left + 1, height As Integer = bottom - top + 1

                ' The page is rejected before any buffer is allocated, so bounds that do not fit
                ' the remaining file cannot request a scanline buffer the data could never fill.
                If Not IsValidDcxPage(width, height, bytesinscanline, fs.Length - fs.Position) Then
                    fs.Close()
                    Throw New PDFException("Invalid DCX image data.")
                End If

                Dim scanline As Byte() = New Byte(bytesinscanline * height - 1) {}
                Dim j As Integer = 0
                i = 0
                Dim runcount As Integer = 0
                Dim runcounttmp As Byte = 0
                Dim byteread As Byte = 0

                ' A byte with both top bits set holds a repeat count in its low 6 bits, and the
                ' next byte is the value; any other byte is a single literal. Example: C3 00 gives
                ' three copies of 00. Every stored byte is bit-inverted, so each of those copies
                ' becomes FF.
                While i < height
                    j = 0
                    While j < bytesinscanline
                        byteread = br.ReadByte()
                        If (byteread And &HC0) = &HC0 Then
                            ' begin run, run count is low 6 bits
                            runcount = byteread And &H3F
                            runcounttmp = br.ReadByte()
                        Else
                            ' single byte run
                            runcount = 1
                            runcounttmp = byteread
                        End If
                        ' A run stops at the end of the row, and any count left over is dropped
                        ' rather than carried into the next row. A count of 0 consumes its value
                        ' byte but writes nothing.
                        While runcount <> 0 AndAlso j < bytesinscanline
                            ' populate scanline with copies of runcounttmp
                            scanline(i * bytesinscanline + j) = CByte(Not runcounttmp)
                            runcount -= 1
                            j += 1
                        End While
                    End While
                    i += 1
                End While
                ' Encryption below uses objectID, so the base class save runs before encoding and
                ' encryption.
                MyBase.SaveObject(stream, currentID)

                Dim sb As New System.Text.StringBuilder(64)
                ' The whole decoded buffer, including any bytes beyond the width in bits, goes to
                ' the encoder together with the page width and height.
                Dim encData As Byte() = CCITT4Encoder.Encode(scanline, width, height)
                encData = PDFEncryptionManager.Encrypt(Me.m_document.SecurityManager, CInt(Me.objectID), 0, encData)

                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf _
                    & "<</Type /XObject" & ControlChars.Lf _
                    & "/Subtype /Image" & ControlChars.Lf _
                    & "/Width {1}" & ControlChars.Lf _
                    & "/Height {2}" & ControlChars.Lf _
                    & "/Filter /CCITTFaxDecode" & ControlChars.Lf _
                    & "/BitsPerComponent 1" & ControlChars.Lf _
                    & "/Length {3}" & ControlChars.Lf _
                    & "/Decode [0 1]" & ControlChars.Lf _
                    & "/ColorSpace /DeviceGray" & ControlChars.Lf _
                    & "/DecodeParms <</K -1 /Columns {1} /Rows {2} /BlackIs1 false>>" & ControlChars.Lf _
                    & ">>" & ControlChars.Lf _
                    & "stream" & ControlChars.Lf, Me.ObjectNumber, width, height, encData.Length)

                Me.WriteStringToStream(stream, sb.ToString())
                stream.Write(encData, 0, encData.Length)
                Me.WriteStringToStream(stream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            Else
                Console.WriteLine("Not a valid DCX file.")
            End If

            ' close stream
            fs.Close()
        End Sub

        ' A page header is usable when its rows hold at least one bit per column and the
        ' run-length data left in the file can expand to the stated size (at most 63 bytes per input byte).
        Private Shared Function IsValidDcxPage(ByVal width As Integer, ByVal height As Integer, ByVal bytesinscanline As Integer, ByVal remaining As Long) As Boolean
            If width <= 0 OrElse height <= 0 Then Return False
            ' A row must hold at least one bit per column: width 100 needs at least 13 bytes,
            ' because (100 + 7) \ 8 = 13.
            If bytesinscanline < (width + 7) \ 8 Then Return False
            ' Long arithmetic keeps the product from overflowing. Example: 14 bytes per row by 50
            ' rows is 700 bytes, which needs at least 12 remaining input bytes at 63 output bytes
            ' per input byte.
            Return CLng(bytesinscanline) * CLng(height) <= remaining * 63L
        End Function

        ''' <summary>
        ''' Tells a caller whether this object already holds the requested image, so the image can
        ''' be reused. The tests run in order: a non-blank equal name, a non-blank equal file name,
        ''' the same stream instance, or the same instance as BitmapImage. The frame must then equal
        ''' ImageFrame as well. String tests are exact and case-sensitive, so "A.png" and "a.png"
        ''' differ.
        ''' </summary>
        Friend Function LoadImage(ByVal imageName As String, ByVal imageFileName As String, ByVal stream As Stream, ByVal image As Image, ByVal frame As Integer) As Boolean
            Dim compare As Boolean = False
            If (Me.m_name = imageName) AndAlso (imageName.Trim() <> "") Then
                compare = True
            ElseIf (Me._fileName = imageFileName) AndAlso (imageFileName.Trim() <> "") Then
                compare = True
            ElseIf (Object.ReferenceEquals(Me._stream, stream)) AndAlso stream IsNot Nothing Then
                compare = True
            ElseIf (Object.ReferenceEquals(Me.m_bitmap, image)) AndAlso image IsNot Nothing Then
                ' The test compares against m_bitmap, set through BitmapImage, and not against the
                ' Image given to the constructor.
                compare = True
            End If

            ' Compare image frame...
            If compare AndAlso Me.ImageFrame <> frame Then
                compare = False
            End If
            Return compare
        End Function

        ''' <summary>
        ''' Inverts each channel, takes their shared minimum out as black, and rescales what remains
        ''' to 0 to 255. Example: R 200, G 100, B 50 inverts to 55, 155, 205 with k 55, which gives
        ''' c 0, m 127 and y 191 after truncation.
        ''' </summary>
        Private Sub RGB2CMYK(ByVal cR As Byte, ByVal cG As Byte, ByVal cB As Byte, ByRef c As Byte, ByRef m As Byte, ByRef y As Byte, ByRef k As Byte)
            c = CByte(255 - cR)
            m = CByte(255 - cG)
            y = CByte(255 - cB)

            ' Find minimum
            k = Math.Min(c, m)
            k = Math.Min(k, y)

            ' When all three inverted values are 255, the input is pure black and the rescale
            ' would divide by zero. In that case c, m and y are set to 0 and only k is 255.
            If k = 255 Then
                ' Pure black
                c = 0
                m = 0
                y = 0
            Else
                c = CByte(Fix(CSng(CInt(c) - CInt(k)) / CSng(255 - CInt(k)) * 255.0F))
                m = CByte(Fix(CSng(CInt(m) - CInt(k)) / CSng(255 - CInt(k)) * 255.0F))
                y = CByte(Fix(CSng(CInt(y) - CInt(k)) / CSng(255 - CInt(k)) * 255.0F))
            End If
        End Sub

        ''' <summary>
        ''' Writes the soft mask's xref line, when SavePNGImage wrote one, before the base class
        ''' writes this object's own line. The same stream guard as SaveObject stops a second write
        ''' into the same stream.
        ''' </summary>
        Friend Overrides Sub SaveXRefStream(ByVal stream As Stream)
            If isXrefSaved AndAlso lastSaveXrefStream Is stream Then Return

            isXrefSaved = True
            lastSaveXrefStream = stream

            ' Save soft mask offset
            If Me.m_smaskOffset > 0 Then
                ' Ten-digit zero-padded offset, generation 00000 and the n flag: offset 1234 gives
                ' "0000001234 00000 n".
                Me.WriteStringToStream(stream, String.Format("{0:0000000000} 00000 n " & ControlChars.Lf, Me.m_smaskOffset))
            End If

            MyBase.SaveXRefStream(stream)
        End Sub

        ''' <summary>
        ''' Mode 0 assigns in every case, mode 1 only to first-page objects, mode 2 only to the
        ''' others, and any other mode assigns nothing.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            Dim shouldAssign As Boolean

            If assignMode = 0 Then
                shouldAssign = True
            ElseIf assignMode = 1 Then
                shouldAssign = IsFirstPageObject(saveSessionID)
            ElseIf assignMode = 2 Then
                shouldAssign = Not IsFirstPageObject(saveSessionID)
            Else
                shouldAssign = False
            End If

            ' Once per save session, the next number is reserved for a soft mask before the base
            ' class call, which receives the counter already advanced by one. The number is
            ' reserved even if no soft mask is later written, and repeated calls in the same
            ' session change nothing.
            If shouldAssign AndAlso Me.assignSessionID <> saveSessionID Then
                ' Reserve the soft mask object number
                Me.m_smaskID = CInt(pdfObjectID)
                pdfObjectID += 1
                MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        End Sub

        ''' <summary>
        ''' Skips the work if this object was already saved in the current session, then calls the
        ''' base save and resolves mask object numbers. The image of a PDFAlphaChannelMask is passed
        ''' as the alpha ID, the image of any other PDFImageMask as the mask ID, and masks of other
        ''' types pass 0 for both.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If Me.IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim maskID As Integer = 0
            Dim maskAlphaID As Integer = 0

            Dim img As Graphics.Shapes.Transparency.PDFImageMask = TryCast(m_imageMask, Graphics.Shapes.Transparency.PDFImageMask)

            If img IsNot Nothing Then
                If TypeOf img Is Graphics.Shapes.Transparency.PDFAlphaChannelMask Then
                    maskAlphaID = CInt(img.ImageRef.ObjectNumber)
                Else
                    maskID = CInt(img.ImageRef.ObjectNumber)
                End If
            End If

            ' The ImageData is built only on first use and reused after that, so property changes
            ' made after the first save in this path are not picked up.
            If Me.m_imageData Is Nothing Then CreateImageData(doc)
            Me.m_imageData.SaveObject(CInt(Me.objectID), maskID, maskAlphaID, doc, pdfStream)
        End Sub

        ''' <summary>
        ''' Starts from the document's color space and lets an explicit color space override it by
        ''' name. A name other than the three device spaces keeps the document setting. The result
        ''' is cached in m_imageData.
        ''' </summary>
        Friend Sub CreateImageData(ByVal document As PDFDocument)
            Dim cs As Global.GARSALIX.Components.PDF4NET.ColorSpace = document.ColorSpace

            If m_colorSpace IsNot Nothing Then
                Dim dcs As PDFColorSpace = m_colorSpace
                If dcs.ColorSpaceName = "/DeviceRGB" Then
                    cs = Global.GARSALIX.Components.PDF4NET.ColorSpace.RGB
                End If

                If dcs.ColorSpaceName = "/DeviceCMYK" Then
                    cs = Global.GARSALIX.Components.PDF4NET.ColorSpace.CMYK
                End If

                If dcs.ColorSpaceName = "/DeviceGray" Then
                    cs = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale
                End If
            End If

            Me.m_imageData = GetImageData(cs)
        End Sub

        ''' <summary>
        ''' Makes the same decisions as the direct SaveObject path but collects the filter, decode
        ''' array, parameters, mask and data into an ImageData instead of writing text. Pre-encoded
        ''' sources return early through their own builders, which skip color conversion, masks and
        ''' Interpolate.
        ''' </summary>
        Friend Function GetImageData(ByVal targetColorSpace As Global.GARSALIX.Components.PDF4NET.ColorSpace) As ImageData
            If Me._fileName.Trim().ToLower().EndsWith(".dcx") Then
                Return Me.GetDcxImageData()
            End If
            If Me.ccittImage IsNot Nothing Then
                ' CCITT image data - TIFF group 4 compression
                Return Me.GetCcittImageData()
            End If
            If Me.rawImage IsNot Nothing Then
                Return Me.GetRawImageData()
            End If
            If Me.rawJpegImage IsNot Nothing Then
                ' Jpeg image data - 24 bit
                Return Me.GetRawJPegImageData()
            End If
            If Me.rawJpxImage IsNot Nothing Then
                ' Jpx image data - jpeg2000
                Return Me.GetRawJpxImageData()
            End If

            Dim imgData As ImageData = New ImageData()

            imgData.ColorSpace = "/DeviceRGB"
            imgData.Decode = "[0.0 1.0 0.0 1.0 0.0 1.0]"

            ' The target color space only sets the starting name and decode array; the JPEG branch
            ' and the pixel unpacking can still change both.
            If targetColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.CMYK Then
                imgData.ColorSpace = "/DeviceCMYK"

                If Me.InverseCMYKImage Then
                    imgData.Decode = "[1.0 0.0 1.0 0.0 1.0 0.0 1.0 0.0]"
                Else
                    imgData.Decode = "[0.0 1.0 0.0 1.0 0.0 1.0 0.0 1.0]"
                End If
            End If
            If targetColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale Then
                imgData.ColorSpace = "/DeviceGray"
                imgData.Decode = "[0.0 1.0]"
            End If

            Dim image As Bitmap = Nothing

            ' Same priority as the direct path: file name, then stream, then supplied Image.
            If Me._fileName.Trim() <> "" Then
                If Not System.IO.File.Exists(Me._fileName) Then
                    Throw New Exception("File '" & Me._fileName & "' does not exist.")
                End If
                image = New Bitmap(Me._fileName)
            ElseIf Me._stream IsNot Nothing Then
                image = New Bitmap(Me._stream)
            ElseIf Me._image IsNot Nothing Then
                image = CType(Me._image, Bitmap)
            ElseIf Me.ccittImage Is Nothing AndAlso Me.rawImage Is Nothing Then
                Throw New PDFException("Invalid image source.")
            End If

            If Me.IsMask Then
                If image.PixelFormat <> PixelFormat.Format1bppIndexed AndAlso image.PixelFormat <> PixelFormat.Format8bppIndexed Then
                    Throw New PDFException("Invalid image used as mask. Only grayscale images are allowed to be used as image masks.")
                End If
            End If

            ' LoadPNGImageData also sets m_smaskID to a positive value, which stops GetImageData
            ' from adding a color-key mask for the same pixels.
            If Me.UseTransparency AndAlso image.PixelFormat = PixelFormat.Format32bppArgb Then
                imgData.SMask = Me.LoadPNGImageData(image)
            End If

            Dim imgStream As MemoryStream = New MemoryStream()
            imgData.Filter = "/DCTDecode"
            imgData.BPC = 8

            If ((image.RawFormat.Equals(ImageFormat.Jpeg) AndAlso image.PixelFormat = PixelFormat.Format24bppRgb) OrElse Me.m_imageCompression = Graphics.Shapes.ImageCompression.JPEG) AndAlso image.PixelFormat <> PixelFormat.Format1bppIndexed Then
                If image.RawFormat.Equals(ImageFormat.Jpeg) AndAlso image.PixelFormat = PixelFormat.Format24bppRgb Then
                    image.Save(imgStream, ImageFormat.Jpeg)
                Else
                    Dim _codecEncoder As ImageCodecInfo = GetEncoderInfo("image/jpeg")
                    Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality
                    Dim myEncoderParameters As EncoderParameters = New EncoderParameters(1)

                    ' Save the bitmap as JPEG with the configured quality level.
                    Dim myEncoderParameter As EncoderParameter
                    myEncoderParameter = New EncoderParameter(myEncoder, Me.ImageQuality)
                    myEncoderParameters.Param(0) = myEncoderParameter
                    image.Save(imgStream, _codecEncoder, myEncoderParameters)
                End If
                imgData.Data = imgStream.ToArray()

                ' As in the direct path, JPEG data in a grayscale target is declared as RGB.
                If targetColorSpace = Global.GARSALIX.Components.PDF4NET.ColorSpace.Grayscale Then
                    imgData.ColorSpace = "/DeviceRGB"
                    imgData.Decode = "[0.0 1.0 0.0 1.0 0.0 1.0]"
                End If
            Else
                ' Check Frames
                Dim dms As Guid() = image.FrameDimensionsList
                Dim fd As FrameDimension = Nothing
                Dim frameCount As Integer = -1
                If dms IsNot Nothing AndAlso Me.ImageFrame <> 0 Then
                    Dim k As Integer
                    Dim frameSelected As Boolean = False
                    For k = 0 To dms.Length - 1
                        fd = New FrameDimension(dms(k))
                        frameCount = image.GetFrameCount(fd)
                        If Me.ImageFrame < frameCount Then
                            image.SelectActiveFrame(fd, Me.ImageFrame)
                            frameSelected = True
                            Exit For
                        End If
                    Next k
                    If Not frameSelected Then
                        fd = New FrameDimension(dms(0))
                        image.SelectActiveFrame(fd, 0)
                    End If
                End If

                imgData.Filter = "/FlateDecode"
                ' The ImageData members are passed ByRef, so changes made while unpacking reach
                ' imgData, directly for fields or copied back after the call for properties.
                imgData.Data = Me.GetImageData(image, imgData.Filter, imgData.BPC, imgData.ColorSpace, imgData.Decode, imgData.Params)
            End If

            imgData.Width = image.Width
            imgData.Height = image.Height
            Me.AspectRatio = CSng(imgData.Width) / CSng(imgData.Height)

            ' Only a color-key mask becomes array text here. PDFImageMask references are resolved
            ' later, in SaveObject(doc, pdfStream), as object numbers.
            Dim colorMask As Graphics.Shapes.Transparency.PDFColorImageMask = TryCast(m_imageMask, Graphics.Shapes.Transparency.PDFColorImageMask)
            If colorMask IsNot Nothing Then
                Dim maskEntry As String = ""

                If imgData.ColorSpace = "/DeviceRGB" Then
                    maskEntry = String.Format("[{0} {1} {2} {3} {4} {5}]", colorMask.StartColor.R, colorMask.EndColor.R, colorMask.StartColor.G, colorMask.EndColor.G, colorMask.StartColor.B, colorMask.EndColor.B)
                End If

                If imgData.ColorSpace = "/DeviceGray" Then
                    maskEntry = String.Format("[{0} {1}]", colorMask.StartColor.Gray * 255.0F, colorMask.EndColor.Gray * 255.0F)
                End If

                If imgData.ColorSpace = "/DeviceCMYK" Then
                    maskEntry = String.Format("[{0} {1} {2} {3} {4} {5} {6} {7}]", colorMask.StartColor.C * 255.0F, colorMask.EndColor.C * 255.0F, colorMask.StartColor.M * 255.0F, colorMask.EndColor.M * 255.0F, colorMask.StartColor.Y * 255.0F, colorMask.EndColor.Y * 255.0F, colorMask.StartColor.K * 255.0F, colorMask.EndColor.K * 255.0F)
                End If

                imgData.Mask = maskEntry
            End If

            imgData.Interpolate = Me.Interpolate

            ' A stencil mask sets ImageMask and clears the color space to an empty string instead
            ' of naming one.
            If Me.IsMask AndAlso Not Me.UseImageMask Then
                imgData.ImageMask = True
                imgData.ColorSpace = ""
            End If

            Dim gUnit As GraphicsUnit = GraphicsUnit.Pixel
            Me.ImageBounds = image.GetBounds(gUnit)

            If Me._image Is Nothing Then
                ' Do not dispose the image object when image object is from user.
                image.Dispose()
            End If

            Return imgData
        End Function

        ''' <summary>
        ''' Builds the soft mask description from the alpha plane as 8-bit /DeviceGray Flate data of
        ''' the same size as the image. Setting m_smaskID to 1 tells GetImageData that alpha is
        ''' already handled.
        ''' </summary>
        Private Function LoadPNGImageData(ByVal bmp As Bitmap) As ImageData
            Dim alphaData As Byte() = Me.GetImageAlpha(bmp)
            Dim smaskData As ImageData = New ImageData()

            smaskData.Width = bmp.Width
            smaskData.Height = bmp.Height
            smaskData.Filter = "/FlateDecode"
            smaskData.BPC = 8
            smaskData.Decode = "[0 1]"
            smaskData.ColorSpace = "/DeviceGray"
            smaskData.Data = PDFEncryptionManager.Encrypt(alphaData, Nothing, 0)
            Me.m_smaskID = 1

            Return smaskData
        End Function

        ''' <summary>
        ''' Wraps the stored CCITT bytes with Group 4 parameters and BlackIs1 false. The aspect
        ''' ratio comes from ImageWidth and ImageHeight, as in the direct path.
        ''' </summary>
        Private Function GetCcittImageData() As ImageData
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)

            Dim imgData As ImageData = New ImageData()

            imgData.Width = Me.ImageWidth
            imgData.Height = Me.ImageHeight
            imgData.Filter = "/CCITTFaxDecode"
            imgData.BPC = 1
            imgData.Decode = "[0 1]"
            imgData.ColorSpace = "/DeviceGray"
            imgData.Params = String.Format("<</K -1 /Columns {0} /Rows {1} /BlackIs1 false>>", Me.ImageWidth, Me.ImageHeight)
            imgData.Data = Me.ccittImage

            Return imgData
        End Function

        ''' <summary>
        ''' Wraps rawImage as 8-bit Flate RGB. The bytes pass through Encrypt with no security
        ''' manager and the current objectID.
        ''' </summary>
        Private Function GetRawImageData() As ImageData
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)

            Dim imgData As ImageData = New ImageData()

            imgData.Width = Me.ImageWidth
            imgData.Height = Me.ImageHeight
            imgData.Filter = "/FlateDecode"
            imgData.BPC = 8
            imgData.Decode = "[0 1 0 1 0 1]"
            imgData.ColorSpace = "/DeviceRGB"
            imgData.Data = PDFEncryptionManager.Encrypt(Me.rawImage, Nothing, CInt(Me.objectID))

            Return imgData
        End Function

        ''' <summary>
        ''' Passes the JPEG bytes through unchanged and declares them as 8-bit RGB under /DCTDecode.
        ''' </summary>
        Private Function GetRawJPegImageData() As ImageData
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)

            Dim imgData As ImageData = New ImageData()

            imgData.Width = Me.ImageWidth
            imgData.Height = Me.ImageHeight
            imgData.Filter = "/DCTDecode"
            imgData.BPC = 8
            imgData.Decode = "[0 1 0 1 0 1]"
            imgData.ColorSpace = "/DeviceRGB"
            imgData.Data = Me.rawJpegImage

            Return imgData
        End Function

        ''' <summary>
        ''' Passes the JPEG 2000 bytes through unchanged and declares them as 8-bit RGB under
        ''' /JPXDecode.
        ''' </summary>
        Private Function GetRawJpxImageData() As ImageData
            Me.AspectRatio = CSng(Me.ImageWidth) / CSng(Me.ImageHeight)

            Dim imgData As ImageData = New ImageData()

            imgData.Width = Me.ImageWidth
            imgData.Height = Me.ImageHeight
            imgData.Filter = "/JPXDecode"
            imgData.BPC = 8
            imgData.Decode = "[0 1 0 1 0 1]"
            imgData.ColorSpace = "/DeviceRGB"
            imgData.Data = Me.rawJpxImage

            Return imgData
        End Function

        ' Load image as dcx
        Private Function GetDcxImageData() As ImageData
            Dim dcxHdr As Integer = &H3ADE68B1
            Dim result As ImageData = Nothing
            ' DCX reading data
            Dim fs As New FileStream(Me._fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim br As BinaryReader = New BinaryReader(fs)

            Dim i As Integer, dcxPages As Integer

            If br.ReadInt32() = dcxHdr Then
                ' read the dcx directory of up to 1024 entries.
                Dim dcxOffsets As Integer() = New Integer(1023) {}
                dcxPages = 0
                i = br.ReadInt32()
                While i <> 0 AndAlso dcxPages < dcxOffsets.Length
                    dcxOffsets(dcxPages) = i
                    dcxPages += 1
                    i = br.ReadInt32()
                End While

                ' Clamped and stored back exactly as in SaveDcxImage, so a later LoadImage
                ' compares against the clamped frame.
                If Me.ImageFrame < 0 Then
                    Me.ImageFrame = 0
                End If
                If Me.ImageFrame >= dcxPages Then
                    Me.ImageFrame = Math.Max(dcxPages - 1, 0)
                End If

                br.BaseStream.Seek(dcxOffsets(Me.ImageFrame), SeekOrigin.Begin)

                br.ReadByte() ' manufacturer
                br.ReadByte() ' version
                br.ReadByte() ' compression type
                br.ReadByte() ' bits per pixel
                Dim left As Integer = br.ReadInt16() ' left column
                Dim top As Integer = br.ReadInt16() ' first row
                Dim right As Integer = br.ReadInt16() ' last column
                Dim bottom As Integer = br.ReadInt16() ' last row
                br.ReadInt16() ' X resolution in DPI
                br.ReadInt16() ' Y resolution in DPI
                br.ReadBytes(48) ' palette data
                br.ReadByte() ' must be zero
                Dim planes As Integer = br.ReadByte() ' color planes
                Dim bytesperrow As Integer = br.ReadInt16() ' even number
                br.ReadInt16() ' palette info
                br.ReadInt16() ' horizontal screen size
                br.ReadInt16() ' vertical screen size
                br.ReadBytes(54) ' filler

                Dim bytesinscanline As Integer = bytesperrow * planes
                Dim width As Integer = right - left + 1, height As Integer = bottom - top + 1

                ' Same header check as the direct DCX path; the file is closed before the
                ' exception is thrown.
                If Not IsValidDcxPage(width, height, bytesinscanline, fs.Length - fs.Position) Then
                    fs.Close()
                    Throw New PDFException("Invalid DCX image data.")
                End If

                Dim scanline As Byte() = New Byte(bytesinscanline * height - 1) {}
                Dim j As Integer = 0
                i = 0
                Dim runcount As Integer = 0
                Dim runcounttmp As Byte = 0
                Dim byteread As Byte = 0

                While i < height
                    j = 0
                    While j < bytesinscanline
                        byteread = br.ReadByte()
                        If (byteread And &HC0) = &HC0 Then
                            ' begin run, run count is low 6 bits
                            runcount = byteread And &H3F
                            runcounttmp = br.ReadByte()
                        Else
                            ' single byte run
                            runcount = 1
                            runcounttmp = byteread
                        End If
                        ' Runs are cut at the end of the row and every byte is inverted, as in
                        ' SaveDcxImage.
                        While runcount <> 0 AndAlso j < bytesinscanline
                            ' populate scanline with copies of runcounttmp
                            scanline(i * bytesinscanline + j) = CByte(Not runcounttmp)
                            runcount -= 1
                            j += 1
                        End While
                    End While
                    i += 1
                End While
                result = New ImageData()

                result.Width = width
                result.Height = height
                result.Filter = "/CCITTFaxDecode"
                result.BPC = 1
                result.Decode = "[0 1]"
                result.ColorSpace = "/DeviceGray"
                result.Params = String.Format("<</K -1 /Columns {0} /Rows {1} /BlackIs1 false>>", width, height)
                ' The page is CCITT encoded here, and this method applies no encryption to the
                ' result.
                result.Data = CCITT4Encoder.Encode(scanline, width, height)
            End If

            ' close stream
            fs.Close()

            Return result
        End Function

    End Class
End Namespace
