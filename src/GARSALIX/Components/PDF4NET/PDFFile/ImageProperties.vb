Imports System.IO
Imports System.Drawing.Imaging
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' Turns an imported image XObject into a Bitmap: JPEG data (DCTDecode) as it is, and
    ''' 8-bit gray, RGB or CMYK samples after the other filters. Other images (bit depths,
    ''' palettes, JPEG 2000, CCITT, JBIG2) give Nothing.
    ''' </summary>
    Friend Class ImageProperties

        Private m_image As PDFXObjectStream

        Friend Sub New(ByVal image As PDFXObjectStream)
            m_image = image
        End Sub

        ''' <summary>
        ''' The picture of the image; hasAlpha is set when the image has a soft mask, which the
        ''' picture does not take over.
        ''' </summary>
        Friend Function GetImage(ByRef hasAlpha As Boolean, ByVal transparentMask As Boolean) As Bitmap
            hasAlpha = m_image.GetEntry("/SMask") IsNot Nothing
            If m_image.Contents Is Nothing Then Return Nothing
            Dim filter As String = m_image.Filter
            If filter.Contains("/DCT") Then
                ' JPEG data behind other filters is not read.
                If Not (filter = "/DCTDecode" OrElse filter = "/DCT" OrElse filter = "[/DCTDecode]") Then Return Nothing
                Using stream As New MemoryStream(m_image.Contents)
                    Return New Bitmap(Image.FromStream(stream))
                End Using
            End If

            Dim width As Integer = ReadInteger("/Width")
            Dim height As Integer = ReadInteger("/Height")
            Dim bits As Integer = ReadInteger("/BitsPerComponent")
            Dim components As Integer = ColorComponents()
            If width <= 0 OrElse height <= 0 OrElse bits <> 8 OrElse components = 0 Then Return Nothing

            Dim samples As Byte() = m_image.Contents
            If filter.Length > 0 Then
                samples = PDFObjectsFunctions.DecodeFilters(samples, m_image.GetEntry("/Filter"), m_image.GetEntry("/DecodeParms"), m_image.SourceFile)
            End If
            If samples Is Nothing OrElse samples.Length < width * height * components Then Return Nothing

            Dim picture As New Bitmap(width, height, PixelFormat.Format24bppRgb)
            Dim p As Integer = 0
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    Select Case components
                        Case 1
                            picture.SetPixel(x, y, Color.FromArgb(samples(p), samples(p), samples(p)))
                        Case 3
                            picture.SetPixel(x, y, Color.FromArgb(samples(p), samples(p + 1), samples(p + 2)))
                        Case 4
                            Dim k As Integer = samples(p + 3)
                            picture.SetPixel(x, y, Color.FromArgb((255 - samples(p)) * (255 - k) \ 255, (255 - samples(p + 1)) * (255 - k) \ 255, (255 - samples(p + 2)) * (255 - k) \ 255))
                    End Select
                    p += components
                Next
            Next
            Return picture
        End Function

        Private Function ReadInteger(ByVal key As String) As Integer
            Dim value As Byte() = m_image.GetEntry(key)
            If value Is Nothing OrElse PDFParser.GetTokenType(value) <> pdf4net_symbol00006.PdfTokenType.Number Then Return 0
            Return PDFParser.ParseInteger(value)
        End Function

        ''' <summary>
        ''' Components a sample of the image's color space: 1, 3 or 4, through the alternate of
        ''' an ICC profile (its /N); 0 for the spaces not read here.
        ''' </summary>
        Private Function ColorComponents() As Integer
            Select Case m_image.GetName("/ColorSpace")
                Case "/DeviceGray", "/G", "/CalGray"
                    Return 1
                Case "/DeviceRGB", "/RGB", "/CalRGB"
                    Return 3
                Case "/DeviceCMYK", "/CMYK"
                    Return 4
            End Select
            Dim space As PDFImportedStream = TryCast(m_image.GetChild("/ColorSpace"), PDFImportedStream)
            If space IsNot Nothing Then
                Dim family As Byte() = space.GetElement(0)
                Dim profile As PDFImportedStream = TryCast(space.GetElementChild(1), PDFImportedStream)
                If family IsNot Nothing AndAlso System.Text.Encoding.ASCII.GetString(family).Trim() = "/ICCBased" AndAlso profile IsNot Nothing Then
                    Dim n As Byte() = profile.GetEntry("/N")
                    If n IsNot Nothing Then Return PDFParser.ParseInteger(n)
                End If
            End If
            Return 0
        End Function

    End Class

End Namespace
