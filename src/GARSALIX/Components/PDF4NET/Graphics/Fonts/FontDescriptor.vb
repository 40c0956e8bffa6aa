Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace pdf4net_symbol00005
    ''' <summary>
    ''' A font descriptor (ISO 32000-1, 9.8): the metrics of a font and, for an embedded font,
    ''' its font program. Written as its own object before the font dictionary that refers to it.
    ''' </summary>
    Friend Class pdf4net_symbol000041
        Inherits PDFObject

        Private m_fontName As String
        Private m_flags As Integer
        Private m_fontBBox As String
        Private m_italicAngle As Single
        Private m_ascent As Single
        Private m_descent As Single
        Private m_leading As Single
        Private m_capHeight As Single
        Private m_xHeight As Single
        Private m_stemV As Single
        Private m_stemH As Single
        Private m_averageWidth As Single
        Private m_maxWidth As Single
        Private m_missingWidth As Single
        Private m_cidSystemInfo As CIDSystemInfo
        Private m_fontFile As PDFFontFile
        Private m_fontFileType As Integer = 2
        Private m_differentGlyphs As New Hashtable
        Private m_differences As String = ""
        Private m_glyphWidths As Hashtable
        Private m_font As TrueTypeFont

        Friend Sub New(ByVal fontName As String, ByVal flags As Integer, ByVal fontBBox As String, ByVal italicAngle As Single, _
                       ByVal ascent As Single, ByVal descent As Single, ByVal leading As Single, ByVal capHeight As Single, _
                       ByVal xHeight As Single, ByVal stemV As Single, ByVal stemH As Single, ByVal averageWidth As Single, _
                       ByVal maxWidth As Single, ByVal missingWidth As Single)
            m_fontName = fontName
            m_flags = flags
            m_fontBBox = fontBBox
            m_italicAngle = italicAngle
            m_ascent = ascent
            m_descent = descent
            m_leading = leading
            m_capHeight = capHeight
            m_xHeight = xHeight
            m_stemV = stemV
            m_stemH = stemH
            m_averageWidth = averageWidth
            m_maxWidth = maxWidth
            m_missingWidth = missingWidth
        End Sub

#Region "Metrics"
        Friend Property FontName() As String
            Get
                Return m_fontName
            End Get
            Set(ByVal value As String)
                m_fontName = value
            End Set
        End Property

        Friend ReadOnly Property Flags() As Integer
            Get
                Return m_flags
            End Get
        End Property

        ''' <summary>
        ''' The bounding box as a PDF array, "[llx lly urx ury]".
        ''' </summary>
        Friend ReadOnly Property FontBBox() As String
            Get
                Return m_fontBBox
            End Get
        End Property

        Friend ReadOnly Property BBox() As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFRect
            Get
                Dim parts As String() = m_fontBBox.Trim("["c, "]"c, " "c).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim v(3) As Single
                For i As Integer = 0 To Math.Min(3, parts.Length - 1)
                    Single.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, v(i))
                Next
                Return New GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFRect(v(0), v(1), v(2), v(3))
            End Get
        End Property

        Friend ReadOnly Property ItalicAngle() As Single
            Get
                Return m_italicAngle
            End Get
        End Property

        Friend ReadOnly Property Ascent() As Single
            Get
                Return m_ascent
            End Get
        End Property

        Friend ReadOnly Property Descent() As Single
            Get
                Return m_descent
            End Get
        End Property

        Friend ReadOnly Property Leading() As Single
            Get
                Return m_leading
            End Get
        End Property

        Friend ReadOnly Property CapHeight() As Single
            Get
                Return m_capHeight
            End Get
        End Property

        Friend ReadOnly Property XHeight() As Single
            Get
                Return m_xHeight
            End Get
        End Property

        Friend ReadOnly Property StemV() As Single
            Get
                Return m_stemV
            End Get
        End Property

        Friend ReadOnly Property StemH() As Single
            Get
                Return m_stemH
            End Get
        End Property

        Friend ReadOnly Property AverageWidth() As Single
            Get
                Return m_averageWidth
            End Get
        End Property

        Friend ReadOnly Property MaxWidth() As Single
            Get
                Return m_maxWidth
            End Get
        End Property

        Friend ReadOnly Property MissingWidth() As Single
            Get
                Return m_missingWidth
            End Get
        End Property

#End Region

#Region "CID fonts and embedding"
        ''' <summary>
        ''' The CID system of a CJK font; Nothing for other fonts.
        ''' </summary>
        Friend Property CIDSystemInfo() As CIDSystemInfo
            Get
                Return m_cidSystemInfo
            End Get
            Set(ByVal value As CIDSystemInfo)
                m_cidSystemInfo = value
            End Set
        End Property

        ''' <summary>
        ''' The embedded font program, or Nothing when the font is not embedded.
        ''' </summary>
        Friend ReadOnly Property FontFile() As PDFFontFile
            Get
                Return m_fontFile
            End Get
        End Property

        Friend ReadOnly Property pdfFontStream() As PDFFontFile
            Get
                Return m_fontFile
            End Get
        End Property

        ''' <summary>
        ''' 1 for a Type 1 program (/FontFile), 2 for TrueType (/FontFile2), 3 for a program
        ''' written as /FontFile3.
        ''' </summary>
        Friend Property FontFileType() As Integer
            Get
                Return m_fontFileType
            End Get
            Set(ByVal value As Integer)
                m_fontFileType = value
            End Set
        End Property

        ''' <summary>
        ''' The glyphs used so far, glyph id to character code; an embedded subset and the /W
        ''' array of a Type 0 font take these glyphs.
        ''' </summary>
        Friend ReadOnly Property DifferentGlyphs() As Hashtable
            Get
                Return m_differentGlyphs
            End Get
        End Property

        Friend ReadOnly Property FontCollection() As Hashtable
            Get
                Return m_differentGlyphs
            End Get
        End Property

        ''' <summary>
        ''' Widths by glyph id, for the /W array of a Type 0 font.
        ''' </summary>
        Friend Property GlyphWidths() As Hashtable
            Get
                Return m_glyphWidths
            End Get
            Set(ByVal value As Hashtable)
                m_glyphWidths = value
            End Set
        End Property

        ''' <summary>
        ''' The encoding differences of a Type 1 font, as a /Differences array body.
        ''' </summary>
        Friend Property Differences() As String
            Get
                Return m_differences
            End Get
            Set(ByVal value As String)
                m_differences = If(value Is Nothing, "", value)
            End Set
        End Property

        Friend Sub SetFontFile(ByVal font As TrueTypeFont)
            m_font = font
        End Sub

        ''' <summary>
        ''' Embeds the font program read from the file.
        ''' </summary>
        Friend Sub SetFontFileData(ByVal fileName As String)
            If fileName Is Nothing OrElse fileName.Length = 0 Then
                If m_font IsNot Nothing AndAlso m_font.FontFileStream IsNot Nothing Then
                    m_fontFile = New PDFFontFile(ReadAll(m_font.FontFileStream), m_fontFileType)
                End If
            Else
                m_fontFile = New PDFFontFile(File.ReadAllBytes(fileName), m_fontFileType)
            End If
        End Sub

        Friend Sub SetFontFileData(ByVal data As Byte())
            m_fontFile = New PDFFontFile(data, m_fontFileType)
        End Sub

        ''' <summary>
        ''' Names the descriptor after the (subset) font name; embed False drops the program.
        ''' </summary>
        Friend Sub SetFontFileStreamName(ByVal name As String, ByVal embed As Boolean)
            m_fontName = name
            If Not embed Then m_fontFile = Nothing
        End Sub

        Private Shared Function ReadAll(ByVal s As Stream) As Byte()
            Dim ms As New MemoryStream
            If s.CanSeek Then s.Position = 0
            s.CopyTo(ms)
            Return ms.ToArray()
        End Function

        ''' <summary>
        ''' The glyphs used, glyph id to character code, for the ToUnicode map.
        ''' </summary>
        ''' <summary>
        ''' The lengths of the clear-text, encrypted and trailing parts of a Type 1 font program
        ''' (/Length1, /Length2, /Length3 of its stream).
        ''' </summary>
        Friend Sub SetSegmentLengths(ByVal lengths As Integer())
            If m_fontFile IsNot Nothing Then m_fontFile.SegmentLengths = lengths
        End Sub

        Friend Function GetGlypsToChars() As Hashtable
            Return m_differentGlyphs
        End Function

        ''' <summary>
        ''' The /W array of a CID font: "[gid [w] gid [w] ...]" for the glyphs used, in glyph
        ''' order.
        ''' </summary>
        Friend Function GetHorizontalWString() As String
            Dim gids As New ArrayList(m_differentGlyphs.Keys)
            gids.Sort()
            Dim sb As New StringBuilder("[")
            For Each gid As Object In gids
                Dim w As Single = m_missingWidth
                If m_glyphWidths IsNot Nothing AndAlso m_glyphWidths.ContainsKey(gid) Then w = CSng(m_glyphWidths(gid))
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0} [{1:0}] ", gid, w)
            Next
            sb.Append("]")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Drops the font program and the glyph tables.
        ''' </summary>
        Friend Sub ReleaseMemory(ByVal all As Boolean)
            m_differentGlyphs.Clear()
            If all Then
                m_fontFile = Nothing
                m_glyphWidths = Nothing
                m_font = Nothing
            End If
        End Sub
#End Region

#Region "Save"
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If m_fontFile IsNot Nothing Then m_fontFile.AssignObjectToFirstPage(firstPageID)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If m_fontFile IsNot Nothing Then m_fontFile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Writes the descriptor dictionary, then the font program it refers to.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder(256)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /FontDescriptor" & vbLf & "/FontName /{1}" & vbLf & "/Flags {2}" & vbLf & "/FontBBox {3}" & vbLf & _
                "/ItalicAngle {4:0.####}" & vbLf & "/Ascent {5:0.####}" & vbLf & "/Descent {6:0.####}" & vbLf & "/Leading {7:0.####}" & vbLf & "/CapHeight {8:0.####}" & vbLf & "/XHeight {9:0.####}" & vbLf & _
                "/StemV {10:0.####}" & vbLf & "/StemH {11:0.####}" & vbLf & "/AvgWidth {12:0.####}" & vbLf & "/MaxWidth {13:0.####}" & vbLf & "/MissingWidth {14:0.####}" & vbLf, _
                objectID, m_fontName, m_flags, m_fontBBox, m_italicAngle, m_ascent, m_descent, m_leading, m_capHeight, m_xHeight, m_stemV, m_stemH, m_averageWidth, m_maxWidth, m_missingWidth)
            If m_cidSystemInfo IsNot Nothing AndAlso m_cidSystemInfo.Style IsNot Nothing AndAlso m_cidSystemInfo.Style.Length > 0 Then
                sb.AppendFormat("/Style << {0} >>" & vbLf, m_cidSystemInfo.Style)
            End If
            If m_fontFile IsNot Nothing Then
                Dim key As String = "/FontFile2"
                If m_fontFileType = 1 Then key = "/FontFile"
                If m_fontFileType = 3 Then key = "/FontFile3"
                sb.AppendFormat("{0} {1} 0 R" & vbLf, key, m_fontFile.ObjectNumber)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
            If m_fontFile IsNot Nothing Then
                ' A two-byte TrueType font embeds only the glyphs its texts use.
                If m_font IsNot Nothing AndAlso m_font.IsUnicode AndAlso m_differentGlyphs.Count > 0 Then
                    Dim subset As Byte() = m_font.GetSubsetData()
                    If subset IsNot Nothing Then m_fontFile.Data = subset
                End If
                m_fontFile.SaveObject(doc, pdfStream)
            End If
        End Sub
#End Region

    End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts
    ''' <summary>
    ''' A font descriptor built from the metrics of a TrueType font file.
    ''' </summary>
    Friend Class FontDescriptor
        Inherits Global.pdf4net_symbol00005.pdf4net_symbol000041

        Friend Sub New(ByVal fontName As String, ByVal flags As Integer, ByVal fontBBox As String, ByVal italicAngle As Single, _
                       ByVal ascent As Single, ByVal descent As Single, ByVal leading As Single, ByVal capHeight As Single, _
                       ByVal xHeight As Single, ByVal stemV As Single, ByVal stemH As Single, ByVal averageWidth As Single, _
                       ByVal maxWidth As Single, ByVal missingWidth As Single)
            MyBase.New(fontName, flags, fontBBox, italicAngle, ascent, descent, leading, capHeight, xHeight, stemV, stemH, averageWidth, maxWidth, missingWidth)
        End Sub
    End Class

    ''' <summary>
    ''' An embedded font program: a stream object holding the font file, with /Length1 for a
    ''' TrueType program.
    ''' </summary>
    Friend Class PDFFontFile
        Inherits PDFObject

        Private m_data As Byte()
        Private m_type As Integer
        Private m_subset As Boolean
        Private m_saveFullFont As Boolean = True
        Private m_segmentLengths As Integer()

        ''' <summary>
        ''' The lengths of the three parts of a Type 1 program; Nothing for other programs.
        ''' </summary>
        Friend Property SegmentLengths() As Integer()
            Get
                Return m_segmentLengths
            End Get
            Set(ByVal value As Integer())
                m_segmentLengths = value
            End Set
        End Property

        Friend Sub New(ByVal data As Byte(), ByVal type As Integer)
            m_data = data
            m_type = type
        End Sub

        Friend Property Data() As Byte()
            Get
                Return m_data
            End Get
            Set(ByVal value As Byte())
                m_data = value
            End Set
        End Property

        Friend ReadOnly Property IsSubset() As Boolean
            Get
                Return m_subset
            End Get
        End Property

        Friend Sub SetSubset(ByVal subset As Boolean)
            m_subset = subset
        End Sub

        ''' <summary>
        ''' False when another font shares this program and only the glyphs used are needed.
        ''' </summary>
        Friend Property SaveFullFont() As Boolean
            Get
                Return m_saveFullFont
            End Get
            Set(ByVal value As Boolean)
                m_saveFullFont = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the program as a stream; the document compresses and encrypts it.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim bytes As Byte() = If(m_data, New Byte() {})
            Dim filter As String = ""
            If doc.UseCompression AndAlso bytes.Length > 0 Then
                bytes = PDFDocument.Compress(bytes)
                filter = "/Filter /FlateDecode" & vbLf
            End If
            If doc.SecurityManager IsNot Nothing Then bytes = doc.SecurityManager.encryptData(bytes, CInt(objectID), 0)
            Dim extra As String = ""
            If m_type = 2 AndAlso m_data IsNot Nothing Then extra = "/Length1 " & m_data.Length.ToString(CultureInfo.InvariantCulture) & vbLf
            If m_type = 3 Then extra = "/Subtype /Type1C" & vbLf
            If m_type = 1 AndAlso m_segmentLengths IsNot Nothing AndAlso m_segmentLengths.Length >= 3 AndAlso m_data IsNot Nothing Then
                Dim length3 As Integer = Math.Max(0, m_data.Length - m_segmentLengths(0) - m_segmentLengths(1))
                extra = String.Format(CultureInfo.InvariantCulture, "/Length1 {0}" & vbLf & "/Length2 {1}" & vbLf & "/Length3 {2}" & vbLf, m_segmentLengths(0), m_segmentLengths(1), length3)
            End If
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, String.Format(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Length {1}" & vbLf & "{2}{3}>>" & vbLf & "stream" & vbLf, objectID, bytes.Length, filter, extra))
            pdfStream.Write(bytes, 0, bytes.Length)
            WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
        End Sub
    End Class
End Namespace

Namespace PdfTextUtilities
    ''' <summary>
    ''' Measures used to lay out text, in points at the size of the font.
    ''' </summary>
    Friend Module FontExtensions

        ''' <summary>
        ''' Width of the text drawn with the font.
        ''' </summary>
        Friend Function MeasureString(ByVal font As GARSALIX.Components.PDF4NET.Graphics.PDFFont, ByVal text As String) As Single
            If font Is Nothing OrElse text Is Nothing Then Return 0
            Return font.MeasureString(text)
        End Function

        ''' <summary>
        ''' Distance from the baseline to the top of the tallest glyphs.
        ''' </summary>
        Friend Function GetAscent(ByVal font As GARSALIX.Components.PDF4NET.Graphics.PDFFont) As Single
            If font.Metrics Is Nothing Then Return font.Size
            Return font.Metrics.Ascent * font.Size / 1000.0F
        End Function

        ''' <summary>
        ''' Distance from the baseline to the bottom of the descenders (a negative value).
        ''' </summary>
        Friend Function GetDescent(ByVal font As GARSALIX.Components.PDF4NET.Graphics.PDFFont) As Single
            If font.Metrics Is Nothing Then Return 0
            Return font.Metrics.Descent * font.Size / 1000.0F
        End Function

        ''' <summary>
        ''' Height of a line: ascent minus descent plus the leading of the font.
        ''' </summary>
        Friend Function GetLineHeight(ByVal font As GARSALIX.Components.PDF4NET.Graphics.PDFFont) As Single
            If font.Metrics Is Nothing Then Return font.Size
            Return (font.Metrics.Ascent - font.Metrics.Descent + font.Metrics.Leading) * font.Size / 1000.0F
        End Function

    End Module
End Namespace
