' Builds a PDF font resource from TrueType data taken from a file path, a stream or a
' System.Drawing font, or from metrics passed in directly. Each loading constructor calls
' ReadFontData, which creates the TrueTypeMap kept in cmaps and returns its parsed buffer.
' SetFontResource then turns that buffer into the width table, the bounding-box figures and the
' font definition, and the metrics object is built from that definition last. The unicode flag
' chosen at construction decides between a single-byte font with a widths array and a two-byte
' Type0 font with Identity-H encoding, and it is passed to each glyph-list and hex-string helper
' that goes through cmaps.
#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueType

Imports GARSALIX.Components.PDF4NET

#End Region


Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts

	''' <summary>
	''' Represents a TrueType font
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class TrueTypeFont
		Inherits PDFFont

#Region "Member Variables"

		''' <summary>
		''' Set only by the System.Drawing.Font constructors; when it is not Nothing, ReadFontData
		''' loads from this font instead of from the stream or the path.
		''' </summary>
		Private drawingFont As Font

		Private unicode As Boolean

		Private subset As Boolean

		''' <summary>
		''' Created by ReadFontData and used later for embedding data, glyph lists, hex strings and
		''' per-code widths; the copy constructor takes the source font's map instead of reading the
		''' font again.
		''' </summary>
		Private cmaps As TrueTypeMap

		''' <summary>
		''' Bounding-box height URY minus LLY; for example a box of [-200 -300 1200 900] gives 1200.
		''' </summary>
		Private maxCharHeight As Single

		''' <summary>
		''' The bounding box's LLY, so -300 for the example box above.
		''' </summary>
		Private maxDescent As Single

		Private isType1 As Boolean

		''' <summary>
		''' Widths indexed by single-byte code: SetFontResource reads entries 32 to 255, and entry
		''' 32 (space) also becomes the average and missing width.
		''' </summary>
		Friend dynWidth() As Int32

		''' <summary>
		''' Empty for the stream and drawing-font constructors; for a drawing font ReadFontData
		''' replaces it with the file name reported by the map.
		''' </summary>
		Private TrueTypeFontFilePath As String

		Private TrueTypeFontStream As System.IO.Stream

#End Region 'Member Variables


		Public Sub New(ByVal trueTypeFontFile As String, ByVal size As Single, ByVal embed As Boolean)
			Me.New(trueTypeFontFile, size, embed, False)
		End Sub

		''' <summary>
		''' The order is needed: ReadFontData must fill cmaps before SetFontResource asks it for
		''' embedding data, and the metrics can only be built once SetFontResource has created the
		''' definition.
		''' </summary>
		Public Sub New(ByVal trueTypeFontFile As String, ByVal size As Single, ByVal embed As Boolean, ByVal unicode As Boolean)
			Me.size = size
			Me.TrueTypeFontFilePath = trueTypeFontFile
			Me.unicode = unicode
			Me.drawingFont = Nothing
			Dim fontFile As PDFFileBuffer = ReadFontData()
			Me.SetFontResource(fontFile, embed)
			Dim fDict As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition
			Me.fontMetrics = New PDFFontMetrics(fDict.FontDescriptor)

	   End Sub

		''' <summary>
		''' Creates and opens a truetype font from a stream
		''' </summary>
		''' <param name="trueTypeFontStream">Stream containing truetype font data</param>
		''' <param name="size">Font size</param>
		''' <param name="embed">Embed the font program when writing documents</param>
		''' <param name="unicode">Use two-byte character codes</param>
		'''
		Public Sub New(ByVal trueTypeFontStream As System.IO.Stream, ByVal size As Single, ByVal embed As Boolean, ByVal unicode As Boolean)
			' The path is left empty, so ReadFontData, which checks the stream before the path,
			' reads from the stream.
			Me.size = size
			Me.TrueTypeFontFilePath = ""
			Me.TrueTypeFontStream = trueTypeFontStream
			Me.unicode = unicode
			Me.drawingFont = Nothing
			Dim fontFile As PDFFileBuffer = ReadFontData()
			Me.SetFontResource(fontFile, embed)
			Dim fDict As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition
			Me.fontMetrics = New PDFFontMetrics(fDict.FontDescriptor)
		End Sub


		Public Sub New(ByVal font As Font, ByVal embed As Boolean)
			Me.New(font, embed, False)
		End Sub

		''' <summary>
		''' Style flags are applied after SetFontResource because the Bold and Italic setters
		''' rewrite the BaseFont of the definition it creates.
		''' </summary>
		Public Sub New(ByVal font As Font, ByVal embed As Boolean, ByVal unicode As Boolean)
			Me.size = font.Size
			Me.TrueTypeFontFilePath = ""
			Me.unicode = unicode
			Me.drawingFont = font
			Dim fontFile As PDFFileBuffer = ReadFontData()
			Me.SetFontResource(fontFile, embed)

			' Each style bit is tested separately, so a bold italic font first becomes "Name,Bold"
			' and then, through the Italic setter, "Name,BoldItalic".
			If((font.Style And System.Drawing.FontStyle.Bold) = System.Drawing.FontStyle.Bold) Then
				Me.Bold = True
			End If
			If((font.Style And System.Drawing.FontStyle.Italic) = System.Drawing.FontStyle.Italic) Then
				Me.Italic = True
			End If
			If((font.Style And System.Drawing.FontStyle.Strikeout) = System.Drawing.FontStyle.Strikeout) Then
				Me.Strikethrough = True
			End If
			If((font.Style And System.Drawing.FontStyle.Underline) = System.Drawing.FontStyle.Underline) Then
				Me.Underline = True
			End If

			Dim fDict As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition
			Me.fontMetrics = New PDFFontMetrics(fDict.FontDescriptor)
		End Sub

      ''' <summary>
      ''' Copies this font under the specified font size.
      ''' </summary>
      ''' <param name="font">Font to be copied</param>
      ''' <param name="size">new font size</param>
		Public Sub New(ByVal font As TrueTypeFont, ByVal size As Single)
			' Base style properties are set on MyBase so the overridden Bold and Italic setters,
			' which rewrite BaseFont, do not run while no definition exists yet.
			Me.size = size
			MyBase.Bold = font.Bold
			MyBase.Italic = font.Italic
			MyBase.Underline = font.Underline
			MyBase.Strikethrough = font.Strikethrough
			MyBase.Overline = font.Overline
			Me.definition = font.FontDefinition

			Me.dynWidth = font.dynWidth
			Me.maxCharHeight = font.GetMaxCharHeight
			Me.maxDescent = font.GetMaxCharDescent
			Me.cmaps = font.FontMap
			Me.unicode = font.IsUnicode
			' Going through the property also forwards the flag to the descriptor's font file
			' taken from the source, when one is present.
			Me.IsSubset = font.IsSubset
			Dim fDict As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition
			Me.fontMetrics = New PDFFontMetrics(fDict.FontDescriptor)
		End Sub

		''' <summary>
		''' Creates a TrueType font with the specified font metrix
		''' </summary>
		''' <param name="fontName">Name of the font</param>
		''' <param name="fontBBox">Understands the font box of the form '[LLX LLY URX URY]'</param>
		''' <param name="flags">Font flags</param>
		''' <param name="firstChar">First character in FontWidth description.</param>
		''' <param name="italicAngle">Italic angle</param>
		''' <param name="ascent">Ascent</param>
		''' <param name="descent">Descent</param>
		''' <param name="leading">Leading</param>
		''' <param name="capHeight">CapHeight</param>
		''' <param name="xHeight">XHeight</param>
		''' <param name="stemV">StemVr</param>
		''' <param name="stemH">StemH</param>
		''' <param name="averageWidth">AverageWidth</param>
		''' <param name="maxWidth">MaxWidth</param>
		''' <param name="missingWidth">Default value for missing widths</param>
		''' <param name="fontWidths">'/Width' attribute of font dictionary</param>
		''' <param name="fontEncoding">Encoding of the font</param>
		Friend Sub New(ByVal fontName As String, ByVal fontBBox As String, ByVal flags As Int32, _
		 ByVal firstChar As Int32, ByVal italicAngle As Single, ByVal ascent As Single, _
		 ByVal descent As Single, ByVal leading As Single, ByVal capHeight As Single, ByVal xHeight As Single, _
		 ByVal stemV As Single, ByVal stemH As Single, ByVal averageWidth As Single, ByVal maxWidth As Single, _
		 ByVal missingWidth As Single, ByVal fontWidths As String, ByVal fontEncoding As String)

			' Holds codes 0 to 255, so firstChar plus the number of widths given must not exceed
			' 256.
			dynWidth = New Int32(255) {}
			' Parse fontwidth description
			Dim strList() As String = fontWidths.Split(New [Char]() {" "c, "["c, "]"c, Chr(13), Chr(10)})
			' Splitting on spaces, brackets and line breaks leaves empty entries, which are
			' skipped without advancing the code; "[500 600]" with firstChar 32 sets entries 32
			' and 33.
			Dim charCode As Integer = firstChar
			Dim i As Integer
			For i = 0 To strList.Length - 1
				If strList(i).Trim() <> "" Then
					dynWidth(charCode) = Int32.Parse(strList(i))
					charCode += 1
				End If
			Next i

			Dim f As New FontDescriptor(fontName, flags, fontBBox, italicAngle, ascent, descent, leading, capHeight, xHeight, stemV, stemH, averageWidth, maxWidth, missingWidth)
			Me.definition = New pdf4net_symbol00004.pdf4net_symbol000021("TrueType", fontName, CByte(firstChar), &HFF, fontWidths, fontEncoding, f)
			Me.fontMetrics = New PDFFontMetrics(f)

		End Sub

		''' <summary>
		''' Subsetting is switched on every time, so an embedded font's name gets a six-letter
		''' RandomName prefix joined with "+". When embed is True, cmaps must already be set by
		''' ReadFontData because the embedding data comes from it.
		''' </summary>
		Friend Sub SetFontResource(ByVal fontFile As PDFFileBuffer, ByVal embed As Boolean)
			Me.dynWidth = fontFile.GlyphWidth
			Me.isType1 = fontFile.IsType1
			Me.IsSubset = True

			Dim fontname As String = Me.RandomName

			' Start with the font name
			Dim defFontName As String = fontFile.DefaultFontName

			If embed AndAlso Me.IsSubset Then
				defFontName = fontname + "+" + defFontName
			End If

			Dim bbString As String
			' Invariant culture and at most four decimals, so a box of -200.5, -300, 1200, 900 is
			' written as "[-200.5 -300 1200 900]".
			bbString = "[" + fontFile.DefaultBBox.LLX.ToString("0.####", System.Globalization.NumberFormatInfo.InvariantInfo) + " " + fontFile.DefaultBBox.LLY.ToString("0.####", System.Globalization.NumberFormatInfo.InvariantInfo) + " " + fontFile.DefaultBBox.URX.ToString("0.####", System.Globalization.NumberFormatInfo.InvariantInfo) + " " + fontFile.DefaultBBox.URY.ToString("0.####", System.Globalization.NumberFormatInfo.InvariantInfo) + "]"

			Me.maxCharHeight = (fontFile.DefaultBBox.URY - fontFile.DefaultBBox.LLY)
			Me.maxDescent = fontFile.DefaultBBox.LLY
			defFontName = Me.EscapeName(defFontName)

			Dim f As New FontDescriptor(defFontName, fontFile.DefaultFlags, bbString, fontFile.DefaultItalic, fontFile.DefaultAscent, fontFile.DefaultDescent, fontFile.DefaultLeading, fontFile.DefaultCapHeight, fontFile.XHeight, fontFile.DefaultStemV, fontFile.DefaultStemH, CType(dynWidth(32), Single), fontFile.DefaultMaxWidth, CType(dynWidth(32), Single))

			f.SetFontFile(Me)
			If embed Then
				f.FontFileType = (If(Me.isType1, 3, 2))
				f.SetFontFileData(Me.cmaps.GetEmbeddingData())
			End If

			' Single-byte path: 224 widths for codes 32 to 255 with a line feed after every 21,
			' and WinAnsiEncoding unless the font file carries its own encoding.
			If Me.unicode = False Then
				Dim i As Int32 = 0
				Dim sb As New System.Text.StringBuilder(256)
				sb.Append("[ ")
				Dim c As Integer
				For c = 32 To 255
					sb.Append(dynWidth(c).ToString("0", System.Globalization.NumberFormatInfo.InvariantInfo) + " ")
					i += 1
					If i > 20 Then
						sb.Append(vbLf)
						i = 0
					End If
				Next c
				sb.Append(" ]")
				Dim str As String = (If(Me.isType1, "Type1", "TrueType"))
				Dim enc As String = (If(fontFile.EncodingEmbedded, "", "WinAnsiEncoding"))
				Me.definition = New pdf4net_symbol00004.pdf4net_symbol000021(str, defFontName, CByte(32), &HFF, sb.ToString(), enc, f)
				Return
			End If
			' Two-byte path: first code 0, no widths string and Identity-H encoding.
			Me.definition = New pdf4net_symbol00004.pdf4net_symbol000021("Type0", defFontName, CByte(0), &H0, "", "Identity-H", f)
		End Sub

		''' <summary>
		''' Picks the source in the order drawing font, stream, path, and stores the new map in
		''' cmaps as a side effect before returning the parsed buffer.
		''' </summary>
		Friend Function ReadFontData() As PDFFileBuffer
			If drawingFont Is Nothing Then
				If TrueTypeFontStream Is Nothing Then
					cmaps = New TrueTypeMap(TrueTypeFontFilePath)
				Else
					cmaps = New TrueTypeMap(TrueTypeFontStream)
				End If
				Dim f As PDFFileBuffer = cmaps.Read
				Return f
			Else
				cmaps = New TrueTypeMap(drawingFont)
				TrueTypeFontFilePath = cmaps.FileName
				Dim f As PDFFileBuffer = cmaps.Read
				Return f
			End If
		End Function

		''' <summary>
		''' Gets the system drawing font
		''' </summary>
		Friend ReadOnly Property SystemDrawingFont() As System.Drawing.Font
			Get
				Return drawingFont
			End Get
		End Property

		Friend ReadOnly Property IsUnicode() As Boolean
			Get
				Return unicode
			End Get
		End Property

		''' <summary>
		''' Unlike SetSubsetFlag, which only changes the field, the setter also passes the value to
		''' the descriptor's font file when a definition with one exists.
		''' </summary>
		Friend Property IsSubset() As Boolean
			Get
				Return subset
			End Get
			Set(ByVal Value As Boolean)
				subset = Value
				If Me.definition IsNot Nothing AndAlso Me.definition.FontDescriptor IsNot Nothing Then
					If Me.definition.FontDescriptor.FontFile IsNot Nothing Then
						Me.definition.FontDescriptor.FontFile.SetSubset(subset)
					End If
				End If
			End Set
		End Property

		Friend Sub SetSubsetFlag(ByVal Value As Boolean)
			subset = Value
		End Sub

		Friend ReadOnly Property FontMap() As TrueTypeMap
			Get
				Return cmaps
			End Get
		End Property

		Friend ReadOnly Property GetMaxCharHeight() As Single
			Get
				Return maxCharHeight
			End Get
		End Property

		Friend ReadOnly Property GetMaxCharDescent() As Single
			Get
				Return maxDescent
			End Get
		End Property

		''' <summary>
		''' A plain lookup in dynWidth with no fallback, unlike the Int32 overload, which asks the
		''' map.
		''' </summary>
		Friend Overloads Function GetCharWidth(ByVal c As Byte) As Single
			Return CType(dynWidth(c), Single)
		End Function

		Friend ReadOnly Property GetFileQualifier() As String
			Get
				Return TrueTypeFontFilePath
			End Get
		End Property

		Friend ReadOnly Property FontFileStream() As System.IO.Stream
			Get
				Return TrueTypeFontStream
			End Get
		End Property

		Private Property DefaultFace() As FontFace
			Get
				Return FontFace.Helvetica
			End Get
			Set(ByVal value As FontFace)

			End Set
		End Property

		''' <summary>
		''' Rebuilds BaseFont from the text before its first comma plus GetFontModifierString and
		''' copies it to the descriptor's FontName, so "Arial,BoldItalic" set to False becomes
		''' "Arial,Italic". If that text already contains BOLD in any case, only Italic decides:
		''' with Italic the suffix becomes ",Italic", otherwise the name stays as it was.
		''' </summary>
		Public Overrides Property Bold() As Boolean
			Get
				Return MyBase.Bold
			End Get
			Set(ByVal value As Boolean)
				MyBase.Bold = value
				Dim baseFontName As String = Me.definition.BaseFont
				Dim pos As Int32 = baseFontName.IndexOf(",")
				Dim val As String
				If pos = -1 Then
					val = baseFontName
				Else
					val = baseFontName.Substring(0, pos)
				End If
				If val.ToUpper().IndexOf("BOLD") = -1 Then
					baseFontName = val + GetFontModifierString
				ElseIf MyBase.Italic Then
					baseFontName = val + ",Italic"
				End If
				Me.definition.BaseFont = baseFontName
				Me.definition.FontDescriptor.FontName = baseFontName
			End Set
		End Property

		''' <summary>
		''' Mirrors the Bold setter with ITALIC and ",Bold"; "Arial,Bold" set to True becomes
		''' "Arial,BoldItalic".
		''' </summary>
		Public Overrides Property Italic() As Boolean
			Get
				Return MyBase.Italic
			End Get
			Set(ByVal value As Boolean)
				MyBase.Italic = value
				Dim baseFontName As String = Me.definition.BaseFont
				Dim pos As Int32 = baseFontName.IndexOf(",")
				Dim val As String
				If pos = -1 Then
					val = baseFontName
				Else
					val = baseFontName.Substring(0, pos)
				End If
				If val.ToUpper().IndexOf("ITALIC") = -1 Then
					baseFontName = val + GetFontModifierString
				ElseIf MyBase.Bold Then
					baseFontName = val + ",Bold"
				End If

				Me.definition.BaseFont = baseFontName
				Me.definition.FontDescriptor.FontName = baseFontName
			End Set
		End Property

		Private Property FontColor() As Integer
			Get
				Return -1
			End Get
			Set(ByVal Value As Integer)

			End Set
		End Property

		''' <summary>
		''' Seeds Random with the current tick count plus the sum of the character codes of a new
		''' GUID's 32 hex digits, keeps the low 32 bits and moves values above Int32.MaxValue into
		''' the negative range so CInt cannot overflow; 3000000000 becomes -1294967296. Each read
		''' gives six new uppercase letters.
		''' </summary>
		Friend ReadOnly Property RandomName() As String
			Get
				Dim g As Guid = Guid.NewGuid()
				Dim s As String = g.ToString("N")
				Dim k As Int32 = 0
				Dim i As Int32
				For i = 0 To s.Length - 1
					k += AscW(s(i))
				Next i
				Dim chars As [String] = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
				Dim res As [String] = ""
				Dim now As DateTime = DateTime.Now
				Dim seed As Long = (now.Ticks + k) And &HFFFFFFFFL
				If seed > Int32.MaxValue Then
					seed -= &H100000000L
				End If
				Dim rand As New Random(CInt(seed))
				For i = 0 To 5
					res = String.Concat(res, chars((rand.[Next](chars.Length))))
				Next i
				Return res
			End Get
		End Property

		''' <summary>
		''' Makes a string based on the characteristcs of this font (bold, italic)
		''' </summary>
		Friend ReadOnly Property GetFontModifierString() As String
			Get
				' Gives "", ",Bold", ",Italic" or ",BoldItalic", with Bold always ahead of Italic.
				Dim s As String = ""
				If MyBase.Bold Then
					s = "Bold"
				End If
				If MyBase.Italic Then
					s &= "Italic"
				End If
				If s <> "" Then
					s = "," + s
				End If
				Return s
			End Get
		End Property

		Friend Sub WriteFontStream(ByVal name As String, ByVal embed As Boolean)
			Me.definition.FontDescriptor.SetFontFileStreamName(name, embed)
		End Sub

		Friend Function GetGlyphList(ByVal tab As Hashtable) As Hashtable
			Return cmaps.GetGlyphList(tab, unicode)
		End Function

		Friend Function GetStringBase16(ByVal strings As Hashtable) As String
			Return cmaps.GetStringBase16(strings, unicode)
		End Function

		Friend Function GetStringBase16(ByVal str As String) As String
			Return cmaps.GetStringBase16(str, unicode)
		End Function

		''' <summary>
		''' Gets the char width
		''' </summary>
		Friend Overloads Function GetCharWidth(ByVal c As Int32) As Int32
			' When the map has no entry for the code, the width falls back to that of "W", then to
			' that of the space, and is 0 only if neither is mapped.
			Dim g As CharInfo = cmaps.GetCharInfo(c)
			If g IsNot Nothing Then
				Return g.Advance
			End If
			g = cmaps.GetCharInfo(Asc("W"c))
			If g IsNot Nothing Then
				Return g.Advance
			End If
			g = cmaps.GetCharInfo(Asc(" "c))
			If g IsNot Nothing Then
				Return g.Advance
			End If
			Return 0
		End Function


	End Class
End Namespace
