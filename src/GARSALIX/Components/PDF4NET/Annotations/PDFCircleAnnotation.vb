' Writes an oval markup annotation as a PDF dictionary with subtype /Circle, adding an optional
' interior fill color to the fields inherited from the markup base. Two save paths build the same
' dictionary text. savePDFObjectToStream takes the security manager from the page's document and
' writes the text with writeStringToStream. SaveObject does nothing if this object was already
' saved in the current session, takes the security manager from the passed document, and records
' the written length in the document's cross-reference list. Both paths call the base first, so
' any popup is written before this object, which then points to it through /Popup.
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' The PDFCircleAnnotation represents an oval (circle) on the page.
''' When opened, it displays a pop-up window containing text of the associated note.
''' </summary>
<ComVisible(True)> _
Public Class PDFCircleAnnotation
	Inherits PDFBaseMarkupAnnotation

#Region "Members"
	''' <summary>
	''' Nothing means no /IC entry is written, so the oval gets no fill.
	''' </summary>
	Private pInteriorColor As PDFColor
#End Region

#Region "Constructors"

	''' <summary>
	''' Initializes a new instance of the <see cref="PDFCircleAnnotation " /> class using the default values.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Initializes a new instance of the <see cref="PDFCircleAnnotation" /> class.
	''' </summary>
	''' <param name="caption">The title of the circle annotation.</param>
	''' <param name="contents">The contents of the circle annotation.</param>
	Public Sub New(ByVal caption As String, ByVal contents As String)
		' At construction no popup exists yet, so setting the inherited fields directly loses
		' nothing that the shadowing Caption and Contents properties would have passed on.
		Me.caption = caption
		Me.contents = contents
	End Sub

#End Region

#Region " Public properties "

	''' <summary>
	''' Sets the Interior Color.  If no interior color is set or the PDFColor is set to Nothing, no interior color will appear.
	'''         See the table 168 of the PDF Specification.
	''' </summary>
	''' <value>The color to paint within the circle.</value>
	Public Property InteriorColor() As PDFColor
		Get
			Return pInteriorColor
		End Get
		Set(ByVal value As PDFColor)
			pInteriorColor = value
		End Set
	End Property
#End Region


#Region "Overriding methods"

	''' <exclude/>
	Friend Overrides Sub savePDFObjectToStream(ByVal fileStream As Stream, ByRef objectCount As Integer)
		MyBase.savePDFObjectToStream(fileStream, objectCount)
		Dim objectData As New System.Text.StringBuilder()


		' MapRectangle maps Rectangle through the page and its rotation into the PDFRect whose
		' corners fill /Rect.
		Dim rectangle As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, rotate)


		' Opacity is divided by 100 for /CA, so 75 writes /CA 0.75. InvariantCulture keeps the
		' decimal separator a period whatever the thread culture, and 0.### drops trailing zeros.
		objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Circle" & vbLf & _
				"/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & _
			   "/CA {6:0.###}" & vbLf, objectID, rectangle.LLX, rectangle.LLY, rectangle.URX, rectangle.URY, CInt(flags), opacity / 100)

		If annotationBorder IsNot Nothing Then
			' The style letter is the first character of the enum name, so Dashed gives /S /D and
			' Beveled gives /S /B. The dash array always has dash and gap equal to three times the
			' width, so width 2 writes /D [6 6]; DashPattern is not consulted here.
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
			' A width of zero or less leaves out /W.
			If annotationBorder.Width > 0 Then
				objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
			End If
			objectData.Append(">>" & vbLf)
		End If



		' This annotation is associated to a page
		If page IsNot Nothing Then
			objectData.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
		End If

		' The base call above has already written the popup after assigning it this page, so its
		' object number is known here.
		If popupAnnotation IsNot Nothing Then
			objectData.AppendFormat("/Popup {0} 0 R" & vbLf, popupAnnotation.ObjectNumber)
		End If

		' The name is encoded as UTF-16 big-endian text behind the FEFF byte order mark, then
		' passed to EncryptString with this object's number and generation 0, as every string
		' entry in this dictionary is.
		If id <> "" AndAlso id IsNot Nothing Then
			Dim tempUnicode As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
			objectData.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tempUnicode))
		End If

		' /M is always written: lastModified formatted as a PDF date, taken as ASCII bytes.
		Dim buf As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
		objectData.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, buf))

		If caption <> "" Then
			' Line breaks are reduced to CR only. CRLF is replaced first so that a pair becomes
			' one CR rather than two, then any lone LF; "a" CRLF "b" LF "c" becomes "a" CR "b" CR
			' "c".
			Dim tempStr As String = caption.Replace(vbCrLf, vbCr)
			tempStr = tempStr.Replace(vbLf, vbCr)
			Dim unicodeTitleData As Byte() = PdfCore.PdfUtils.EncodeText(tempStr)
			objectData.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, unicodeTitleData))
		End If

		If contents <> "" Then
			Dim tempStr As String = contents.Replace(vbCrLf, vbCr)
			tempStr = tempStr.Replace(vbLf, vbCr)
			Dim unicodeTitleData As Byte() = PdfCore.PdfUtils.EncodeText(tempStr)
			objectData.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, unicodeTitleData))

		End If

		' Unlike the caption and contents, the subject keeps its line breaks as given.
		If pSubject <> "" Then
			Dim subjectData As Byte() = PdfCore.PdfUtils.EncodeText(pSubject)

			objectData.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, subjectData))
		End If

		If InteriorColor IsNot Nothing Then
			' Channels are divided by 255 for the RGB array, so R=255, G=128, B=0 writes /IC
			' [1.000 0.502 0.000].
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, InteriorColor.R / 255, InteriorColor.G / 255, InteriorColor.B / 255)
		End If

		If borderColor IsNot Nothing Then
			' The border color uses the same scaling for /C.
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
		End If

		objectData.Append(">>" & vbLf & "endobj" & vbLf)

		' On this path the object's length is not recorded in a cross-reference list.
		Me.writeStringToStream(fileStream, objectData.ToString())

	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
		' Each object is written at most once per save session, so a second call in the same
		' session returns at once.
		If IsSaved(doc.GetSaveSessionID()) Then
			Exit Sub
		End If

		' The base writes the popup, if any, before this object.
		MyBase.SaveObject(doc, pdfStream)

		Dim objectData As New System.Text.StringBuilder()


		' The dictionary below repeats savePDFObjectToStream entry for entry, so a change to one
		' layout belongs in both; here the string entries use doc.SecurityManager.
		Dim rectangle As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, rotate)

		objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Circle" & vbLf & _
				"/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & _
			   "/CA {6:0.###}" & vbLf, objectID, rectangle.LLX, rectangle.LLY, rectangle.URX, rectangle.URY, CInt(flags), opacity / 100)

		If annotationBorder IsNot Nothing Then
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
			If annotationBorder.Width > 0 Then
				objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
			End If
			objectData.Append(">>" & vbLf)
		End If


		' This annotation is associated to a page
		If page IsNot Nothing Then
			objectData.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
		End If

		If popupAnnotation IsNot Nothing Then
			objectData.AppendFormat("/Popup {0} 0 R" & vbLf, popupAnnotation.ObjectNumber)
		End If

		If id <> "" AndAlso id IsNot Nothing Then
			Dim tempUnicode As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
			objectData.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tempUnicode))
		End If

		Dim buf As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
		objectData.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, buf))

		If caption <> "" Then
			Dim tempStr As String = caption.Replace(vbCrLf, vbCr)
			tempStr = tempStr.Replace(vbLf, vbCr)
			Dim unicodeTitleData As Byte() = PdfCore.PdfUtils.EncodeText(tempStr)
			objectData.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, unicodeTitleData))
		End If

		If contents <> "" Then
			Dim tempStr As String = contents.Replace(vbCrLf, vbCr)
			tempStr = tempStr.Replace(vbLf, vbCr)
			Dim unicodeTitleData As Byte() = PdfCore.PdfUtils.EncodeText(tempStr)
			objectData.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, unicodeTitleData))

		End If

		If pSubject <> "" Then
			Dim subjectData As Byte() = PdfCore.PdfUtils.EncodeText(pSubject)

			objectData.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, subjectData))
		End If

		If InteriorColor IsNot Nothing Then
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, InteriorColor.R / 255, InteriorColor.G / 255, InteriorColor.B / 255)
		End If

		If borderColor IsNot Nothing Then
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
		End If

		objectData.Append(">>" & vbLf & "endobj" & vbLf)

		' The stream positions before and after writing give the object's byte length: a move from
		' 1000 to 1350 records 350 under this object's number.
		Dim position As Long = pdfStream.Position

		WriteObjectToStream(pdfStream, objectData)

		Dim newPosition As Long = pdfStream.Position
		doc.UpdateCrossRefList(CInt(Fix(objectID)), newPosition - position)

	End Sub

#End Region

End Class

End Namespace
