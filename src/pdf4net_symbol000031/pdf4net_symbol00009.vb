Imports System.Text
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Namespace pdf4net_symbol000031
''' <exclude/>
Friend Class pdf4net_symbol00009

#Region "Private members"
    ''' <exclude/>
    Private _font As Font
    ''' <exclude/>
    Private _fileName As String
    ''' <exclude/>
    Private _stream As Stream
    ''' <exclude/>
    Private _tables As Hashtable
    ''' <exclude/>
    Private _macCharMap As Hashtable
    ''' <exclude/>
    Private _unicodeCharMap As Hashtable
    ''' <exclude/>
    Private _glyphWidths As Integer()
    ''' <exclude/>
    Private _winAnsiChars As Char()
    ''' <exclude/>
    Private _fontName As String = ""
    ''' <exclude/>
    Private _hdc As IntPtr = IntPtr.Zero
    ''' <exclude/>
    Private _symbolic As Boolean
#End Region

#Region "Constructors"
    ''' <exclude/>
    Friend Sub New(ByVal fileName As String)
        ' A file path source: nothing is opened here; pdf4net_symbol00002 checks the extension and
        ' opens the file only when the font is read.
        _fileName = fileName
        _stream = Nothing
        _font = Nothing
    End Sub

    ''' <exclude/>
    Friend Sub New(ByVal stream As Stream)
        ' A caller-supplied stream is used as-is and ReadFontDefinition never closes it. Every
        ' table read seeks from SeekOrigin.Begin, so the font data must start at position 0 of
        ' this stream.
        _stream = stream
        _fileName = ""
        _font = Nothing
    End Sub

    ''' <exclude/>
    Friend Sub New(ByVal font As Font)
        ' _stream keeps its default of Nothing here, so ReadFontDefinition reads tables through
        ' _hdc instead of a reader. _fileName stays empty, so messages built from it show an empty
        ' name.
        _font = font
        _fileName = ""
    End Sub

#End Region

#Region "Properties"
    ''' <exclude/>
    Friend ReadOnly Property SourceFont As Font
        Get
            Return _font
        End Get
    End Property

    ''' <exclude/>
    Friend ReadOnly Property SourceStream As Stream
        Get
            Return _stream
        End Get
    End Property

    ''' <exclude/>
    Friend Property Symbolic As Boolean
        Get
            Return _symbolic
        End Get
        Set(ByVal value As Boolean)
            ' ReadFontDefinition overwrites this value while parsing cmap: the flag is reset to
            ' False and set True only when a (3,0) subtable record exists.
            _symbolic = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <exclude/>
    Friend Function pdf4net_symbol00001(ByVal b As Byte()) As Integer
        ' Big-endian 32-bit read, so 00 01 00 00 gives 65536. VB shifts are not overflow-checked,
        ' so a first byte of 0x80 or more yields a negative Integer, read as a signed value.
        Return (CInt(b(0)) << 24) + (CInt(b(1)) << 16) + (CInt(b(2)) << 8) + CInt(b(3))
    End Function

    ''' <exclude/>
    Friend Function BytesToShort(ByVal b As Byte()) As Short
        ' Big-endian signed 16-bit read. The shifted high byte wraps within Short, so FF FE gives
        ' -256 + 254 = -2. Adding the low byte never overflows because the shifted value's low
        ' eight bits are zero.
        Return (CShort(b(0)) << 8) + CShort(b(1))
    End Function

    ''' <exclude/>
    Friend Function BytesToUShort(ByVal b As Byte()) As UShort
        ' Big-endian unsigned 16-bit read, so 01 F4 gives 500.
        Return (CUShort(b(0)) << 8) + CUShort(b(1))
    End Function

    ''' <exclude/>
    Friend Function BytesToUnicodeString(ByVal b As Byte()) As String
        ' Decodes big-endian UTF-16 code units, two bytes per char, so 00 41 00 42 gives "AB". The
        ' integer halving drops an odd trailing byte.
        Dim len As Integer = (b.Length \ 2)
        Dim sb As StringBuilder = New StringBuilder(b.Length)
        For i As Integer = 0 To len - 1
            Dim ch As Char = ChrW((CInt(b(2 * i)) << 8) + CInt(b(2 * i + 1)))
            sb.Append(ch)
        Next i
        Return sb.ToString()
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00002() As Stream
        ' Sources are tried in priority order: font object, then caller stream, then file path.
        ' ReadFontDefinition calls this only when _font is Nothing, so from there the font branch
        ' is never reached.
        If (_font Is Nothing) Then
            If (_stream Is Nothing) Then
                ' The test is case-insensitive through ToLower, so "Arial.TTF" passes. Any other
                ' extension fails before the file is touched.
                If (Not _fileName.ToLower().EndsWith(".ttf")) AndAlso (Not _fileName.ToLower().EndsWith(".otf")) Then
                    Throw New Exception("The '" & _fileName & "' file is not a TTF or OTF file.")
                End If

                Try
                    ' Opened read-only with FileShare.Read, so other readers can keep the file
                    ' open. ReadFontDefinition closes this stream through its BinaryReader because
                    ' _stream is Nothing on this path.
                    Dim fileStream As FileStream = New FileStream(_fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Return fileStream
                Catch e As Exception
                    ' The failure is rethrown as a plain Exception that carries the inner message
                    ' text, not the inner exception object.
                    Throw New Exception("Can not open file '" & _fileName & "' for reading. Error: " & e.Message)
                End Try
            Else
                ' The stream is returned without seeking, so the signature is read from its
                ' current position.
                Return _stream
            End If

        Else
            ' The call that passes a null buffer and size 0 supplies the byte count that sizes the
            ' array. The second call fills that array. The ToHfont handle and the context are then
            ' passed to the two remaining helpers.
            Dim dc As IntPtr = Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002("DISPLAY", Nothing, Nothing, IntPtr.Zero)
            Dim hfont As IntPtr = _font.ToHfont()
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(dc, hfont)
            Dim length As UInteger = Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(dc, 0UI, 0UI, Nothing, 0UI)
            Dim b As Byte() = New Byte(CInt(length) - 1) {}
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(dc, 0UI, 0UI, b, length)
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00004(hfont)
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00003(dc)
            ' publiclyVisible is True, so callers can reach the underlying array through
            ' GetBuffer.
            Dim ms As MemoryStream = New MemoryStream(b, 0, b.Length, True, True)
            Return ms
        End If
    End Function

    ''' <exclude/>
    Private Function TableTag(ByVal tag As String) As UInteger
        ' Packs the four ASCII tag bytes with the first character in the lowest byte, so "head"
        ' (68 65 61 64 hex) gives &H64616568. Tags must be exactly four characters, such as "CFF "
        ' with its trailing space; shorter strings fail on the byte index.
        Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(tag)
        Return (CUInt(b(3)) << 24) Or (CUInt(b(2)) << 16) Or (CUInt(b(1)) << 8) Or CUInt(b(0))
    End Function

    ''' <exclude/>
    Private Function SubArray(ByVal b As Byte(), ByVal start As Integer, ByVal length As Integer) As Byte()
        ' Copies length bytes starting at start. Array.Copy throws if the range runs past the end
        ' of b, so every fixed offset used below assumes the table is at least that long.
        Dim result As Byte() = New Byte((length) - 1) {}
        Array.Copy(b, start, result, 0, length)
        Return result
    End Function

    ''' <exclude/>
    Private Function GetFontData(ByVal tag As String) As Byte()
        Dim tableName As UInteger = TableTag(tag)
        ' The first call passes no buffer and is used only for its size. A result of
        ' UInteger.MaxValue is treated as an absent table and yields Nothing, which the post and
        ' cmap readers test for. This works only while _hdc holds the context set up by
        ' ReadFontDefinition.
        Dim dataSize As UInteger = Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(_hdc, tableName, 0UI, Nothing, 0UI)
        If dataSize <> UInteger.MaxValue Then
            Dim b As Byte() = New Byte(CLng(dataSize) - 1) {}
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(_hdc, tableName, 0UI, b, dataSize)
            Return b
        Else
            Return Nothing
        End If

    End Function

    ''' <exclude/>
    Friend Function ReadFontDefinition() As Global.pdf4net_symbol00006.pdf4net_symbol000041
        Dim br As BinaryReader = Nothing
        Dim hfont As IntPtr = IntPtr.Zero
        ' On the device-context path br stays Nothing. Every table reader below branches on br:
        ' with a reader it uses the _tables directory, otherwise it calls GetFontData on _hdc.
        If _font Is Nothing Then
            br = New BinaryReader(pdf4net_symbol00002(), System.Text.Encoding.ASCII)
        Else
            _hdc = Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002("DISPLAY", Nothing, Nothing, IntPtr.Zero)
            hfont = _font.ToHfont()
            Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00002(_hdc, hfont)
        End If

        Try
        ' 65536 equals &H10000. The device-context path has no signature bytes to read, so it
        ' always passes the Select Case.
        Dim signature As Integer = 65536
        If br IsNot Nothing Then
            ' Reads the first four bytes big-endian. The reader then sits at offset 4, where the
            ' directory reader expects the table count.
            signature = pdf4net_symbol00001(br.ReadBytes(4))
        End If

        Select Case signature
            ' Only these two signature values are accepted; any other value falls to the Case Else
            ' exception.
            Case &H10000, &H4F54544F
                Dim fontDef As New Global.pdf4net_symbol00006.pdf4net_symbol000041()

                'read tables
                pdf4net_symbol00001(br)
                ' The directory call just above must run first, because every stream-path reader
                ' looks up its table offset in _tables. On the device-context path that call
                ' returns at once.
                fontDef.pdf4net_symbol00001(ReadPostScriptName(br))
                ' _fontName is kept for the exceptions thrown when non-Unicode text contains codes
                ' of 256 or more.
                _fontName = fontDef.pdf4net_symbol00001()

                ' The head value at offset 18, units per em, scales every metric below to a
                ' 1000-unit em. It is also the base for the OS/2 fallback.
                Dim head As pdf4net_symbol00003.pdf4net_symbol00007 = ReadHeadTable(br)
                Dim hhea As Global.pdf4net_symbol00009.pdf4net_symbol000011 = ReadHheaTable(br)

                ' Units per em is passed as defaultSbTypoAscender. The OS/2 reader uses it when
                ' the table version is below 2.
                Dim os2 As Global.pdf4net_symbol000041.pdf4net_symbol00007 = pdf4net_symbol00001(br, head.pdf4net_symbol00002)
                Dim italicAngle As Single = 0.0F
                Dim isFixedPitch As Boolean = False 'true = constant width
                ' When the post table is missing, this call sets italicAngle to the -9999 marker
                ' and leaves isFixedPitch False.
                pdf4net_symbol00001(br, italicAngle, isFixedPitch)

                'If italicAngle = -9999.0F, then derive the angle from the caret slope in HHEA
                If italicAngle = -9999.0F Then
                    ' The result is Atan2 of the hhea value at offset 20 over the value at offset
                    ' 18, converted to degrees and negated. With 1 at offset 18 and 0 at offset 20
                    ' the angle is 0; with 5 and 1 it is about -11.3.
                    italicAngle = CSng(-1 * Math.Atan2(CDbl(hhea.pdf4net_symbol00008), CDbl(hhea.pdf4net_symbol00007)) * 180 / Math.PI)
                End If

                ' Widths must load before the cmap parse on the next line, because every map entry
                ' stores its width by looking up _glyphWidths. The count passed is the unsigned
                ' hhea value at offset 34.
                _glyphWidths = pdf4net_symbol00001(br, hhea.we, head.pdf4net_symbol00002)
                ' Parsing cmap also resets _symbolic. The flag passed to fontDef a few lines on
                ' therefore reflects the font's own subtables, not a value set through Symbolic.
                pdf4net_symbol00002(br)

                'update font properties
                fontDef.pdf4net_symbol00001(isFixedPitch)
                fontDef.pdf4net_symbol00001(italicAngle)
                fontDef.pdf4net_symbol00002(_symbolic)
                fontDef.pdf4net_symbol00001(head.wc)
                ' Integer division drops the fraction before the conversion to Single: with 2048
                ' units per em, 1434 * 1000 \ 2048 gives 700. The value used is the OS/2 value at
                ' offset 88, or its 70% fallback.
                fontDef.pdf4net_symbol00004(CSng(os2.ws * 1000 \ head.pdf4net_symbol00002))
                fontDef.pdf4net_symbol00006(CSng(os2.pdf4net_symbol000041 * 1000 \ head.pdf4net_symbol00002))
                If fontDef.pdf4net_symbol00006() = 0 Then
                    fontDef.pdf4net_symbol00006(fontDef.pdf4net_symbol00004())
                End If

                ' The value at offset 70 is signed, and integer division truncates toward zero. So
                ' -434 with 2048 units per em gives -211.
                fontDef.pdf4net_symbol00007(CSng(os2.pdf4net_symbol000051 * 1000 \ head.pdf4net_symbol00002))
                ' This is the sum the OS/2 reader computed (offset 68 minus offset 70 plus offset
                ' 72), scaled the same way.
                fontDef.pdf4net_symbol00008(CSng(os2.pdf4net_symbol000071 * 1000 \ head.pdf4net_symbol00002))
                ' The four signed head values at offsets 36, 38, 40 and 42 are each scaled to 1000
                ' units and passed to the rectangle in that order.
                fontDef.pdf4net_symbol00001(New PDFRect(CSng(head.wa * 1000 \ head.pdf4net_symbol00002), CSng(head.wb * 1000 \ head.pdf4net_symbol00002), CSng(head.pdf4net_symbol00003 * 1000 \ head.pdf4net_symbol00002), CSng(head.pdf4net_symbol00004 * 1000 \ head.pdf4net_symbol00002)))
                fontDef.pdf4net_symbol00010(80.0F)
                ' GetCharWidths also fills _winAnsiChars. The three mapping methods near the end
                ' index that array, so they depend on this call having run.
                fontDef.pdf4net_symbol00001(GetCharWidths())
                If br IsNot Nothing Then
                    ' A "CFF " entry in the directory sets this flag. The device-context path
                    ' requests the same table and tests the result for Nothing.
                    fontDef.pdf4net_symbol00003(_tables("CFF ") IsNot Nothing)
                Else
                    Dim raw As Byte() = GetFontData("CFF ")
                    fontDef.pdf4net_symbol00003(raw IsNot Nothing)
                End If

                ' The reader, and with it the stream, is closed only when this class opened the
                ' file. A caller's stream stays open for the caller to dispose.
                If (br IsNot Nothing) AndAlso (_stream Is Nothing) Then
                    br.Close()
                End If

                ' The ToHfont handle and the context created at the start are passed to the two
                ' remaining helpers before the definition is returned.
                If hfont <> IntPtr.Zero Then
                    Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00004(hfont)
                End If

                If _hdc <> IntPtr.Zero Then
                    Global.pdf4net_symbol000041.pdf4net_symbol00001.pdf4net_symbol00003(_hdc)
                End If

                Return fontDef

            Case Else
                ' For a stream source _fileName is empty, so the message shows '' as the file
                ' name.
                Throw New Exception("The '" & _fileName & "' file is not a valid TTF/OTF font.")
        End Select
        Catch
            ' Any failure closes a reader this class opened, then Throw rethrows the original
            ' exception unchanged.
            If (br IsNot Nothing) AndAlso (_stream Is Nothing) Then
                br.Close()
            End If
            Throw
        End Try

    End Function

    ''' <exclude/>
    Protected Sub pdf4net_symbol00001(ByVal br As BinaryReader)
        ' Only the stream path needs the directory. The reader is at offset 4, just after the
        ' signature, where the 16-bit table count sits.
        If br Is Nothing Then Return
        _tables = New Hashtable()
        Dim tableCount As Integer = BytesToUShort(br.ReadBytes(2))
        ' Skips the three 16-bit search fields (6 bytes) that follow the table count.
        br.BaseStream.Seek(6, SeekOrigin.Current)
        For z As Integer = 0 To tableCount - 1
            Dim name As String = System.Text.Encoding.ASCII.GetString(br.ReadBytes(4))
            ' Skips the record's 4-byte checksum. The next two 32-bit values are the table offset,
            ' which all readers seek to, and the table length.
            br.BaseStream.Seek(4, SeekOrigin.Current)
            Dim table As New Global.pdf4net_symbol000041.pdf4net_symbol00006()
            table.pdf4net_symbol00001 = pdf4net_symbol00001(br.ReadBytes(4))
            table.pdf4net_symbol00002 = pdf4net_symbol00001(br.ReadBytes(4))
            ' Hashtable.Add throws on a duplicate tag, so a font that lists the same table twice
            ' fails here. A missing tag later reads back as Nothing from the indexer, which the
            ' readers check.
            _tables.Add(name, table)
        Next
    End Sub

    ''' <exclude/>
    Friend Function ReadHeadTable(ByVal br As BinaryReader) As pdf4net_symbol00003.pdf4net_symbol00007
        Dim head As New pdf4net_symbol00003.pdf4net_symbol00007()
        If br IsNot Nothing Then
            Dim headTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("head"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            If headTable Is Nothing Then
                Throw New Exception("Invalid font file: " & _fileName & ". Table 'head' does not exist.")
            End If

            ' Seeks to head offset 16 and reads the values at 16 and 18. The 16-byte skip then
            ' lands on offset 36, matching the fixed offsets of the raw branch below.
            br.BaseStream.Seek(headTable.pdf4net_symbol00001 + 16, SeekOrigin.Begin)
            head.pdf4net_symbol00001 = (BytesToUShort(br.ReadBytes(2)))
            head.pdf4net_symbol00002 = (BytesToUShort(br.ReadBytes(2)))
            br.BaseStream.Seek(16, SeekOrigin.Current)
            head.wa = BytesToShort(br.ReadBytes(2))
            head.wb = BytesToShort(br.ReadBytes(2))
            head.pdf4net_symbol00003 = BytesToShort(br.ReadBytes(2))
            head.pdf4net_symbol00004 = BytesToShort(br.ReadBytes(2))
            head.wc = (BytesToUShort(br.ReadBytes(2)))
        Else
            ' The raw branch reads the same offsets, 16 through 44, directly from the table bytes.
            Dim raw As Byte() = GetFontData("head")
            head.pdf4net_symbol00001 = BytesToUShort(SubArray(raw, 16, 2))
            head.pdf4net_symbol00002 = BytesToUShort(SubArray(raw, 18, 2))
            head.wa = BytesToShort(SubArray(raw, 36, 2))
            head.wb = BytesToShort(SubArray(raw, 38, 2))
            head.pdf4net_symbol00003 = BytesToShort(SubArray(raw, 40, 2))
            head.pdf4net_symbol00004 = BytesToShort(SubArray(raw, 42, 2))
            head.wc = (BytesToUShort(SubArray(raw, 44, 2)))
        End If

        Return head
    End Function

    ''' <exclude/>
    Friend Function ReadHheaTable(ByVal br As BinaryReader) As Global.pdf4net_symbol00009.pdf4net_symbol000011
        Dim hhea As New Global.pdf4net_symbol00009.pdf4net_symbol000011()
        If br IsNot Nothing Then
            Dim hheaTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("hhea"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            If hheaTable Is Nothing Then
                Throw New Exception("Invalid font file: " & _fileName & ". Table 'hhea' does not exist.")
            End If
            ' Starts at hhea offset 4 and reads nine consecutive 16-bit values, covering offsets 4
            ' to 20. It then skips 12 bytes to reach offset 34.
            br.BaseStream.Seek(hheaTable.pdf4net_symbol00001 + 4, SeekOrigin.Begin)
            hhea.pdf4net_symbol00001 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00002 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00003 = BytesToShort(br.ReadBytes(2))
            hhea.wd = (BytesToUShort(br.ReadBytes(2)))
            hhea.pdf4net_symbol00004 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00005 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00006 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00007 = BytesToShort(br.ReadBytes(2))
            hhea.pdf4net_symbol00008 = BytesToShort(br.ReadBytes(2))
            br.BaseStream.Seek(12, SeekOrigin.Current)
            hhea.we = (BytesToUShort(br.ReadBytes(2)))
        Else
            Dim raw As Byte() = GetFontData("hhea")
            hhea.pdf4net_symbol00001 = BytesToShort(SubArray(raw, 4, 2))
            hhea.pdf4net_symbol00002 = BytesToShort(SubArray(raw, 6, 2))
            hhea.pdf4net_symbol00003 = BytesToShort(SubArray(raw, 8, 2))
            hhea.wd = (BytesToUShort(SubArray(raw, 10, 2)))
            hhea.pdf4net_symbol00004 = BytesToShort(SubArray(raw, 12, 2))
            hhea.pdf4net_symbol00005 = BytesToShort(SubArray(raw, 14, 2))
            hhea.pdf4net_symbol00006 = BytesToShort(SubArray(raw, 16, 2))
            hhea.pdf4net_symbol00007 = BytesToShort(SubArray(raw, 18, 2))
            hhea.pdf4net_symbol00008 = BytesToShort(SubArray(raw, 20, 2))
            ' Offset 34 matches the stream branch: 22 after the last 2-byte read at offset 20,
            ' plus the 12 skipped bytes.
            hhea.we = (BytesToUShort(SubArray(raw, 34, 2)))
        End If

        Return hhea
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00001(ByVal br As BinaryReader, ByVal defaultSbTypoAscender As Integer) As Global.pdf4net_symbol000041.pdf4net_symbol00007
        Dim os2 As New Global.pdf4net_symbol000041.pdf4net_symbol00007()

        If br IsNot Nothing Then
            Dim os2Table As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("OS/2"), Global.pdf4net_symbol000041.pdf4net_symbol00006)

            If os2Table Is Nothing Then
                Throw New Exception("Invalid font file: " & _fileName & ". Table 'os/2' does not exist.")
            End If

            ' Sequential reads from the table start cover offsets 0 to 31. Then come ten bytes at
            ' 32, a 16-byte skip to 58, four bytes there, and 16-bit values from 62 onward. The
            ' raw branch uses the same offsets explicitly.
            br.BaseStream.Seek(os2Table.pdf4net_symbol00001, SeekOrigin.Begin)

            Dim version As Integer = BytesToUShort(br.ReadBytes(2))
            os2.pdf4net_symbol00001 = BytesToShort(br.ReadBytes(2))
            os2.wf = (BytesToUShort(br.ReadBytes(2)))
            os2.pdf4net_symbol00002 = (BytesToUShort(br.ReadBytes(2)))
            os2.wg = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00003 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00004 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00005 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00006 = BytesToShort(br.ReadBytes(2))
            os2.wh = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00008 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00009 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol00010 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol000011 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol000021 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol000031 = BytesToShort(br.ReadBytes(2))
            os2.wi = br.ReadBytes(10)
            br.BaseStream.Seek(16, SeekOrigin.Current)
            os2.wj = br.ReadBytes(4)
            os2.wk = (BytesToUShort(br.ReadBytes(2)))
            os2.wl = (BytesToUShort(br.ReadBytes(2)))
            os2.wm = (BytesToUShort(br.ReadBytes(2)))
            os2.pdf4net_symbol000041 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol000051 = BytesToShort(br.ReadBytes(2))
            os2.pdf4net_symbol000061 = BytesToShort(br.ReadBytes(2))
            ' This value is computed, not read: offset 68 minus offset 70 plus offset 72. With
            ' 1638, -410 and 0 it gives 2048. CShort throws OverflowException if the sum falls
            ' outside the Short range.
            os2.pdf4net_symbol000071 = CShort(os2.pdf4net_symbol000041 - os2.pdf4net_symbol000051 + os2.pdf4net_symbol000061)
            os2.wn = (BytesToUShort(br.ReadBytes(2)))
            os2.wo = (BytesToUShort(br.ReadBytes(2)))
            ' The 32-bit fields at offsets 78 and 82 default to 0 and are read only for table
            ' version 1 and later.
            os2.wp = 0
            os2.wq = 0
            If version > 0 Then
                os2.wp = pdf4net_symbol00001(br.ReadBytes(4))
                os2.wq = pdf4net_symbol00001(br.ReadBytes(4))
            End If
            ' Fields at offsets 86 and 88 exist only from version 2. For older tables the
            ' offset-88 value becomes 70% of defaultSbTypoAscender, truncated, so 2048 gives
            ' Fix(1433.6) = 1433.
            If version > 1 Then
                os2.wr = (BytesToShort(br.ReadBytes(2)))
                os2.ws = (BytesToShort(br.ReadBytes(2)))
            Else
                os2.ws = CInt(Fix(0.7 * defaultSbTypoAscender))
            End If
        Else
            Dim raw As Byte() = GetFontData("OS/2")
            Dim version As Integer = BytesToUShort(SubArray(raw, 0, 2))
            os2.pdf4net_symbol00001 = BytesToShort(SubArray(raw, 2, 2))
            os2.wf = (BytesToUShort(SubArray(raw, 4, 2)))
            os2.pdf4net_symbol00002 = (BytesToUShort(SubArray(raw, 6, 2)))
            os2.wg = BytesToShort(SubArray(raw, 8, 2))
            os2.pdf4net_symbol00003 = BytesToShort(SubArray(raw, 10, 2))
            os2.pdf4net_symbol00004 = BytesToShort(SubArray(raw, 12, 2))
            os2.pdf4net_symbol00005 = BytesToShort(SubArray(raw, 14, 2))
            os2.pdf4net_symbol00006 = BytesToShort(SubArray(raw, 16, 2))
            os2.wh = BytesToShort(SubArray(raw, 18, 2))
            os2.pdf4net_symbol00008 = BytesToShort(SubArray(raw, 20, 2))
            os2.pdf4net_symbol00009 = BytesToShort(SubArray(raw, 22, 2))
            os2.pdf4net_symbol00010 = BytesToShort(SubArray(raw, 24, 2))
            os2.pdf4net_symbol000011 = BytesToShort(SubArray(raw, 26, 2))
            os2.pdf4net_symbol000021 = BytesToShort(SubArray(raw, 28, 2))
            os2.pdf4net_symbol000031 = BytesToShort(SubArray(raw, 30, 2))
            os2.wi = SubArray(raw, 32, 10)
            os2.wj = SubArray(raw, 58, 4)
            os2.wk = (BytesToUShort(SubArray(raw, 62, 2)))
            os2.wl = (BytesToUShort(SubArray(raw, 64, 2)))
            os2.wm = (BytesToUShort(SubArray(raw, 66, 2)))
            os2.pdf4net_symbol000041 = BytesToShort(SubArray(raw, 68, 2))
            os2.pdf4net_symbol000051 = BytesToShort(SubArray(raw, 70, 2))
            os2.pdf4net_symbol000061 = BytesToShort(SubArray(raw, 72, 2))
            os2.pdf4net_symbol000071 = CShort(os2.pdf4net_symbol000041 - os2.pdf4net_symbol000051 + os2.pdf4net_symbol000061)
            os2.wn = (BytesToUShort(SubArray(raw, 74, 2)))
            os2.wo = (BytesToUShort(SubArray(raw, 76, 2)))
            os2.wp = 0
            os2.wq = 0
            If version > 0 Then
                os2.wp = pdf4net_symbol00001(SubArray(raw, 78, 4))
                os2.wq = pdf4net_symbol00001(SubArray(raw, 82, 4))
            End If
            If version > 1 Then
                os2.wr = BytesToShort(SubArray(raw, 86, 2))
                os2.ws = (BytesToShort(SubArray(raw, 88, 2)))
            Else
                os2.ws = CInt(Fix(0.7 * defaultSbTypoAscender))
            End If
        End If

        Return os2
    End Function

    ''' <exclude/>
    Protected Sub pdf4net_symbol00001(ByVal br As BinaryReader, ByRef ItalicAngle As Single, ByRef isFixedPitch As Boolean)
        If br IsNot Nothing Then
            Dim postTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("post"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            ' The -9999 marker is not a real angle; ReadFontDefinition replaces it with an angle
            ' derived from hhea.
            If postTable Is Nothing Then
                ' Font doesn't include a PostScript table, therefore it has no angle
                ItalicAngle = -9999.0F
                Return
            End If

            ' Post offset 4 holds a 16.16 fixed value: the signed high half plus the unsigned low
            ' half over 65536. So FFF4 8000 gives -12 + 0.5 = -11.5.
            br.BaseStream.Seek(postTable.pdf4net_symbol00001 + 4, SeekOrigin.Begin)
            Dim intpart As Short = (BytesToShort(br.ReadBytes(2)))
            Dim fraction As Integer = (BytesToUShort(br.ReadBytes(2)))
            ItalicAngle = CType(intpart + fraction / 65536.0F, Single)
            ' Skips the two 16-bit fields at offsets 8 and 10 to read the 32-bit value at offset
            ' 12. Any nonzero value sets isFixedPitch.
            br.BaseStream.Seek(4, SeekOrigin.Current)
            isFixedPitch = (pdf4net_symbol00001(br.ReadBytes(4)) <> 0)
        Else
            Dim raw As Byte() = GetFontData("post")
            If raw Is Nothing Then
                ' Font doesn't include a PostScript table, therefore it has no angle
                ItalicAngle = -9999.0F
                Return
            End If

            Dim intpart As Short = BytesToShort(SubArray(raw, 4, 2))
            Dim fraction As Integer = (BytesToUShort(SubArray(raw, 6, 2)))
            ItalicAngle = CType(intpart + fraction / 65536.0F, Single)
            ' The raw branch uses the same offsets: 4 for the angle and 12 for the fixed-pitch
            ' flag.
            isFixedPitch = pdf4net_symbol00001(SubArray(raw, 12, 4)) <> 0

        End If
    End Sub

    ''' <exclude/>
    Protected Function ReadPostScriptName(ByVal br As BinaryReader) As String
        If br IsNot Nothing Then
            Dim nameTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("name"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            If nameTable Is Nothing Then
                Throw New PDFException("Invalid font file: " & _fileName & ". Table 'name' does not exist.")
            End If
            ' Skips the 2-byte format field. The next two values are the record count and the
            ' offset of string storage from the table start.
            br.BaseStream.Seek(nameTable.pdf4net_symbol00001 + 2, SeekOrigin.Begin)
            Dim count As Integer = BytesToUShort(br.ReadBytes(2))
            Dim length1 As Integer = BytesToUShort(br.ReadBytes(2))
            ' Records are read in order, and the first one with name ID 6 wins, whatever its
            ' platform or language.
            For z As Integer = 0 To count - 1
                Dim platformId As Integer = BytesToUShort(br.ReadBytes(2))
                Dim encodingId As Integer = BytesToUShort(br.ReadBytes(2))
                Dim languageId As Integer = BytesToUShort(br.ReadBytes(2))
                Dim nameId As Integer = BytesToUShort(br.ReadBytes(2))
                Dim length As Integer = BytesToUShort(br.ReadBytes(2))
                Dim offset As Integer = BytesToUShort(br.ReadBytes(2))
                If nameId = 6 Then
                    ' postscript name
                    br.BaseStream.Seek(nameTable.pdf4net_symbol00001 + length1 + offset, SeekOrigin.Begin)
                    Dim raw As Byte() = br.ReadBytes(length)
                    Dim fontElement As String
                    ' Platforms 0 and 3 are decoded as big-endian UTF-16 when the length is even,
                    ' and as ASCII otherwise. Every other platform is read as ASCII.
                    If platformId = 0 OrElse platformId = 3 Then
                        fontElement = If((length Mod 2 = 0), BytesToUnicodeString(raw), System.Text.Encoding.ASCII.GetString(raw))
                    Else
                        fontElement = System.Text.Encoding.ASCII.GetString(raw)
                    End If
                    Return fontElement
                End If

            Next
            ' Without a name ID 6 record, the file name, extension included, is used with spaces
            ' turned into hyphens, so "My Font.ttf" gives "My-Font.ttf".
            Dim fi As FileInfo = New FileInfo(_fileName)
            Return fi.Name.Replace(" "c, "-"c)
        Else
            Dim raw As Byte() = GetFontData("name")
            Dim count As Integer = BytesToUShort(SubArray(raw, 2, 2))
            Dim stringOffset As Integer = BytesToUShort(SubArray(raw, 4, 2))
            ' Each name record is 12 bytes, and the first starts at offset 6, after the format,
            ' count and string-offset fields.
            Dim rec_size As Integer = 12
            For z As Integer = 0 To count - 1
                Dim platformId As Integer = BytesToUShort(SubArray(raw, 6 + rec_size * z, 2))
                Dim encodingId As Integer = BytesToUShort(SubArray(raw, 8 + rec_size * z, 2))
                Dim languageId As Integer = BytesToUShort(SubArray(raw, 10 + rec_size * z, 2))
                Dim nameId As Integer = BytesToUShort(SubArray(raw, 12 + rec_size * z, 2))
                Dim length As Integer = BytesToUShort(SubArray(raw, 14 + rec_size * z, 2))
                Dim offset As Integer = BytesToUShort(SubArray(raw, 16 + rec_size * z, 2))
                If nameId = 6 Then
                    ' The string starts at stringOffset plus the record's own offset, both
                    ' measured from the start of the table.
                    Dim data As Byte() = SubArray(raw, stringOffset + offset, length)
                    Dim font As String
                    If platformId = 0 OrElse platformId = 3 Then
                        font = If((length Mod 2 = 0), BytesToUnicodeString(data), System.Text.Encoding.ASCII.GetString(data))
                    Else
                        font = System.Text.Encoding.ASCII.GetString(data)
                    End If
                    Return font
                End If
            Next
            ' The device-context fallback uses the font's name with spaces turned into hyphens, so
            ' "Times New Roman" gives "Times-New-Roman".
            Return _font.Name.Replace(" ", "-")
        End If
    End Function

    ''' <exclude/>
    Protected Function pdf4net_symbol00001(ByVal br As BinaryReader, ByVal numberOfHMetrics As Integer, ByVal unitsPerEm As Integer) As Integer()
        ' Only the first numberOfHMetrics entries are read. Each 4-byte hmtx entry holds an
        ' unsigned advance, and the stream branch reads and discards the 2 bytes after it.
        Dim widths As Integer() = New Integer((numberOfHMetrics) - 1) {}
        If br IsNot Nothing Then
            Dim hmtxTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("hmtx"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            If hmtxTable Is Nothing Then
                Throw New PDFException("Invalid font file: " & _fileName & ". Table 'hmtx' does not exist.")
            End If
            br.BaseStream.Seek(hmtxTable.pdf4net_symbol00001, SeekOrigin.Begin)
            For i As Integer = 0 To numberOfHMetrics - 1
                ' Scales each advance to 1000 units with integer division, so 1229 * 1000 \ 2048
                ' gives 600.
                widths(i) = BytesToUShort(br.ReadBytes(2)) * 1000 \ unitsPerEm
                br.ReadBytes(2)
            Next
        Else
            Dim raw As Byte() = GetFontData("hmtx")
            If raw Is Nothing Then
                Throw New PDFException("Invalid font: " & _font.Name & ". Table 'hmtx' does not exist.")
            End If
            For i As Integer = 0 To numberOfHMetrics - 1
                ' Entry i starts at i * 4 in the raw table, and only its first two bytes are used.
                widths(i) = BytesToUShort(SubArray(raw, i * 4, 2)) * 1000 \ unitsPerEm
            Next
        End If
        Return widths
    End Function

    ''' <exclude/>
    Protected Function pdf4net_symbol00001(ByVal glyph As Integer) As Integer
        ' Glyph IDs past the stored entries take the last width, so with widths {500, 600, 700},
        ' glyph 10 gets 700.
        If glyph >= _glyphWidths.Length Then
            glyph = _glyphWidths.Length - 1
        End If
        Return _glyphWidths(glyph)
    End Function

    ''' <exclude/>
    Protected Sub pdf4net_symbol00002(ByVal br As BinaryReader)
        If br IsNot Nothing Then
            Dim cmapTable As Global.pdf4net_symbol000041.pdf4net_symbol00006 = DirectCast(_tables("cmap"), Global.pdf4net_symbol000041.pdf4net_symbol00006)
            If cmapTable Is Nothing Then
                Throw New Exception("Invalid font file: " & _fileName & ". Table 'cmap' does not exist.")
            End If
            ' Skips the 2-byte version and reads the subtable count. Each 8-byte record holds a
            ' platform ID, an encoding ID and a 32-bit offset from the start of cmap.
            br.BaseStream.Seek(cmapTable.pdf4net_symbol00001, SeekOrigin.Begin)
            br.BaseStream.Seek(2, SeekOrigin.Current)
            Dim tableCount As Integer = BytesToUShort(br.ReadBytes(2))
            _symbolic = False
            Dim unicodeOffset As Integer = 0
            Dim windowsOffset As Integer = 0
            For i As Integer = 0 To tableCount - 1
                Dim platformID As Integer = BytesToUShort(br.ReadBytes(2))
                Dim encodingID As Integer = BytesToUShort(br.ReadBytes(2))
                Dim offset As Integer = pdf4net_symbol00001(br.ReadBytes(4))
                ' A (3,0) record only marks the font symbolic; its offset is not kept, so symbolic
                ' lookups go through the (1,0) map in _macCharMap. When a platform/encoding pair
                ' repeats, the later record's offset wins.
                If platformID = 3 AndAlso encodingID = 0 Then
                    _symbolic = True
                ElseIf platformID = 3 AndAlso encodingID = 1 Then
                    windowsOffset = offset
                End If
                If platformID = 1 AndAlso encodingID = 0 Then
                    unicodeOffset = offset
                End If
            Next
            ' An offset of 0 is treated as having no subtable. The format word is read at the
            ' subtable start, and the chosen reader continues from just after it.
            If unicodeOffset > 0 Then
                br.BaseStream.Seek(cmapTable.pdf4net_symbol00001 + unicodeOffset, SeekOrigin.Begin)
                Dim format As Integer = BytesToUShort(br.ReadBytes(2))
                ' Formats other than 0, 4 and 6 leave _macCharMap unassigned by this call.
                Select Case format
                    Case 0
                        _macCharMap = pdf4net_symbol00001(br, DirectCast(Nothing, Byte()), 0)
                    Case 4
                        _macCharMap = pdf4net_symbol00002(br, Nothing, 0)
                    Case 6
                        _macCharMap = pdf4net_symbol00003(br, Nothing, 0)
                    Case 5
                        ' not supported
                End Select
            End If
            If windowsOffset > 0 Then
                br.BaseStream.Seek(cmapTable.pdf4net_symbol00001 + windowsOffset, SeekOrigin.Begin)
                Dim format As Integer = BytesToUShort(br.ReadBytes(2))
                ' Only format 4 Windows subtables are read. For any other format _unicodeCharMap
                ' stays unset and the method returns.
                If format <> 4 Then Return
                _unicodeCharMap = pdf4net_symbol00002(br, Nothing, 0)
            End If
        Else
            Dim raw As Byte() = GetFontData("cmap")
            If raw Is Nothing Then
                Throw New Exception("Invalid font file: " & _fileName & ". Table 'cmap' does not exist.")
            End If


            ' In the raw branch the count is at offset 2 and the 8-byte records start at offset 4.
            ' Offsets are measured from the start of the cmap bytes GetFontData returned.
            Dim count As Integer = BytesToUShort(SubArray(raw, 2, 2))
            _symbolic = False
            Dim unicodeOffset As Integer = 0
            Dim windowsOffset As Integer = 0
            Dim rec_size As Integer = 8
            For i As Integer = 0 To count - 1
                Dim platformID As Integer = BytesToUShort(SubArray(raw, 4 + rec_size * i, 2))
                Dim encodingID As Integer = BytesToUShort(SubArray(raw, 6 + rec_size * i, 2))
                Dim offset As Integer = pdf4net_symbol00001(SubArray(raw, 8 + rec_size * i, 4))
                If platformID = 3 AndAlso encodingID = 0 Then
                    _symbolic = True
                ElseIf platformID = 3 AndAlso encodingID = 1 Then
                    windowsOffset = offset
                End If
                If platformID = 1 AndAlso encodingID = 0 Then
                    unicodeOffset = offset
                End If
            Next
            If unicodeOffset > 0 Then
                Dim format As Integer = BytesToUShort(SubArray(raw, unicodeOffset, 2))
                Select Case format
                    Case 0
                        ' start points just past the 2-byte format word, matching the reader
                        ' position the stream branch hands to the same methods.
                        _macCharMap = pdf4net_symbol00001(Nothing, raw, unicodeOffset + 2)
                    Case 4
                        _macCharMap = pdf4net_symbol00002(Nothing, raw, unicodeOffset + 2)
                    Case 6
                        _macCharMap = pdf4net_symbol00003(Nothing, raw, unicodeOffset + 2)
                    Case 5
                        'Not supported
                End Select
            End If
            If windowsOffset > 0 Then
                Dim format As Integer = BytesToUShort(SubArray(raw, windowsOffset, 2))
                If format <> 4 Then Return
                _unicodeCharMap = pdf4net_symbol00002(Nothing, raw, windowsOffset + 2)
            End If
        End If
    End Sub

    ''' <exclude/>
    Friend Function pdf4net_symbol00001(ByVal br As BinaryReader, ByVal raw As Byte(), ByVal start As Integer) As Hashtable
        Dim codeToUnicode As Hashtable = New Hashtable()
        If br IsNot Nothing Then
            ' Format 0: the 4 skipped bytes are the subtable length and language. Exactly 256
            ' one-byte glyph IDs follow, indexed by character code.
            br.BaseStream.Seek(4, SeekOrigin.Current)
            For code As Integer = 0 To 255
                Dim characterToCode As New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                characterToCode.pdf4net_symbol00001 = br.ReadByte()
                characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                ' Keys are decimal strings such as "65", the same form GetCharacterEntry builds
                ' for its lookups.
                codeToUnicode.Add(code.ToString(CultureInfo.InvariantCulture), characterToCode)
            Next
        Else
            start += 4
            For code As Integer = 0 To 255
                Dim characterToCode As New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                Dim glyphByte As Byte() = SubArray(raw, start + code, 1)
                characterToCode.pdf4net_symbol00001 = glyphByte(0)
                characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                codeToUnicode.Add(code.ToString(CultureInfo.InvariantCulture), characterToCode)
            Next
        End If
        Return codeToUnicode
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00002(ByVal br As BinaryReader, ByVal raw As Byte(), ByVal start As Integer) As Hashtable
        Dim codeToUnicode As Hashtable = New Hashtable()
        If br IsNot Nothing Then
            ' Format 4 reads the length, skips the language word, then reads the segment count.
            ' That count is stored doubled, hence the shift, and 6 bytes of search fields follow
            ' it.
            Dim length As Integer = BytesToUShort(br.ReadBytes(2))
            br.BaseStream.Seek(2, SeekOrigin.Current)
            Dim segCount As Integer = BytesToUShort(br.ReadBytes(2)) >> 1
            br.BaseStream.Seek(6, SeekOrigin.Current)
            Dim endCount As Integer() = New Integer((segCount) - 1) {}
            Dim endIndex As Integer
            For endIndex = 0 To segCount - 1
                endCount(endIndex) = CInt(BytesToUShort(br.ReadBytes(2)))
            Next
            ' Skips the 2-byte pad between the end-code and start-code arrays.
            br.BaseStream.Seek(2, SeekOrigin.Current)
            Dim startCount As Integer() = New Integer((segCount) - 1) {}
            Dim startIndex As Integer
            For startIndex = 0 To segCount - 1
                startCount(startIndex) = CInt(BytesToUShort(br.ReadBytes(2)))
            Next
            Dim idDelta As Integer() = New Integer((segCount) - 1) {}
            Dim deltaIndex As Integer
            For deltaIndex = 0 To segCount - 1
                ' Deltas are read unsigned. The And 65535 below makes each sum wrap modulo 65536,
                ' so 65507 acts as -29: 65 + 65507 = 65572, which masks to 36.
                idDelta(deltaIndex) = CInt(BytesToUShort(br.ReadBytes(2)))
            Next
            Dim idRangeOffset As Integer() = New Integer((segCount) - 1) {}
            Dim rangeIndex As Integer
            For rangeIndex = 0 To segCount - 1
                idRangeOffset(rangeIndex) = CInt(BytesToUShort(br.ReadBytes(2)))
            Next
            ' The glyph ID array fills the rest of the subtable: half the byte length, minus 8
            ' header-and-pad words, minus four words per segment. With length 1000 and 20 segments
            ' that gives 500 - 8 - 80 = 412 entries. Math.Max keeps the size from going negative.
            Dim glyphIdArray As Integer() = New Integer(Math.Max(0, (length >> 1) - 8 - segCount * 4) - 1) {}
            For z As Integer = 0 To glyphIdArray.Length - 1
                glyphIdArray(z) = CInt(BytesToUShort(br.ReadBytes(2)))
            Next
            For z As Integer = 0 To segCount - 1
                Dim charCode As Integer = startCount(z)
                ' Character code 65535 is never mapped, which also ends the usual final segment
                ' whose start and end are both 65535.
                While charCode <= endCount(z) AndAlso charCode <> 65535
                    Dim glyphId As Integer
                    If idRangeOffset(z) = 0 Then
                        ' A zero range offset maps the code by delta alone.
                        glyphId = CInt(charCode + idDelta(z)) And 65535
                    Else
                        ' The range offset is a byte distance from this segment's own
                        ' idRangeOffset slot. Halve it, add z, and subtract the segCount slots
                        ' before the glyph array to get the array index. With segCount 3, z 1,
                        ' offset 4, start 65 and code 67: 1 + 2 - 3 + 2 = 2.
                        Dim glyphIndexOffset As Integer = z + (idRangeOffset(z) >> 1) - segCount + charCode - startCount(z)
                        If glyphIndexOffset >= 0 AndAlso glyphIndexOffset < glyphIdArray.Length Then
                            glyphId = (glyphIdArray(glyphIndexOffset) + idDelta(z)) And 65535
                        Else
                            ' An index outside the glyph array maps the code to glyph 0.
                            glyphId = 0
                        End If
                    End If
                    Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006 = New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                    characterToCode.pdf4net_symbol00001 = glyphId
                    characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                    ' The indexer, unlike Add, lets a later overlapping segment replace an earlier
                    ' entry for the same code.
                    codeToUnicode(charCode.ToString(CultureInfo.InvariantCulture)) = characterToCode
                    charCode += 1
                End While
            Next
        Else
            Dim length As Integer = BytesToUShort(SubArray(raw, start, 2))
            ' In the raw branch start moves past length and language, then past the doubled count
            ' and the 6 search bytes, so it tracks the fields the stream branch skips.
            start += 4
            Dim segCount As Integer = BytesToUShort(SubArray(raw, start, 2)) >> 1
            start += 2
            start += 6
            Dim endCount As Integer() = New Integer((segCount) - 1) {}
            Dim endIndex As Integer
            For endIndex = 0 To segCount - 1
                endCount(endIndex) = CInt(BytesToUShort(SubArray(raw, start, 2)))
                start += 2
            Next
            start += 2
            Dim startCount As Integer() = New Integer((segCount) - 1) {}
            Dim startIndex As Integer
            For startIndex = 0 To segCount - 1
                startCount(startIndex) = CInt(BytesToUShort(SubArray(raw, start, 2)))
                start += 2
            Next
            Dim idDelta As Integer() = New Integer((segCount) - 1) {}
            Dim deltaIndex As Integer
            For deltaIndex = 0 To segCount - 1
                idDelta(deltaIndex) = CInt(BytesToUShort(SubArray(raw, start, 2)))
                start += 2
            Next
            Dim idRangeOffset As Integer() = New Integer((segCount) - 1) {}
            Dim rangeIndex As Integer
            For rangeIndex = 0 To segCount - 1
                idRangeOffset(rangeIndex) = CInt(BytesToUShort(SubArray(raw, start, 2)))
                start += 2
            Next
            Dim glyphIdArray As Integer() = New Integer(Math.Max(0, (length >> 1) - 8 - segCount * 4) - 1) {}
            For z As Integer = 0 To glyphIdArray.Length - 1
                glyphIdArray(z) = CInt(BytesToUShort(SubArray(raw, start, 2)))
                start += 2
            Next
            For z As Integer = 0 To segCount - 1
                Dim charCode As Integer = startCount(z)
                While charCode <= endCount(z) AndAlso charCode <> 65535
                    Dim glyphId As Integer
                    If idRangeOffset(z) = 0 Then
                        glyphId = CInt(charCode + idDelta(z)) And 65535
                    Else
                        Dim glyphIndexOffset As Integer = z + (idRangeOffset(z) >> 1) - segCount + charCode - startCount(z)
                        If glyphIndexOffset >= 0 AndAlso glyphIndexOffset < glyphIdArray.Length Then
                            glyphId = (glyphIdArray(glyphIndexOffset) + idDelta(z)) And 65535
                        Else
                            glyphId = 0
                        End If
                    End If
                    Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006 = New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                    characterToCode.pdf4net_symbol00001 = glyphId
                    characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                    codeToUnicode(charCode.ToString(CultureInfo.InvariantCulture)) = characterToCode
                    charCode += 1
                End While
            Next
        End If
        Return codeToUnicode
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00003(ByVal br As BinaryReader, ByVal raw As Byte(), ByVal start As Integer) As Hashtable
        Dim codeToUnicode As Hashtable = New Hashtable()
        Dim firstCode As Integer
        Dim entryCount As Integer
        If br IsNot Nothing Then
            ' Format 6: after length and language, a first code and an entry count precede glyph
            ' IDs for consecutive codes. First code 32 with 3 entries gives keys "32", "33" and
            ' "34".
            br.BaseStream.Seek(4, SeekOrigin.Current)
            firstCode = BytesToUShort(br.ReadBytes(2))
            entryCount = BytesToUShort(br.ReadBytes(2))
            For z As Integer = 0 To entryCount - 1
                Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006 = New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                characterToCode.pdf4net_symbol00001 = BytesToUShort(br.ReadBytes(2))
                characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                codeToUnicode.Add((z + firstCode).ToString(CultureInfo.InvariantCulture), characterToCode)
            Next
        Else
            start += 4
            firstCode = BytesToUShort(SubArray(raw, start, 2))
            start += 2
            entryCount = BytesToUShort(SubArray(raw, start, 2))
            start += 2
            For z As Integer = 0 To entryCount - 1
                Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006 = New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                characterToCode.pdf4net_symbol00001 = BytesToUShort(SubArray(raw, start, 2))
                start += 2
                characterToCode.pdf4net_symbol00002 = pdf4net_symbol00001(characterToCode.pdf4net_symbol00001)
                codeToUnicode.Add((z + firstCode).ToString(CultureInfo.InvariantCulture), characterToCode)
            Next
        End If
        Return codeToUnicode
    End Function

    ''' <exclude/>
    Protected Function GetCharWidths() As Integer()
        ' Returns one width per single-byte code 0 to 255, on the 1000-unit scale stored in the
        ' map entries.
        Dim result As Integer() = New Integer(255) {}
        _winAnsiChars = New Char(255) {}

        If _symbolic Then
            ' Symbolic fonts look up each byte value directly, since GetCharacterEntry picks
            ' _macCharMap when _symbolic is set. Unmapped codes get width 0.
            For i As Integer = 0 To 256 - 1
                Dim c As Global.pdf4net_symbol00002.pdf4net_symbol00006 = GetCharacterEntry(i)
                result(i) = If((c Is Nothing), 0, c.pdf4net_symbol00002)
            Next
        Else
            Dim raw As Byte() = New Byte(0) {}
            For i As Integer = 0 To 256 - 1
                raw(0) = CByte(i)
                ' Non-symbolic fonts first translate each byte through Windows-1252, so byte 0x80
                ' becomes U+20AC and is looked up under key "8364". An empty decode result falls
                ' back to "?".
                Dim str As String = System.Text.Encoding.GetEncoding("windows-1252").GetString(raw)
                Dim ch As Char
                If str.Length > 0 Then
                    ch = str.Chars(0)
                Else
                    ch = "?"c
                End If
                ' _winAnsiChars keeps this byte-to-char table for the three mapping methods below,
                ' which reject codes of 256 or more.
                _winAnsiChars(i) = ch

                Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006 = GetCharacterEntry(AscW(ch))
                If characterToCode IsNot Nothing Then
                    result(i) = characterToCode.pdf4net_symbol00002
                Else
                    ' A character the font lacks takes the width of the space, code 32, or 0 if
                    ' the space is unmapped too.
                    characterToCode = GetCharacterEntry(32)
                    result(i) = If((characterToCode Is Nothing), 0, characterToCode.pdf4net_symbol00002)
                End If
            Next
        End If

        Return result
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00001(ByVal codeToUnicode As Hashtable, ByVal isUnicode As Boolean) As Hashtable
        ' Builds a glyph ID to code map from the entries of codeToUnicode. Keys and values are
        ' unboxed with DirectCast As Integer, so the table must hold boxed Integers.
        Dim glyphToCode As Hashtable = New Hashtable()
        If codeToUnicode IsNot Nothing Then
            For Each entry As DictionaryEntry In codeToUnicode
                Dim code As Integer = DirectCast(entry.Key, Integer)
                Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006
                ' In symbolic or Unicode mode, an entry value of 1 looks the code up in the font's
                ' map. Any other value makes the code itself the glyph ID.
                If _symbolic OrElse isUnicode Then
                    Dim originalCode As Integer = DirectCast(entry.Value, Integer)
                    If originalCode = 1 Then
                        characterToCode = GetCharacterEntry(code)
                    Else
                        characterToCode = New Global.pdf4net_symbol00002.pdf4net_symbol00006()
                        characterToCode.pdf4net_symbol00001 = code
                    End If
                Else
                    ' In single-byte mode, codes of 256 or more cannot go through _winAnsiChars
                    ' and raise an exception naming the font, the code and the character.
                    If code >= _winAnsiChars.Length Then
                        Dim message As String = String.Format("The text uses Unicode characters, but the font was not declared Unicode." & vbCrLf & "Font: {0} / Char code: {1} / Char: {2}", _fontName, code, ChrW(code))
                        Throw New Exception(message)
                    End If
                    characterToCode = GetCharacterEntry(AscW(_winAnsiChars(code)))
                End If
                If characterToCode IsNot Nothing Then
                    ' Glyph IDs are the keys, so when two codes share a glyph the one enumerated
                    ' last is kept. Hashtable enumeration order is not defined.
                    glyphToCode(characterToCode.pdf4net_symbol00001) = code
                End If
            Next
        End If
        Return glyphToCode
    End Function

    ''' <exclude/>
    Friend Function GetGlyphWidthsArray(ByVal codeToUnicode As Hashtable, ByVal isUnicode As Boolean) As String
        ' Builds a bracketed, space-separated list of "glyph [width]" pairs, e.g. "[36 [667] 3
        ' [250] ]" for two entries. Only the keys of codeToUnicode are used.
        Dim toUnicode As StringBuilder = New StringBuilder("[")
        If codeToUnicode IsNot Nothing Then
            For Each entry As DictionaryEntry In codeToUnicode
                Dim code As Integer = DirectCast(entry.Key, Integer)
                Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006
                If _symbolic OrElse isUnicode Then
                    ' Unlike the glyph-to-code method, no entry value is consulted; each code is
                    ' looked up in the font's map.
                    characterToCode = GetCharacterEntry(code)
                Else
                    If code >= _winAnsiChars.Length Then
                        Dim message As String = String.Format("The text uses Unicode characters, but the font was not declared Unicode." & vbCrLf & "Font: {0} / Char code: {1} / Char: {2}", _fontName, code, ChrW(code))
                        Throw New Exception(message)
                    End If
                    characterToCode = GetCharacterEntry(AscW(_winAnsiChars(code)))
                End If

                If characterToCode IsNot Nothing Then
                    toUnicode.AppendFormat("{0} [{1}] ", characterToCode.pdf4net_symbol00001, characterToCode.pdf4net_symbol00002)
                End If
            Next
        End If
        toUnicode.Append("]")
        Return toUnicode.ToString()
    End Function

    ''' <exclude/>
    Friend Function pdf4net_symbol00001(ByVal s As String, ByVal isUnicode As Boolean) As String
        ' Replaces each character with the char whose code is its glyph ID, so glyph 36 becomes
        ' ChrW(36) and the string length is unchanged. Characters the font lacks become a space.
        Dim toUnicode As StringBuilder = New StringBuilder(s.Length)
        For z As Integer = 0 To s.Length - 1
            Dim characterToCode As Global.pdf4net_symbol00002.pdf4net_symbol00006
            If _symbolic OrElse isUnicode Then
                characterToCode = GetCharacterEntry(AscW(s.Chars(z)))
            Else
                Dim code As Integer = AscW(s.Chars(z))
                ' The same limit of 256 applies as in the two methods above.
                If code >= _winAnsiChars.Length Then
                    Dim message As String = String.Format("The text uses Unicode characters, but the font was not declared Unicode." & vbCrLf & "Font: {0} / Char code: {1} / Char: {2}", _fontName, code, ChrW(code))
                    Throw New Exception(message)
                End If
                characterToCode = GetCharacterEntry(AscW(_winAnsiChars(code)))
            End If

            If characterToCode IsNot Nothing Then
                toUnicode.Append(ChrW(characterToCode.pdf4net_symbol00001))
            Else
                toUnicode.Append(" ")
            End If
        Next
        Return toUnicode.ToString()
    End Function

    ''' <exclude/>
    Friend Function GetCharacterEntry(ByVal code As Integer) As Global.pdf4net_symbol00002.pdf4net_symbol00006
        ' Keys are invariant-culture decimal strings, matching how the cmap readers stored them.
        ' Non-symbolic fonts use the Windows format 4 map and symbolic fonts the (1,0) map. If the
        ' chosen map was never built, the result is Nothing even when the other map exists.
        If Not _symbolic AndAlso _unicodeCharMap IsNot Nothing Then
            Return CType(_unicodeCharMap(code.ToString(CultureInfo.InvariantCulture)), Global.pdf4net_symbol00002.pdf4net_symbol00006)
        End If
        If _symbolic AndAlso _macCharMap IsNot Nothing Then
            Return CType(_macCharMap(code.ToString(CultureInfo.InvariantCulture)), Global.pdf4net_symbol00002.pdf4net_symbol00006)
        End If
        Return Nothing
    End Function

#End Region

End Class
End Namespace
