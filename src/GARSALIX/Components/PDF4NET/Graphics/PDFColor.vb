#Region " Imports "

Imports System.Runtime.InteropServices
Imports GARSALIX.Components.PDF4NET.PDFFile

#End Region

Namespace GARSALIX.Components.PDF4NET.Graphics

#Region " PDFColor "
''' <summary>
''' Represents a color as floating point values of a color space
''' </summary>
<ComVisible(True)> _
Public Class PDFColor
	Inherits PDFBaseColor

#Region " Private Fields "

	''' <summary>
	''' RGB and CMYK are kept in step: each RGB setter recomputes CMYK, and each CMYK setter
	''' recomputes RGB. The Gray getter reads RGB, not _gray.
	''' </summary>
	Private _red As Byte
	Private _green As Byte
	Private _blue As Byte
	Private _colorMode As Byte
	Private _cyan, _magenta, _yellow, _black As Single
	Private _gray As Single

#End Region

#Region " Constructors "


	''' <summary>
	''' Creates a PDFColor object containing  black color.
	''' </summary>
	Public Sub New()
		_red = 0
		_green = 0
		_blue = 0
		_colorMode = 0
		_cyan = 0
		_magenta = 0
		_yellow = 0
		' K = 1 with RGB 0 matches what FromRGB(0, 0, 0) produces, so a new color is consistent
		' black.
		_black = 1
		_gray = 0
	End Sub

	''' <summary>
	''' Creates a copy of the specified color
	''' </summary>
	''' <param name="color">A PDFColor object that will be cloned</param>
	Public Sub New(ByVal color As PDFColor)
		Me._red = color.R
		Me._green = color.G
		Me._blue = color.B
		Me._gray = color.Gray
		Me._cyan = color.C
		Me._magenta = color.M
		Me._yellow = color.Y
		Me._black = color.K
	End Sub

	''' <summary>
	''' Creates a PDFColor object with specified red, green, and blue values.
	''' </summary>
	''' <param name="red">The red component value for this PDFColor</param>
	''' <param name="green">The green component value for this PDFColor</param>
	''' <param name="blue">The blue component value for this PDFColor</param>
	Public Sub New(ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
		' Converting from the arguments first fills the CMYK fields. The bytes are then stored in
		' the fields directly, so the conversion is not repeated through the R/G/B setters.
		FromRGB(red, green, blue)
		_gray = 0
		_red = red
		_green = green
		_blue = blue
		_colorMode = 0
	End Sub

	''' <summary>
	''' Creates a PDFColor object with specified cyan, magenta, yellow and black values.
	''' </summary>
	''' <param name="cyan"> The cyan component value for this PDFColor</param>
	''' <param name="magenta">The magenta component value for this PDFColor</param>
	''' <param name="yellow"> The yellow component value for this PDFColor</param>
	''' <param name="black"> The black component value for this PDFColor</param>
	Public Sub New(ByVal cyan As Single, ByVal magenta As Single, ByVal yellow As Single, ByVal black As Single)
		Me._colorMode = 0
		' Each CMYK setter converts using whatever the other three fields hold at that moment, so
		' RGB matches all four inputs only after K is set last.
		Me.Gray = 0
		Me.C = cyan
		Me.M = magenta
		Me.Y = yellow
		Me.K = black
	End Sub

	''' <summary>
	''' Creates a PDFColor object with specified gray value.
	''' </summary>
	''' <param name="gray">The gray component value for this PDFColor. Value range = 0 - 1 (float) </param>
	Public Sub New(ByVal gray As Single)
		If gray < 0 Then
			gray = 0
		End If
		If gray > 1 Then
			gray = 1
		End If
		' Fix truncates, so gray 0.5 gives 127, not 128.
		Me.R = CByte(Fix(gray * 255.0F))
		Me.G = CByte(Fix(gray * 255.0F))
		Me.B = CByte(Fix(gray * 255.0F))
		Me._colorMode = 0
		Me.C = gray
		Me.M = gray
		Me.Y = gray
		Me.K = gray
		' This assignment runs last and resets RGB to the gray level, then derives CMYK from it.
		' The final state follows it.
		Me.Gray = gray
	End Sub

	''' <summary>
	''' Creates a PDFColor object with specified System.Drawing.Color value.
	''' </summary>
	''' <param name="color">The System.Drawing.Color value</param>
	Public Sub New(ByVal color As System.Drawing.Color)
		Me.New(color.R, color.G, color.B)
	End Sub

#End Region

#Region " CreateColorFromComponents "

	''' <summary>
	''' Creates a PDFColor object based on color component array
	''' </summary>
	''' <param name="components">The array with color components</param>
	''' <returns>A PDFColor object</returns>
	Friend Shared Function CreateColorFromComponents(ByVal components As String) As PDFColor
		Dim color As New PDFColor
		' One number sets gray, three set RGB as 0–1 fractions, and four set CMYK. Any other count
		' leaves the default black.
		Dim values() As Single = Numeric.ParseNumericArray(System.Text.Encoding.ASCII.GetBytes(components))
		If values.Length = 1 Then
			color.Gray = values(0)
		End If
		If values.Length = 3 Then
			' Values outside 0–1 scale past the Byte range, and CByte throws OverflowException.
			color.R = CByte(Fix(values(0) * 255.0F))
			color.G = CByte(Fix(values(1) * 255.0F))
			color.B = CByte(Fix(values(2) * 255.0F))
		End If
		If values.Length = 4 Then
			color.C = values(0)
			color.M = values(1)
			color.Y = values(2)
			color.K = values(3)
		End If

		Return color
	End Function


#End Region

#Region " CMYK Properties "

	''' <summary>
	''' Gets or sets a color value that represents a standard or custom cyan value
	''' </summary>
	Public Property C() As Single
		Get
			Return _cyan
		End Get
		Set(ByVal Value As Single)
			' Clamped to 0–1 before RGB is recomputed, so the byte conversion in FromCMYK stays in
			' range.
			If Value < 0 Then
				_cyan = 0
			ElseIf Value > 1 Then
				_cyan = 1
			Else
				_cyan = Value
			End If
			FromCMYK(_cyan, _magenta, _yellow, _black)
		End Set
	End Property
	''' <summary>
	''' Gets or sets a color value that represents a standard or custom magenta value
	''' </summary>
	Public Property M() As Single
		Get
			Return _magenta
		End Get
		Set(ByVal Value As Single)
			If Value < 0 Then
				_magenta = 0
			ElseIf Value > 1 Then
				_magenta = 1
			Else
				_magenta = Value
			End If
			FromCMYK(_cyan, _magenta, _yellow, _black)
		End Set
	End Property
	''' <summary>
	''' Gets or sets a color value that represents a standard or custom yellow value
	''' </summary>
	Public Property Y() As Single
		Get
			Return _yellow
		End Get
		Set(ByVal Value As Single)
			If Value < 0 Then
				_yellow = 0
			ElseIf Value > 1 Then
				_yellow = 1
			Else
				_yellow = Value
			End If
			FromCMYK(_cyan, _magenta, _yellow, _black)
		End Set
	End Property
	''' <summary>
	''' Gets or sets a color value that represents a standard or custom black value
	''' </summary>
	Public Property K() As Single
		Get
			Return _black
		End Get
		Set(ByVal Value As Single)
			If Value < 0 Then
				_black = 0
			ElseIf Value > 1 Then
				_black = 1
			Else
				_black = Value
			End If
			FromCMYK(_cyan, _magenta, _yellow, _black)
		End Set
	End Property

	''' <summary>
	''' Gets or sets a gray value between 0 (black) and 1 (white).
	''' </summary>
	Public Property Gray() As Single
		Get
			' CInt widens the sum so Byte addition cannot overflow. For example, (255, 0, 0) gives
			' 255 / 765 = 0.333.
			Return (CInt(_red) + _green + _blue) / 765.0F
		End Get
		Set(ByVal Value As Single)
			If Value < 0 Then
				_gray = 0
			ElseIf Value > 1 Then
				_gray = 1
			Else
				_gray = Value
			End If

			' Each R/G/B setter already converts to CMYK, and the FromRGB call below repeats it
			' with the final values.
			Me.R = CByte(Fix(_gray * 255.0F))
			Me.G = CByte(Fix(_gray * 255.0F))
			Me.B = CByte(Fix(_gray * 255.0F))
			FromRGB(_red, _green, _blue)
			_colorMode = 0
		End Set
	End Property

#End Region

#Region " RGB Properties "
	''' <summary>
	''' Gets or sets the red component value
	''' </summary>
	Public Property R() As Byte
		Get
			Return _red
		End Get
		Set(ByVal Value As Byte)
			_red = Value
			FromRGB(_red, _green, _blue)
		End Set
	End Property

	''' <summary>
	''' Gets or sets the green component value
	''' </summary>
	Public Property G() As Byte
		Get
			Return _green
		End Get
		Set(ByVal Value As Byte)
			_green = Value
			FromRGB(_red, _green, _blue)
		End Set
	End Property

	''' <summary>
	''' Gets or sets the blue component value
	''' </summary>
	Public Property B() As Byte
		Get
			Return _blue
		End Get
		Set(ByVal Value As Byte)
			_blue = Value
			FromRGB(_red, _green, _blue)
		End Set
	End Property

#End Region

#Region " Color Space Methods "

	''' <summary>
	''' Naive RGB to CMYK. For (255, 128, 0): the inverted values are 0, 127 and 255, K = 0, so C =
	''' 0, M ≈ 0.498, Y = 1.
	''' </summary>
	Private Sub FromRGB(ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
		_cyan = 255 - red
		_magenta = 255 - green
		_yellow = 255 - blue
		_black = Math.Min(_cyan, _magenta)
		_black = Math.Min(_black, _yellow)
		' Pure black (K = 255) would divide by zero, so C, M and Y are forced to 0.
		_cyan = If(_black = 255.0F, 0.0F, (_cyan - _black) / (255.0F - _black))
		_magenta = If(_black = 255.0F, 0.0F, (_magenta - _black) / (255.0F - _black))
		_yellow = If(_black = 255.0F, 0.0F, (_yellow - _black) / (255.0F - _black))
		_black /= 255.0F
	End Sub

	Private Sub FromCMYK(ByVal cyan As Single, ByVal magenta As Single, ByVal yellow As Single, ByVal black As Single)
		Dim cyanByte As Byte = CByte(Fix(cyan * 255.0F))
		Dim magentaByte As Byte = CByte(Fix(magenta * 255.0F))
		Dim yellowByte As Byte = CByte(Fix(yellow * 255.0F))
		Dim blackByte As Byte = CByte(Fix(black * 255.0F))
		FromCMYK(cyanByte, magentaByte, yellowByte, blackByte, Me._red, Me._green, Me._blue)
	End Sub

	''' <summary>
	''' Adding 0.5 before Fix rounds to nearest. For C = M = Y = 0 and K = 128, each channel is
	''' 0.498 × 255 + 0.5 = 127.5, which gives 127.
	''' </summary>
	Friend Shared Sub FromCMYK(ByVal cyan As Byte, ByVal magenta As Byte, ByVal yellow As Byte, ByVal black As Byte, _
	  ByRef red As Byte, ByRef green As Byte, ByRef blue As Byte)

		Dim cyanValue As Double = cyan
		Dim magentaValue As Double = magenta
		Dim yellowValue As Double = yellow
		Dim blackValue As Double = black
		cyanValue /= 255
		magentaValue /= 255
		yellowValue /= 255
		blackValue /= 255
		Dim redValue As Double = cyanValue * (1 - blackValue) + blackValue
		Dim greenValue As Double = magentaValue * (1 - blackValue) + blackValue
		Dim blueValue As Double = yellowValue * (1 - blackValue) + blackValue
		redValue = (1 - redValue) * 255 + 0.5
		greenValue = (1 - greenValue) * 255 + 0.5
		blueValue = (1 - blueValue) * 255 + 0.5
		red = CByte(Fix(redValue))
		green = CByte(Fix(greenValue))
		blue = CByte(Fix(blueValue))
	End Sub

	''' <summary>
	''' Six uppercase hex digits; (255, 128, 0) gives "FF8000".
	''' </summary>
	Friend ReadOnly Property HtmlCode() As String
		Get
			Return _red.ToString("X2") & _green.ToString("X2") & _blue.ToString("X2")
		End Get
	End Property

#End Region

#Region " Overrides "

	''' <summary>
	''' Compares this instance of PDFColor and obj instance.
	''' </summary>
	''' <param name="obj">The PDFColor object to compare to this instance.</param>
	''' <returns>true if obj is instance of PDFColor and has the same values as this instance; otherwise, false.</returns>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		If TypeOf (obj) Is PDFColor Then
			Dim col As PDFColor = CType(obj, PDFColor)
			If _red = col.R AndAlso _green = col.G AndAlso _blue = col.B AndAlso _cyan = col.C AndAlso _magenta = col.M AndAlso _yellow = col.Y AndAlso _black = col.K AndAlso _
				Me.Gray = col.Gray Then
				Return True
			Else
				Return False
			End If
		Else
			Return False
		End If
	End Function
	''' <summary>
	''' You should not use this.
	''' </summary>
	''' <returns>The base's object hash code.</returns>
	Public Overrides Function GetHashCode() As Integer
		Return MyBase.GetHashCode()
	End Function
	''' <summary>
	''' Returns the string representation of the current instance of PDFColor
	''' </summary>
	''' <returns>The string to be represented in content stream</returns>
	Public Overrides Function ToString() As String
		' Writes RGB as 0–1 fractions with up to six decimals; (255, 128, 0) gives "1 0.501961 0".
		Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} {1:0.######} {2:0.######}", _red / 255.0F, _green / 255.0F, _blue / 255.0F)
	End Function

#End Region


End Class
#End Region

End Namespace
