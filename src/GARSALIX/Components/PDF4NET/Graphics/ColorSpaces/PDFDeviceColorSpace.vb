Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' Represents a device color space.
	''' </summary>
	''' <remarks>A device color space gives a direct mapping between color component values and the
	''' colorants for a particular output device.</remarks>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFDeviceColorSpace
		Inherits PDFColorSpace

		''' <summary>
		''' Set only in the constructor, since there is no setter.
		''' </summary>
		Private m_type As PDFDeviceColorSpaceType

		''' <summary>
		''' Returns a device color space of the given type.
		''' </summary>
		Public Sub New(type As PDFDeviceColorSpaceType)
			Me.m_type = type
		End Sub

		''' <summary>
		''' Gets the type of the device color space to which the current PDFDeviceColorSpace belongs to.
		''' </summary>
		Public ReadOnly Property Type() As PDFDeviceColorSpaceType
			Get
				Return m_type
			End Get
		End Property

		Friend Overrides ReadOnly Property ColorSpaceString() As String
			Get
				Select Case (m_type)
					Case PDFDeviceColorSpaceType.Cmyk
						Return "/DeviceCMYK"
					Case PDFDeviceColorSpaceType.Gray
						Return "/DeviceGray"
				End Select
				' Any type other than Cmyk or Gray falls back to DeviceRGB.
				Return "/DeviceRGB"
			End Get
		End Property

		Friend Overrides ReadOnly Property ColorSpaceName() As String
			Get
				Return ColorSpaceString
			End Get
		End Property

		Public Overrides Function Equals(obj As Object) As Boolean
			Dim other = TryCast(obj, PDFDeviceColorSpace)
			If other Is Nothing Then
				Return False
			End If

			' Equality is by type only, so any two DeviceCMYK instances are equal regardless of
			' their unique IDs.
			Return other.Type = m_type
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return MyBase.GetHashCode()
		End Function

		''' <summary>
		''' Device spaces are named by their PDF family here instead of the base "CS_" resource
		''' name. Unknown types fall back to RGB, as in ColorSpaceString.
		''' </summary>
		Friend Overrides Function StrokingColorSpaceOperator() As String
			Select Case (m_type)
				Case PDFDeviceColorSpaceType.Cmyk
					Return "/DeviceCMYK CS"
				Case PDFDeviceColorSpaceType.Gray
					Return "/DeviceGray CS"
			End Select
			Return "/DeviceRGB CS"
		End Function

		Friend Overrides Function NonStrokingColorSpaceOperator() As String
			Select Case (m_type)
				Case PDFDeviceColorSpaceType.Cmyk
					Return "/DeviceCMYK cs"
				Case PDFDeviceColorSpaceType.Gray
					Return "/DeviceGray cs"
			End Select
			Return "/DeviceRGB cs"
		End Function
	End Class
End Namespace
