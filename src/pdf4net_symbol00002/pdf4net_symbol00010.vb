Imports System.IO
Imports System.Drawing.Imaging

Namespace pdf4net_symbol00002
    ''' <summary>
    ''' Turns one image object into a GDI+ Bitmap. The public pdf4net_symbol00001 reads the image
    ''' dictionary and runs the filter chain. DCT data goes to GDI+ and CCITT data to the fax
    ''' decoder. All other data becomes a BGRA buffer through DecodePixels and the *ToBgra helpers.
    ''' Masks then set alpha. An instance holds the memory stream behind a JPEG-decoded bitmap, so
    ''' it should be disposed only after that bitmap is no longer used.
    ''' </summary>
    Friend Class pdf4net_symbol00010
        Implements IDisposable

#Region "Members"
        ''' <summary>
        ''' Set once Dispose has run, so a second call does nothing.
        ''' </summary>
        Private disposed As [Boolean]
        ''' <summary>
        ''' Backing stream for the bitmap built by the DCT or fax path. It is replaced on each call
        ''' of pdf4net_symbol00001 and closed by Dispose. GDI+ can keep reading an Image.FromStream
        ''' bitmap from its stream for the bitmap's lifetime, so closing it early can break later
        ''' use of that bitmap.
        ''' </summary>
        Private imageStream As MemoryStream
        ''' <summary>
        ''' The image object whose dictionary and stream bytes every instance method reads; it is
        ''' set only by the constructor.
        ''' </summary>
        Private imageObject As Global.pdf4net_symbol000051.pdf4net_symbol00008
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Only stores the image object; no decoding happens until pdf4net_symbol00001 is called.
        ''' </summary>
        Public Sub New(ByVal xObjectImage As Global.pdf4net_symbol000051.pdf4net_symbol00008)
            imageObject = xObjectImage
            disposed = False
        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Closes and drops the stream held for the last decoded bitmap; repeated calls are ignored
        ''' through the disposed flag. Bitmaps already returned to callers are not disposed here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not disposed Then
                If imageStream IsNot Nothing Then
                    imageStream.Close()
                    imageStream = Nothing
                End If
                disposed = True
            End If
        End Sub

        ''' <summary>
        ''' Decodes the image into a Bitmap and reports through isImageMask whether /ImageMask was
        ''' set. JPX and JBIG2 images give Nothing. DCT and CCITT data build the bitmap directly;
        ''' any other data passes through its filters in order and then through DecodePixels into a
        ''' 32bpp ARGB bitmap. transparentMask only matters for fax-coded image masks, where it
        ''' makes the background palette entry fully transparent.
        ''' </summary>
        Public Function pdf4net_symbol00001(<System.Runtime.InteropServices.Out()> ByRef isImageMask As Boolean, ByVal transparentMask As Boolean) As Bitmap
            ' Get info bits from xObjectImage stream dictionary
            isImageMask = imageObject.pdf4net_symbol00004().aof("/ImageMask", False)
            ' Falls back to 8 bits per sample; this value only scales color-key mask values and is
            ' passed on to DecodePixels.
            Dim bitsPerComponent As Integer = imageObject.pdf4net_symbol00004().aof("/BitsPerComponent", 8)
            ' Read here as one string for the JPX/JBIG2 test; when /Filter is an array, the loop
            ' below collects each entry instead.
            Dim filter As String = imageObject.pdf4net_symbol00004().aof("/Filter", "")

            ' If this is a jpx image, return Nothing
            If filter.IndexOf("/JPXDecode") <> -1 OrElse filter.IndexOf("/JBIG2Decode") <> -1 Then
                ' Callers must handle a Nothing result for these two filters; no bitmap or stream
                ' is created.
                Return Nothing
            End If

            ' Collect all filters
            Dim filters As New ArrayList()
            ' A filter array yields its entries in their listed order, which is the order the loop
            ' applies them; a single filter becomes a one-entry list.
            Dim filterArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/Filter"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            If filterArray IsNot Nothing Then
                For filterPos As Integer = 0 To filterArray.pdf4net_symbol00002().Count - 1
                    filters.Add(filterArray.pdf4net_symbol00002()(filterPos).ToString())
                Next
            Else
                filters.Add(filter)
            End If

            ' Stays Nothing unless the DCT or fax branch builds a bitmap; that Nothing is what
            ' triggers decoding of raw samples after the loop.
            Dim result As Bitmap = Nothing
            ' Width and height fall back to 0 and size every buffer and the final bitmap, so they
            ' must come from the dictionary for a usable result.
            Dim width As Integer = imageObject.pdf4net_symbol00004().aof("/Width", 0)
            Dim height As Integer = imageObject.pdf4net_symbol00004().aof("/Height", 0)
            ' Built from the /ColorSpace entry; its name picks the default decode array and the
            ' color-key mask layout, and its type decides whether JPEG output is recolored.
            Dim colorSpace As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", TryCast(imageObject.pdf4net_symbol00004().aof()("/ColorSpace"), Global.pdf4net_symbol00008.pdf4net_symbol000011))

            ' Get decode array or create default
            Dim decode As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/Decode"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            ' When /Decode is absent, a default of [0 1] per component is built from the color
            ' space name: six values for the RGB-like names, eight for DeviceCMYK, and two for
            ' gray, for Separation, Indexed and DeviceN, and for a missing color space. Every
            ' default starts with 0, so invert below can only become True through an explicit
            ' /Decode.
            If decode Is Nothing Then
                If colorSpace IsNot Nothing Then
                    If colorSpace.pdf4net_symbol00004() = "/DeviceRGB" OrElse colorSpace.pdf4net_symbol00004() = "/CalRGB" OrElse colorSpace.pdf4net_symbol00004() = "/ICCBased" OrElse colorSpace.pdf4net_symbol00004() = "/Lab" Then
                        decode = New Global.pdf4net_symbol000051.pdf4net_symbol00005(New Single() {0.0F, 1.0F, 0.0F, 1.0F, 0.0F, 1.0F})
                    End If
                    If colorSpace.pdf4net_symbol00004() = "/DeviceCMYK" Then
                        decode = New Global.pdf4net_symbol000051.pdf4net_symbol00005(New Single() {0.0F, 1.0F, 0.0F, 1.0F, 0.0F, 1.0F, 0.0F, 1.0F})
                    End If
                    If colorSpace.pdf4net_symbol00004() = "/DeviceGray" OrElse colorSpace.pdf4net_symbol00004() = "/CalGray" Then
                        ' New Single(1) makes two zero-filled entries, so setting only index 1
                        ' gives [0 1].
                        Dim grayDecode As Single() = New Single(1) {}
                        grayDecode(1) = 1.0F
                        decode = New Global.pdf4net_symbol000051.pdf4net_symbol00005(grayDecode)
                    End If
                    If colorSpace.pdf4net_symbol00004() = "/Separation" OrElse colorSpace.pdf4net_symbol00004() = "/Indexed" OrElse colorSpace.pdf4net_symbol00004() = "/DeviceN" Then
                        Dim singleDecode As Single() = New Single(1) {}
                        singleDecode(1) = 1.0F
                        decode = New Global.pdf4net_symbol000051.pdf4net_symbol00005(singleDecode)
                    End If
                Else
                    ' Same two-value [0 1] default when no color space object could be built.
                    Dim defaultDecode = New [Single](1) {}
                    defaultDecode(1) = 1.0F
                    decode = New Global.pdf4net_symbol000051.pdf4net_symbol00005(defaultDecode)
                End If
            End If

            ' Seems Acrobat just checks first value of decode array to see if it's 1; then inverts everything
            Dim decodeValues As Single() = decode.ebm()
            ' Only the first decode value is checked: /Decode [1 0] sets invert to True, while [0
            ' 1 1 0] leaves it False. invert reaches only the Separation converter; the fax branch
            ' reads the first decode entry again itself.
            Dim invert As [Boolean] = (decodeValues(0) = 1.0F)

            ' Get color masks array if specified
            Dim maskMin As Global.pdf4net_symbol000021.pdf4net_symbol000031 = Nothing
            Dim maskMax As Global.pdf4net_symbol000021.pdf4net_symbol000031 = Nothing
            Dim colorKeyMask As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/Mask"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            If colorKeyMask IsNot Nothing Then
                ' Largest sample value for the bit depth, used to turn raw mask values into 0..1
                ' fractions. With 8 bits it is (1 << 8) - 1 = 255, so a /Mask entry of 51 becomes
                ' 0.2.
                Dim maxValue As Single = CSng((1 << bitsPerComponent) - 1)
                Dim maskValues() As Single = colorKeyMask.ebm()
                If colorSpace.pdf4net_symbol00004() = "/DeviceGray" AndAlso maskValues.Length = 2 Then
                    maskMin = New Global.pdf4net_symbol000031.pdf4net_symbol00006(maskValues(0) / maxValue)
                    maskMax = New Global.pdf4net_symbol000031.pdf4net_symbol00006(maskValues(1) / maxValue)
                End If
                If colorSpace.pdf4net_symbol00004() = "/DeviceRGB" AndAlso maskValues.Length = 6 Then
                    ' The array holds a min/max pair per component, so even indexes are minima and
                    ' odd indexes are maxima. For example, [10 20 30 40 50 60] gives a minimum of
                    ' (10, 30, 50)/255 and a maximum of (20, 40, 60)/255.
                    maskMin = New Global.pdf4net_symbol00004.ae(maskValues(0) / maxValue, maskValues(2) / maxValue, maskValues(4) / maxValue)
                    maskMax = New Global.pdf4net_symbol00004.ae(maskValues(1) / maxValue, maskValues(3) / maxValue, maskValues(5) / maxValue)
                End If
                If colorSpace.pdf4net_symbol00004() = "/DeviceCMYK" AndAlso maskValues.Length = 8 Then
                    maskMin = New pdf4net_symbol00009(maskValues(0) / maxValue, maskValues(2) / maxValue, maskValues(4) / maxValue, maskValues(6) / maxValue)
                    maskMax = New pdf4net_symbol00009(maskValues(1) / maxValue, maskValues(3) / maxValue, maskValues(5) / maxValue, maskValues(7) / maxValue)
                End If
            End If

            ' Check for SMask - used for transparency
            Dim softMask As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(imageObject.pdf4net_symbol00004().aof()("/SMask"), Global.pdf4net_symbol000051.pdf4net_symbol00008)

            ' Check for Masks - used for transparency
            Dim stencilMask As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(imageObject.pdf4net_symbol00004().aof()("/Mask"), Global.pdf4net_symbol000051.pdf4net_symbol00008)

            ' Get decode parameters if specified
            Dim decodeParms As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/DecodeParms"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            ' /DecodeParms may be an array, a dictionary or a stream. The last two are wrapped in
            ' a one-entry array, so the filter loop can always look up parameters by filter
            ' position.
            If decodeParms Is Nothing Then
                Dim decodeParmsDictionary As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(imageObject.pdf4net_symbol00004().aof()("/DecodeParms"), Global.pdf4net_symbol00001.pdf4net_symbol00002)

                If decodeParmsDictionary Is Nothing Then
                    Dim decodeParmsStream As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(imageObject.pdf4net_symbol00004().aof()("/DecodeParms"), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                    If decodeParmsStream IsNot Nothing Then
                        decodeParmsDictionary = decodeParmsStream.pdf4net_symbol00004()
                    End If
                End If
                If decodeParmsDictionary IsNot Nothing Then
                    decodeParms = New Global.pdf4net_symbol000051.pdf4net_symbol00005()
                    decodeParms.pdf4net_symbol00002().Add(CType(decodeParmsDictionary, Global.pdf4net_symbol00008.pdf4net_symbol000011))
                End If
            End If

            ' Bytes taken from the image object; each non-final filter below replaces this array
            ' with its decoded output.
            Dim data As Byte() = imageObject.pdf4net_symbol00004()
            ' Filters run in list order. The DCT and CCITT branches build the bitmap and leave the
            ' loop with Exit For, so any filter listed after them is not run; the other branches
            ' only transform data.
            For filterIndex As Integer = 0 To filters.Count - 1
                filter = DirectCast(filters(filterIndex), [String])

                ' DCT image (jpeg)
                If filter = "/DCTDecode" Then
                    ' The stream goes into the imageStream field rather than a local variable
                    ' because GDI+ may keep reading it while the bitmap lives. The True argument
                    ' turns on the image's embedded color management.
                    imageStream = New MemoryStream(data)
                    result = DirectCast(System.Drawing.Image.FromStream(imageStream, True), Bitmap)
                    ' Each Apply*ToBitmap call disposes its input and returns a new 32bpp ARGB
                    ' bitmap, so result must be reassigned each time. Both the soft and the
                    ' stencil mask write every alpha byte, so they override transparency set by
                    ' the color key before them.
                    If maskMin IsNot Nothing AndAlso maskMax IsNot Nothing Then
                        result = ApplyColorKeyMaskToBitmap(result, maskMin, maskMax)
                    End If
                    If softMask IsNot Nothing Then
                        result = ApplySoftMaskToBitmap(result, softMask)
                    End If
                    If stencilMask IsNot Nothing Then
                        result = ApplyStencilMaskToBitmap(result, stencilMask)
                    End If
                    ' ConvertColorSpace is skipped for color spaces of type
                    ' pdf4net_symbol000021.pdf4net_symbol00004. It changes only 8bpp indexed and
                    ' 24bpp RGB bitmaps, so after a mask above has produced a 32bpp ARGB bitmap it
                    ' leaves the pixels as they are.
                    Dim specialSpace As Global.pdf4net_symbol000021.pdf4net_symbol00004 = TryCast(colorSpace, Global.pdf4net_symbol000021.pdf4net_symbol00004)
                    If specialSpace Is Nothing Then
                        ConvertColorSpace(result, colorSpace)
                    End If
                    Exit For
                End If

                ' Fax (black and white) image
                If filter = "/CCITTFaxDecode" OrElse filter = "/CCF" Then
                    ' The fax decoder is given the dictionary width and height first, then any
                    ' decode parameters, then the data. Finally it writes a bitmap through a fresh
                    ' stream kept in imageStream.
                    Dim faxDecoder As New Global.pdf4net_symbol00007.pdf4net_symbol00005()
                    faxDecoder.pdf4net_symbol00001(width)
                    faxDecoder.pdf4net_symbol00002(height)
                    Dim faxParms As Global.pdf4net_symbol00001.pdf4net_symbol00002
                    ' Parameters are picked by this filter's position in the list and may be a
                    ' dictionary or a stream whose dictionary is used. With no entry at that
                    ' position, no parameters are passed to the decoder.
                    If decodeParms IsNot Nothing AndAlso decodeParms.pdf4net_symbol00002().Count > filterIndex Then
                        faxParms = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol00001.pdf4net_symbol00002)
                        If faxParms Is Nothing Then
                            faxParms = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol000051.pdf4net_symbol00008).pdf4net_symbol00004()
                        End If
                        ' BlackIs1 and EncodedByteAlign are passed with False as the fallback
                        ' value.
                        faxDecoder.pdf4net_symbol00001(faxParms.aof("/BlackIs1", False))
                        faxDecoder.pdf4net_symbol00002(faxParms.aof("/EncodedByteAlign", False))
                        ' /K selects the coding: any negative value picks CCITTG4, 0 picks
                        ' CCITTG31, and any positive value picks CCITTG32. An absent /K counts as
                        ' 0.
                        Dim kValue As Integer = faxParms.aof("/K", 0)
                        If kValue < 0 Then
                            faxDecoder.pdf4net_symbol00001(Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG4)
                        End If
                        If kValue = 0 Then
                            faxDecoder.pdf4net_symbol00001(Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG31)
                        End If
                        If kValue > 0 Then
                            faxDecoder.pdf4net_symbol00001(Global.pdf4net_symbol000021.pdf4net_symbol00007.CCITTG32)
                        End If
                    End If
                    faxDecoder.pdf4net_symbol00001(data)
                    imageStream = New MemoryStream()
                    result = faxDecoder.pdf4net_symbol00001(imageStream)
                    ' Image.Palette returns a copy, so every edit below goes into this copy and
                    ' takes effect only when it is assigned back to result.Palette at the end.
                    Dim palette As ColorPalette = result.Palette
                    Dim hasPalette = False
                    ' When the color space resolves to pdf4net_symbol00003.ad, its colors replace
                    ' the palette entries one to one: entry e takes color e of that list.
                    If imageObject.pdf4net_symbol00004().aof()("/ColorSpace") IsNot Nothing Then
                        Dim indexedSpace As Global.pdf4net_symbol00003.ad = TryCast(Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", TryCast(imageObject.pdf4net_symbol00004().aof()("/ColorSpace"), Global.pdf4net_symbol00008.pdf4net_symbol000011)), Global.pdf4net_symbol00003.ad)
                        If indexedSpace IsNot Nothing Then
                            Dim indexColors As Color() = indexedSpace.pdf4net_symbol00002()
                            For entry As Integer = 0 To palette.Entries.Length - 1
                                palette.Entries(entry) = indexColors(entry)
                            Next
                            hasPalette = True
                        End If
                    End If
                    ' With a palette taken from the color space, the two entries are swapped.
                    ' Otherwise a fixed palette is set. Entry 0 is white, or fully transparent
                    ' white for an image mask drawn with transparentMask. Entry 1 is black with
                    ' alpha 0 for image masks and 255 otherwise.
                    If faxDecoder.pdf4net_symbol00001() Then
                        If hasPalette Then
                            Dim swap As Color = palette.Entries(0)
                            palette.Entries(0) = palette.Entries(1)
                            palette.Entries(1) = swap
                        Else
                            ' PDF hack, transparent
                            If isImageMask AndAlso transparentMask Then
                                palette.Entries(0) = Color.FromArgb(&H0, Color.White)
                            Else
                                palette.Entries(0) = Color.White
                            End If
                            Dim black As Color = Color.FromArgb(If(isImageMask, 0, 255), Color.Black)
                            palette.Entries(1) = black
                        End If
                    Else
                        ' When the decoder's flag is False, entry 0 keeps its color but gets alpha
                        ' 0 for image masks and 255 otherwise. Entry 1 becomes transparent only
                        ' for an image mask with transparentMask.
                        Dim first As Color = Color.FromArgb(If(isImageMask, 0, 255), palette.Entries(0))
                        palette.Entries(0) = first
                        If isImageMask Then
                            If transparentMask Then
                                ' PDF hack, transparent
                                palette.Entries(1) = Color.FromArgb(&H0, palette.Entries(1))
                            End If
                        End If
                    End If
                    ' A /Decode array starting with 1 swaps the two entries again; for example, [1
                    ' 0] turns a white 0 and black 1 into a black 0 and white 1.
                    If TryCast(decode.pdf4net_symbol00002()(0), pdf4net_symbol00007).pdf4net_symbol00002() = 1.0 Then
                        Dim swapped As Color = palette.Entries(0)
                        palette.Entries(0) = palette.Entries(1)
                        palette.Entries(1) = swapped
                    End If
                    ' If entry 0 ends up with red 255, the pixel bits are flipped instead, so each
                    ' pixel points at the other entry, and the palette is reset to opaque black at
                    ' 0 and white at 1. When the entries were white and black, the colors are
                    ' kept. Any alpha set above is replaced by these opaque colors.
                    If palette.Entries(0).R = 255 Then
                        Dim bitsData As BitmapData = result.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.ReadWrite, PixelFormat.Format1bppIndexed)
                        ' The buffer covers stride * height bytes, so padding bits past the image
                        ' width in each row are flipped too.
                        Dim bits As Byte() = New Byte(bitsData.Stride * height - 1) {}
                        Runtime.InteropServices.Marshal.Copy(bitsData.Scan0, bits, 0, bits.Length)
                        For bitIndex As Integer = 0 To bits.Length - 1
                            bits(bitIndex) = CByte(Not bits(bitIndex))
                        Next
                        Runtime.InteropServices.Marshal.Copy(bits, 0, bitsData.Scan0, bits.Length)
                        result.UnlockBits(bitsData)
                        palette.Entries(0) = Color.Black
                        palette.Entries(1) = Color.White
                    End If
                    ' Assigning the edited copy back is what makes the palette changes visible in
                    ' the bitmap.
                    result.Palette = palette
                    Exit For
                End If

                ' Check filters used to encode image
                If filter = "/RunLengthDecode" Then
                    data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00002(data)
                End If
                If filter = "/ASCIIHexDecode" Then
                    data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00003(data)
                End If
                If filter = "/ASCII85Decode" Then
                    data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(data)
                End If
                If filter = "/FlateDecode" Then
                    data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00004(data)
                    ' After inflating, a predictor is undone when parameters exist at this filter
                    ' position; entries of type pdf4net_symbol00007.pdf4net_symbol000021 are
                    ' skipped. Missing keys default to predictor 1, one color, 8 bits, and the
                    ' image width as columns; the image height is passed as the row count.
                    If decodeParms IsNot Nothing AndAlso decodeParms.pdf4net_symbol00002().Count > filterIndex AndAlso Not TypeOf decodeParms.pdf4net_symbol00002()(filterIndex) Is Global.pdf4net_symbol00007.pdf4net_symbol000021 Then
                        Dim flateParms As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol00001.pdf4net_symbol00002)
                        If flateParms Is Nothing Then
                            flateParms = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol000051.pdf4net_symbol00008).pdf4net_symbol00004()
                        End If
                        Dim flatePredictor As Integer = flateParms.aof("/Predictor", 1)
                        Dim flateColumns As Integer = flateParms.aof("/Columns", width)
                        Dim flateColors As Integer = flateParms.aof("/Colors", 1)
                        Dim flateBits As Integer = flateParms.aof("/BitsPerComponent", 8)
                        data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(data, flatePredictor, flateBits, height, flateColumns, flateColors)
                    End If
                End If
                ' Same as the Flate branch: decompress, then undo a predictor from the parameters
                ' at this filter position, with the same defaults.
                If filter = "/LZWDecode" Then
                    data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00005(data)
                    If decodeParms IsNot Nothing AndAlso decodeParms.pdf4net_symbol00002().Count > filterIndex AndAlso Not TypeOf decodeParms.pdf4net_symbol00002()(filterIndex) Is Global.pdf4net_symbol00007.pdf4net_symbol000021 Then
                        Dim lzwParms As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol00001.pdf4net_symbol00002)
                        If lzwParms Is Nothing Then
                            lzwParms = TryCast(decodeParms.pdf4net_symbol00002()(filterIndex), Global.pdf4net_symbol000051.pdf4net_symbol00008).pdf4net_symbol00004()
                        End If
                        Dim lzwPredictor As Integer = lzwParms.aof("/Predictor", 1)
                        Dim lzwColumns As Integer = lzwParms.aof("/Columns", width)
                        Dim lzwColors As Integer = lzwParms.aof("/Colors", 1)
                        Dim lzwBits As Integer = lzwParms.aof("/BitsPerComponent", 8)
                        data = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(data, lzwPredictor, lzwBits, height, lzwColumns, lzwColors)
                    End If
                End If
            Next

            ' Reached when neither the DCT nor the fax branch ran. Pixels come back as BGRA bytes,
            ' four per pixel, which matches the in-memory byte order of Format32bppArgb. The masks
            ' edit the alpha bytes before the copy into the bitmap.
            If result Is Nothing Then
                Dim pixels As Byte() = DecodePixels(data, width, height, bitsPerComponent, invert)
                If pixels IsNot Nothing AndAlso maskMin IsNot Nothing AndAlso maskMax IsNot Nothing Then
                    ApplyColorKeyMask(pixels, maskMin, maskMax)
                End If
                If pixels IsNot Nothing AndAlso softMask IsNot Nothing Then
                    ' ApplySoftMask may resample pixels to the mask's size and takes width and
                    ' height ByRef, so the bitmap below is then created with the mask's
                    ' dimensions.
                    ApplySoftMask(pixels, width, height, softMask)
                End If
                If pixels IsNot Nothing AndAlso stencilMask IsNot Nothing Then
                    ApplyStencilMask(pixels, width, height, stencilMask)
                End If
                ' The bitmap is created even when DecodePixels returned Nothing; in that case no
                ' pixel data is copied into it.
                result = New Bitmap(width, height, PixelFormat.Format32bppArgb)
                If pixels IsNot Nothing Then
                    Dim rect As New Rectangle(0, 0, result.Width, result.Height)
                    Dim pixelData As BitmapData = result.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                    ' Copying pixels.Length bytes fits because a 32bpp row has stride width * 4,
                    ' the same row size the converters use.
                    Runtime.InteropServices.Marshal.Copy(pixels, 0, pixelData.Scan0, pixels.Length)
                    result.UnlockBits(pixelData)
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Picks a converter from /ColorSpace and returns a BGRA buffer, or Nothing when neither a
        ''' matching name nor a matching array family is found. A plain name is checked directly; an
        ''' array is dispatched on its first element.
        ''' </summary>
        Private Function DecodePixels(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer, ByVal invert As [Boolean]) As Byte()
            Dim pixels As Byte() = Nothing
            Dim colorSpaceName As Global.pdf4net_symbol000041.pdf4net_symbol000061 = Nothing
            If imageObject.pdf4net_symbol00004().aof()("/ColorSpace") Is Nothing Then
                ' Without a color space the image is treated as gray
                colorSpaceName = New Global.pdf4net_symbol000041.pdf4net_symbol000061("/DeviceGray")
            Else
                colorSpaceName = TryCast(imageObject.pdf4net_symbol00004().aof()("/ColorSpace"), Global.pdf4net_symbol000041.pdf4net_symbol000061)
            End If
            ' A plain name covers only the three device spaces; any other name leaves pixels
            ' Nothing.
            If colorSpaceName IsNot Nothing Then
                Dim name As [String] = colorSpaceName.pdf4net_symbol00002()
                If name = "/DeviceRGB" Then
                    pixels = RgbToBgra(data, width, height, bits)
                End If
                If name = "/DeviceCMYK" Then
                    pixels = CmykToBgra(data, width, height, bits)
                End If
                If name = "/DeviceGray" Then
                    pixels = GrayToBgra(data, width, height, bits)
                End If
            Else
                ' Parse array color space like [/Indexed /DeviceRGB].
                Dim colorSpaceArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/ColorSpace"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                ' Only arrays with at least one element whose first element casts to the name type
                ' are examined; anything else returns Nothing.
                If colorSpaceArray IsNot Nothing AndAlso colorSpaceArray.pdf4net_symbol00002().Count > 0 Then
                    Dim familyName As Global.pdf4net_symbol000041.pdf4net_symbol000061 = TryCast(colorSpaceArray.pdf4net_symbol00002()(0), Global.pdf4net_symbol000041.pdf4net_symbol000061)
                    If familyName IsNot Nothing Then
                        Dim family As [String] = familyName.pdf4net_symbol00002()
                        If family = "/DeviceRGB" Then
                            pixels = RgbToBgra(data, width, height, bits)
                        End If
                        If family = "/DeviceCMYK" Then
                            pixels = CmykToBgra(data, width, height, bits)
                        End If
                        If family = "/DeviceGray" Then
                            pixels = GrayToBgra(data, width, height, bits)
                        End If
                        ' Now try indexed val as [/Indexed [/DeviceRGB] ...]
                        If family = "/Indexed" Then
                            ' Elements are read as [family base hival lookup]: element 1 builds
                            ' the base space, element 2 is truncated to an integer index limit,
                            ' and element 3 is the table, either inline as a string or as a stream
                            ' decoded with its own /Filter.
                            Dim baseSpace As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", colorSpaceArray.pdf4net_symbol00002()(1))
                            Dim hival As Integer = CInt(Math.Truncate(TryCast(colorSpaceArray.pdf4net_symbol00002()(2), pdf4net_symbol00007).pdf4net_symbol00002()))
                            Dim lookup() As Byte = Nothing

                            Dim lookupString As Global.pdf4net_symbol00010.pdf4net_symbol00003 = TryCast(colorSpaceArray.pdf4net_symbol00002()(3), Global.pdf4net_symbol00010.pdf4net_symbol00003)
                            If lookupString IsNot Nothing Then
                                lookup = lookupString.pdf4net_symbol00002()
                            Else
                                Dim lookupStream As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(colorSpaceArray.pdf4net_symbol00002()(3), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                                If lookupStream IsNot Nothing Then
                                    Dim lookupFilter As [String] = lookupStream.pdf4net_symbol00004().aof("/Filter", "")
                                    lookup = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(lookupStream.pdf4net_symbol00004(), lookupFilter)
                                End If
                            End If
                            ' Without a lookup table the result stays Nothing. A /Mask array here
                            ' is read through ebl as an index range and passed on, so indexes in
                            ' that range become transparent.
                            If lookup IsNot Nothing Then
                                Dim maskRange() As Integer = Nothing
                                Dim maskArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(imageObject.pdf4net_symbol00004().aof()("/Mask"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                                If maskArray IsNot Nothing Then
                                    maskRange = maskArray.ebl()
                                End If
                                pixels = IndexedToBgra(data, width, height, bits, baseSpace, hival, lookup, maskRange)
                            End If
                        End If
                        If family = "/DeviceN" Then
                            ' The whole array builds the color space, which DeviceNToBgra then
                            ' uses as pdf4net_symbol00008.pdf4net_symbol00004 for bqx() and for
                            ' per-pixel color conversion.
                            Dim deviceN As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", DirectCast(colorSpaceArray, Global.pdf4net_symbol00008.pdf4net_symbol000011))
                            pixels = DeviceNToBgra(data, width, height, bits, TryCast(deviceN, Global.pdf4net_symbol00008.pdf4net_symbol00004))
                        End If
                        If family = "/Separation" Then
                            Dim separation As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", DirectCast(colorSpaceArray, Global.pdf4net_symbol00008.pdf4net_symbol000011))
                            ' The invert flag from the image's /Decode reaches only this
                            ' converter.
                            pixels = SeparationToBgra(data, width, height, bits, separation, invert)
                        End If
                        ' The ICC profile stream itself is not applied: its /Alternate name or /N
                        ' count picks a device converter. The tests run in turn, so a later match
                        ' wins. For example, /Alternate /DeviceRGB with /N 1 ends in GrayToBgra.
                        If family = "/ICCBased" Then
                            Dim iccStream As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(colorSpaceArray.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                            If iccStream IsNot Nothing Then
                                Dim alternate As [String] = iccStream.pdf4net_symbol00004().aof("/Alternate", "")
                                Dim components As Integer = iccStream.pdf4net_symbol00004().aof("/N", 0)
                                If (alternate = "/DeviceRGB") OrElse components = 3 Then
                                    pixels = RgbToBgra(data, width, height, bits)
                                End If
                                If (alternate = "/DeviceCMYK") OrElse components = 4 Then
                                    pixels = CmykToBgra(data, width, height, bits)
                                End If
                                If (alternate = "/DeviceGray") OrElse components = 1 Then
                                    pixels = GrayToBgra(data, width, height, bits)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return pixels
        End Function
        ''<summary>
        ''Convert rgb to standard bgra
        ''</summary>
        Private Function RgbToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer) As Byte()
            ' Each destination row is width * 4 bytes (B, G, R, A); the source is read as 3 bytes
            ' per pixel with no row padding.
            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            Dim bytesPerPixel As Integer = 3 'bytes per pixel
            Dim stride As Integer = width * bytesPerPixel 'source stride

            ' Only 8-bit samples are converted; for any other depth the zero-filled buffer is
            ' returned unchanged.
            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        ' Stops a row early when the source is too short; later rows are still
                        ' tried. Example: width 2 and 9 data bytes. Row 0 uses bytes 0..5 and row
                        ' 1 column 0 uses bytes 6..8. Row 1 column 1 would need byte 11, so it
                        ' stays zero.
                        If row * stride + col * bytesPerPixel + 2 >= data.Length Then
                            Exit For
                        End If

                        ' Source R, G, B is written reversed as B, G, R to match the bitmap's
                        ' memory layout; alpha is always opaque.
                        pixels(row * rowSize + 4 * col) = data(row * stride + col * bytesPerPixel + 2)
                        pixels(row * rowSize + 4 * col + 1) = data(row * stride + col * bytesPerPixel + 1)
                        pixels(row * rowSize + 4 * col + 2) = data(row * stride + col * bytesPerPixel)
                        pixels(row * rowSize + 4 * col + 3) = 255
                    Next
                Next
            End If
            Return pixels
        End Function
        ''<summary>
        ''Convert cmyk to standard rgb
        ''</summary>
        Private Function CmykToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer) As Byte()
            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            ' Four source bytes per pixel with no padding. Each component is scaled to 0..1 and
            ' turned into a Color by pdf4net_symbol00009 through its pdf4net_symbol000031 type;
            ' only 8-bit samples are handled.
            Dim bytesPerPixel As Integer = 4 ' bytes per pixel
            Dim stride As Integer = width * bytesPerPixel ' source stride

            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim cyan As Byte = data(row * stride + col * bytesPerPixel)
                        Dim magenta As Byte = data(row * stride + col * bytesPerPixel + 1)
                        Dim yellow As Byte = data(row * stride + col * bytesPerPixel + 2)
                        Dim black As Byte = data(row * stride + col * bytesPerPixel + 3)
                        Dim cmyk As New pdf4net_symbol00009(cyan / 255.0F, magenta / 255.0F, yellow / 255.0F, black / 255.0F)
                        Dim rgb As Color = DirectCast(cmyk, Global.pdf4net_symbol000021.pdf4net_symbol000031).pdf4net_symbol00001()
                        pixels(row * rowSize + 4 * col) = rgb.B
                        pixels(row * rowSize + 4 * col + 1) = rgb.G
                        pixels(row * rowSize + 4 * col + 2) = rgb.R
                        pixels(row * rowSize + 4 * col + 3) = 255
                    Next
                Next
            End If
            Return pixels
        End Function
        ''<summary>
        ''Convert gray to standard rgb
        ''</summary>
        Private Function GrayToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer) As Byte()
            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            ' For 8-bit gray, one source byte per pixel with no row padding is copied into B, G
            ' and R.
            Dim stride As Integer = width 'source stride
            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        pixels(row * rowSize + 4 * col) = data(row * stride + col)
                        pixels(row * rowSize + 4 * col + 1) = data(row * stride + col)
                        pixels(row * rowSize + 4 * col + 2) = data(row * stride + col)
                        pixels(row * rowSize + 4 * col + 3) = 255
                    Next
                Next
            End If

            ' For 1-bit gray, rows are padded to whole bytes; width 10 gives rowBytes 2. Bit 7 of
            ' a row's first byte is column 0. A set bit becomes 255 (white) and a clear bit
            ' becomes 0 (black).
            If bits = 1 Then
                Dim rowBytes As Integer = width \ 8
                If rowBytes * 8 <> width Then
                    rowBytes += 1
                End If

                For row As Integer = 0 To height - 1
                    ' Each step unpacks one byte into up to eight pixels. The col + n < width
                    ' tests stop at the row end, so width 10 writes columns 8 and 9 from the
                    ' second byte and ignores its other six bits.
                    For col As Integer = 0 To width - 1 Step 8
                        Dim packed As Byte = data(row * rowBytes + (col \ 8))
                        Dim value0 As Byte = CByte(((packed >> 7) And &H1) * 255)
                        pixels(row * rowSize + 4 * col) = value0
                        pixels(row * rowSize + 4 * col + 1) = value0
                        pixels(row * rowSize + 4 * col + 2) = value0
                        pixels(row * rowSize + 4 * col + 3) = 255

                        If col + 1 < width Then
                            Dim value1 As Byte = CByte(((packed >> 6) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 1)) = value1
                            pixels(row * rowSize + 4 * (col + 1) + 1) = value1
                            pixels(row * rowSize + 4 * (col + 1) + 2) = value1
                            pixels(row * rowSize + 4 * (col + 1) + 3) = 255
                        End If

                        If col + 2 < width Then
                            Dim value2 As Byte = CByte(((packed >> 5) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 2)) = value2
                            pixels(row * rowSize + 4 * (col + 2) + 1) = value2
                            pixels(row * rowSize + 4 * (col + 2) + 2) = value2
                            pixels(row * rowSize + 4 * (col + 2) + 3) = 255
                        End If

                        If col + 3 < width Then
                            Dim value3 As Byte = CByte(((packed >> 4) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 3)) = value3
                            pixels(row * rowSize + 4 * (col + 3) + 1) = value3
                            pixels(row * rowSize + 4 * (col + 3) + 2) = value3
                            pixels(row * rowSize + 4 * (col + 3) + 3) = 255
                        End If

                        If col + 4 < width Then
                            Dim value4 As Byte = CByte(((packed >> 3) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 4)) = value4
                            pixels(row * rowSize + 4 * (col + 4) + 1) = value4
                            pixels(row * rowSize + 4 * (col + 4) + 2) = value4
                            pixels(row * rowSize + 4 * (col + 4) + 3) = 255
                        End If

                        If col + 5 < width Then
                            Dim value5 As Byte = CByte(((packed >> 2) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 5)) = value5
                            pixels(row * rowSize + 4 * (col + 5) + 1) = value5
                            pixels(row * rowSize + 4 * (col + 5) + 2) = value5
                            pixels(row * rowSize + 4 * (col + 5) + 3) = 255
                        End If

                        If col + 6 < width Then
                            Dim value6 As Byte = CByte(((packed >> 1) And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 6)) = value6
                            pixels(row * rowSize + 4 * (col + 6) + 1) = value6
                            pixels(row * rowSize + 4 * (col + 6) + 2) = value6
                            pixels(row * rowSize + 4 * (col + 6) + 3) = 255
                        End If

                        If col + 7 < width Then
                            Dim value7 As Byte = CByte((packed And &H1) * 255)
                            pixels(row * rowSize + 4 * (col + 7)) = value7
                            pixels(row * rowSize + 4 * (col + 7) + 1) = value7
                            pixels(row * rowSize + 4 * (col + 7) + 2) = value7
                            pixels(row * rowSize + 4 * (col + 7) + 3) = 255
                        End If
                    Next
                Next
            End If
            Return pixels
        End Function

        ''<summary>
        ''Convert Indexed to standard rgb
        ''</summary>
        Private Function IndexedToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer, ByVal baseSpace As Global.pdf4net_symbol000061.ac, ByVal hival As Integer, _
                ByVal lookup() As Byte, ByVal maskRange() As Integer) As Byte()
            ' The default range -1..-1 can never contain an index, since indexes are 0 or more, so
            ' without a mask every pixel gets alpha 255.
            Dim maskLow As Integer = -1
            Dim maskHigh As Integer = -1
            If maskRange IsNot Nothing Then
                maskLow = maskRange(0)
                maskHigh = maskRange(1)
            End If

            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            ' 8-bit indexes use one byte per pixel with no row padding. An index above hival
            ' leaves B, G and R at zero but still gets an alpha value.
            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim index As Integer = data(row * width + col)
                        Dim converted As Color = Color.White
                        If index <= hival Then
                            If baseSpace.pdf4net_symbol00001() = "/DeviceRGB" Then
                                ' Lookup entries are packed per base component: 3 bytes per index
                                ' for RGB, 4 for CMYK, 1 for gray. For example, RGB index 2 reads
                                ' lookup bytes 6, 7 and 8 as R, G and B.
                                Dim rgbOffset As Integer = index * 3
                                pixels(row * rowSize + 4 * col) = lookup(rgbOffset + 2)
                                pixels(row * rowSize + 4 * col + 1) = lookup(rgbOffset + 1)
                                pixels(row * rowSize + 4 * col + 2) = lookup(rgbOffset)
                            End If
                            If baseSpace.pdf4net_symbol00001() = "/DeviceCMYK" Then
                                Dim cmykOffset As Integer = index * 4
                                Dim cyan As Byte = lookup(cmykOffset)
                                Dim magenta As Byte = lookup(cmykOffset + 1)
                                Dim yellow As Byte = lookup(cmykOffset + 2)
                                Dim black As Byte = lookup(cmykOffset + 3)
                                Dim cmyk As New pdf4net_symbol00009(cyan / 255.0F, magenta / 255.0F, yellow / 255.0F, black / 255.0F)
                                converted = DirectCast(cmyk, Global.pdf4net_symbol000021.pdf4net_symbol000031).pdf4net_symbol00001()
                                pixels(row * rowSize + 4 * col) = converted.B
                                pixels(row * rowSize + 4 * col + 1) = converted.G
                                pixels(row * rowSize + 4 * col + 2) = converted.R
                            End If
                            If baseSpace.pdf4net_symbol00001() = "/DeviceGray" Then
                                Dim grayOffset As Integer = index
                                pixels(row * rowSize + 4 * col) = lookup(grayOffset)
                                pixels(row * rowSize + 4 * col + 1) = lookup(grayOffset)
                                pixels(row * rowSize + 4 * col + 2) = lookup(grayOffset)
                            End If
                        End If
                        ' The mask range is inclusive: with /Mask [3 5], indexes 3, 4 and 5 become
                        ' transparent.
                        If index >= maskLow AndAlso index <= maskHigh Then
                            pixels(row * rowSize + 4 * col + 3) = 0
                        Else
                            pixels(row * rowSize + 4 * col + 3) = 255
                        End If
                    Next
                Next
            End If

            If bits = 4 Then
                ' Packed depths take the source stride as data.Length \ height, so the decoded
                ' data must consist of equal padded rows. Two indexes per byte, high nibble first:
                ' byte 0x3A gives index 3, then 10.
                Dim stride As Integer = (data.Length \ height)
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1 Step 2
                        Dim packed As Byte = data(row * stride + col \ 2)
                        ' For odd widths the last byte of a row yields one index; width 5 uses
                        ' both nibbles of bytes 0 and 1 and only the high nibble of byte 2.
                        Dim count As Integer = Math.Min(width - col, 2)
                        For part As Integer = 0 To count - 1
                            Dim index As Integer = (packed >> (4 - part * 4)) And &HF
                            If index <= hival Then
                                If baseSpace.pdf4net_symbol00001() = "/DeviceRGB" Then
                                    Dim rgbOffset As Integer = index * 3
                                    pixels(row * rowSize + 4 * (col + part)) = lookup(rgbOffset + 2)
                                    pixels(row * rowSize + 4 * (col + part) + 1) = lookup(rgbOffset + 1)
                                    pixels(row * rowSize + 4 * (col + part) + 2) = lookup(rgbOffset)
                                End If
                                If baseSpace.pdf4net_symbol00001() = "/DeviceCMYK" Then
                                    Dim cmykOffset As Integer = index * 4
                                    Dim cyan As Byte = lookup(cmykOffset)
                                    Dim magenta As Byte = lookup(cmykOffset + 1)
                                    Dim yellow As Byte = lookup(cmykOffset + 2)
                                    Dim black As Byte = lookup(cmykOffset + 3)
                                    Dim cmyk As New pdf4net_symbol00009(cyan / 255.0F, magenta / 255.0F, yellow / 255.0F, black / 255.0F)
                                    Dim rgb As Color = DirectCast(cmyk, Global.pdf4net_symbol000021.pdf4net_symbol000031).pdf4net_symbol00001()
                                    pixels(row * rowSize + 4 * (col + part)) = rgb.B
                                    pixels(row * rowSize + 4 * (col + part) + 1) = rgb.G
                                    pixels(row * rowSize + 4 * (col + part) + 2) = rgb.R
                                End If
                                If baseSpace.pdf4net_symbol00001() = "/DeviceGray" Then
                                    Dim grayOffset As Integer = index
                                    pixels(row * rowSize + 4 * (col + part)) = lookup(grayOffset)
                                    pixels(row * rowSize + 4 * (col + part) + 1) = lookup(grayOffset)
                                    pixels(row * rowSize + 4 * (col + part) + 2) = lookup(grayOffset)
                                End If
                            End If
                            pixels(row * rowSize + 4 * (col + part) + 3) = CByte(If(index >= maskLow AndAlso index <= maskHigh, 0, 255))
                        Next
                    Next
                Next
            End If

            ' 1-bit indexes are eight per byte, most significant bit first, so only indexes 0 and
            ' 1 occur; with hival 0, index 1 leaves the color bytes zero.
            If bits = 1 Then
                Dim stride As Integer = (data.Length \ height)
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1 Step 8
                        Dim packed As Byte = data(row * stride + (col \ 8))
                        Dim count As Integer = Math.Min(width - col, 8)
                        For part As Integer = 0 To count - 1
                            Dim index As Integer = (packed >> (7 - part)) And 1
                            If index <= hival Then
                                If baseSpace.pdf4net_symbol00001() = "/DeviceRGB" Then
                                    Dim rgbOffset As Integer = index * 3
                                    pixels(row * rowSize + 4 * (col + part)) = lookup(rgbOffset + 2)
                                    pixels(row * rowSize + 4 * (col + part) + 1) = lookup(rgbOffset + 1)
                                    pixels(row * rowSize + 4 * (col + part) + 2) = lookup(rgbOffset)
                                End If
                                If baseSpace.pdf4net_symbol00001() = "/DeviceCMYK" Then
                                    Dim cmykOffset As Integer = index * 4
                                    Dim cyan As Byte = lookup(cmykOffset)
                                    Dim magenta As Byte = lookup(cmykOffset + 1)
                                    Dim yellow As Byte = lookup(cmykOffset + 2)
                                    Dim black As Byte = lookup(cmykOffset + 3)
                                    Dim cmyk As New pdf4net_symbol00009(cyan / 255.0F, magenta / 255.0F, yellow / 255.0F, black / 255.0F)
                                    Dim rgb As Color = DirectCast(cmyk, Global.pdf4net_symbol000021.pdf4net_symbol000031).pdf4net_symbol00001()
                                    pixels(row * rowSize + 4 * (col + part)) = rgb.B
                                    pixels(row * rowSize + 4 * (col + part) + 1) = rgb.G
                                    pixels(row * rowSize + 4 * (col + part) + 2) = rgb.R
                                End If
                                If baseSpace.pdf4net_symbol00001() = "/DeviceGray" Then
                                    Dim grayOffset As Integer = index
                                    pixels(row * rowSize + 4 * (col + part)) = lookup(grayOffset)
                                    pixels(row * rowSize + 4 * (col + part) + 1) = lookup(grayOffset)
                                    pixels(row * rowSize + 4 * (col + part) + 2) = lookup(grayOffset)
                                End If
                            End If

                            pixels(row * rowSize + 4 * (col + part) + 3) = CByte(If(index >= maskLow AndAlso index <= maskHigh, 0, 255))
                        Next
                    Next
                Next
            End If
            Return pixels
        End Function
        ''<summary>
        ''Convert DeviceN to standard rgb
        ''</summary>
        Private Function DeviceNToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer, ByVal deviceN As Global.pdf4net_symbol00008.pdf4net_symbol00004) As Byte()
            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            ' bqx() gives the bytes read per pixel, as the stride width * components shows. values
            ' is reused for every pixel and refilled by Array.Copy.
            Dim components As Integer = deviceN.bqx()
            Dim stride As Integer = width * components

            Dim values As Byte() = New Byte(components - 1) {}
            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        [Array].Copy(data, row * stride + col * components, values, 0, values.Length)
                        ' Each pixel's component bytes are converted through the color space to a
                        ' Color. Only 8-bit samples are handled; otherwise the zero-filled buffer
                        ' is returned.
                        Dim rgb As Color = deviceN.pdf4net_symbol00002(values).pdf4net_symbol00001()
                        pixels(row * rowSize + 4 * col) = rgb.B
                        pixels(row * rowSize + 4 * col + 1) = rgb.G
                        pixels(row * rowSize + 4 * col + 2) = rgb.R
                        pixels(row * rowSize + 4 * col + 3) = 255
                    Next
                Next
            End If
            Return pixels
        End Function
        ''<summary>
        ''Convert Separation to standard rgb
        ''</summary>
        Private Function SeparationToBgra(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal bits As Integer, ByVal separation As Global.pdf4net_symbol000061.ac, ByVal invert As [Boolean]) As Byte()
            Dim rowSize As Integer = width * 4
            Dim pixels As Byte() = New Byte(rowSize * height - 1) {}

            ' One-byte array reused for every pixel to pass the single sample to the color space.
            Dim value As Byte() = New Byte(0) {}
            If bits = 8 Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        value(0) = data(row * width + col)
                        Dim rgb As Color = separation.pdf4net_symbol00002(value).pdf4net_symbol00001()
                        ' With invert set, each channel becomes 255 minus its value (R 200 becomes
                        ' 55); alpha stays 255.
                        pixels(row * rowSize + 4 * col) = (If(invert, CByte(255 - rgb.B), rgb.B))
                        pixels(row * rowSize + 4 * col + 1) = (If(invert, CByte(255 - rgb.G), rgb.G))
                        pixels(row * rowSize + 4 * col + 2) = (If(invert, CByte(255 - rgb.R), rgb.R))
                        pixels(row * rowSize + 4 * col + 3) = 255
                    Next
                Next
            End If
            Return pixels
        End Function
#End Region

#Region "Static Methods"
        ''' <summary>
        ''' Writes per-pixel alpha from an /SMask image into a BGRA buffer. pixels, width and height
        ''' are ByRef because a size mismatch resamples the buffer to the mask's size, and the
        ''' caller must then use the new size. JBIG-coded masks return without touching alpha.
        ''' </summary>
        Private Sub ApplySoftMask(ByRef pixels As Byte(), ByRef width As Integer, ByRef height As Integer, ByVal mask As Global.pdf4net_symbol000051.pdf4net_symbol00008)
            Dim maskWidth As Integer = mask.pdf4net_symbol00004().aof("/Width", 1)
            Dim maskHeight As Integer = mask.pdf4net_symbol00004().aof("/Height", 1)
            Dim maskFilter As [String] = mask.pdf4net_symbol00004().aof("/Filter", "")
            Dim invert As [Boolean] = False
            ' Only the first /Decode value matters: [1 0] sets invert, so a mask value v becomes
            ' alpha 255 - v.
            Dim decode As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(mask.pdf4net_symbol00004().aof()("/Decode"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            If decode IsNot Nothing Then
                Dim decodeValues As Single() = decode.ebm()
                invert = (decodeValues(0) = 1.0F)
            End If
            If maskFilter.IndexOf("JBIG") <> -1 Then
                Return
            End If
            ' The stream is decoded with its /Filter string. A predictor is undone when
            ' /DecodeParms is a dictionary, with the same defaults as the image path but the mask
            ' width as columns.
            Dim maskData As Byte() = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(mask.pdf4net_symbol00004(), maskFilter)
            Dim decodeParms As Global.pdf4net_symbol00001.pdf4net_symbol00002 = mask.pdf4net_symbol00004().aof("/DecodeParms", CType(Nothing, Global.pdf4net_symbol00001.pdf4net_symbol00002))

            If decodeParms IsNot Nothing Then
                Dim predictor As Integer = decodeParms.aof("/Predictor", 1)
                Dim columns As Integer = decodeParms.aof("/Columns", maskWidth)
                Dim colors As Integer = decodeParms.aof("/Colors", 1)
                Dim bitsPerComponent As Integer = decodeParms.aof("/BitsPerComponent", 8)
                maskData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(maskData, predictor, bitsPerComponent, maskHeight, columns, colors)
            End If
            ' 1-bit masks are expanded to one byte per pixel (0 or 255), so the loop below can
            ' read one byte per pixel.
            If mask.pdf4net_symbol00004().aof("/BitsPerComponent", 8) = 1 Then
                maskData = pdf4net_symbol00001(maskData, maskWidth, maskHeight)
            End If
            ' Example: a 100x50 image with a 200x100 mask is resampled to 200x100, and width and
            ' height change to match, so the alpha loop runs over the mask's grid.
            If maskWidth <> width OrElse maskHeight <> height Then
                pixels = pdf4net_symbol00001(pixels, width, height, maskWidth, maskHeight)
                width = maskWidth
                height = maskHeight
            End If
            For row As Integer = 0 To height - 1
                ' col walks bytes four at a time, so col \ 4 is the pixel column, and the mask
                ' byte at row * maskWidth + column becomes the alpha. Positions past the end of
                ' the mask data get opaque alpha 255.
                For col As Integer = 0 To (width * 4) - 1 Step 4
                    Dim index As Integer = row * maskWidth + col \ 4
                    If index < maskData.Length Then
                        pixels(row * width * 4 + col + 3) = (If(invert, CByte(255 - maskData(index)), maskData(index)))
                    Else
                        pixels(row * width * 4 + col + 3) = 255
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Sets every pixel's alpha from a 1-bit stencil mask of any size. A set bit makes the
        ''' pixel transparent and a clear bit makes it opaque; a /Decode starting with 1 swaps this.
        ''' JBIG-coded masks are skipped.
        ''' </summary>
        Private Sub ApplyStencilMask(ByVal pixels As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal mask As Global.pdf4net_symbol000051.pdf4net_symbol00008)
            Dim invert As [Boolean] = False
            Dim decode As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(mask.pdf4net_symbol00004().aof()("/Decode"), Global.pdf4net_symbol000051.pdf4net_symbol00005)
            If decode IsNot Nothing Then
                Dim firstValue As pdf4net_symbol00007 = TryCast(decode.pdf4net_symbol00002()(0), pdf4net_symbol00007)
                invert = (firstValue.pdf4net_symbol00002() = 1)
            End If

            Dim maskWidth As Integer = mask.pdf4net_symbol00004().aof("/Width", 1)
            Dim maskHeight As Integer = mask.pdf4net_symbol00004().aof("/Height", 1)
            Dim maskFilter As [String] = mask.pdf4net_symbol00004().aof("/Filter", "")
            If maskFilter.IndexOf("JBIG") <> -1 Then
                Return
            End If

            Dim maskData As Byte() = Nothing
            Dim stride As Integer = 0
            ' A fax-coded mask is decoded by a second instance of this class with transparentMask
            ' True. Its bits are copied out with the bitmap's own stride, and the temporary bitmap
            ' is then disposed.
            If maskFilter.IndexOf("CCITTFaxDecode") <> -1 Then
                Dim maskDecoder As New pdf4net_symbol00010(mask)
                Dim maskIsImageMask = False
                Dim maskBitmap As Bitmap = maskDecoder.pdf4net_symbol00001(maskIsImageMask, True)
                Dim rect As New Rectangle(0, 0, maskWidth, maskHeight)
                ' Locking as 1bpp indexed yields packed bits, 8 pixels per byte, the same layout
                ' the other branch produces.
                Dim lockData As BitmapData = maskBitmap.LockBits(rect, ImageLockMode.[ReadOnly], PixelFormat.Format1bppIndexed)
                stride = lockData.Stride
                maskData = New Byte(lockData.Stride * maskHeight - 1) {}
                Runtime.InteropServices.Marshal.Copy(lockData.Scan0, maskData, 0, maskData.Length)
                maskBitmap.UnlockBits(lockData)
                maskBitmap.Dispose()
            Else
                ' Other masks are decoded from the stream, and a predictor is undone when
                ' /DecodeParms is a dictionary. The stride is then taken as total length \
                ' maskHeight, which needs equal padded rows.
                maskData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(mask.pdf4net_symbol00004(), maskFilter)
                Dim decodeParms As Global.pdf4net_symbol00001.pdf4net_symbol00002 = mask.pdf4net_symbol00004().aof("/DecodeParms", CType(Nothing, Global.pdf4net_symbol00001.pdf4net_symbol00002))

                If decodeParms IsNot Nothing Then
                    Dim predictor As Integer = decodeParms.aof("/Predictor", 1)
                    Dim columns As Integer = decodeParms.aof("/Columns", maskWidth)
                    Dim colors As Integer = decodeParms.aof("/Colors", 1)
                    Dim bitsPerComponent As Integer = decodeParms.aof("/BitsPerComponent", 8)
                    maskData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(maskData, predictor, bitsPerComponent, maskHeight, columns, colors)
                End If
                stride = maskData.Length \ maskHeight
            End If

            For row As Integer = 0 To height - 1
                For col As Integer = 0 To width - 1
                    ' Nearest-neighbour mapping from image to mask coordinates. With image width
                    ' 200 and mask width 100, column 51 maps to 51 * 100 \ 200 = 25, which is bit
                    ' 25 - 3*8 = 1 of byte 3, read by shifting right 6.
                    Dim maskCol As Integer = col * maskWidth \ width
                    Dim byteIndex As Integer = maskCol \ 8
                    Dim index As Integer = (row * maskHeight \ height) * stride + byteIndex
                    Dim packed As Integer = maskData(index)
                    Dim bitIndex As Integer = maskCol - byteIndex * 8
                    Dim bit As Integer = (packed >> (7 - bitIndex)) And &H1
                    ' Bit 1 gives alpha 0 and bit 0 gives 255; invert flips the result.
                    Dim alpha As Byte = CByte(If(bit = 1, 0, 255))
                    If invert Then
                        alpha = CByte(255 - alpha)
                    End If
                    pixels(row * width * 4 + 4 * col + 3) = alpha
                Next
            Next
        End Sub
        ''' <summary>
        ''' Makes a pixel transparent when its color lies inside the inclusive key range on all
        ''' three channels; the color bytes are left as they are. The min and max colors are first
        ''' converted to 0..255 Color values.
        ''' </summary>
        Private Sub ApplyColorKeyMask(ByVal pixels As Byte(), ByVal minColor As Global.pdf4net_symbol000021.pdf4net_symbol000031, ByVal maxColor As Global.pdf4net_symbol000021.pdf4net_symbol000031)
            Dim low As Color = minColor.pdf4net_symbol00001()
            Dim high As Color = maxColor.pdf4net_symbol00001()
            Dim lowR As Byte = low.R
            Dim lowG As Byte = low.G
            Dim lowB As Byte = low.B
            Dim highR As Byte = high.R
            Dim highG As Byte = high.G
            Dim highB As Byte = high.B

            For index As Integer = 0 To pixels.Length - 1 Step 4
                ' Bytes are compared in B, G, R order to match the buffer. For a range of
                ' (10,10,10) to (20,20,20), B=15, G=12, R=20 sets alpha 0, while R=21 leaves it
                ' unchanged.
                If pixels(index) >= lowB AndAlso pixels(index + 1) >= lowG AndAlso pixels(index + 2) >= lowR AndAlso pixels(index) <= highB AndAlso pixels(index + 1) <= highG AndAlso pixels(index + 2) <= highR Then
                    pixels(index + 3) = 0
                End If
            Next
        End Sub
        ''' <summary>
        ''' Copies the source into a new 32bpp ARGB bitmap by drawing it and disposes the source. It
        ''' then applies the soft mask to the raw bytes and writes them back. If ApplySoftMask
        ''' resized the buffer, the target is replaced by a bitmap of the new size before the write.
        ''' </summary>
        Private Function ApplySoftMaskToBitmap(ByVal source As Bitmap, ByVal mask As Global.pdf4net_symbol000051.pdf4net_symbol00008) As Bitmap
            Dim target As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
            Dim graphics As Graphics = Graphics.FromImage(target)
            graphics.DrawImage(source, 0, 0)
            graphics.Dispose()
            source.Dispose()

            Dim rect As New Rectangle(0, 0, target.Width, target.Height)
            Dim lockData As BitmapData = target.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            ' For 32bpp the stride is width * 4, which matches the row size ApplySoftMask indexes
            ' with.
            Dim pixels As Byte() = New Byte(lockData.Stride * target.Height - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)
            Dim width As Integer = target.Width
            Dim height As Integer = target.Height
            ApplySoftMask(pixels, width, height, mask)
            If width <> target.Width OrElse height <> target.Height Then
                ' The old lock is released before that bitmap is disposed; the new lock covers the
                ' resized area.
                target.UnlockBits(lockData)
                target.Dispose()
                target = New Bitmap(width, height, PixelFormat.Format32bppArgb)
                rect = New Rectangle(0, 0, width, height)
                lockData = target.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            End If
            ' Copies at most the locked area's size, so a buffer larger than the new bitmap cannot
            ' write past its pixel memory.
            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, Math.Min(pixels.Length, lockData.Stride * target.Height))
            target.UnlockBits(lockData)
            Return target
        End Function
        ''' <summary>
        ''' Same draw, mask and write-back pattern as ApplySoftMaskToBitmap. The stencil is sampled
        ''' to the bitmap's own size, so the buffer keeps its length.
        ''' </summary>
        Private Function ApplyStencilMaskToBitmap(ByVal source As Bitmap, ByVal mask As Global.pdf4net_symbol000051.pdf4net_symbol00008) As Bitmap
            Dim target As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
            Dim graphics As Graphics = Graphics.FromImage(target)
            graphics.DrawImage(source, 0, 0)
            graphics.Dispose()
            source.Dispose()

            Dim rect As New Rectangle(0, 0, target.Width, target.Height)
            Dim lockData As BitmapData = target.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim pixels As Byte() = New Byte(lockData.Stride * target.Height - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)
            ApplyStencilMask(pixels, target.Width, target.Height, mask)
            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, pixels.Length)
            target.UnlockBits(lockData)
            Return target
        End Function
        ''' <summary>
        ''' Same pattern for a color-key range; only alpha bytes inside the range change.
        ''' </summary>
        Private Function ApplyColorKeyMaskToBitmap(ByVal source As Bitmap, ByVal minColor As Global.pdf4net_symbol000021.pdf4net_symbol000031, ByVal maxColor As Global.pdf4net_symbol000021.pdf4net_symbol000031) As Bitmap
            Dim target As New Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb)
            Dim graphics As Graphics = Graphics.FromImage(target)
            graphics.DrawImage(source, 0, 0)
            graphics.Dispose()
            source.Dispose()

            Dim rect As New Rectangle(0, 0, target.Width, target.Height)
            Dim lockData As BitmapData = target.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim pixels As Byte() = New Byte(lockData.Stride * target.Height - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)
            ApplyColorKeyMask(pixels, minColor, maxColor)
            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, pixels.Length)
            target.UnlockBits(lockData)
            Return target
        End Function
        ''' <summary>
        ''' Recolors a JPEG-decoded bitmap in place through its color space. Spaces of type
        ''' pdf4net_symbol000011.pdf4net_symbol00010 get one component per pixel and spaces of type
        ''' pdf4net_symbol000031.pdf4net_symbol00004 get three. Any other type has its bytes copied
        ''' out and back unchanged.
        ''' </summary>
        Private Sub ConvertColorSpace(ByVal image As Bitmap, ByVal colorSpace As Global.pdf4net_symbol000061.ac)
            Dim width As Integer = image.Width
            Dim height As Integer = image.Height
            Dim rect As New Rectangle(0, 0, width, height)
            ' Locks with the bitmap's own pixel format, so the converters see 1 byte per pixel for
            ' 8bpp indexed and 3 bytes for 24bpp RGB.
            Dim lockData As BitmapData = image.LockBits(rect, ImageLockMode.WriteOnly, image.PixelFormat)
            Dim pixels As Byte() = New Byte(lockData.Stride * height - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)

            Dim singleSpace As Global.pdf4net_symbol000011.pdf4net_symbol00010 = TryCast(colorSpace, Global.pdf4net_symbol000011.pdf4net_symbol00010)
            If singleSpace IsNot Nothing Then
                ConvertSingleComponent(pixels, image.PixelFormat, width, height, lockData.Stride, image, singleSpace)
            Else
                Dim labSpace As Global.pdf4net_symbol000031.pdf4net_symbol00004 = TryCast(colorSpace, Global.pdf4net_symbol000031.pdf4net_symbol00004)
                If labSpace IsNot Nothing Then
                    ConvertLabComponents(pixels, image.PixelFormat, width, height, lockData.Stride, image, labSpace)
                End If
            End If
            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, pixels.Length)
            image.UnlockBits(lockData)
        End Sub
        Private Sub ConvertSingleComponent(ByVal pixels As Byte(), ByVal format As PixelFormat, ByVal width As Integer, ByVal height As Integer, _
                                        ByVal stride As Integer, ByVal image As Bitmap, ByVal space As Global.pdf4net_symbol000011.pdf4net_symbol00010)
            ' For indexed bitmaps the palette is rewritten, not the pixels. The mean of each used
            ' entry's R, G and B over 765 becomes the component, so (51, 51, 51) gives 0.2.
            ' Entries no pixel uses end up as the default Color, which has all-zero ARGB.
            If format = PixelFormat.Format8bppIndexed Then
                Dim palette As ColorPalette = image.Palette
                Dim newEntries As Color() = New Color(palette.Entries.Length - 1) {}
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim offset As Integer = row * stride + col
                        Dim entry As Integer = pixels(offset)
                        Dim current As Color = palette.Entries(entry)
                        Dim components As [Single]() = New [Single](0) {}
                        ' CInt makes the sum an Integer, so adding three bytes cannot overflow the
                        ' Byte type before the division.
                        components(0) = (CInt(current.R) + current.G + current.B) / 765.0F
                        current = space.pdf4net_symbol00003(components).pdf4net_symbol00001()
                        newEntries(entry) = current
                    Next
                Next
                For entryIndex As Integer = 0 To newEntries.Length - 1
                    palette.Entries(entryIndex) = newEntries(entryIndex)
                Next
                image.Palette = palette
            End If
            ' For 24bpp, each pixel's value comes from its bytes in memory order B, G, R, and the
            ' converted color is written back in that order.
            If format = PixelFormat.Format24bppRgb Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim offset As Integer = row * stride + col * 3
                        Dim components As [Single]() = New [Single](0) {}
                        components(0) = (CInt(pixels(offset)) + pixels(offset + 1) + pixels(offset + 2)) / 765.0F
                        Dim converted As Color = space.pdf4net_symbol00003(components).pdf4net_symbol00001()
                        pixels(offset) = converted.B
                        pixels(offset + 1) = converted.G
                        pixels(offset + 2) = converted.R
                    Next
                Next
            End If
        End Sub
        Private Sub ConvertLabComponents(ByVal pixels As Byte(), ByVal format As PixelFormat, ByVal width As Integer, ByVal height As Integer, _
                                        ByVal stride As Integer, ByVal image As Bitmap, ByVal space As Global.pdf4net_symbol000031.pdf4net_symbol00004)
            ' lightnessScale maps byte 255 to about 100 (255 * 0.39215687). aScale and bScale
            ' spread 0..255 over elements 0-1 and 2-3 of the space's pdf4net_symbol00002 array.
            ' With -100 and 100, a byte of 255 gives 200/255 * 255 - 100 = 100.
            Dim lightnessScale As [Single] = 0.39215687F
            Dim aScale As [Single] = (space.pdf4net_symbol00002()(1) - space.pdf4net_symbol00002()(0)) / 255.0F
            Dim bScale As [Single] = (space.pdf4net_symbol00002()(3) - space.pdf4net_symbol00002()(2)) / 255.0F
            ' For indexed bitmaps, R, G and B of each used palette entry become the three scaled
            ' components, and the entry is replaced with the converted color.
            If format = PixelFormat.Format8bppIndexed Then
                Dim palette As ColorPalette = image.Palette
                Dim newEntries As Color() = New Color(palette.Entries.Length - 1) {}
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim offset As Integer = row * stride + col
                        Dim entry As Integer = pixels(offset)
                        Dim current As Color = palette.Entries(entry)
                        Dim components As [Single]() = New [Single](2) {}
                        components(0) = lightnessScale * current.R
                        components(1) = aScale * current.G + space.pdf4net_symbol00002()(0)
                        components(2) = bScale * current.B + space.pdf4net_symbol00002()(2)
                        current = space.pdf4net_symbol00003(components).pdf4net_symbol00001()
                        newEntries(entry) = current
                    Next
                Next
                For entryIndex As Integer = 0 To newEntries.Length - 1
                    palette.Entries(entryIndex) = newEntries(entryIndex)
                Next
                image.Palette = palette
            End If
            If format = PixelFormat.Format24bppRgb Then
                For row As Integer = 0 To height - 1
                    For col As Integer = 0 To width - 1
                        Dim offset As Integer = row * stride + col * 3
                        Dim components As [Single]() = New [Single](2) {}
                        ' In 24bpp memory R sits at offset + 2, so lightness comes from red and
                        ' the third component from blue.
                        components(0) = lightnessScale * pixels(offset + 2)
                        components(1) = aScale * pixels(offset + 1) + space.pdf4net_symbol00002()(0)
                        components(2) = bScale * pixels(offset) + space.pdf4net_symbol00002()(2)
                        Dim converted As Color = space.pdf4net_symbol00003(components).pdf4net_symbol00001()
                        pixels(offset) = converted.B
                        pixels(offset + 1) = converted.G
                        pixels(offset + 2) = converted.R
                    Next
                Next
            End If
        End Sub
        ''<summary>
        ''Prepare the really correct mask
        ''</summary>
        Friend Shared Sub pdf4net_symbol00001(ByVal image As Bitmap, ByVal alpha As Byte)
            ' Gives every pixel that is not fully transparent the given alpha. With alpha 128,
            ' opaque and partly visible pixels all become 128, while pixels at alpha 0 stay 0.
            Dim rect As New Rectangle(0, 0, image.Width, image.Height)
            Dim lockData As BitmapData = image.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim pixels As Byte() = New Byte(lockData.Stride * image.Height - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)
            For index As Integer = 0 To pixels.Length - 1 Step 4
                If pixels(index + 3) <> 0 Then
                    pixels(index + 3) = alpha
                End If
            Next

            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, pixels.Length)
            image.UnlockBits(lockData)
        End Sub
        ''<summary>
        ''Resampling ( simple method )
        ''</summary>
        Friend Shared Function pdf4net_symbol00001(ByVal pixels As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal newWidth As Integer, ByVal newHeight As Integer) As Byte()
            ' Resamples a BGRA buffer by drawing it scaled into a new bitmap with GDI+'s default
            ' settings and returns the new bytes, stride * newHeight long. The input must not
            ' exceed width * height * 4 bytes, the size of the locked area it is copied into.
            Dim source As New Bitmap(width, height, PixelFormat.Format32bppArgb)

            Dim rect As New Rectangle(0, 0, width, height)
            Dim lockData As BitmapData = source.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Runtime.InteropServices.Marshal.Copy(pixels, 0, lockData.Scan0, pixels.Length)
            source.UnlockBits(lockData)

            Dim target As New Bitmap(newWidth, newHeight, PixelFormat.Format32bppArgb)
            Dim graphics As Graphics = Graphics.FromImage(target)
            graphics.DrawImage(source, 0, 0, newWidth, newHeight)
            graphics.Dispose()
            source.Dispose()

            rect = New Rectangle(0, 0, newWidth, newHeight)
            lockData = target.LockBits(rect, ImageLockMode.[ReadOnly], PixelFormat.Format32bppArgb)
            pixels = New Byte(lockData.Stride * newHeight - 1) {}
            Runtime.InteropServices.Marshal.Copy(lockData.Scan0, pixels, 0, pixels.Length)
            target.UnlockBits(lockData)
            target.Dispose()

            Return pixels
        End Function
        ''<summary>
        ''Inflate bits
        ''</summary>
        Friend Shared Function pdf4net_symbol00001(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer) As Byte()
            ' Unpacks a 1-bit image with byte-padded rows into one byte per pixel: 255 for a set
            ' bit and 0 for a clear bit, most significant bit first. For width 10, rowBytes is (10
            ' + 7) \ 8 = 2 and each result row is 10 bytes.
            Dim rowBytes As Integer = (width + 7) \ 8
            Dim result As Byte() = New Byte(width * height - 1) {}
            For row As Integer = 0 To height - 1
                For col As Integer = 0 To width - 1 Step 8
                    Dim packed As Byte = data(row * rowBytes + (col \ 8))
                    Dim value0 As Byte = CByte(((packed >> 7) And &H1) * 255)
                    result(row * width + col) = value0
                    If col + 1 < width Then
                        Dim value1 As Byte = CByte(((packed >> 6) And &H1) * 255)
                        result(row * width + (col + 1)) = value1
                    End If

                    If col + 2 < width Then
                        Dim value2 As Byte = CByte(((packed >> 5) And &H1) * 255)
                        result(row * width + (col + 2)) = value2
                    End If

                    If col + 3 < width Then
                        Dim value3 As Byte = CByte(((packed >> 4) And &H1) * 255)
                        result(row * width + (col + 3)) = value3
                    End If

                    If col + 4 < width Then
                        Dim value4 As Byte = CByte(((packed >> 3) And &H1) * 255)
                        result(row * width + (col + 4)) = value4
                    End If

                    If col + 5 < width Then
                        Dim value5 As Byte = CByte(((packed >> 2) And &H1) * 255)
                        result(row * width + (col + 5)) = value5
                    End If

                    If col + 6 < width Then
                        Dim value6 As Byte = CByte(((packed >> 1) And &H1) * 255)
                        result(row * width + (col + 6)) = value6
                    End If

                    If col + 7 < width Then
                        Dim value7 As Byte = CByte((packed And &H1) * 255)
                        result(row * width + (col + 7)) = value7
                    End If
                Next
            Next
            Return result
        End Function
#End Region
    End Class
End Namespace
