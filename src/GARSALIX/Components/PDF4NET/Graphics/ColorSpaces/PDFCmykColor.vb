Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' Represents a CMYK color
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFCmykColor
		Inherits PDFExtendedColor

		Private m_c As Double
		Private m_m As Double
		Private m_y As Double
		Private m_k As Double

		''' <summary>
		''' Initializes a new instance of the PDFCmykColor class.
		''' </summary>
		Public Sub New()
			' Each CMYK color builds its own DeviceCMYK color space instance.
			MyBase.New(New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Cmyk))

			' With no arguments the color is C=M=Y=0 and K=1, which is full black.
			K = 1
		End Sub

		''' <summary>
		''' Initializes a color with the specified CMYK components.
		''' </summary>
		''' <param name="c">Cyan color component.</param>
		''' <param name="m">Magenta color component.</param>
		''' <param name="y">Yellow color component.</param>
		''' <param name="k">Black color component.</param>
		''' <remarks>The values must be in the interval [0..1]</remarks>
		Public Sub New(c As Double, m As Double, y As Double, k As Double)
			' Chains to New() first so the color space exists. The fields are then assigned
			' directly, so the [0..1] checks in the setters do not run here. Callers must keep to
			' that range.
			Me.New()
			Me.m_c = c
			Me.m_m = m
			Me.m_y = y
			Me.m_k = k
		End Sub

		''' <summary>
		''' Gets or sets the cyan color component.
		''' </summary>
		''' <value>The cyan color.</value>
		''' <remarks>The value must be in the interval [0..1]</remarks>
		Public Property C() As Double
			Get
				Return m_c
			End Get
			Set(value As Double)
				If value < 0.0 OrElse value > 1.0 Then
					Throw New ArgumentOutOfRangeException("C", value, "Value must be between 0 and 1")
				End If

				m_c = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the magenta color component.
		''' </summary>
		''' <value>The magenta color.</value>
		''' <remarks>The value must be in the interval [0..1]</remarks>
		Public Property M() As Double
			Get
				Return m_m
			End Get
			Set(value As Double)
				If value < 0.0 OrElse value > 1.0 Then
					Throw New ArgumentOutOfRangeException("M", value, "Value must be between 0 and 1")
				End If

				m_m = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the yellow color component.
		''' </summary>
		''' <value>The yellow color.</value>
		''' <remarks>The value must be in the interval [0..1]</remarks>
		Public Property Y() As Double
			Get
				Return m_y
			End Get
			Set(value As Double)
				If value < 0.0 OrElse value > 1.0 Then
					Throw New ArgumentOutOfRangeException("Y", value, "Value must be between 0 and 1")
				End If

				m_y = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the black color component.
		''' </summary>
		''' <value>The black color.</value>
		''' <remarks>The value must be in the interval [0..1]</remarks>
		Public Property K() As Double
			Get
				Return m_k
			End Get
			Set(value As Double)
				If value < 0.0 OrElse value > 1.0 Then
					Throw New ArgumentOutOfRangeException("K", value, "Value must be between 0 and 1")
				End If

				m_k = value
			End Set
		End Property

		''' <summary>
		''' Returns a PDF string corresponding to this color instance.
		''' </summary>
		Public Overrides Function ToString() As String
			' Writes four space-separated values with up to six decimals. For example, (0, 0.5, 1,
			' 0) gives "0 0.5 1 0".
			Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} {1:0.######} {2:0.######} {3:0.######}", m_c, m_m, m_y, _
				m_k)
		End Function

		Public Overrides Function Equals(obj As Object) As Boolean
			Dim other = TryCast(obj, PDFCmykColor)
			If other Is Nothing Then
				Return False
			End If

			' Compares the four components exactly. The color spaces are not compared.
			If other.C = m_c AndAlso other.M = m_m AndAlso other.Y = m_y AndAlso _
				other.K = m_k Then

				Return True
			End If

			Return False
		End Function

		Public Overrides Function GetHashCode() As Integer
			' The weights mix the components, and different colors may share a hash. For example,
			' (0,0,0,1) and (0,0,0.1,0) both give 1. Equal colors always get equal hashes.
			Return (m_c * 1000 + m_m * 100 + m_y * 10 + m_k).GetHashCode()
		End Function

		Friend Overrides Function StrokeColorCommand() As String
			' The operands come from ToString, so changing ToString also changes the content
			' stream.
			Return Me.ToString() & " SC"
		End Function

		Friend Overrides Function FillColorCommand() As String
			Return Me.ToString() & " sc"
		End Function
	End Class
End Namespace
