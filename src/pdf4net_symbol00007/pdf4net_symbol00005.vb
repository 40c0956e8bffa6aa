Imports System.IO

Namespace pdf4net_symbol00007
Friend Class pdf4net_symbol00005
#Region "members"

    ''' <summary>
    ''' Encoded 1-bit image data. It is decoded directly, or wrapped in a TIFF stream, and its
    ''' length is written as the byte count.
    ''' </summary>
    Private imageData() As Byte
    Private imageWidth As Int32
    Private imageHeight As Int32
    ''' <summary>
    ''' Selects the decoder call and the TIFF compression fields. The default is CCITTG32, with 96
    ''' dpi in both directions.
    ''' </summary>
    Private compressionType As Global.pdf4net_symbol000021.pdf4net_symbol00007
    ''' <summary>
    ''' When true, the TIFF photometric field is written as 1, otherwise 0.
    ''' </summary>
    Private blackIsZeroValue As Boolean
    ''' <summary>
    ''' Passed to the G4 decoder call. When false with G4 compression, direct decoding is skipped
    ''' entirely.
    ''' </summary>
    Private byteAlignValue As Boolean
    Private xResolutionValue As Int32
    Private yResolutionValue As Int32


#End Region  'members

    Public Sub New()
        Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG32
        Me.xResolutionValue = 96
        Me.yResolutionValue = 96
    End Sub

#Region "Properties"

    Public Property Data() As Byte()
        Get
            Return Me.imageData
        End Get
        Set(ByVal value As Byte())
            Me.imageData = value
        End Set
    End Property

    Public Property Width() As Int32
        Get
            Return Me.imageWidth
        End Get
        Set(ByVal value As Int32)
            Me.imageWidth = value
        End Set
    End Property

    Public Property Height() As Int32
        Get
            Return Me.imageHeight
        End Get
        Set(ByVal value As Int32)
            Me.imageHeight = value
        End Set
    End Property

    Public Property Compression() As Global.pdf4net_symbol000021.pdf4net_symbol00007
        Get
            Return Me.compressionType
        End Get
        Set(ByVal value As Global.pdf4net_symbol000021.pdf4net_symbol00007)
            Me.compressionType = value
        End Set
    End Property

    Public Property BlackIsZero() As Boolean
        Get
            Return Me.blackIsZeroValue
        End Get
        Set(ByVal value As Boolean)
            Me.blackIsZeroValue = value
        End Set
    End Property

    Public Property ByteAlign() As Boolean
        Get
            Return Me.byteAlignValue
        End Get
        Set(ByVal value As Boolean)
            Me.byteAlignValue = value
        End Set
    End Property

    Public Property XResolution() As Int32
        Get
            Return Me.xResolutionValue
        End Get
        Set(ByVal value As Int32)
            Me.xResolutionValue = value
        End Set
    End Property

    Public Property YResolution() As Int32
        Get
            Return Me.yResolutionValue
        End Get
        Set(ByVal value As Int32)
            Me.yResolutionValue = value
        End Set
    End Property

#End Region  'Properties

    ''' <summary>
    ''' Direct decoding is tried first, except for unaligned G4 data. If it isn't attempted, or the
    ''' decoder throws the caught exception type before a bitmap exists, the data is wrapped as TIFF
    ''' in the given stream and loaded through GDI+.
    ''' </summary>
    Public Function pdf4net_symbol00001(ByVal stream As MemoryStream) As Bitmap
        Dim bitmap As Bitmap = Nothing

        If Me.byteAlignValue OrElse Me.compressionType <> Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG4 Then

            Try
                ' One bit per pixel, with rows rounded up to whole bytes: a width of 10 gives 2
                ' bytes per row.
                Dim image As Byte() = New Byte((Me.imageWidth + 7) \ 8 * Me.imageHeight - 1) {}
                Dim decoder As New Global.pdf4net_symbol00006.pdf4net_symbol00009(1, Me.imageWidth, Me.imageHeight)
                If Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG4 Then
                    decoder.pdf4net_symbol00001(image, Me.imageData, 0, Me.imageHeight, 0L, Me.byteAlignValue)
                Else
                    If Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG31 Then
                        decoder.pdf4net_symbol00001(image, Me.imageData, 0, Me.imageHeight)
                    Else
                        ' The final argument 5 equals the option value egv writes for CCITTG32.
                        decoder.pdf4net_symbol00001(image, Me.imageData, 0, Me.imageHeight, 5L)
                    End If
                End If

                Dim rowBytes As Int32 = (Me.imageWidth + 7) \ 8
                ' GDI+ bitmap rows are padded to a multiple of 4 bytes. Example: a width of 100
                ' gives 13 bytes per row and a stride of 16, so each row is copied into its padded
                ' slot.
                Dim stride As Int32 = (rowBytes + 3) \ 4 * 4
                If stride <> rowBytes \ 4 Then
                    Dim padded As Byte() = New Byte(stride * Me.imageHeight - 1) {}

                    For row As Int32 = 0 To Me.imageHeight - 1
                        Array.Copy(image, row * rowBytes, padded, row * stride, rowBytes)
                    Next

                    image = padded
                End If

                bitmap = New Bitmap(Me.imageWidth, Me.imageHeight, Imaging.PixelFormat.Format1bppIndexed)
                Dim bits As Imaging.BitmapData = bitmap.LockBits(New Rectangle(0, 0, Me.imageWidth, Me.imageHeight), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format1bppIndexed)
                Runtime.InteropServices.Marshal.Copy(image, 0, bits.Scan0, image.Length)
                bitmap.UnlockBits(bits)
                ' Swapping the two palette entries inverts how 0 and 1 bits are displayed.
                Dim palette As Imaging.ColorPalette = bitmap.Palette
                Dim first As Color = palette.Entries(0)
                palette.Entries(0) = palette.Entries(1)
                palette.Entries(1) = first
                bitmap.Palette = palette
            Catch ex As Global.pdf4net_symbol000031.pdf4net_symbol00008
            End Try
        End If

        If bitmap Is Nothing Then
            ' The TIFF is written starting at the stream's current position, and the position is
            ' restored so GDI+ reads from the header.
            Dim start As Long = stream.Position
            Me.egv(stream)
            stream.Position = start
            bitmap = New Bitmap(stream)
            Dim palette As Imaging.ColorPalette = bitmap.Palette
            ' The pixels are copied out and the stream-backed bitmap is disposed. GDI+ needs the
            ' source stream for the life of such a bitmap, so copying makes the returned bitmap
            ' independent of the stream.
            Dim bits As Imaging.BitmapData = bitmap.LockBits(New Rectangle(0, 0, Me.imageWidth, Me.imageHeight), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format1bppIndexed)
            Dim data As Byte() = New Byte((bits.Stride * Me.imageHeight) - 1) {}
            Runtime.InteropServices.Marshal.Copy(bits.Scan0, data, 0, data.Length)
            bitmap.UnlockBits(bits)
            bitmap.Dispose()
            bitmap = New Bitmap(Me.imageWidth, Me.imageHeight, Imaging.PixelFormat.Format1bppIndexed)
            bits = bitmap.LockBits(New Rectangle(0, 0, Me.imageWidth, Me.imageHeight), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format1bppIndexed)
            Runtime.InteropServices.Marshal.Copy(data, 0, bits.Scan0, data.Length)
            bitmap.UnlockBits(bits)
            ' The palette of the loaded image is kept, so its black and white mapping carries
            ' over.
            bitmap.Palette = palette
        End If

        Return bitmap

    End Function


#Region "private area"


    ''' <summary>
    ''' Writes a single-strip TIFF: the 8-byte header, 15 directory entries of 12 bytes each, a zero
    ''' next-directory offset, two resolution rationals, and then the data. The offsets follow from
    ''' this layout: 8 + 2 + 180 + 4 = 194 for the x resolution, 202 for the y resolution, and 210
    ''' for the data.
    ''' </summary>
    Public Sub egv(ByVal ms As MemoryStream)
        Dim bw As New BinaryWriter(ms)
        Dim t4Options As Int32 = 0
        Dim compression As Int32 = 4

        ' Both G3 variants use compression 3 with an option value of 4, plus 1 for CCITTG32.
        ' Anything else is written as compression 4 with options 0.
        If Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG31 OrElse Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG32 Then
            compression = 3
            t4Options = 4
            If Me.compressionType = Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG32 Then t4Options += 1
        End If

        bw.Write(CShort(18761))
        bw.Write(CShort(42))
        bw.Write(8)
        bw.Write(CShort(15))
        ' Width, height and data length are the only entries taken from the properties. The
        ' rows-per-strip entry equals the height, so the whole image is one strip.
        Me.pdf4net_symbol00001(bw, CShort(256), CShort(4), Me.imageWidth)
        Me.pdf4net_symbol00001(bw, CShort(257), CShort(4), Me.imageHeight)
        Me.pdf4net_symbol00001(bw, CShort(258), CShort(3), 1)
        Me.pdf4net_symbol00001(bw, CShort(259), CShort(3), compression)
        Me.pdf4net_symbol00001(bw, CShort(262), CShort(3), If(Me.blackIsZeroValue, 1, 0))
        Me.pdf4net_symbol00001(bw, CShort(266), CShort(3), 1)
        Me.pdf4net_symbol00001(bw, CShort(273), CShort(4), 210)
        Me.pdf4net_symbol00001(bw, CShort(277), CShort(3), 1)
        Me.pdf4net_symbol00001(bw, CShort(278), CShort(4), Me.imageHeight)
        Me.pdf4net_symbol00001(bw, CShort(279), CShort(4), Me.imageData.Length)
        Me.pdf4net_symbol00001(bw, CShort(282), CShort(5), 194)
        Me.pdf4net_symbol00001(bw, CShort(283), CShort(5), 202)
        Me.pdf4net_symbol00001(bw, CShort(292), CShort(4), t4Options)
        Me.pdf4net_symbol00001(bw, CShort(293), CShort(4), 0)
        Me.pdf4net_symbol00001(bw, CShort(296), CShort(3), 2)
        ' A zero offset ends the directory chain. The two resolutions follow as numerator/1 pairs
        ' at offsets 194 and 202.
        bw.Write(0)
        bw.Write(Me.xResolutionValue)
        bw.Write(1)
        bw.Write(Me.yResolutionValue)
        bw.Write(1)
        ' The data lands at offset 210, matching the strip offset entry.
        bw.Write(Me.imageData)
        Return

    End Sub

    ''' <summary>
    ''' Each entry is a tag, a type, a count of 1 and a 4-byte value, 12 bytes in all. For
    ''' short-typed entries, little-endian order puts the value in the first two bytes.
    ''' </summary>
    Private Sub pdf4net_symbol00001(ByVal bw As BinaryWriter, ByVal tag As Int16, ByVal type As Int16, ByVal data As Int32)
        bw.Write(tag)
        bw.Write(type)
        bw.Write(1)
        bw.Write(data)
        Return

    End Sub


#End Region  'private area



End Class

End Namespace
