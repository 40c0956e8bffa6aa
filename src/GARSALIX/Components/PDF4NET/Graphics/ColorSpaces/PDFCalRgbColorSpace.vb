Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Text
Imports Helpers

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' The CalRGB color space is a CIE-based three-component color space. It is used
	''' to represent device-independent color associated with red, green, and blue primaries. 
	''' It shall be used only with 3-component images.
	''' </summary>
	''' <remarks>The model supports two elements of calibration: a set of values specifying the 
	''' desired linear representation of CIE XYZ or L*a*b* values for the red, green, and blue 
	''' primaries and a set of three exponential factors (gamma values) for correcting 
	''' nonlinearity of the colorant output. 
	''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFCalRgbColorSpace
		Inherits PDFColorSpace

		''' <summary>
		''' This is the default white point until WhitePoint is set. The setter never lets it become
		''' null.
		''' </summary>
		Private m_whitePoint As Double () = new double(){0.9505, 1.0, 1.089}
		Private m_blackPoint As Double ()
		''' <summary>
		''' Nothing means no /Gamma entry is written.
		''' </summary>
		Private m_gamma As Double ()
		''' <summary>
		''' Nothing means no /Matrix entry is written.
		''' </summary>
		Private m_matrix As Double ()

		''' <summary>
		''' Array of three numbers specifying the tristimulus value, in the CIE 1931 XYZ 
		''' space, of the diffuse white point; the numbers are nonnegative.
		''' <para>Required.</para>
		''' </summary>
		Public Property WhitePoint() As Double ()
			Get
				Return m_whitePoint
			End Get
			Set(value As Double ())
				If value Is Nothing Then
					Throw New ArgumentNullException("WhitePoint", "WhitePoint array cannot be null.")
				End If

				If value.Length <> 3 Then
					Throw New ArgumentOutOfRangeException("WhitePoint", value, "WhitePoint array must have 3 values.")
				End If

				m_whitePoint = value
			End Set
		End Property

		''' <summary>
		''' Array of three numbers specifying the tristimulus value, in the CIE 1931 XYZ space, of 
		''' the diffuse black point. 
		''' <para>Optional.</para>
		''' </summary>
		Public Property BlackPoint() As Double ()
			Get
				Return m_blackPoint
			End Get
			Set(value As Double ())
				' Nothing is allowed and clears the black point. Any other value must have exactly
				' three entries.
				If value IsNot Nothing AndAlso value.Length <> 3 Then
					Throw New ArgumentOutOfRangeException("BlackPoint", value, "BlackPoint array must have 3 values.")
				End If

				m_blackPoint = value
			End Set
		End Property

		''' <summary>
		''' Array of three numbers specifying the gamma for each color 
		''' component (GR, GG, and GB).
		''' <para>Gamma values must be positive. Default value: [1 1 1].</para>
		''' </summary>
		Public Property Gamma() As Double ()
			Get
				Return m_gamma
			End Get
			Set(value As Double ())
				' Nothing clears the gamma. Any other value must have three entries, one each for
				' R, G and B.
				If value IsNot Nothing AndAlso value.Length <> 3 Then
					Throw New ArgumentOutOfRangeException("Gamma", value, "Gamma array must have 3 values.")
				End If

				m_gamma = value
			End Set
		End Property

		''' <summary>
		''' Linear	array of nine numbers specifying the linear interpretation of the 
		''' decoded A, B, and C components of the color space with respect to the final 
		''' XYZ representation. Default value: the identity matrix [1 0 0 0 1 0 0 0 1], which 
		''' corresponds to the CIE 1931 XYZ space.
		''' </summary>
		Public Property Matrix() As Double ()
			Get
				Return m_matrix
			End Get
			Set(value As Double ())
				' Nothing clears the matrix. Any other value must have exactly nine entries.
				If value IsNot Nothing AndAlso value.Length <> 9 Then
					Throw New ArgumentOutOfRangeException("Matrix", value, "Matrix array must have 9 values.")
				End If

				m_matrix = value
			End Set
		End Property

		Friend Overrides ReadOnly Property ColorSpaceString() As String
			Get
				Return "/CalRGB"
			End Get
		End Property

		Friend Overrides Sub Save(pdfMemoryStream As System.IO.Stream, ByRef streamOffset As Integer)
			' Already written to this same memory stream, so it is not written twice.
			If isObjectSaved AndAlso lastSaveObjectStream Is pdfMemoryStream Then
				Return
			End If

			MyBase.Save(pdfMemoryStream, streamOffset)

			Dim sb = New StringBuilder()
			' Output shape: "N 0 obj", then "[/CalRGB << ... >>]", then "endobj". Optional entries
			' follow the white point in a fixed order.
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "[/CalRGB <<" & ControlChars.Lf, objectID)
			sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_whitePoint(0), m_whitePoint(1), m_whitePoint(2))

			If m_blackPoint IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_blackPoint(0), m_blackPoint(1), m_blackPoint(2))
			End If

			If m_gamma IsNot Nothing Then
				' Example: a gamma of {2.2, 2.2, 2.2} writes "/Gamma [2.2 2.2 2.2]".
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Gamma [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_gamma(0), m_gamma(1), m_gamma(2))
			End If

			If m_matrix IsNot Nothing Then
				' The nine entries are written in array order. For example, {1,0,0,0,1,0,0,0,1}
				' writes "/Matrix [1 0 0 0 1 0 0 0 1]".
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Matrix [{0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######} {6:0.######} {7:0.######} {8:0.######}]" & ControlChars.Lf, m_matrix(0), m_matrix(1), m_matrix(2), m_matrix(3), m_matrix(4), m_matrix(5), m_matrix(6), m_matrix(7), _
					m_matrix(8))
			End If

			sb.Append(">>]" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			writeStringToStream(pdfMemoryStream, sb.ToString())
		End Sub

		Protected Friend Overrides Sub SaveObject(doc As PDFDocument, pdfStream As System.IO.Stream)
			' Each color space is written at most once per document ID.
			If IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			MyBase.SaveObject(doc, pdfStream)

			Dim sb = New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "[/CalRGB <<" & ControlChars.Lf, objectID)
			sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_whitePoint(0), m_whitePoint(1), m_whitePoint(2))

			If m_blackPoint IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_blackPoint(0), m_blackPoint(1), m_blackPoint(2))
			End If

			If m_gamma IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Gamma [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_gamma(0), m_gamma(1), m_gamma(2))
			End If

			If m_matrix IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Matrix [{0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######} {6:0.######} {7:0.######} {8:0.######}]" & ControlChars.Lf, m_matrix(0), m_matrix(1), m_matrix(2), m_matrix(3), m_matrix(4), m_matrix(5), m_matrix(6), m_matrix(7), _
					m_matrix(8))
			End If

			sb.Append(">>]" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' The byte count of the object, not its start position, is what gets passed to
			' RecordObjectOffset.
			Dim offset = pdfStream.Position

			WriteObjectToStream(pdfStream, sb)

			Dim length = pdfStream.Position - offset
			doc.UpdateCrossRefList(objectID, length)
		End Sub

		''' <summary>
		''' Compares all four arrays, not the unique ID. Two spaces built separately with the same
		''' data are equal.
		''' </summary>
		Public Overrides Function Equals(obj As Object) As Boolean
			Dim cs = TryCast(obj, PDFCalRgbColorSpace)
			If cs Is Nothing Then
				Return False
			End If

			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_whitePoint, cs.WhitePoint) Then
				Return False
			End If

			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_blackPoint, cs.BlackPoint) Then
				Return False
			End If

			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_gamma, cs.Gamma) Then
				Return False
			End If

			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_matrix, cs.Matrix) Then
				Return False
			End If

			Return True
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return MyBase.GetHashCode()
		End Function
	End Class
End Namespace
