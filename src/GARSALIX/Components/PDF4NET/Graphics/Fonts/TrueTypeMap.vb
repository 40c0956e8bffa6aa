Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueType

    ''' <summary>
    ''' A glyph of a font: the character code, the glyph index and the advance width in
    ''' thousandths of the font size.
    ''' </summary>
    Friend Class CharInfo
        ''' <summary>
        ''' Code is the code that was asked for. For a symbolic font it stays the plain code even
        ''' when the glyph was found at U+F000 plus the code. GlyphIndex comes from the chosen cmap
        ''' subtable, and Advance has already been scaled by GetGlyphAdvance.
        ''' </summary>
        Friend Code As Integer
        Friend GlyphIndex As Integer
        Friend Advance As Integer

        Friend Sub New(ByVal code As Integer, ByVal glyphIndex As Integer, ByVal advance As Integer)
            Me.Code = code
            Me.GlyphIndex = glyphIndex
            Me.Advance = advance
        End Sub
    End Class

    ''' <summary>
    ''' A box in glyph space (thousandths of the font size).
    ''' </summary>
    Friend Class FontBox
        ''' <summary>
        ''' Read filled these from the head table's bounding box and scaled them with Scale: the
        ''' lower-left corner first, then the upper-right.
        ''' </summary>
        Friend LLX As Single
        Friend LLY As Single
        Friend URX As Single
        Friend URY As Single
    End Class

    ''' <summary>
    ''' The metrics a PDF font descriptor needs from a font file, in thousandths of the font size,
    ''' and the widths of the WinAnsi codes 0 to 255.
    ''' </summary>
    Friend Class PDFFileBuffer
        ''' <summary>
        ''' Indexed by WinAnsi code. A code whose character the font lacks keeps 0, except that Read
        ''' gives code 32 the advance of glyph 0.
        ''' </summary>
        Friend GlyphWidth As Int32() = New Int32(255) {}
        ''' <summary>The font program is CFF (an OpenType font with PostScript outlines).</summary>
        Friend IsType1 As Boolean
        Friend DefaultFontName As String = ""
        Friend FamilyName As String = ""
        Friend DefaultBBox As New FontBox()
        ''' <summary>
        ''' 32 is the PDF nonsymbolic flag bit. Read replaces the whole value with flags built from
        ''' the font.
        ''' </summary>
        Friend DefaultFlags As Integer = 32
        Friend DefaultItalic As Single
        Friend DefaultAscent As Single
        Friend DefaultDescent As Single
        Friend DefaultLeading As Single
        Friend DefaultCapHeight As Single
        Friend XHeight As Single
        Friend DefaultStemV As Single
        Friend DefaultStemH As Single
        Friend DefaultMaxWidth As Single
        ''' <summary>A symbolic font: its own built-in encoding is used (no WinAnsiEncoding).</summary>
        Friend EncodingEmbedded As Boolean
    End Class

    ''' <summary>
    ''' Reads a TrueType or OpenType font (a .ttf, .otf or the first font of a .ttc; for a
    ''' System.Drawing.Font, the installed file of its family and style): the character map,
    ''' the glyph widths, the metrics, and the font program to embed.
    ''' </summary>
    Friend Class TrueTypeMap

        Private m_data As Byte()
        ''' <summary>
        ''' The start of this font's table directory inside m_data: 0 for a single font, or the
        ''' offset from the collection header for a .ttc. Directory offsets count from the start of
        ''' m_data, so they are used unchanged.
        ''' </summary>
        Private m_fontOffset As Integer
        Private m_fileName As String = ""
        ''' <summary>
        ''' Maps a tag to {offset, length}. A tag repeated in the directory keeps its last record.
        ''' </summary>
        Private ReadOnly m_tables As New Dictionary(Of String, Integer())(StringComparer.Ordinal)
        ''' <summary>
        ''' Every size is turned into thousandths by dividing by this value, so Load replaces 0 with
        ''' 1000.
        ''' </summary>
        Private m_unitsPerEm As Integer = 1000
        Private m_numGlyphs As Integer
        Private m_numberOfHMetrics As Integer
        ''' <summary>
        ''' Raw advance widths in font units, one per glyph, filled by ReadAdvances.
        ''' </summary>
        Private m_advances As Integer()
        ''' <summary>
        ''' Maps a character code to a glyph index, taken from the single cmap subtable that
        ''' ReadCmap chose.
        ''' </summary>
        Private ReadOnly m_cmap As New Dictionary(Of Integer, Integer)()
        ''' <summary>
        ''' Set when the chosen subtable is Windows symbol (3,0). It changes the lookups in
        ''' GetCharInfo, the width loop in Read and the descriptor flags.
        ''' </summary>
        Private m_symbolic As Boolean
        Private m_isCff As Boolean
        Private m_macStyle As Integer

        ''' <summary>
        ''' Maps family|style to a file path. The first FindFontFile call builds it, and every
        ''' instance shares it.
        ''' </summary>
        Private Shared s_fontIndex As Dictionary(Of String, String)
        Private Shared ReadOnly s_indexLock As New Object()

        Friend Sub New(ByVal fileName As String)
            m_fileName = fileName
            Load(File.ReadAllBytes(fileName), 0)
        End Sub

        ''' <summary>
        ''' A seekable stream is read from its start and rewound afterwards. A non-seekable stream
        ''' is read from its current position to its end. The stream is not closed here.
        ''' </summary>
        Friend Sub New(ByVal stream As Stream)
            Dim ms As New MemoryStream()
            If stream.CanSeek Then stream.Position = 0
            stream.CopyTo(ms)
            If stream.CanSeek Then stream.Position = 0
            Load(ms.ToArray(), 0)
        End Sub

        ''' <summary>
        ''' The installed font file of the family and style of the font.
        ''' </summary>
        Friend Sub New(ByVal font As System.Drawing.Font)
            Dim bold As Boolean = font.Bold
            Dim italic As Boolean = font.Italic
            ' Tries the exact style first, then the regular face of the family, so a bold request
            ' with only a regular file installed gets the regular outlines. When neither is found,
            ' a PDFException is thrown.
            Dim path As String = FindFontFile(font.FontFamily.Name, bold, italic)
            If path Is Nothing Then path = FindFontFile(font.FontFamily.Name, False, False)
            If path Is Nothing Then Throw New PDFException("The font file of '" & font.FontFamily.Name & "' was not found.")
            m_fileName = path
            Load(File.ReadAllBytes(path), 0)
        End Sub

        Friend Sub New(ByVal data As Byte())
            Load(data, 0)
        End Sub

        ''' <summary>
        ''' Reads only the table directory, the head and the names (to index installed fonts).
        ''' </summary>
        Private Sub New(ByVal data As Byte(), ByVal namesOnly As Boolean)
            ' Used by BuildFontIndex. It has no length check and reads no cmap or advances, so a
            ' file too short for these reads throws from the array access and the caller skips it.
            ' For a collection, only the first font's directory (offset at byte 12) is read.
            m_data = data
            m_fontOffset = 0
            If Tag(0) = "ttcf" Then m_fontOffset = CInt(U32(12))
            Dim numTables As Integer = U16(m_fontOffset + 4)
            For i As Integer = 0 To numTables - 1
                Dim rec As Integer = m_fontOffset + 12 + 16 * i
                m_tables(Tag(rec)) = New Integer() {CInt(U32(rec + 8)), CInt(U32(rec + 12))}
            Next
            Dim head As Integer = TableOffset("head")
            ' Only macStyle is kept. With no head table it stays 0, and the file is indexed as
            ' regular.
            If head >= 0 Then m_macStyle = U16(head + 44)
        End Sub

        ''' <summary>
        ''' The file the font was read from; empty for a stream.
        ''' </summary>
        Friend ReadOnly Property FileName() As String
            Get
                Return m_fileName
            End Get
        End Property

#Region "Reading"

        Private Function U16(ByVal pos As Integer) As Integer
            Return (CInt(m_data(pos)) << 8) Or m_data(pos + 1)
        End Function

        ''' <summary>
        ''' Two's complement: 65535 becomes -1, and 32768 becomes -32768.
        ''' </summary>
        Private Function S16(ByVal pos As Integer) As Integer
            Dim v As Integer = U16(pos)
            If v >= 32768 Then v -= 65536
            Return v
        End Function

        ''' <summary>
        ''' The value is kept in a Long so values at or above 2^31 stay positive. Callers narrow it
        ''' with CInt where they need an offset.
        ''' </summary>
        Private Function U32(ByVal pos As Integer) As Long
            Return (CLng(m_data(pos)) << 24) Or (CLng(m_data(pos + 1)) << 16) Or (CLng(m_data(pos + 2)) << 8) Or m_data(pos + 3)
        End Function

        Private Function Tag(ByVal pos As Integer) As String
            Return Encoding.ASCII.GetString(m_data, pos, 4)
        End Function

        ''' <summary>
        ''' -1 marks a missing table, and every caller tests for &gt;= 0 before reading at the
        ''' offset.
        ''' </summary>
        Private Function TableOffset(ByVal name As String) As Integer
            Dim t As Integer() = Nothing
            If m_tables.TryGetValue(name, t) Then Return t(0)
            Return -1
        End Function

        Private Function TableLength(ByVal name As String) As Integer
            Dim t As Integer() = Nothing
            If m_tables.TryGetValue(name, t) Then Return t(1)
            Return 0
        End Function

        ''' <summary>
        ''' Fills every field from the data, and must run before any other member is used. Every
        ''' public constructor calls it with fontIndex 0.
        ''' </summary>
        Private Sub Load(ByVal data As Byte(), ByVal fontIndex As Integer)
            m_data = data
            If data.Length < 12 Then Throw New PDFException("Invalid TrueType font data.")
            m_fontOffset = 0
            If Tag(0) = "ttcf" Then
                ' A collection header holds the font count at 8 and an array of directory offsets
                ' from 12. An index out of range falls back to the first font.
                Dim count As Integer = CInt(U32(8))
                If fontIndex >= count Then fontIndex = 0
                m_fontOffset = CInt(U32(12 + 4 * fontIndex))
            End If
            Dim version As String = Tag(m_fontOffset)
            ' The OTTO version tag marks CFF outlines. This flag sends GetEmbeddingData to the CFF
            ' table and makes GetSubsetData skip subsetting.
            m_isCff = (version = "OTTO")
            Dim numTables As Integer = U16(m_fontOffset + 4)
            m_tables.Clear()
            For i As Integer = 0 To numTables - 1
                ' Each 16-byte record holds tag, checksum, offset and length. Only the offset and
                ' length are kept.
                Dim rec As Integer = m_fontOffset + 12 + 16 * i
                m_tables(Tag(rec)) = New Integer() {CInt(U32(rec + 8)), CInt(U32(rec + 12))}
            Next
            Dim head As Integer = TableOffset("head")
            ' Without head, hhea and hmtx, neither units per em nor advances can be read, so such
            ' data is refused.
            If head < 0 OrElse TableOffset("hhea") < 0 OrElse TableOffset("hmtx") < 0 Then Throw New PDFException("Invalid TrueType font data: missing tables.")
            m_unitsPerEm = U16(head + 18)
            ' A zero here would divide by zero in Scale and in GetGlyphAdvance.
            If m_unitsPerEm = 0 Then m_unitsPerEm = 1000
            m_macStyle = U16(head + 44)
            Dim maxp As Integer = TableOffset("maxp")
            m_numGlyphs = If(maxp >= 0, U16(maxp + 4), 0)
            Dim hhea As Integer = TableOffset("hhea")
            m_numberOfHMetrics = U16(hhea + 34)
            ' hmtx has an advance for each of the first numberOfHMetrics glyphs, so the glyph
            ' count is raised to at least that many. Without maxp, the count is just
            ' numberOfHMetrics.
            If m_numGlyphs < m_numberOfHMetrics Then m_numGlyphs = m_numberOfHMetrics
            ReadAdvances()
            ReadCmap()
        End Sub

        Private Sub ReadAdvances()
            Dim hmtx As Integer = TableOffset("hmtx")
            ' Always at least one slot, so m_advances(0) exists for Read. Glyphs past
            ' numberOfHMetrics repeat the last advance: with 3 metrics and 5 glyphs the advances
            ' are a0, a1, a2, a2, a2. The stride of 4 skips each left side bearing.
            ReDim m_advances(Math.Max(m_numGlyphs, 1) - 1)
            Dim last As Integer = 0
            For g As Integer = 0 To m_advances.Length - 1
                If g < m_numberOfHMetrics Then
                    last = U16(hmtx + 4 * g)
                End If
                m_advances(g) = last
            Next
        End Sub

        Private Sub ReadCmap()
            m_cmap.Clear()
            Dim cmap As Integer = TableOffset("cmap")
            If cmap < 0 Then Return
            Dim count As Integer = U16(cmap + 2)
            ' Preference: full Unicode (3,10 / 0,4+), BMP Unicode (3,1 / 0,x), symbol (3,0), Mac Roman (1,0).
            Dim best As Integer = -1
            ' The lowest rank wins, and the strict comparison keeps the first subtable of an equal
            ' rank. Rank 99 (any other platform or encoding) never beats the starting value, so
            ' such subtables are never used.
            Dim bestRank As Integer = 99
            Dim symbol As Boolean = False
            For i As Integer = 0 To count - 1
                Dim rec As Integer = cmap + 4 + 8 * i
                Dim platform As Integer = U16(rec)
                Dim encoding As Integer = U16(rec + 2)
                ' Subtable offsets count from the start of the cmap table.
                Dim offset As Integer = cmap + CInt(U32(rec + 4))
                Dim format As Integer = U16(offset)
                ' Only formats 0, 4, 6 and 12 are decoded. Other formats are passed over before
                ' ranking, so a (3,10) subtable in an unsupported format lets a lower preference
                ' win.
                If format <> 0 AndAlso format <> 4 AndAlso format <> 6 AndAlso format <> 12 Then Continue For
                Dim rank As Integer = 99
                If platform = 3 AndAlso encoding = 10 Then rank = 0
                If platform = 0 AndAlso encoding >= 4 Then rank = 1
                If platform = 3 AndAlso encoding = 1 Then rank = 2
                If platform = 0 AndAlso encoding < 4 Then rank = 3
                If platform = 3 AndAlso encoding = 0 Then rank = 4
                If platform = 1 AndAlso encoding = 0 Then rank = 5
                If rank < bestRank Then
                    bestRank = rank
                    best = offset
                    symbol = (rank = 4)
                End If
            Next
            ' With no usable subtable the map stays empty, GetCharInfo finds nothing, and callers
            ' fall back to glyph 0.
            If best < 0 Then Return
            m_symbolic = symbol
            Select Case U16(best)
                Case 0
                    ' Format 0 has 256 one-byte glyph indexes after a 6-byte header. Glyph 0 is
                    ' not stored.
                    For c As Integer = 0 To 255
                        Dim g As Integer = m_data(best + 6 + c)
                        If g <> 0 Then m_cmap(c) = g
                    Next
                Case 4
                    ' Format 4 gives 2 * segCount at offset 6 and three search fields. Then come
                    ' the end codes, a 2-byte pad, the start codes, the deltas and the range
                    ' offsets, each array segX2 bytes long.
                    Dim segX2 As Integer = U16(best + 6)
                    Dim ends As Integer = best + 14
                    Dim starts As Integer = ends + segX2 + 2
                    Dim deltas As Integer = starts + segX2
                    Dim ranges As Integer = deltas + segX2
                    For s As Integer = 0 To segX2 \ 2 - 1
                        Dim endCode As Integer = U16(ends + 2 * s)
                        Dim startCode As Integer = U16(starts + 2 * s)
                        Dim delta As Integer = U16(deltas + 2 * s)
                        Dim rangeOffset As Integer = U16(ranges + 2 * s)
                        ' A segment starting at U+FFFF, the closing one, is skipped.
                        If startCode = &HFFFF Then Continue For
                        For c As Integer = startCode To endCode
                            Dim g As Integer
                            If rangeOffset = 0 Then
                                ' The delta sum is taken modulo 65536: code 0x41 with delta 0xFFE3
                                ' gives (65 + 65507) And 0xFFFF = 36.
                                g = (c + delta) And &HFFFF
                            Else
                                ' The range offset counts from this segment's own range-offset
                                ' entry into the glyph array. A position past the data is skipped,
                                ' and a nonzero glyph read there still gets the delta.
                                Dim pos As Integer = ranges + 2 * s + rangeOffset + 2 * (c - startCode)
                                If pos + 1 >= m_data.Length Then Continue For
                                g = U16(pos)
                                If g <> 0 Then g = (g + delta) And &HFFFF
                            End If
                            ' The first segment that maps a code keeps it, and glyph 0 is never
                            ' stored.
                            If g <> 0 AndAlso Not m_cmap.ContainsKey(c) Then m_cmap(c) = g
                        Next
                    Next
                Case 6
                    ' Format 6 gives a first code and an entry count, then one 2-byte glyph for
                    ' each consecutive code.
                    Dim first As Integer = U16(best + 6)
                    Dim entries As Integer = U16(best + 8)
                    For i As Integer = 0 To entries - 1
                        Dim g As Integer = U16(best + 10 + 2 * i)
                        If g <> 0 Then m_cmap(first + i) = g
                    Next
                Case 12
                    ' Format 12 has 12-byte groups after a 16-byte header, each mapping
                    ' startChar..endChar to consecutive glyphs from startGlyph. Codes above
                    ' 0x10FFFF are dropped, and a later group overwrites an earlier one. Unlike
                    ' the other formats, glyph 0 is stored.
                    Dim groups As Long = U32(best + 12)
                    For i As Long = 0 To groups - 1
                        Dim rec As Integer = best + 16 + CInt(12 * i)
                        Dim startChar As Long = U32(rec)
                        Dim endChar As Long = U32(rec + 4)
                        Dim startGlyph As Long = U32(rec + 8)
                        For c As Long = startChar To Math.Min(endChar, &H10FFFF)
                            m_cmap(CInt(c)) = CInt(startGlyph + c - startChar)
                        Next
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Turns font units into thousandths of the font size: with 2048 units per em, 1024 becomes
        ''' 500.
        ''' </summary>
        Private Function Scale(ByVal value As Double) As Single
            Return CSng(value * 1000.0 / m_unitsPerEm)
        End Function

        ''' <summary>
        ''' The names of the name table: nameID to text (Windows names first).
        ''' </summary>
        Private Function ReadName(ByVal nameID As Integer) As String
            Dim name As Integer = TableOffset("name")
            If name < 0 Then Return ""
            Dim count As Integer = U16(name + 2)
            Dim storage As Integer = name + U16(name + 4)
            Dim macName As String = ""
            ' The first Windows or Unicode-platform record with the ID wins and is decoded as
            ' UTF-16 big-endian. A Macintosh record is kept as ASCII only as a fallback. Records
            ' that run past the data are skipped, and no matching record gives an empty string.
            For i As Integer = 0 To count - 1
                Dim rec As Integer = name + 6 + 12 * i
                Dim platform As Integer = U16(rec)
                Dim id As Integer = U16(rec + 6)
                If id <> nameID Then Continue For
                Dim length As Integer = U16(rec + 8)
                Dim offset As Integer = storage + U16(rec + 10)
                If offset + length > m_data.Length Then Continue For
                If platform = 3 OrElse platform = 0 Then
                    Return Encoding.BigEndianUnicode.GetString(m_data, offset, length)
                ElseIf platform = 1 AndAlso macName.Length = 0 Then
                    macName = Encoding.ASCII.GetString(m_data, offset, length)
                End If
            Next
            Return macName
        End Function

        ''' <summary>
        ''' The PostScript name of the font (spaces removed).
        ''' </summary>
        Friend Function GetFontName() As String
            ' Falls back from the PostScript name (6) to the full name (4), then the family (1),
            ' then a fixed name. Removing spaces turns a full name such as "Sans Bold" into
            ' "SansBold".
            Dim n As String = ReadName(6)
            If n.Length = 0 Then n = ReadName(4)
            If n.Length = 0 Then n = ReadName(1)
            If n.Length = 0 Then n = "TrueTypeFont"
            Return n.Replace(" ", "")
        End Function

        Friend Function GetFamilyName() As String
            ' The typographic family (16) comes first. BuildFontIndex keys installed files by this
            ' name lowercased, so such a font is indexed under its typographic family, not name ID
            ' 1.
            Dim n As String = ReadName(16)
            If n.Length = 0 Then n = ReadName(1)
            Return n
        End Function

        ''' <summary>
        ''' The metrics of the font and the widths of the WinAnsi codes.
        ''' </summary>
        Friend Function Read() As PDFFileBuffer
            ' Needs a successful Load, which guarantees that head and hhea exist. All lengths are
            ' scaled to thousandths.
            Dim result As New PDFFileBuffer()
            result.IsType1 = m_isCff
            result.DefaultFontName = GetFontName()
            result.FamilyName = GetFamilyName()
            result.EncodingEmbedded = m_symbolic

            Dim head As Integer = TableOffset("head")
            ' head holds the signed xMin, yMin, xMax and yMax at offsets 36 to 42.
            result.DefaultBBox.LLX = Scale(S16(head + 36))
            result.DefaultBBox.LLY = Scale(S16(head + 38))
            result.DefaultBBox.URX = Scale(S16(head + 40))
            result.DefaultBBox.URY = Scale(S16(head + 42))

            Dim hhea As Integer = TableOffset("hhea")
            Dim ascent As Integer = S16(hhea + 4)
            Dim descent As Integer = S16(hhea + 6)
            Dim lineGap As Integer = S16(hhea + 8)
            result.DefaultMaxWidth = Scale(U16(hhea + 10))

            Dim capHeight As Integer = -1
            ' These defaults apply when OS/2 lacks the values: half the ascent for the x-height,
            ' and a weight of 700 or 400 from the macStyle bold bit.
            Dim xHeight As Integer = CInt(ascent * 0.5)
            Dim weight As Integer = If((m_macStyle And 1) <> 0, 700, 400)
            Dim serif As Boolean = False
            Dim os2 As Integer = TableOffset("OS/2")
            ' OS/2 is read only when it is at least 78 bytes long. Otherwise the hhea metrics and
            ' the defaults stand.
            If os2 >= 0 AndAlso TableLength("OS/2") >= 78 Then
                weight = U16(os2 + 4)
                Dim familyClass As Integer = m_data(os2 + 30)
                ' The high byte of the family class; classes 1 to 7 count as serif here.
                serif = familyClass >= 1 AndAlso familyClass <= 7
                Dim typoAscent As Integer = S16(os2 + 68)
                Dim typoDescent As Integer = S16(os2 + 70)
                ' The typographic ascent, descent and line gap replace the hhea values together,
                ' and only when the typographic ascent is positive.
                If typoAscent > 0 Then
                    ascent = typoAscent
                    descent = typoDescent
                    lineGap = S16(os2 + 72)
                End If
                ' The x-height and cap height exist from table version 2 with 90 or more bytes.
                ' Nonpositive values keep the defaults.
                If U16(os2) >= 2 AndAlso TableLength("OS/2") >= 90 Then
                    If S16(os2 + 86) > 0 Then xHeight = S16(os2 + 86)
                    If S16(os2 + 88) > 0 Then capHeight = S16(os2 + 88)
                End If
            End If
            ' Without a cap height in OS/2 (version 2 and later) the ascent stands for it.
            If capHeight < 0 Then capHeight = ascent
            result.DefaultAscent = Scale(ascent)
            result.DefaultDescent = Scale(descent)
            result.DefaultLeading = Scale(lineGap)
            result.DefaultCapHeight = Scale(capHeight)
            result.XHeight = Scale(xHeight)
            ' An estimate from the weight class: weight 400 gives 50 + (400/65)^2 = 87.9, rounded
            ' to 88, with StemH 70.4 rounded to 70. Weight 700 gives 166 and 133.
            result.DefaultStemV = CSng(Math.Round(50 + (weight / 65.0) * (weight / 65.0)))
            result.DefaultStemH = CSng(Math.Round(result.DefaultStemV * 0.8))

            Dim fixedPitch As Boolean = False
            Dim post As Integer = TableOffset("post")
            If post >= 0 Then
                ' italicAngle is 16.16 fixed point: a signed integer part plus the fraction over
                ' 65536. The bytes FFF4 8000 give -12 + 0.5 = -11.5.
                result.DefaultItalic = CSng(S16(post + 4) + U16(post + 6) / 65536.0)
                ' isFixedPitch is a 32-bit field, and any nonzero value means monospaced.
                fixedPitch = U32(post + 12) <> 0
            End If

            ' PDF descriptor flags: 1 fixed pitch, 2 serif, 4 symbolic (else 32 nonsymbolic), 64
            ' italic. A regular sans font gives 32, and an italic serif font gives 2 + 32 + 64 =
            ' 98. Bold sets no flag.
            Dim flags As Integer = 0
            If fixedPitch Then flags = flags Or 1
            If serif Then flags = flags Or 2
            flags = flags Or If(m_symbolic, 4, 32)
            If (m_macStyle And 2) <> 0 OrElse result.DefaultItalic <> 0 Then flags = flags Or 64
            result.DefaultFlags = flags

            For code As Integer = 0 To 255
                ' For a nonsymbolic font, each WinAnsi code is first turned into its Unicode
                ' character. For a symbolic font that result is replaced by a lookup on the raw
                ' code, which GetCharInfo may find at U+F000 plus the code.
                Dim ci As CharInfo = GetCharInfo(WinAnsiToUnicode(code))
                If m_symbolic Then ci = GetCharInfo(code)
                If ci IsNot Nothing Then result.GlyphWidth(code) = ci.Advance
            Next
            ' A font with no space glyph gets the advance of glyph 0 for code 32.
            If result.GlyphWidth(32) = 0 Then result.GlyphWidth(32) = CInt(Scale(m_advances(0)))
            Return result
        End Function

#End Region

#Region "Glyphs"

        ''' <summary>
        ''' The Unicode character of a WinAnsi (Windows-1252) code.
        ''' </summary>
        Friend Shared Function WinAnsiToUnicode(ByVal code As Integer) As Integer
            ' Values for codes 128 to 159, indexed by code - 128. A 0 entry makes that code map to
            ' 0. Because the array is Static, it is built only once.
            Static table As Integer() = New Integer() {&H20AC, 0, &H201A, &H192, &H201E, &H2026, &H2020, &H2021, &H2C6, &H2030, &H160, &H2039, &H152, 0, &H17D, 0, _
                0, &H2018, &H2019, &H201C, &H201D, &H2022, &H2013, &H2014, &H2DC, &H2122, &H161, &H203A, &H153, 0, &H17E, &H178}
            If code >= 128 AndAlso code < 160 Then Return table(code - 128)
            Return code
        End Function

        ''' <summary>
        ''' The WinAnsi code of a Unicode character, or -1 when WinAnsi has none.
        ''' </summary>
        Friend Shared Function UnicodeToWinAnsi(ByVal c As Integer) As Integer
            ' Codes below 128 and from 160 to 255 are the same in both. Any other character is
            ' searched for in the table, and the check on 0 keeps the table's 0 entries from
            ' matching.
            If c < 128 OrElse (c >= 160 AndAlso c < 256) Then Return c
            For code As Integer = 128 To 159
                If WinAnsiToUnicode(code) = c AndAlso c <> 0 Then Return code
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The glyph of a character code (Unicode, or the code of a symbolic font), or Nothing.
        ''' </summary>
        Friend Function GetCharInfo(ByVal c As Integer) As CharInfo
            Dim g As Integer
            ' Only characters below 256 of a symbolic font get the second lookup. Each call builds
            ' a new CharInfo.
            If Not m_cmap.TryGetValue(c, g) Then
                If m_symbolic AndAlso c < 256 AndAlso m_cmap.TryGetValue(&HF000 + c, g) Then
                    ' Symbol fonts map their codes at U+F000.
                Else
                    Return Nothing
                End If
            End If
            Return New CharInfo(c, g, GetGlyphAdvance(g))
        End Function

        ''' <summary>
        ''' The advance of a glyph in thousandths of the font size.
        ''' </summary>
        Friend Function GetGlyphAdvance(ByVal glyph As Integer) As Integer
            ' Glyphs out of range give 0. 1229 units at 2048 per em gives 1229000 / 2048 = 600.1,
            ' rounded to 600.
            If glyph < 0 OrElse glyph >= m_advances.Length Then Return 0
            Return CInt(Math.Round(m_advances(glyph) * 1000.0 / m_unitsPerEm))
        End Function

        ''' <summary>
        ''' Glyph index to character for each character in the keys of the table.
        ''' </summary>
        Friend Function GetGlyphList(ByVal tab As Hashtable, ByVal unicode As Boolean) As Hashtable
            ' Keys must be non-empty strings, and only their first character counts. When two
            ' characters share a glyph, the one met later in the Hashtable's key order is kept.
            Dim result As New Hashtable()
            For Each key As Object In tab.Keys
                Dim code As Integer = AscW(CStr(key)(0))
                Dim ci As CharInfo = GetCharInfo(code)
                If ci IsNot Nothing Then result(ci.GlyphIndex) = code
            Next
            Return result
        End Function

        ''' <summary>
        ''' The text as hex: four digits of the glyph index a character for a two-byte font, two
        ''' digits of the WinAnsi code otherwise.
        ''' </summary>
        Friend Function GetStringBase16(ByVal str As String, ByVal unicode As Boolean) As String
            ' Each character gives a fixed number of digits. Without unicode, "Aé" gives 41 and
            ' E9, making "41E9", and a character WinAnsi lacks becomes "?" (3F). With unicode,
            ' glyph 36 gives 0024 and a missing glyph gives 0000.
            Dim sb As New StringBuilder(str.Length * 4)
            For Each ch As Char In str
                If unicode Then
                    Dim ci As CharInfo = GetCharInfo(AscW(ch))
                    sb.Append(If(ci Is Nothing, 0, ci.GlyphIndex).ToString("X4", CultureInfo.InvariantCulture))
                Else
                    Dim code As Integer = UnicodeToWinAnsi(AscW(ch))
                    If code < 0 Then code = AscW("?"c)
                    sb.Append(code.ToString("X2", CultureInfo.InvariantCulture))
                End If
            Next
            Return sb.ToString()
        End Function

        Friend Function GetStringBase16(ByVal strings As Hashtable, ByVal unicode As Boolean) As String
            ' Sorting the keys makes the output independent of the Hashtable's order. The
            ' encodings are joined without separators.
            Dim keys As New ArrayList(strings.Keys)
            keys.Sort()
            Dim sb As New StringBuilder()
            For Each key As Object In keys
                sb.Append(GetStringBase16(CStr(key), unicode))
            Next
            Return sb.ToString()
        End Function

#End Region

#Region "Font program"

        ''' <summary>
        ''' The font program to embed: the font file itself; a font of a collection as a font file
        ''' of its own; the CFF table of an OpenType font with PostScript outlines.
        ''' </summary>
        Friend Function GetEmbeddingData() As Byte()
            ' For CFF outlines only the bare CFF table is returned, not an sfnt file. If that
            ' table is missing, the code continues as for TrueType.
            If m_isCff Then
                Dim cff As Integer = TableOffset("CFF ")
                If cff >= 0 Then
                    Dim bytes(TableLength("CFF ") - 1) As Byte
                    Array.Copy(m_data, cff, bytes, 0, bytes.Length)
                    Return bytes
                End If
            End If
            ' A single font returns the loaded array itself, so changing the result changes this
            ' map's data. A font of a collection is rebuilt as a standalone file with every glyph.
            If m_fontOffset = 0 Then Return m_data
            Return BuildFont(Nothing)
        End Function

        ''' <summary>
        ''' A font file with only the given glyphs (and the glyphs they are made of) kept in the
        ''' glyf table; glyph indexes do not change. Nothing keeps every glyph. A CFF font is
        ''' returned whole.
        ''' </summary>
        Friend Function GetSubsetData(ByVal glyphs As ICollection) As Byte()
            ' Subsetting needs glyf and loca. Otherwise the whole program from GetEmbeddingData is
            ' returned.
            If m_isCff OrElse TableOffset("glyf") < 0 OrElse TableOffset("loca") < 0 Then Return GetEmbeddingData()
            Return BuildFont(glyphs)
        End Function

        Private Function GlyphLocations() As Integer()
            Dim loca As Integer = TableOffset("loca")
            Dim head As Integer = TableOffset("head")
            ' indexToLocFormat: 1 means 32-bit offsets, and 0 means 16-bit offsets stored halved,
            ' hence the * 2.
            Dim longFormat As Boolean = S16(head + 50) = 1
            ' There are numGlyphs + 1 entries, so the length of glyph g is locations(g + 1) -
            ' locations(g).
            Dim locations(m_numGlyphs) As Integer
            For g As Integer = 0 To m_numGlyphs
                If longFormat Then
                    locations(g) = CInt(U32(loca + 4 * g))
                Else
                    locations(g) = U16(loca + 2 * g) * 2
                End If
            Next
            Return locations
        End Function

        Private Function BuildFont(ByVal glyphs As ICollection) As Byte()
            Dim tables As New SortedDictionary(Of String, Byte())(StringComparer.Ordinal)
            ' Only these tables are carried over, and any other table of the font is left out.
            ' Each is copied, so the edits to head below and in WriteSfnt do not touch m_data.
            Dim keep As String() = {"head", "hhea", "hmtx", "maxp", "cvt ", "fpgm", "prep", "cmap", "name", "OS/2", "post", "glyf", "loca", "CFF "}
            For Each name As String In keep
                Dim offset As Integer = TableOffset(name)
                If offset < 0 Then Continue For
                Dim bytes(TableLength(name) - 1) As Byte
                Array.Copy(m_data, offset, bytes, 0, bytes.Length)
                tables(name) = bytes
            Next
            If glyphs IsNot Nothing AndAlso tables.ContainsKey("glyf") AndAlso tables.ContainsKey("loca") Then
                Dim locations As Integer() = GlyphLocations()
                Dim glyf As Integer = TableOffset("glyf")
                Dim used As New HashSet(Of Integer)()
                Dim pending As New Stack(Of Integer)()
                ' Glyph 0 is always kept, whatever the caller passes.
                pending.Push(0)
                For Each o As Object In glyphs
                    pending.Push(CInt(o))
                Next
                While pending.Count > 0
                    Dim g As Integer = pending.Pop()
                    ' Indexes outside the font and glyphs already seen are dropped, so shared
                    ' components and cycles are visited once. Asking for glyph 36, a composite of
                    ' 3 and 100, keeps {0, 36, 3, 100}.
                    If g < 0 OrElse g >= m_numGlyphs OrElse used.Contains(g) Then Continue While
                    used.Add(g)
                    Dim start As Integer = glyf + locations(g)
                    ' A negative contour count marks a composite. An empty glyph has no header and
                    ' is not read.
                    If locations(g + 1) > locations(g) AndAlso S16(start) < 0 Then
                        ' A composite glyph: add its components.
                        Dim pos As Integer = start + 10
                        Do
                            Dim flags As Integer = U16(pos)
                            pending.Push(U16(pos + 2))
                            pos += 4
                            pos += If((flags And 1) <> 0, 4, 2)
                            If (flags And 8) <> 0 Then
                                pos += 2
                            ElseIf (flags And &H40) <> 0 Then
                                pos += 4
                            ElseIf (flags And &H80) <> 0 Then
                                pos += 8
                            End If
                            If (flags And &H20) = 0 Then Exit Do
                        Loop
                    End If
                End While
                ' Indexes are kept. An unused glyph gets an empty entry, and a used one gets its
                ' bytes padded to a multiple of 4. With glyph 0 of 100 bytes, glyph 1 unused and
                ' glyph 2 of 50 bytes, newLoca is 0, 100, 100, 152.
                Dim newGlyf As New MemoryStream()
                Dim newLoca(m_numGlyphs) As Integer
                For g As Integer = 0 To m_numGlyphs - 1
                    newLoca(g) = CInt(newGlyf.Length)
                    If used.Contains(g) Then
                        Dim length As Integer = locations(g + 1) - locations(g)
                        If length > 0 Then newGlyf.Write(m_data, glyf + locations(g), length)
                        While newGlyf.Length Mod 4 <> 0
                            newGlyf.WriteByte(0)
                        End While
                    End If
                Next
                newLoca(m_numGlyphs) = CInt(newGlyf.Length)
                tables("glyf") = newGlyf.ToArray()
                ' Each of the numGlyphs + 1 offsets is written as 4 big-endian bytes.
                Dim loca(4 * (m_numGlyphs + 1) - 1) As Byte
                For g As Integer = 0 To m_numGlyphs
                    loca(4 * g) = CByte((newLoca(g) >> 24) And &HFF)
                    loca(4 * g + 1) = CByte((newLoca(g) >> 16) And &HFF)
                    loca(4 * g + 2) = CByte((newLoca(g) >> 8) And &HFF)
                    loca(4 * g + 3) = CByte(newLoca(g) And &HFF)
                Next
                tables("loca") = loca
                ' The loca table is written in the long format.
                Dim head As Byte() = tables("head")
                ' In the copied head, indexToLocFormat is set to 1 to match the long loca.
                head(50) = 0
                head(51) = 1
            End If
            Return WriteSfnt(tables, m_isCff)
        End Function

        ''' <summary>
        ''' Sums big-endian 32-bit words modulo 2^32, padding the last word with zero bytes. The
        ''' bytes 00 01 00 00 00 02 give 0x10000 + 0x20000 = 0x30000.
        ''' </summary>
        Private Shared Function CheckSum(ByVal data As Byte()) As UInteger
            Dim sum As ULong = 0
            Dim i As Integer = 0
            While i < data.Length
                Dim v As ULong = 0
                For k As Integer = 0 To 3
                    v = (v << 8) Or CULng(If(i + k < data.Length, data(i + k), 0))
                Next
                sum = (sum + v) And &HFFFFFFFFUL
                i += 4
            End While
            Return CUInt(sum)
        End Function

        Private Shared Sub WriteU16(ByVal s As Stream, ByVal v As Integer)
            s.WriteByte(CByte((v >> 8) And &HFF))
            s.WriteByte(CByte(v And &HFF))
        End Sub

        Private Shared Sub WriteU32(ByVal s As Stream, ByVal v As UInteger)
            s.WriteByte(CByte((v >> 24) And &HFF))
            s.WriteByte(CByte((v >> 16) And &HFF))
            s.WriteByte(CByte((v >> 8) And &HFF))
            s.WriteByte(CByte(v And &HFF))
        End Sub

        Private Shared Function WriteSfnt(ByVal tables As SortedDictionary(Of String, Byte()), ByVal cff As Boolean) As Byte()
            ' checkSumAdjustment is zeroed before any checksum, so both the head checksum and the
            ' whole-file sum are taken with it at 0. This edits the head array inside the
            ' dictionary passed in.
            If tables.ContainsKey("head") Then
                Dim head As Byte() = tables("head")
                For k As Integer = 8 To 11
                    head(k) = 0
                Next
            End If
            Dim count As Integer = tables.Count
            Dim entrySelector As Integer = 0
            ' entrySelector is floor(log2(count)). For 10 tables it is 3, searchRange is 128 and
            ' the range shift is 160 - 128 = 32.
            While (1 << (entrySelector + 1)) <= count
                entrySelector += 1
            End While
            Dim searchRange As Integer = (1 << entrySelector) * 16
            Dim ms As New MemoryStream()
            ' The sfnt version: the CFF tag for CFF outlines, otherwise 0x00010000.
            WriteU32(ms, If(cff, &H4F54544FUI, &H10000UI))
            WriteU16(ms, count)
            WriteU16(ms, searchRange)
            WriteU16(ms, entrySelector)
            WriteU16(ms, count * 16 - searchRange)
            ' Data begins after the 12-byte header and 16 bytes per record. Each table starts on a
            ' 4-byte boundary, so a 54-byte table takes 56.
            Dim offset As Integer = 12 + 16 * count
            ' Ordinal tag order puts uppercase first, so CFF and OS/2 come before cmap. The
            ' directory loop and the data loop walk the same order, so each written offset matches
            ' where its data lands.
            For Each entry As KeyValuePair(Of String, Byte()) In tables
                ms.Write(Encoding.ASCII.GetBytes(entry.Key), 0, 4)
                WriteU32(ms, CheckSum(entry.Value))
                WriteU32(ms, CUInt(offset))
                WriteU32(ms, CUInt(entry.Value.Length))
                offset += (entry.Value.Length + 3) And Not 3
            Next
            For Each entry As KeyValuePair(Of String, Byte()) In tables
                ms.Write(entry.Value, 0, entry.Value.Length)
                While ms.Length Mod 4 <> 0
                    ms.WriteByte(0)
                End While
            Next
            Dim result As Byte() = ms.ToArray()
            If tables.ContainsKey("head") Then
                ' checkSumAdjustment makes the sum of the whole file 0xB1B0AFBA.
                Dim adjustment As UInteger = CUInt((&HB1B0AFBAUL - CheckSum(result)) And &HFFFFFFFFUL)
                ' head's position is found by adding the padded lengths of the tables before it,
                ' in the same order. The adjustment goes into its bytes 8 to 11, which were 0 when
                ' the file sum was taken.
                Dim headOffset As Integer = 12 + 16 * count
                For Each entry As KeyValuePair(Of String, Byte()) In tables
                    If entry.Key = "head" Then Exit For
                    headOffset += (entry.Value.Length + 3) And Not 3
                Next
                result(headOffset + 8) = CByte((adjustment >> 24) And &HFF)
                result(headOffset + 9) = CByte((adjustment >> 16) And &HFF)
                result(headOffset + 10) = CByte((adjustment >> 8) And &HFF)
                result(headOffset + 11) = CByte(adjustment And &HFF)
            End If
            Return result
        End Function

#End Region

#Region "Installed fonts"

        ''' <summary>
        ''' The installed font file of a family and style, or Nothing.
        ''' </summary>
        Friend Shared Function FindFontFile(ByVal family As String, ByVal bold As Boolean, ByVal italic As Boolean) As String
            ' The index is built once under the lock. Lookups then read it without locking, since
            ' nothing assigns it again.
            SyncLock s_indexLock
                If s_fontIndex Is Nothing Then s_fontIndex = BuildFontIndex()
            End SyncLock
            ' The key is the lowercased family, a bar, then b and/or i. Family "Sans" in bold
            ' italic gives "sans|bi", and regular gives "sans|".
            Dim key As String = family.ToLowerInvariant() & "|" & If(bold, "b", "") & If(italic, "i", "")
            Dim path As String = Nothing
            If s_fontIndex.TryGetValue(key, path) Then Return path
            Return Nothing
        End Function

        Private Shared Function BuildFontIndex() As Dictionary(Of String, String)
            Dim index As New Dictionary(Of String, String)()
            Dim dirs As New List(Of String)()
            Try
                ' The system fonts folder is listed first, then the Unix folders and the user's
                ' folders. Because only the first file for a key is kept, the system folder wins
                ' over duplicates.
                Dim system As String = Environment.GetFolderPath(Environment.SpecialFolder.Fonts)
                If Not String.IsNullOrEmpty(system) Then dirs.Add(system)
            Catch ex As Exception
                ' No system fonts folder on this platform.
            End Try
            Dim home As String = Environment.GetEnvironmentVariable("HOME")
            dirs.Add("/usr/share/fonts")
            dirs.Add("/usr/local/share/fonts")
            If Not String.IsNullOrEmpty(home) Then
                dirs.Add(System.IO.Path.Combine(home, ".fonts"))
                dirs.Add(System.IO.Path.Combine(home, ".local/share/fonts"))
            End If
            For Each dir As String In dirs
                If Not Directory.Exists(dir) Then Continue For
                Dim files As String()
                Try
                    ' Subfolders are included. A folder that cannot be listed is skipped whole.
                    files = Directory.GetFiles(dir, "*.*", SearchOption.AllDirectories)
                Catch ex As Exception
                    Continue For
                End Try
                For Each f As String In files
                    Dim ext As String = System.IO.Path.GetExtension(f).ToLowerInvariant()
                    ' Only .ttf and .otf files are indexed, so a family installed only inside a
                    ' .ttc is not found.
                    If ext <> ".ttf" AndAlso ext <> ".otf" Then Continue For
                    Try
                        Dim map As New TrueTypeMap(File.ReadAllBytes(f), True)
                        ' The style comes from the macStyle bits only: 1 for bold, 2 for italic.
                        Dim style As String = If((map.m_macStyle And 1) <> 0, "b", "") & If((map.m_macStyle And 2) <> 0, "i", "")
                        Dim key As String = map.GetFamilyName().ToLowerInvariant() & "|" & style
                        If Not index.ContainsKey(key) Then index(key) = f
                    Catch ex As Exception
                        ' A file that is not a readable font is skipped.
                    End Try
                Next
            Next
            Return index
        End Function

#End Region

    End Class

End Namespace
