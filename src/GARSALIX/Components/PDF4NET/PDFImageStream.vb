Imports System.Drawing
Imports System.Globalization
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' The members the canvases and the image graphic use on an image XObject, under the names
    ''' they call them by.
    ''' </summary>
    Partial Friend Class PDFImageData

        Private m_sourceBitmap As Bitmap
        Private m_isAlphaChannel As Boolean

        ''' <summary>
        ''' The frame of a multi-frame source (TIFF, GIF) the XObject shows.
        ''' </summary>
        Friend Property ActiveFrame() As Integer
            Get
                Return ImageFrame
            End Get
            Set(ByVal value As Integer)
                ImageFrame = value
            End Set
        End Property

        Friend Property Image() As System.Drawing.Image
            Get
                Return ImageObject
            End Get
            Set(ByVal value As System.Drawing.Image)
                ImageObject = value
            End Set
        End Property

        Friend Property Stream() As System.IO.Stream
            Get
                Return StreamFile
            End Get
            Set(ByVal value As System.IO.Stream)
                StreamFile = value
            End Set
        End Property

        ''' <summary>
        ''' The mask applied to the image: a colour key, a stencil image or a soft mask.
        ''' </summary>
        Friend Property Mask() As Graphics.Shapes.Transparency.PDFBaseImageMask
            Get
                Return ImageMask
            End Get
            Set(ByVal value As Graphics.Shapes.Transparency.PDFBaseImageMask)
                ImageMask = value
            End Set
        End Property

        Friend Property InvertedCMYK() As Boolean
            Get
                Return InverseCMYKImage
            End Get
            Set(ByVal value As Boolean)
                InverseCMYKImage = value
            End Set
        End Property

        Friend Property Compression() As Graphics.Shapes.ImageCompression
            Get
                Return ImageCompression
            End Get
            Set(ByVal value As Graphics.Shapes.ImageCompression)
                ImageCompression = value
            End Set
        End Property

        ''' <summary>
        ''' A 32-bit source writes its alpha channel as a soft mask.
        ''' </summary>
        Friend Property UseEmbeddedAlphaChannel() As Boolean
            Get
                Return UseTransparency
            End Get
            Set(ByVal value As Boolean)
                UseTransparency = value
            End Set
        End Property

        ''' <summary>
        ''' For an image stream: its own alpha channel is written as soft mask. For a mask stream:
        ''' the mask is a soft mask (a gray image) rather than a stencil.
        ''' </summary>
        Friend Property HasAlpha() As Boolean
            Get
                If IsMask Then Return UseImageMask
                Return UseTransparency
            End Get
            Set(ByVal value As Boolean)
                If IsMask Then
                    UseImageMask = value
                Else
                    UseTransparency = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The image is the soft mask of another image: it is written as a gray image, not as a
        ''' stencil (/ImageMask true).
        ''' </summary>
        Friend Property IsAlphaChannel() As Boolean
            Get
                Return m_isAlphaChannel
            End Get
            Set(ByVal value As Boolean)
                m_isAlphaChannel = value
                If value Then
                    IsMask = True
                    UseImageMask = True
                End If
            End Set
        End Property

        Friend Property isSoftMask() As Boolean
            Get
                Return IsAlphaChannel
            End Get
            Set(ByVal value As Boolean)
                IsAlphaChannel = value
            End Set
        End Property

        ''' <summary>
        ''' The caller's own bitmap the image was made from (the XObject draws from a copy).
        ''' </summary>
        Friend Property sourceBitmap() As Bitmap
            Get
                Return m_sourceBitmap
            End Get
            Set(ByVal value As Bitmap)
                m_sourceBitmap = value
            End Set
        End Property

        Friend Property pixelWidth() As Integer
            Get
                Return ImageWidth
            End Get
            Set(ByVal value As Integer)
                ImageWidth = value
            End Set
        End Property

        Friend Property pixelHeight() As Integer
            Get
                Return ImageHeight
            End Get
            Set(ByVal value As Integer)
                ImageHeight = value
            End Set
        End Property

        ''' <summary>
        ''' The resource name suffix: the image is drawn as /Image_name.
        ''' </summary>
        Friend ReadOnly Property ObjectIndex() As String
            Get
                Return Name
            End Get
        End Property

        Friend ReadOnly Property imageId() As String
            Get
                Return Name
            End Get
        End Property

        Friend ReadOnly Property ObjectBase() As Long
            Get
                Return ObjectNumber
            End Get
        End Property

        Friend ReadOnly Property boundingBox() As RectangleF
            Get
                Return ImageBounds
            End Get
        End Property

        ''' <summary>
        ''' Width over height of the pixels. The encoded data is made the first time the ratio is
        ''' asked for (in the document's colour space, RGB without a document) and kept for the
        ''' save.
        ''' </summary>
        Friend ReadOnly Property imageRatio() As Single
            Get
                If AspectRatio <= 0 OrElse Single.IsInfinity(AspectRatio) OrElse Single.IsNaN(AspectRatio) Then
                    If m_imageData Is Nothing Then
                        If m_document IsNot Nothing Then
                            CreateImageData(m_document)
                        Else
                            m_imageData = GetImageData(Global.GARSALIX.Components.PDF4NET.ColorSpace.RGB)
                        End If
                    End If
                    If AspectRatio <= 0 AndAlso m_imageData IsNot Nothing AndAlso m_imageData.Height > 0 Then
                        AspectRatio = CSng(m_imageData.Width) / CSng(m_imageData.Height)
                    End If
                End If
                Return AspectRatio
            End Get
        End Property

        ''' <summary>
        ''' Whether this XObject was made from the same source: the key (a name given by the
        ''' caller), else the file name, the stream or the image object, and the same frame.
        ''' </summary>
        Friend Function IsSameImage(ByVal key As String, ByVal fileName As String, ByVal stream As System.IO.Stream, ByVal image As System.Drawing.Image, ByVal activeFrame As Integer) As Boolean
            If Me.ImageFrame <> activeFrame Then Return False
            If key IsNot Nothing AndAlso key.Length > 0 Then Return key = Me.Name
            If fileName IsNot Nothing AndAlso fileName.Trim().Length > 0 Then
                Return String.Compare(fileName, Me.FileName, StringComparison.OrdinalIgnoreCase) = 0
            End If
            If stream IsNot Nothing Then Return stream Is Me.StreamFile
            If image IsNot Nothing Then Return image Is Me.ImageObject
            Return False
        End Function

    End Class

    ''' <summary>
    ''' An image XObject kept by the document and shared by the pages drawing the same image.
    ''' </summary>
    Friend Class PDFImageStream
        Inherits PDFImageData

        Public Sub New(ByVal document As PDFDocument, ByVal fileName As String, ByVal stream As System.IO.Stream, ByVal image As System.Drawing.Image, ByVal ccittImage As Byte(), ByVal rawImage As Byte(), ByVal rawJpegImage As Byte(), ByVal rawJpxImage As Byte())
            MyBase.New(document, If(fileName, ""), stream, image, ccittImage, rawImage, rawJpegImage, rawJpxImage)
        End Sub

    End Class

    ''' <summary>
    ''' The encoded pixels of an image XObject and the entries of its dictionary.
    ''' </summary>
    Friend Class ImageData
        Friend Width As Integer
        Friend Height As Integer
        Friend BPC As Integer = 8
        Friend Filter As String = ""
        Friend ColorSpace As String = "/DeviceRGB"
        Friend Decode As String = ""
        Friend Params As String = ""
        ''' <summary>Colour-key mask array, e.g. "[255 255 255 255 255 255]", or empty.</summary>
        Friend Mask As String = ""
        Friend Interpolate As Boolean
        ''' <summary>The image is a stencil mask (/ImageMask true, no colour space).</summary>
        Friend ImageMask As Boolean
        ''' <summary>The alpha channel written as the soft mask of the image, or Nothing.</summary>
        Friend SMask As ImageData
        Friend Data As Byte()

        ''' <summary>
        ''' Writes the image as object objectID. maskID is the object number of a stencil mask
        ''' image (/Mask), maskAlphaID of a soft mask image (/SMask); 0 for none. The soft mask
        ''' made from the alpha channel takes the number reserved just before the image
        ''' (PDFImageData.AssignObjectID), objectID - 1.
        ''' </summary>
        Friend Sub SaveObject(ByVal objectID As Integer, ByVal maskID As Integer, ByVal maskAlphaID As Integer, ByVal doc As PDFDocument, ByVal output As System.IO.Stream)
            Dim security As Security.PDFSecurityManager = Nothing
            If doc IsNot Nothing Then security = doc.SecurityManager

            Dim smaskID As Integer = maskAlphaID
            If smaskID = 0 AndAlso SMask IsNot Nothing AndAlso objectID > 1 Then
                smaskID = objectID - 1
                SMask.SaveObject(smaskID, 0, 0, doc, output)
            End If

            Dim bytes As Byte() = Data
            If bytes Is Nothing Then bytes = New Byte() {}
            bytes = Util.PDFUtil.EncryptBytes(security, objectID, 0, bytes)

            Dim sb As New StringBuilder(256)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<</Type /XObject" & vbLf & "/Subtype /Image" & vbLf & "/Width {1}" & vbLf & "/Height {2}" & vbLf & "/BitsPerComponent {3}" & vbLf, objectID, Width, Height, BPC)
            If Filter IsNot Nothing AndAlso Filter.Length > 0 Then sb.AppendFormat("/Filter {0}" & vbLf, Filter)
            If Params IsNot Nothing AndAlso Params.Length > 0 Then sb.AppendFormat("/DecodeParms {0}" & vbLf, Params)
            If ImageMask Then
                sb.Append("/ImageMask true" & vbLf)
            ElseIf ColorSpace IsNot Nothing AndAlso ColorSpace.Length > 0 Then
                sb.AppendFormat("/ColorSpace {0}" & vbLf, ColorSpace)
            End If
            If Decode IsNot Nothing AndAlso Decode.Length > 0 Then sb.AppendFormat("/Decode {0}" & vbLf, Decode)
            If Interpolate Then sb.Append("/Interpolate true" & vbLf)
            If smaskID > 0 Then
                sb.AppendFormat("/SMask {0} 0 R" & vbLf, smaskID)
            ElseIf maskID > 0 Then
                sb.AppendFormat("/Mask {0} 0 R" & vbLf, maskID)
            ElseIf Mask IsNot Nothing AndAlso Mask.Length > 0 Then
                sb.AppendFormat("/Mask {0}" & vbLf, Mask)
            End If
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Length {0}" & vbLf & ">>" & vbLf & "stream" & vbLf, bytes.Length)

            Dim start As Long = output.Position
            Dim head As Byte() = Encoding.ASCII.GetBytes(sb.ToString())
            output.Write(head, 0, head.Length)
            output.Write(bytes, 0, bytes.Length)
            Dim tail As Byte() = Encoding.ASCII.GetBytes(vbLf & "endstream" & vbLf & "endobj" & vbLf)
            output.Write(tail, 0, tail.Length)
            If doc IsNot Nothing Then doc.UpdateCrossRefList(objectID, output.Position - start)
        End Sub
    End Class

    ''' <summary>
    ''' Encryption of image data for its object.
    ''' </summary>
    Friend NotInheritable Class PDFEncryptionManager
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The data encrypted for object objectNumber, or the data itself without a security
        ''' manager.
        ''' </summary>
        Friend Shared Function Encrypt(ByVal securityManager As Security.PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As Byte()
            Return Util.PDFUtil.EncryptBytes(securityManager, objectNumber, generation, data)
        End Function

        ''' <summary>
        ''' The data Flate-compressed (it is declared /FlateDecode), then encrypted for object
        ''' objectNumber when a security manager is given.
        ''' </summary>
        Friend Shared Function Encrypt(ByVal data As Byte(), ByVal securityManager As Security.PDFSecurityManager, ByVal objectNumber As Integer) As Byte()
            Return Util.PDFUtil.EncryptBytes(data, securityManager, objectNumber)
        End Function
    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
    Partial Public Class PDFImageMask
        Private m_imageRef As PDFImageData

        ''' <summary>
        ''' The image XObject made for the mask when the masked image was drawn.
        ''' </summary>
        Friend Property ImageRef() As PDFImageData
            Get
                Return m_imageRef
            End Get
            Set(ByVal value As PDFImageData)
                m_imageRef = value
            End Set
        End Property
    End Class
End Namespace
