Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' A font of an imported page, copied with its descriptor, widths and font file.
    ''' </summary>
    Friend Class PDFFontObject
        Inherits PDFImportedStream

        ''' <summary>
        ''' The /BaseFont name, as "/Helvetica".
        ''' </summary>
        Friend ReadOnly Property FontName() As String
            Get
                Return Me.GetName("/BaseFont")
            End Get
        End Property

        ''' <summary>
        ''' The /Subtype, as "/TrueType" or "/Type1".
        ''' </summary>
        Friend ReadOnly Property FontType() As String
            Get
                Return Me.GetName("/Subtype")
            End Get
        End Property

        ''' <summary>
        ''' The font file entry of the font descriptor (/FontFile2 for TrueType, /FontFile for
        ''' Type 1, else /FontFile3); Nothing when the font has no descriptor of its own.
        ''' </summary>
        Friend ReadOnly Property FontData() As PDFImportedPart
            Get
                Dim descriptor As PDFImportedStream = TryCast(Me.GetChild("/FontDescriptor"), PDFImportedStream)
                If descriptor Is Nothing Then Return Nothing
                For Each key As String In New String() {"/FontFile2", "/FontFile", "/FontFile3"}
                    If descriptor.GetChild(key) IsNot Nothing Then Return New PDFImportedPart(descriptor, key)
                Next
                Select Case Me.FontType
                    Case "/TrueType"
                        Return New PDFImportedPart(descriptor, "/FontFile2")
                    Case "/Type1", "/MMType1"
                        Return New PDFImportedPart(descriptor, "/FontFile")
                End Select
                Return New PDFImportedPart(descriptor, "/FontFile3")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An XObject of an imported page: an image or a form, copied with what it uses.
    ''' </summary>
    Friend Class PDFXObjectStream
        Inherits PDFImportedStream

        ''' <summary>
        ''' "/Image", "/Form" or "/PS".
        ''' </summary>
        Friend ReadOnly Property Subtype() As String
            Get
                Return Me.GetName("/Subtype")
            End Get
        End Property

        ''' <summary>
        ''' The stream's dictionary as its bytes (Buffer.Contents).
        ''' </summary>
        Friend ReadOnly Property InfoDict() As PDFImportedPart
            Get
                If Me.Body Is Nothing Then Return Nothing
                Dim dictionary As New PDFImportedStream()
                dictionary.Contents = Me.Body
                Dim holder As New PDFImportedStream()
                holder.SetChild("/Dictionary", dictionary)
                Return New PDFImportedPart(holder, "/Dictionary")
            End Get
        End Property

        ''' <summary>
        ''' Makes this XObject an image of the picture given: its pixels, 8 bits a component, in
        ''' the document's color space (RGB, gray or CMYK), Flate-compressed.
        ''' </summary>
        Friend Sub LoadImage(ByVal image As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFImage, ByVal colorSpace As ColorSpace)
            Dim picture As Bitmap = image.bitmap
            If picture Is Nothing AndAlso image.stream IsNot Nothing Then
                image.stream.Position = 0
                picture = New Bitmap(image.stream)
            End If
            If picture Is Nothing AndAlso image.FileName IsNot Nothing AndAlso image.FileName.Length > 0 Then
                picture = New Bitmap(image.FileName)
            End If
            If picture Is Nothing Then
                Throw New ArgumentException("The image has no picture to take.", "image")
            End If

            Dim components As Integer = 3
            Dim spaceName As String = "/DeviceRGB"
            If colorSpace = ColorSpace.Grayscale Then
                components = 1
                spaceName = "/DeviceGray"
            ElseIf colorSpace = ColorSpace.CMYK Then
                components = 4
                spaceName = "/DeviceCMYK"
            End If

            Dim pixels(picture.Width * picture.Height * components - 1) As Byte
            Dim p As Integer = 0
            For y As Integer = 0 To picture.Height - 1
                For x As Integer = 0 To picture.Width - 1
                    Dim c As Color = picture.GetPixel(x, y)
                    Select Case components
                        Case 1
                            pixels(p) = CByte(Math.Round(0.299 * c.R + 0.587 * c.G + 0.114 * c.B))
                        Case 3
                            pixels(p) = c.R
                            pixels(p + 1) = c.G
                            pixels(p + 2) = c.B
                        Case 4
                            Dim k As Integer = 255 - Math.Max(c.R, Math.Max(c.G, c.B))
                            Dim rest As Integer = 255 - k
                            pixels(p) = CByte(If(rest = 0, 0, (rest - c.R) * 255 \ rest))
                            pixels(p + 1) = CByte(If(rest = 0, 0, (rest - c.G) * 255 \ rest))
                            pixels(p + 2) = CByte(If(rest = 0, 0, (rest - c.B) * 255 \ rest))
                            pixels(p + 3) = CByte(k)
                    End Select
                    p += components
                Next
            Next

            Dim dictionary As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, _
                "<</Type /XObject /Subtype /Image /Width {0} /Height {1} /ColorSpace {2} /BitsPerComponent 8 /Filter /FlateDecode>>", _
                picture.Width, picture.Height, spaceName)
            Me.Load(Nothing, -1, Encoding.ASCII.GetBytes(dictionary), Util.PDFUtil.EncryptBytes(pixels, Nothing, 0))
        End Sub

    End Class

    ''' <summary>
    ''' A graphics state parameter dictionary (/ExtGState) of an imported page.
    ''' </summary>
    Friend Class PDFGraphicsState
        Inherits PDFImportedStream

        ''' <summary>The transfer functions of /TR2.</summary>
        Friend ReadOnly Property Functions() As PDFImportedPart
            Get
                Return Me.GetPart("/TR2")
            End Get
        End Property

        Friend ReadOnly Property BlendMode() As PDFImportedPart
            Get
                Return Me.GetPart("/BM")
            End Get
        End Property

        Friend ReadOnly Property Font() As PDFImportedPart
            Get
                Return Me.GetPart("/Font")
            End Get
        End Property

        Friend ReadOnly Property SoftMask() As PDFImportedPart
            Get
                Return Me.GetPart("/SMask")
            End Get
        End Property

        Friend ReadOnly Property Halftone() As PDFImportedPart
            Get
                Return Me.GetPart("/HT")
            End Get
        End Property

        ''' <summary>The transfer functions of /TR.</summary>
        Friend ReadOnly Property TransferFunctions() As PDFImportedPart
            Get
                Return Me.GetPart("/TR")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A color space of an imported page, copied whole: a family name or an array such as
    ''' [/ICCBased 5 0 R], [/Indexed /DeviceRGB 255 6 0 R] or [/Separation /Spot /DeviceCMYK f].
    ''' </summary>
    Friend Class PDFImportedColorSpace
        Inherits PDFImportedStream

        Friend ReadOnly Property Family() As String
            Get
                Dim first As Byte() = Me.GetElement(0)
                If first Is Nothing Then
                    If Me.Body Is Nothing Then Return ""
                    Return Encoding.ASCII.GetString(Me.Body).Trim()
                End If
                Return Encoding.ASCII.GetString(first).Trim()
            End Get
        End Property

        ''' <summary>
        ''' The space the colors fall back on: the base of /Indexed, the alternate of
        ''' /Separation and /DeviceN, the /Alternate of the ICC profile; Nothing for the others.
        ''' </summary>
        Friend ReadOnly Property AlternativeColorSpace() As PDFImportedPart
            Get
                Select Case Me.Family
                    Case "/Indexed", "/I"
                        Return New PDFImportedPart(Me, 1)
                    Case "/Separation", "/DeviceN"
                        Return New PDFImportedPart(Me, 2)
                    Case "/ICCBased"
                        Dim profile As PDFImportedStream = TryCast(Me.GetElementChild(1), PDFImportedStream)
                        If profile IsNot Nothing Then Return profile.GetPart("/Alternate")
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The tint transform of /Separation and /DeviceN; Nothing for the others.
        ''' </summary>
        Friend ReadOnly Property Tint() As PDFImportedPart
            Get
                Select Case Me.Family
                    Case "/Separation", "/DeviceN"
                        Return New PDFImportedPart(Me, 3)
                End Select
                Return Nothing
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A pattern of an imported page: a tiling pattern with its content stream, or a shading
    ''' pattern.
    ''' </summary>
    Friend Class PDFArtificialTiling
        Inherits PDFImportedStream

        ''' <summary>
        ''' The shading of a shading pattern when it is an object of its own (Buffer.Contents);
        ''' Nothing otherwise.
        ''' </summary>
        Friend ReadOnly Property SColorspace() As PDFImportedPart
            Get
                If TypeOf Me.GetChild("/Shading") Is PDFImportedStream Then Return Me.GetPart("/Shading")
                Return Nothing
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An optional content group (/Type /OCG, a layer) named in the /Properties of an imported
    ''' page.
    ''' </summary>
    Friend Class PDFImportedLayer
        Inherits PDFImportedStream

        ''' <summary>
        ''' The layer's /Name as text.
        ''' </summary>
        Friend ReadOnly Property Name() As String
            Get
                Dim value As Byte() = Me.GetEntry("/Name")
                If value Is Nothing Then Return ""
                Return Global.PdfCore.PdfUtils.DecodeText(Global.PdfCore.PdfUtils.DecodeStringToken(value))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A shading of an imported page.
    ''' </summary>
    Friend Class PDFShading
        Inherits PDFImportedStream

        Friend ReadOnly Property Functions() As PDFImportedPart
            Get
                Return Me.GetPart("/Function")
            End Get
        End Property

    End Class

End Namespace
