Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' Represents a DeviceN color
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFDeviceNColor
		Inherits PDFExtendedColor

		Private m_colorComponents As Double ()

		''' <summary>
		''' Initializes a color with the specified colorspace.
		''' </summary>
		Public Sub New(colorSpace As PDFDeviceNColorSpace)
			' VB requires MyBase.New to be the first statement, so the base constructor receives
			' the argument before this null check runs.
			MyBase.New(colorSpace)

			If colorSpace Is Nothing Then
				Throw New ArgumentNullException("colorSpace", "colorSpace cannot be null")
			End If
		End Sub

		''' <summary>
		''' Gets or sets the color components.
		''' </summary>
		''' <remarks>The length of this array must be equal to the number of colorant names
		''' specified in the underlying PDFDeviceNColorSpace object.
		''' </remarks>
		Public Property ColorComponents() As Double ()
			Get
				Return m_colorComponents
			End Get
			Set(value As Double ())
				If value Is Nothing Then
					Throw New ArgumentNullException("ColorComponents", "ColorComponents array cannot be null.")
				End If

				' The constructor only accepts a PDFDeviceNColorSpace, and the length must match
				' its colorant count. A space with 2 colorants needs exactly 2 values.
				Dim deviceNColorSpace = TryCast(colorSpace, PDFDeviceNColorSpace)
				If value.Length <> deviceNColorSpace.ColorantNames.Count Then
					Throw New ArgumentOutOfRangeException("ColorComponents", value, "Array length must match the number of colorant names defined on the underlying DeviceN colorspace.")
				End If

				m_colorComponents = value
			End Set
		End Property

		Friend Overrides Function StrokeColorCommand() As String
			Dim sb = New StringBuilder()
			' Each value is followed by a space, so {0.2, 1} gives "0.2 1 SCN".
			For i = 0 To m_colorComponents.Length - 1
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", m_colorComponents(i))
			Next

			sb.Append("SCN")
			Return sb.ToString()
		End Function

		Friend Overrides Function FillColorCommand() As String
			Dim sb = New StringBuilder()
			For i = 0 To m_colorComponents.Length - 1
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", m_colorComponents(i))
			Next

			sb.Append("scn")
			Return sb.ToString()
		End Function
	End Class
End Namespace
