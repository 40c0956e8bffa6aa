Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' Represents CalGray color
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFCalGrayColor
		Inherits PDFExtendedColor

		Private m_gray As Double
		''' <summary>
		''' Initializes the PDFCalGrayColor instance with the specified color space.
		''' </summary>
		Public Sub New(colorSpace As PDFCalGrayColorSpace)
			MyBase.New(colorSpace)
		End Sub
		''' <summary>
		''' Gets or sets the gray color of the color in the range 0..1.
		''' </summary>
		''' <value>The gray value.</value>
		Public Property Gray() As Double
			Get
				Return m_gray
			End Get
			Set(value As Double)
				' Both bounds are inclusive, so 0 and 1 are accepted.
				If value < 0.0 OrElse value > 1.0 Then
					Throw New ArgumentOutOfRangeException("Gray", value, "Gray level must be between 0 and 1")
				End If

				m_gray = value
			End Set
		End Property

		Friend Overrides Function StrokeColorCommand() As String
			' Writes at most six decimals and drops trailing zeros, so a gray of 0.25 becomes
			' "0.25 SC".
			Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} SC", m_gray)
		End Function

		Friend Overrides Function FillColorCommand() As String
			' Same operand as the stroking form; only the operator changes to lowercase "sc" for
			' fill.
			Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} sc", m_gray)
		End Function
	End Class
End Namespace
