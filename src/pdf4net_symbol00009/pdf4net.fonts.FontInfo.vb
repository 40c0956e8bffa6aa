Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace pdf4net_symbol00009
	''' <summary>
	''' Represents the font info.
	''' </summary>
	Friend Class FontInfo
		''' <summary>
		''' Font name.
		''' </summary>
		Private _fontName As String = ""
		''' <summary>
		''' Font full name.
		''' </summary>
		Private _fullName As String = ""
		''' <summary>
		''' Font family name.
		''' </summary>
		Private _familyName As String = ""
		''' <summary>
		''' Font weight.
		''' </summary>
		Private _weight As String = ""
		''' <summary>
		''' Italic angle.
		''' </summary>
		Private _italicAngle As Single = 0F
		''' <summary>
		''' The font is fixed pitch (monospace).
		''' </summary>
		Private _isFixedPitch As Boolean = False
		''' <summary>
		''' Font character set.
		''' </summary>
		Private _characterSet As String = ""
		''' <summary>
		''' Font bounding box.
		''' </summary>
		Private _fontBBox As New PDFRect(-50F, -200F, 1000F, 900F)
		''' <summary>
		''' Underline position.
		''' </summary>
		Private _underlinePosition As Single = -100F
		''' <summary>
		''' Underline thickness.
		''' </summary>
		Private _underlineThickness As Single = 50F
		''' <summary>
		''' Font encoding scheme.
		''' </summary>
		Private _encodingScheme As String = "FontSpecific"
		''' <summary>
		''' Cap height.
		''' </summary>
		Private _capHeight As Single = 700F
		''' <summary>
		''' X height.
		''' </summary>
		Private _xHeight As Single = 480F
		''' <summary>
		''' Ascender.
		''' </summary>
		Private _ascender As Single = 800F
		''' <summary>
		''' Descender.
		''' </summary>
		Private _descender As Single = -200F
		''' <summary>
		''' Dominant horizontal stem width.
		''' </summary>
		Private _stdHW As Single = 0F
		''' <summary>
		''' Dominant vertical stem width.
		''' </summary>
		Private _stdVW As Single = 80F
		''' <summary>
		''' Char metrics.
		''' </summary>
		Private _charMetrics As New ArrayList(256)
		''' <summary>
		''' Space width.
		''' </summary>
		Private _spaceWidth As Single = 0
		''' <summary>
		''' Max advance of all glyphs in the font.
		''' </summary>
		Private _maxAdvance As Single = 0
		''' <summary>
		''' Min code of characters with metrics specified.
		''' </summary>
		Private _firstChar As Integer = 0
		''' <summary>
		''' Max code of characters with metrics specified.
		''' </summary>
		Private _lastChar As Integer = 0

		''' <summary>
		''' Every field starts with the defaults above. A metrics file that omits a key therefore
		''' yields those values, for example a cap height of 700 and an encoding scheme of
		''' "FontSpecific".
		''' </summary>
		Friend Sub New()
		End Sub

		''' <summary>
		''' Gets or sets the name of the font.
		''' </summary>
		Public Property FontName() As String
			Get
				Return _fontName
			End Get
			Set
				_fontName = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the full name of the font.
		''' </summary>
		Public Property FullName() As String
			Get
				Return _fullName
			End Get
			Set
				_fullName = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets family name of the font.
		''' </summary>
		Public Property FamilyName() As String
			Get
				Return _familyName
			End Get
			Set
				_familyName = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the font weight.
		''' </summary>
		Public Property Weight() As String
			Get
				Return _weight
			End Get
			Set
				_weight = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the the angle, measured in degrees
		''' counterclockwise from the vertical, of the dominant
		''' vertical strokes of the font.
		''' </summary>
		Public Property ItalicAngle() As Single
			Get
				Return _italicAngle
			End Get
			Set
				_italicAngle = value
			End Set
		End Property

		''' <summary>
		''' Specifies whether the font is a fixed-pitch font.
		''' </summary>
		Public Property IsFixedPitch() As Boolean
			Get
				Return _isFixedPitch
			End Get
			Set
				_isFixedPitch = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the name of font's character set.
		''' </summary>
		Public Property CharacterSet() As String
			Get
				Return _characterSet
			End Get
			Set
				_characterSet = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the font's bounding box.
		''' </summary>
		Public Property FontBBox() As PDFRect
			Get
				Return _fontBBox
			End Get
			Set
				_fontBBox = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the position of the underline.
		''' </summary>
		Public Property UnderlinePosition() As Single
			Get
				Return _underlinePosition
			End Get
			Set
				_underlinePosition = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the thickness of the underline.
		''' </summary>
		Public Property UnderlineThickness() As Single
			Get
				Return _underlineThickness
			End Get
			Set
				_underlineThickness = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the name of font's encoding scheme.
		''' </summary>
		Public Property EncodingScheme() As String
			Get
				Return _encodingScheme
			End Get
			Set
				_encodingScheme = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the cap height.
		''' </summary>
		Public Property CapHeight() As Single
			Get
				Return _capHeight
			End Get
			Set
				_capHeight = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the X height.
		''' </summary>
		Public Property XHeight() As Single
			Get
				Return _xHeight
			End Get
			Set
				_xHeight = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the ascender.
		''' </summary>
		Public Property Ascender() As Single
			Get
				Return _ascender
			End Get
			Set
				_ascender = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the descender.
		''' </summary>
		Public Property Descender() As Single
			Get
				Return _descender
			End Get
			Set
				_descender = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the dominant horizontal stem width.
		''' </summary>
		Public Property StdHW() As Single
			Get
				Return _stdHW
			End Get
			Set
				_stdHW = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the dominant vertical stem width.
		''' </summary>
		Public Property StdVW() As Single
			Get
				Return _stdVW
			End Get
			Set
				_stdVW = value
			End Set
		End Property

		''' <summary>
		''' Gets the glyph metrics.
		''' </summary>
		Public ReadOnly Property CharMetrics() As ArrayList
			Get
				' The list itself is returned, and the readers fill it by calling Add on it.
				Return _charMetrics
			End Get
		End Property

		''' <summary>
		''' Gets the font flags.
		''' </summary>
		Public ReadOnly Property Flags() As Integer
			Get
				' The bits follow the PDF font descriptor flags: &H1 FixedPitch, &H4 Symbolic,
				' &H20 Nonsymbolic, &H40 Italic, &H20000 SmallCap, &H40000 ForceBold.
				Dim retVal As Integer = 0

				If Me.IsFixedPitch Then
					retVal = retVal Or &H1
				End If

				' Exactly one of Symbolic and Nonsymbolic is always set. Only these two encoding
				' names count as nonsymbolic; every other name, including the default
				' "FontSpecific", gives Symbolic. Example: fixed pitch, "StandardEncoding" and
				' angle -12 give &H1 Or &H20 Or &H40 = &H61.
				If Me.EncodingScheme = "AdobeStandardEncoding" OrElse Me.EncodingScheme = "StandardEncoding" Then
					retVal = retVal Or &H20
				Else
					retVal = retVal Or &H4
				End If

				' A positive or zero angle does not set the Italic bit.
				If Me.ItalicAngle < 0 Then
					retVal = retVal Or &H40
				End If

				' The match is case-sensitive, so "caps" or a name ending in "sc" does not set
				' SmallCap.
				If Me.FontName.IndexOf("Caps") >= 0 OrElse Me.FontName.EndsWith("SC") Then
					retVal = retVal Or &H20000
				End If

				' Only the exact string "Bold" sets ForceBold; "Semibold" or "bold" do not.
				If Me.Weight = "Bold" Then
					retVal = retVal Or &H40000
				End If

				Return retVal
			End Get
		End Property

		''' <summary>
		''' Space char width.
		''' </summary>
		Public Property SpaceWidth() As Single
			Get
				Return _spaceWidth
			End Get
			Set
				_spaceWidth = value
			End Set
		End Property

		''' <summary>
		''' Max advance of all glyphs in the font.
		''' </summary>
		Public Property MaxAdvance() As Single
			Get
				Return _maxAdvance
			End Get
			Set
				_maxAdvance = value
			End Set
		End Property

		''' <summary>
		''' Specifies the smallest code value for which this font
		''' has metrics.
		''' </summary>
		Public Property FirstChar() As Integer
			Get
				Return _firstChar
			End Get
			Set
				_firstChar = value
			End Set
		End Property

		''' <summary>
		''' Specifies the largest code value for which this font
		''' has metrics.
		''' </summary>
		Public Property LastChar() As Integer
			Get
				Return _lastChar
			End Get
			Set
				_lastChar = value
			End Set
		End Property

		''' <summary>
		''' Returns font char advance.
		''' </summary>
		Public Function GetCharAdvance(code As Integer) As Single
			' This is a linear search, and with duplicate codes the first entry wins. An unknown
			' code returns MaxAdvance, which is 0 unless the reader set it.
			For i As Integer = 0 To Me.CharMetrics.Count - 1
				Dim m As Global.pdf4net_symbol00010.CharMetric = DirectCast(Me.CharMetrics(i), Global.pdf4net_symbol00010.CharMetric)
				If m.Code = code Then
					Return m.Width
				End If
			Next

			Return _maxAdvance
		End Function
	End Class
End Namespace
