' Models a calibrated single-component gray colour space and writes it as a PDF array object of
' the form "[/CalGray << ... >>]", holding a white point, an optional black point and a gamma. The
' property setters enforce the array shapes that both writers index into without further checks.
' Save and SaveObject build identical text. Save targets a memory stream and returns early when
' the object was already written to that same stream. SaveObject targets the document stream,
' returns early once the object is saved in the current save session, and reports the written byte
' length to the document's cross-reference list. Equals compares all three calibration values.
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Text
Imports Helpers

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' The CalGray color space is a CIE-based single-component 
	''' color space. It is used to represent interval-linear gray - 
	''' level data whose representation is calibrated with respect to a 
	''' specified standard CIE XYZ (1931) device-independent color  
	''' space.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFCalGrayColorSpace
		Inherits PDFColorSpace

		''' <summary>
		''' Default white point used until WhitePoint is set. The setter only accepts non-null
		''' three-element arrays, so this field is never null and both writers can read indexes 0 to
		''' 2 directly.
		''' </summary>
		Private m_whitePoint As Double () = new double(){0.9505, 1.0, 1.089}
		''' <summary>
		''' Nothing means no black point, and the writers then leave /BlackPoint out.
		''' </summary>
		Private m_blackPoint As Double ()
		''' <summary>
		''' A gamma of 1.0 counts as the default and is not written. Any other value is written, for
		''' example 2.2 becomes "/Gamma 2.2".
		''' </summary>
		Private m_gamma As Double = 1.0

		''' <summary>
		''' Array of three numbers specifying the tristimulus value, in the CIE 1931 XYZ space, 
		''' of the diffuse white point; the numbers are nonnegative.
		''' <para>Required.</para>
		''' </summary>
		Public Property WhitePoint() As Double ()
			Get
				Return m_whitePoint
			End Get
			Set(value As Double ())
				' Null is rejected because /WhitePoint is written on every save.
				If value Is Nothing Then
					Throw New ArgumentNullException("WhitePoint", "WhitePoint array cannot be null.")
				End If

				' The caller's array reference is stored as is.
				If value.Length <> 3 Then
					Throw New ArgumentOutOfRangeException("WhitePoint", value, "WhitePoint array must have 3 values.")
				End If

				m_whitePoint = value
			End Set
		End Property

		''' <summary>
		''' Array of three numbers specifying the tristimulus value, in the CIE 1931 XYZ space, of the diffuse black point.
		''' <para>Optional.</para>
		''' </summary>
		Public Property BlackPoint() As Double ()
			Get
				Return m_blackPoint
			End Get
			Set(value As Double ())
				' Nothing is accepted here and clears the black point. Any non-null array must
				' have exactly three values.
				If value IsNot Nothing AndAlso value.Length <> 3 Then
					Throw New ArgumentOutOfRangeException("BlackPoint", value, "BlackPoint array must have 3 values.")
				End If

				m_blackPoint = value
			End Set
		End Property

		''' <summary>
		''' Gamma for the gray tone component.
		''' <para>Optional.</para>
		''' </summary>
		Public Property Gamma() As Double
			Get
				Return m_gamma
			End Get
			Set(value As Double)
				' No range check is applied.
				m_gamma = value
			End Set
		End Property

		Friend Overrides ReadOnly Property ColorSpaceString() As String
			Get
				Return "/CalGray"
			End Get
		End Property

		Friend Overrides Sub Save(pdfMemoryStream As System.IO.Stream, ByRef streamOffset As Integer)
			' The early return prevents a second copy of this object from being written into the
			' same memory stream.
			If isObjectSaved AndAlso lastSaveObjectStream Is pdfMemoryStream Then
				Return
			End If

			MyBase.Save(pdfMemoryStream, streamOffset)

			Dim sb = New StringBuilder()
			' The "0.######" format keeps up to six decimals and drops trailing zeros. The
			' invariant culture forces '.' as the decimal separator. For example, 1.0 is written
			' as "1" and 0.9505 as "0.9505".
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "[/CalGray <<" & ControlChars.Lf, objectID)
			sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_whitePoint(0), m_whitePoint(1), m_whitePoint(2))

			If m_blackPoint IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_blackPoint(0), m_blackPoint(1), m_blackPoint(2))
			End If

			' This is an exact floating-point comparison, so 1.0000001 is still written.
			If m_gamma <> 1.0 Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Gamma {0:0.######}" & ControlChars.Lf, m_gamma)
			End If

			sb.Append(">>]" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			writeStringToStream(pdfMemoryStream, sb.ToString())
		End Sub

		Protected Friend Overrides Sub SaveObject(doc As PDFDocument, pdfStream As System.IO.Stream)
			' Each object is written at most once per document save session.
			If IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			MyBase.SaveObject(doc, pdfStream)

			Dim sb = New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "[/CalGray <<" & ControlChars.Lf, objectID)
			sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_whitePoint(0), m_whitePoint(1), m_whitePoint(2))

			If m_blackPoint IsNot Nothing Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & ControlChars.Lf, m_blackPoint(0), m_blackPoint(1), m_blackPoint(2))
			End If

			If m_gamma <> 1.0 Then
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Gamma {0:0.######}" & ControlChars.Lf, m_gamma)
			End If

			sb.Append(">>]" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' The byte length comes from the change in stream position across the write. It is
			' reported to the cross-reference list together with objectID.
			Dim offset = pdfStream.Position

			WriteObjectToStream(pdfStream, sb)

			Dim length = pdfStream.Position - offset
			doc.UpdateCrossRefList(objectID, length)
		End Sub

		Public Overrides Function Equals(obj As Object) As Boolean
			Dim cs = TryCast(obj, PDFCalGrayColorSpace)
			If cs Is Nothing Then
				Return False
			End If

			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_whitePoint, cs.WhitePoint) Then
				Return False
			End If

			' Black points are compared even when either one is Nothing.
			If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(m_blackPoint, cs.BlackPoint) Then
				Return False
			End If

			If m_gamma <> cs.Gamma Then
				Return False
			End If

			Return True
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return MyBase.GetHashCode()
		End Function
	End Class
End Namespace
