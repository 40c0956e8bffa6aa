' Writes 3D annotations and the 3D objects they use (background, cross-section, lighting scheme,
' node) as PDF dictionary text, and adds two typed lists for cross-sections and nodes. Each
' writable class has two output paths: writeStream or savePDFObjectToStream writes straight to a
' stream, and SaveObject writes at most once per save session and then records the object's byte
' length in the document's cross-reference list. The annotation writes its appearance form,
' artwork stream and activation before its own dictionary, because that dictionary refers to them
' by ObjectID through /AP, /3DD and /3DA. Percent values are divided by 100 and color bytes by 255
' so that the PDF gets numbers from 0 to 1.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports PdfInternals
Imports PdfTextInternals

Namespace GARSALIX.Components.PDF4NET.Annotations
	''' <summary>
	''' Represents a 3D annotation.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DAnnotation
		Inherits PDFAnnotation

		' represents the form xobject that defines the annotation's appearance 
		Private appearanceFXO As PDFFormXObject
		' specifies the 3D artwork to be imported 
		Private artworkStream As PDF3DStream
		' specifies the set of viewing options for the annotation 
		Private pdfActivation As PDF3DActivation

		' Initializes a new instance of the PDF3DAnnotation class.
		Public Sub New()
		End Sub

		''' <summary>
		''' Represents the form xobject that defines the annotation's appearance.
		''' </summary>
		Public Property Appearance() As PDFFormXObject
			Get
				Return appearanceFXO
			End Get
			Set(ByVal Value As PDFFormXObject)
				appearanceFXO = Value
			End Set
		End Property

		''' <summary>
		''' Specifies the 3D artwork to be imported.
		''' </summary>
		Public Property Stream() As PDF3DStream
			Get
				Return artworkStream
			End Get
			Set(ByVal Value As PDF3DStream)
				artworkStream = Value
			End Set
		End Property

		''' <summary>
		''' Specifies the set of viewing options for the annotation.
		''' </summary>
		Public Property Activation() As PDF3DActivation
			Get
				Return pdfActivation
			End Get
			Set(ByVal Value As PDF3DActivation)
				pdfActivation = Value
			End Set
		End Property

		''' <summary>
		''' Writes the child objects that are present in a fixed order: appearance, artwork,
		''' activation. Then the base objects, and last this annotation's own dictionary. objID is
		''' passed ByRef to each child writer, so any change a child makes reaches the later
		''' writers.
		''' </summary>
		Friend Overrides Sub savePDFObjectToStream(ByVal outputStream As Stream, ByRef objID As Integer)
			If Not appearanceFXO Is Nothing Then
				' The appearance form takes the annotation's Width and Height before it is
				' written, so its size matches the annotation.
				appearanceFXO.Width = Width
				appearanceFXO.Height = Height
				appearanceFXO.XObject.WriteToStream(outputStream, objID)
				appearanceFXO.XObject.SaveObject(MyBase.page.Document, outputStream)
			End If
			If Not artworkStream Is Nothing Then
				' Document is set only while the stream writes and is cleared straight afterwards,
				' so the artwork keeps no document reference between writes.
				artworkStream.Document = MyBase.page.Document
				artworkStream.writeStream(outputStream, objID)
				artworkStream.Document = Nothing
			End If
			If Not pdfActivation Is Nothing Then
				' Same set, write and clear pattern as the artwork stream above.
				pdfActivation.Document = MyBase.page.Document
				pdfActivation.writeStream(outputStream, objID)
				pdfActivation.Document = Nothing
			End If
			' The base class writes its own objects before this dictionary is built.
			MyBase.savePDFObjectToStream(outputStream, objID)
			Dim aOut As New System.Text.StringBuilder()
			' Maps the annotation rectangle into page coordinates using the page and the rotate
			' value. The returned corners fill /Rect.
			Dim r As PDFRect = Util.PDFUtil.MapRectangle(MyBase.Rectangle, MyBase.page, MyBase.rotate)
			' Placeholders: {0} is the object number, {1} to {4} are the rectangle corners, {5} is
			' the flags as an integer, and {6} is the opacity percent divided by 100 (75 gives
			' 0.75). InvariantCulture keeps '.' as the decimal mark in every locale. The 0.###
			' format rounds to three decimals, so 12.34567 becomes 12.346.
			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /Annot" & ControlChars.Lf & "/Subtype /3D" & ControlChars.Lf & "/F {5}" & ControlChars.Lf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & ControlChars.Lf & "/CA {6:0.###}" & ControlChars.Lf, objectID, r.LLX, r.LLY, r.URX, r.URY, CType(flags, Integer), opacity / 100.0F)

			If Not annotationBorder Is Nothing Then
				' /S takes the first character of the border style's enum member name. Both
				' entries of the /D dash array are three times the border width, so width 2 gives
				' [6 6].
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3.0F * annotationBorder.Width)
				' /W is written only for a positive width. A zero or negative width leaves it out,
				' but the /BS dictionary is still closed.
				If annotationBorder.Width > 0 Then
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
				End If
				aOut.Append(">>" & ControlChars.Lf)
			End If

			If Not MyBase.page Is Nothing Then
				' Indirect reference to the owning page. Integer IDs need no culture argument.
				aOut.AppendFormat("/P {0} 0 R" & ControlChars.Lf, MyBase.page.ObjectID)
			End If

			' In VB, comparing Nothing with "" gives True, so a null caption skips /T just as an
			' empty one does.
			If Not caption = "" Then
				' Line breaks become a single CR. CRLF must be replaced before the lone LF,
				' otherwise "a\r\nb" would turn into "a\r\rb" and not "a\rb".
				Dim sText As String = caption.Replace(ControlChars.CrLf, Chr(13))
				sText = sText.Replace(ControlChars.Lf, Chr(13))
				' The text is encoded to bytes and then passed to EncryptString with the
				' document's security manager and this object's number. Generation 0 matches the
				' "0 obj" header.
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(sText)
				aOut.AppendFormat("/T {0}" & ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If


			' Contents uses the same CR normalisation, encoding and encryption as the caption.
			If Not contents = "" Then
				Dim sText As String = contents.Replace(ControlChars.CrLf, Chr(13))
				sText = sText.Replace(ControlChars.Lf, Chr(13))
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(sText)
				aOut.AppendFormat("/Contents {0}" & ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If

			If Not id = "" AndAlso Not id Is Nothing Then
				' The name is stored as UTF-16 big-endian with a U+FEFF byte order mark in front,
				' which marks it as a Unicode PDF text string.
				Dim tmpBytes As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
				aOut.AppendFormat("/NM {0}" & ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If
			' /M is always written. The date comes from FormatPdfDate, is turned into ASCII bytes
			' and is encrypted like the other strings.
			Dim tmpBytes2 As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
			aOut.AppendFormat("/M {0}" & ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tmpBytes2))

			If Not borderColor Is Nothing Then
				' Each color byte is divided by 255 and given four decimals, so R = 128 gives
				' 0.502.
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, borderColor.R / 255.0F, borderColor.G / 255.0F, borderColor.B / 255.0F)
			End If
			If Not appearanceFXO Is Nothing Then
				' Normal-appearance reference. The XObject must already have its ObjectID, which
				' AssignObjectID provides.
				aOut.AppendFormat("/AP <</N {0} 0 R>>" & ControlChars.Lf, appearanceFXO.XObject.ObjectID)
			End If

			If Not artworkStream Is Nothing Then
				' /3DD and /3DA below refer to the children written at the top of this method.
				aOut.AppendFormat("/3DD {0} 0 R" & ControlChars.Lf, artworkStream.ObjectID)
			End If

			If Not pdfActivation Is Nothing Then
				aOut.AppendFormat("/3DA {0} 0 R" & ControlChars.Lf, pdfActivation.ObjectID)
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
			Me.writeStringToStream(outputStream, aOut.ToString())
		End Sub

		''' <summary>
		''' Passes the stream to each child that is present, in the same order as the write
		''' (appearance, artwork, activation), and then to the base class.
		''' </summary>
		Friend Overrides Sub saveOffsetsToFile(ByVal outputStream As Stream)
			If Not appearanceFXO Is Nothing Then
				appearanceFXO.XObject.WriteToStream(outputStream)
			End If

			If Not artworkStream Is Nothing Then
				artworkStream.AssignObjectsToPage(outputStream)
			End If

			If Not pdfActivation Is Nothing Then
				pdfActivation.AssignObjectsToPage(outputStream)
			End If

			MyBase.saveOffsetsToFile(outputStream)
		End Sub

		#Region "Save 3D Annotation"

		''' <summary>
		''' The base class goes first here, then each child that is present gets the same first-page
		''' ID. AssignObjectID below uses the reverse order.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)

			'Assign appearance
			If Not appearanceFXO Is Nothing Then appearanceFXO.XObject.AssignObjectToFirstPage(firstPageID)

			'Assign 3D stream
			If Not artworkStream Is Nothing Then artworkStream.AssignObjectToFirstPage(firstPageID)

			'Assign 3D Activation
			If Not pdfActivation Is Nothing Then pdfActivation.AssignObjectToFirstPage(firstPageID)

		End Sub

		''' <summary>
		''' pdfObjectID is ByRef and is threaded through every call, so the children and the base
		''' class all draw from one counter. The order (appearance, artwork, activation, then base)
		''' decides which numbers each of them receives.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, _
			ByRef pdfObjectID As Long, ByVal assignMode As Integer)


			'Assign object ID to appearance
			If (Not Me.appearanceFXO Is Nothing) Then
				Me.appearanceFXO.XObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If

			'Assign object ID to 3D stream
			If (Not Me.artworkStream Is Nothing) Then
				Me.artworkStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If

			'Assign object ID to 3D actiovation
			If (Not Me.pdfActivation Is Nothing) Then
				Me.pdfActivation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

			' Returns early if this object was already written in the current save session, so an
			' object reached more than once in one save is written only once.
			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			'Save annotation appearance
			If Not Me.appearanceFXO Is Nothing Then
				' The appearance is written for the page's document.
				Me.appearanceFXO.Document = MyBase.page.Document

				' The form is sized to the annotation before saving, as in savePDFObjectToStream.
				' Here it is saved for doc, not for the page's document.
				Me.appearanceFXO.Width = MyBase.Width
				Me.appearanceFXO.Height = MyBase.Height

				Me.appearanceFXO.XObject.SaveObject(doc, pdfStream)
			End If

			'Save object
			If Not Me.artworkStream Is Nothing Then Me.artworkStream.SaveObject(doc, pdfStream)
			' The children are saved before this dictionary because /AP, /3DD and /3DA below refer
			' to their object IDs.
			If Not pdfActivation Is Nothing Then pdfActivation.SaveObject(doc, pdfStream)

			'Save base object
			MyBase.SaveObject(doc, pdfStream)

			'Output object data
			Dim aOut As New System.Text.StringBuilder()

			' Builds the same dictionary layout as savePDFObjectToStream. Every string in this
			' path is encrypted with doc.SecurityManager.
			Dim rect As PDFRect = Util.PDFUtil.MapRectangle(MyBase.Rectangle, MyBase.page, MyBase.rotate)
			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /Annot" & ControlChars.Lf & "/Subtype /3D" & ControlChars.Lf & "/F {5}" & ControlChars.Lf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & ControlChars.Lf & "/CA {6:0.###}" & ControlChars.Lf, objectID, rect.LLX, rect.LLY, rect.URX, rect.URY, CType(flags, Integer), opacity / 100.0F)

			If Not annotationBorder Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3.0F * annotationBorder.Width)
				If annotationBorder.Width > 0 Then
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
				End If
				aOut.Append(">>" & ControlChars.Lf)
			End If

			If Not MyBase.page Is Nothing Then
				aOut.AppendFormat("/P {0} 0 R" & ControlChars.Lf, MyBase.page.ObjectID)
			End If


			' A null or empty caption skips /T. Line breaks are normalised to CR as in the stream
			' path.
			If Not caption = "" Then
				Dim tmp As String = caption.Replace(ControlChars.CrLf, Chr(13))
				tmp = tmp.Replace(ControlChars.Lf, Chr(13))
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(tmp)
				aOut.AppendFormat("/T {0}" & ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If

			If Not contents = "" Then
				Dim tmp As String = contents.Replace(ControlChars.CrLf, Chr(13))
				tmp = tmp.Replace(ControlChars.Lf, Chr(13))
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(tmp)
				aOut.AppendFormat("/Contents {0}" & ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If

			' The name is written as UTF-16BE with a byte order mark, as in the other path.
			If Not id = "" AndAlso Not id Is Nothing Then
				Dim tmpBytes As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
				aOut.AppendFormat("/NM {0}" & ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tmpBytes))
			End If
			Dim tmpBytes2 As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
			aOut.AppendFormat("/M {0}" & ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tmpBytes2))

			If Not borderColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, borderColor.R / 255.0F, borderColor.G / 255.0F, borderColor.B / 255.0F)
			End If
			If Not appearanceFXO Is Nothing Then
				aOut.AppendFormat("/AP <</N {0} 0 R>>" & ControlChars.Lf, appearanceFXO.XObject.ObjectID)
			End If

			If Not Me.artworkStream Is Nothing Then
				aOut.AppendFormat("/3DD {0} 0 R" & ControlChars.Lf, Me.artworkStream.ObjectID)
			End If

			If Not pdfActivation Is Nothing Then
				aOut.AppendFormat("/3DA {0} 0 R" & ControlChars.Lf, pdfActivation.ObjectID)
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' The object's length is the stream position after the write minus the position before
			' it. For example, 1000 then 1350 records 350 bytes for objectID, so pdfStream must
			' report Position.
			Dim currPos As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, aOut)
			Dim newPos As Long = pdfStream.Position

			'Update lenght of current object
			doc.UpdateCrossRefList(objectID, newPos - currPos)

		End Sub

		#End Region

	End Class
	''' <summary>
	''' Represents the background of a 3D artwork.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DBackground
		Inherits PDF3DEntity

		' Background object color
		Private bColor As PDFColor = New PDFColor(CByte(255), CByte(255), CByte(255))
		' Indicates if background color applies to the entire annotation rectangle
		Private boolApplyToEntireAnnotation As Boolean = False

		' Initializes a new instance of the PDF3DBackground class.
		Public Sub New()
		End Sub

		' Initializes a new instance of the PDF3DBackground class.
		Public Sub New(ByVal color As PDFColor)
			' A Nothing color is accepted. In that case /C is left out when writing.
			bColor = color
		End Sub

		''' <summary>
		''' Represents the background object color.
		''' </summary>
		Public Property Color() As PDFColor
			Get
				Return bColor
			End Get
			Set(ByVal Value As PDFColor)
				bColor = Value
			End Set
		End Property

		''' <summary>
		''' Indicates if background color applies to the entire annotation rectangle.
		''' </summary>
		Public Property ApplyToEntireAnnotation() As Boolean
			Get
				Return boolApplyToEntireAnnotation
			End Get
			Set(ByVal Value As Boolean)
				boolApplyToEntireAnnotation = Value
			End Set
		End Property

		''' <summary>
		''' Writes the base objects, then a /3DBG dictionary with subtype /SC and the DeviceRGB
		''' color space. The default white color gives /C [1 1 1].
		''' </summary>
		Friend Overrides Sub writeStream(ByVal outputStream As Stream, ByRef objID As Integer)
			MyBase.writeStream(outputStream, objID)
			Dim aOut As New System.Text.StringBuilder()

			aOut.AppendFormat("{0} 0 obj<</Type /3DBG /Subtype /SC /CS /DeviceRGB ", objectID)

			If Not bColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}] ", bColor.R / 255.0F, bColor.G / 255.0F, bColor.B / 255.0F)
			End If
			' The literals "true" and "false" are written because VB's Boolean formatting gives
			' "True" and "False", which are not PDF boolean tokens.
			aOut.AppendFormat("/EA {0}", If(boolApplyToEntireAnnotation, "true", "false"))
			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			Me.writeStringToStream(outputStream, aOut.ToString())
		End Sub

		#Region "Save 3D Background"

		''' <summary>
		''' Builds the same output as writeStream, but only once per save session, and records the
		''' written length in the cross-reference list.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			'Save base object
			MyBase.SaveObject(doc, pdfStream)

			'Output object data
			Dim aOut As New System.Text.StringBuilder()

			' The object number comes first. An integer needs no culture argument.
			aOut.AppendFormat("{0} 0 obj<</Type /3DBG /Subtype /SC /CS /DeviceRGB ", Me.objectID)

			If Not Me.bColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}] ", bColor.R / 255.0F, bColor.G / 255.0F, bColor.B / 255.0F)
			End If
			aOut.AppendFormat("/EA {0}", If(Me.boolApplyToEntireAnnotation, "true", "false"))
			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' Length bookkeeping, the same as in the annotation's SaveObject.
			Dim currPos As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, aOut)
			Dim newPos As Long = pdfStream.Position

			'Update lenght of current object
			doc.UpdateCrossRefList(Me.objectID, newPos - currPos)
		End Sub

		#End Region

	End Class
	''' <summary>
	''' Specifies the region of a 3D artwork to cross-sectioned.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DCrossSection
		Inherits PDF3DEntity

		''' <summary>
		''' Center in artwork coordinates. Nothing leaves /C out of the output.
		''' </summary>
		Private pdfCenter As Single()
		''' <summary>
		''' Object elements, so each of the three orientation entries can be Nothing and be written
		''' as the PDF null.
		''' </summary>
		Private pdfOrientation As Object()
		''' <summary>
		''' Percent. The default of 50 is written as /PO 0.5.
		''' </summary>
		Private pdfOpacity As Single = 50.0F
		Private pdfColor As PDFColor
		'specifies whether interior of the cross-section should have a distinct color
		Private boolIntersectionIsVisible As Boolean = False
		'specifies the distinct color to be used for the interior of the cross-section
		Private pdfIntersectionColor As PDFColor

		''' <summary>
		''' Specifies the center of cross-section in the form [x y z], specified in 3D artwork coordinates.
		''' </summary>
		Public Property Center() As Single()
			Get
				Return pdfCenter
			End Get
			Set(ByVal Value As Single())
				pdfCenter = Value
				' Nothing is accepted and leaves /C out. An array with fewer than three elements
				' throws. Only the first three elements are written.
				If (Not Value Is Nothing AndAlso Value.Length < 3) Then
					Throw New ArgumentOutOfRangeException("Center.Length", Value.Length, "Center array must have at least 3 elements.")
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies orientation in the form [azimuth altitude ψ], in degrees.
		''' </summary>
		Public Property Orientation() As Object()
			Get
				Return pdfOrientation
			End Get
			Set(ByVal Value As Object())
				pdfOrientation = Value
				' The same rule as for Center. Entries after the third are never written.
				If (Not Value Is Nothing AndAlso Value.Length < 3) Then
					Throw New ArgumentOutOfRangeException("Orientation.Length", Value.Length, "Orientation array must have at least 3 elements.")
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies the transparency of cross-section, in percent (0-100), where higher values are more opaque.
		''' </summary>
		Public Property Opacity() As Single
			Get
				Return pdfOpacity
			End Get
			Set(ByVal Value As Single)
				' Clamps to 0 to 100, so 150 becomes 100 and -5 becomes 0.
				pdfOpacity = Value
				If (pdfOpacity < 0F) Then
					pdfOpacity = 0F
				End If
				If (pdfOpacity > 100F) Then
					pdfOpacity = 100F
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies the color of the cross-section.
		''' </summary>
		Public Property Color() As PDFColor
			Get
				Return pdfColor
			End Get
			Set(ByVal Value As PDFColor)
				pdfColor = Value
			End Set
		End Property

		''' <summary>
		''' Specifies whether interior of the cross-section should have a distinct color.
		''' </summary>
		Public Property IntersectionIsVisible() As Boolean
			Get
				Return boolIntersectionIsVisible
			End Get
			Set(ByVal Value As Boolean)
				boolIntersectionIsVisible = Value
			End Set
		End Property

		''' <summary>
		''' Specifies the distinct color to be used for the interior of the cross-section.
		''' </summary>
		Public Property IntersectionColor() As PDFColor
			Get
				Return pdfIntersectionColor
			End Get
			Set(ByVal Value As PDFColor)
				pdfIntersectionColor = Value
			End Set
		End Property

		Friend Overrides Sub writeStream(ByVal outputStream As Stream, ByRef objID As Integer)
			MyBase.writeStream(outputStream, objID)
			Dim aOut As New System.Text.StringBuilder()

			' Opacity is written as a fraction, so 30 percent gives /PO 0.3.
			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<<" & ControlChars.Lf & "/Type /3DCrossSection" & ControlChars.Lf & "/PO {1:0.####}" & ControlChars.Lf, objectID, pdfOpacity / 100.0F)

			If Not pdfCenter Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfCenter(0), pdfCenter(1), pdfCenter(2))
			End If

			If Not pdfOrientation Is Nothing Then
				aOut.Append("/O [")
				' Each of the three entries is written as null when it is Nothing, otherwise as a
				' number. {45, Nothing, 0} gives "/O [45 null 0 ]".
				If pdfOrientation(0) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(0))
				End If

				If pdfOrientation(1) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(1))
				End If

				If pdfOrientation(2) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(2))
				End If
				aOut.Append("]" & ControlChars.Lf)
			End If

			If Not pdfColor Is Nothing Then
				' The color array starts with its color space name, /DeviceRGB, and then the three
				' channels divided by 255.
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/PC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfColor.R / 255.0F, pdfColor.G / 255.0F, pdfColor.B / 255.0F)
			End If


			' /IV is always written as a lowercase PDF boolean. /IC below appears only when an
			' intersection color is set.
			aOut.AppendFormat("/IV {0}" & ControlChars.Lf, If(boolIntersectionIsVisible, "true", "false"))

			If Not pdfIntersectionColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfIntersectionColor.R / 255.0F, pdfIntersectionColor.G / 255.0F, pdfIntersectionColor.B / 255.0F)
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			Me.writeStringToStream(outputStream, aOut.ToString())
		End Sub

		#Region "Save 3D Cross section"

		''' <summary>
		''' Produces the same text as writeStream, skips objects already saved in this session, and
		''' records the byte length by object number.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			'Save base object
			MyBase.SaveObject(doc, pdfStream)

			'Output object data
			Dim aOut As New System.Text.StringBuilder()

			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<<" & ControlChars.Lf & "/Type /3DCrossSection" & ControlChars.Lf & "/PO {1:0.####}" & ControlChars.Lf, Me.objectID, Me.pdfOpacity / 100.0F)

			If Not pdfCenter Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfCenter(0), pdfCenter(1), pdfCenter(2))
			End If

			' Nulls in the orientation are handled the same way as in writeStream.
			If Not pdfOrientation Is Nothing Then
				aOut.Append("/O [")
				If pdfOrientation(0) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(0))
				End If

				If pdfOrientation(1) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(1))
				End If

				If pdfOrientation(2) Is Nothing Then
					aOut.Append("null ")
				Else
					aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", pdfOrientation(2))
				End If
				aOut.Append("]" & ControlChars.Lf)
			End If

			If Not pdfColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/PC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfColor.R / 255.0F, pdfColor.G / 255.0F, pdfColor.B / 255.0F)
			End If


			aOut.AppendFormat("/IV {0}" & ControlChars.Lf, If(boolIntersectionIsVisible, "true", "false"))

			If Not pdfIntersectionColor Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}]" & ControlChars.Lf, pdfIntersectionColor.R / 255.0F, pdfIntersectionColor.G / 255.0F, pdfIntersectionColor.B / 255.0F)
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' The length comes from the change in stream position, as in the other SaveObject
			' methods.
			Dim currPos As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, aOut)
			Dim newPos As Long = pdfStream.Position

			'Update lenght of current object
			doc.UpdateCrossRefList(Me.objectID, newPos - currPos)
		End Sub

		#End Region

	End Class
	''' <summary>
	''' A typed wrapper over CollectionBase for cross-sections. Indexer, Add, IndexOf, Insert,
	''' Remove and Contains all pass through to the inner List, which CollectionBase checks through
	''' OnValidate.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DCrossSectionCollection
		Inherits CollectionBase

		Public Default Property Item(ByVal index As Integer) As PDF3DCrossSection
			Get
				Return CType(List(index), PDF3DCrossSection)
			End Get
			Set(ByVal value As PDF3DCrossSection)
				List(index) = value
			End Set
		End Property

		Public Function Add(ByVal value As PDF3DCrossSection) As Integer
			' Returns the position where the item was stored.
			Return (List.Add(value))
		End Function

		Public Function IndexOf(ByVal value As PDF3DCrossSection) As Integer
			Return (List.IndexOf(value))
		End Function

		Public Sub Insert(ByVal index As Integer, ByVal value As PDF3DCrossSection)
			List.Insert(index, value)
		End Sub

		Public Sub Remove(ByVal value As PDF3DCrossSection)
			List.Remove(value)
		End Sub

		Public Function Contains(ByVal value As PDF3DCrossSection) As Boolean
			' If value is not of type PDF3DCrossSection, this will return false.
			Return (List.Contains(value))
		End Function

		''' <summary>
		''' The insert, remove and set hooks are empty. Type checking happens only in OnValidate,
		''' which CollectionBase calls before inserts and sets.
		''' </summary>
		Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
		End Sub

		Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
		End Sub

		Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
		End Sub

		Protected Overrides Sub OnValidate(ByVal value As [Object])
			' Compares the exact runtime type, so an instance of a class derived from
			' PDF3DCrossSection is rejected too.
			If value.[GetType]() IsNot GetType(PDF3DCrossSection) Then
				Throw New ArgumentException("value must be of type PDF3DCrossSection.", "value")
			End If
		End Sub

		' Standard constructor
		Public Sub New()
			MyBase.New()
		End Sub
	End Class
	''' <summary>
	''' Specifies the lighting scheme of a 3D artwork.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DLightingScheme
		Inherits PDF3DEntity

		''' <summary>
		''' The default style is Artwork unless the constructor or Style sets another one.
		''' </summary>
		Private pdfLightingStyle As PDF3DLightingStyle = PDF3DLightingStyle.Artwork

		' Initializes a new instance of the PDF3DLightingScheme class.
		Public Sub New()
		End Sub

		' Initializes a new instance of the PDF3DLightingScheme class.
		Public Sub New(ByVal style As PDF3DLightingStyle)
			pdfLightingStyle = style
		End Sub

		''' <summary>
		''' Specifies the 3D lithing scheme.
		''' </summary>
		Public Property Style() As PDF3DLightingStyle
			Get
				Return pdfLightingStyle
			End Get
			Set(ByVal Value As PDF3DLightingStyle)
				pdfLightingStyle = Value
			End Set
		End Property

		Friend Overrides Sub writeStream(ByVal outputStream As Stream, ByRef objID As Integer)
			MyBase.writeStream(outputStream, objID)
			Dim aOut As New System.Text.StringBuilder()

			' An enum formatted through {1} gives its member name, so Artwork is written as
			' /Subtype /Artwork. Member names must therefore match PDF subtype names.
			aOut.AppendFormat("{0} 0 obj<</Type /3DLightingScheme /Subtype /{1}>>" & ControlChars.Lf & "endobj" & ControlChars.Lf, objectID, pdfLightingStyle)

			Me.writeStringToStream(outputStream, aOut.ToString())
		End Sub

		#Region "Save 3D Lighting Scheme"

		''' <summary>
		''' Writes the same one-line dictionary as writeStream, once per save session, and records
		''' its length in the cross-reference list.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			'Save base object
			MyBase.SaveObject(doc, pdfStream)

			'Output object data
			Dim aOut As New System.Text.StringBuilder()

			aOut.AppendFormat("{0} 0 obj<</Type /3DLightingScheme /Subtype /{1}>>" & ControlChars.Lf & "endobj" & ControlChars.Lf, objectID, pdfLightingStyle)

			Dim currPos As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, aOut)
			Dim newPos As Long = pdfStream.Position

			'Update lenght of current object
			doc.UpdateCrossRefList(Me.objectID, newPos - currPos)

		End Sub

		#End Region

	End Class
	''' <summary>
	''' Specifies the properties of a node in a 3D artwork.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DNode
		Inherits PDF3DEntity

		Private nName As String
		''' <summary>
		''' Percent. The default of 100 is written as /O 1.
		''' </summary>
		Private pdfOpacity As Single = 100.0F
		''' <summary>
		''' Defaults to False, so /V false is written unless Visible is set.
		''' </summary>
		Private boolVisible As Boolean
		''' <summary>
		''' Twelve values. Nothing leaves /M out.
		''' </summary>
		Private rMatrix As Single()

		' Initializes a new instance of the PDF3DNode class.
		Public Sub New()
		End Sub

		''' <summary>
		''' Specifies the name of the node, which is defined in the 3D file.
		''' </summary>
		Public Property Name() As String
			Get
				Return nName
			End Get
			Set(value As String)
				nName = value
			End Set
		End Property

		''' <summary>
		''' Represents the node opacity in percent (0-100), where higher values are more opaque.
		''' </summary>
		Public Property Opacity() As Single
			Get
				Return pdfOpacity
			End Get
			Set(ByVal Value As Single)
				' Clamps to 0 to 100 before it is divided by 100 when writing.
				pdfOpacity = Value
				If (pdfOpacity < 0F) Then
					pdfOpacity = 0F
				End If
				If (pdfOpacity > 100F) Then
					pdfOpacity = 100F
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies whether the node is initially visible.
		''' </summary>
		Public Property Visible() As Boolean
			Get
				Return boolVisible
			End Get
			Set(value As Boolean)
				boolVisible = value
			End Set
		End Property

		''' <summary>
		''' Specifies the node's 4x3 transformation matrix.
		''' </summary>
		Public Property Matrix() As Single()
			Get
				Return rMatrix
			End Get
			Set(ByVal Value As Single())
				rMatrix = Value
				' Nothing is accepted. Fewer than twelve elements throws. Only elements 0 to 11
				' are written, in index order.
				If (Not Value Is Nothing AndAlso Value.Length < 12) Then
					Throw New ArgumentOutOfRangeException("Matrix.Length", Value.Length, "Matrix array must have at least 12 elements.")
				End If
			End Set
		End Property

		Friend Overrides Sub writeStream(ByVal outputStream As Stream, ByRef objID As Integer)
			MyBase.writeStream(outputStream, objID)
			Dim aOut As New System.Text.StringBuilder()

			' Opacity as a fraction (50 gives 0.5). /V is always written as a lowercase PDF
			' boolean.
			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<<" & ControlChars.Lf & "/Type /3DNode" & ControlChars.Lf & "/O {1:0.####}" & ControlChars.Lf, objectID, pdfOpacity / 100.0F)
			aOut.AppendFormat("/V {0}" & ControlChars.Lf, If(boolVisible, "true", "false"))

			If Not rMatrix Is Nothing Then
				' All twelve matrix values are written in array order with up to four decimals.
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/M [{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} {6:0.####} {7:0.####} {8:0.####} {9:0.####} {10:0.####} {11:0.####}]" & ControlChars.Lf, rMatrix(0), rMatrix(1), rMatrix(2), rMatrix(3), rMatrix(4), rMatrix(5), rMatrix(6), rMatrix(7), rMatrix(8), rMatrix(9), rMatrix(10), rMatrix(11))
			End If

			' Encrypts with Me.document's security manager, so the node's document must be set
			' before writeStream runs. SaveObject uses doc instead.
			If Not nName Is Nothing AndAlso nName.Length > 0 Then
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(nName)
				aOut.AppendFormat("/N {0}" & ControlChars.Lf, PdfUtils.EncryptString(Me.document.SecurityManager, CInt(Me.objectID), 0, tmpBytes))
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			Me.writeStringToStream(outputStream, aOut.ToString())
		End Sub

		#Region "Save 3D Graphic Tree Node"

		''' <summary>
		''' Same output as writeStream, once per save session. It draws the security manager from
		''' doc, not from the node's own document.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			'Save base object
			MyBase.SaveObject(doc, pdfStream)

			'Output object data
			Dim aOut As New System.Text.StringBuilder()

			aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<<" & ControlChars.Lf & "/Type /3DNode" & ControlChars.Lf & "/O {1:0.####}" & ControlChars.Lf, objectID, pdfOpacity / 100.0F)

			aOut.AppendFormat("/V {0}" & ControlChars.Lf, If(boolVisible, "true", "false"))

			If Not rMatrix Is Nothing Then
				aOut.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/M [{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} {6:0.####} {7:0.####} {8:0.####} {9:0.####} {10:0.####} {11:0.####}]" & ControlChars.Lf, rMatrix(0), rMatrix(1), rMatrix(2), rMatrix(3), rMatrix(4), rMatrix(5), rMatrix(6), rMatrix(7), rMatrix(8), rMatrix(9), rMatrix(10), rMatrix(11))
			End If

			' An empty or null name leaves /N out. The name is encoded with EncodeText, not the
			' UTF-16 form the annotation uses for /NM.
			If Not nName Is Nothing AndAlso nName.Length > 0 Then
				Dim tmpBytes As Byte() = PdfCore.PdfUtils.EncodeText(nName)
				aOut.AppendFormat("/N {0}" & ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, tmpBytes))
			End If

			aOut.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' Position difference becomes the recorded object length.
			Dim currPos As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, aOut)
			Dim newPos As Long = pdfStream.Position

			'Update lenght of current object
			doc.UpdateCrossRefList(Me.objectID, newPos - currPos)
		End Sub

		#End Region

	End Class
	''' <summary>
	''' A typed wrapper over CollectionBase for nodes. Every member passes through to the inner
	''' List.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DNodeCollection
		Inherits CollectionBase

		Public Default Property Item(ByVal index As Integer) As PDF3DNode
			Get
				Return CType(List(index), PDF3DNode)
			End Get
			Set(ByVal value As PDF3DNode)
				List(index) = value
			End Set
		End Property

		Public Function Add(ByVal value As PDF3DNode) As Integer
			Return (List.Add(value))
		End Function

		Public Function IndexOf(ByVal value As PDF3DNode) As Integer
			Return (List.IndexOf(value))
		End Function

		Public Sub Insert(ByVal index As Integer, ByVal value As PDF3DNode)
			List.Insert(index, value)
		End Sub

		Public Sub Remove(ByVal value As PDF3DNode)
			List.Remove(value)
		End Sub

		Public Function Contains(ByVal value As PDF3DNode) As Boolean
			' If value is not of type PDF3DNode, this will return false.
			Return (List.Contains(value))
		End Function

		''' <summary>
		''' The hooks are empty. Only OnValidate restricts what the list accepts.
		''' </summary>
		Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
		End Sub

		Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
		End Sub

		Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
		End Sub

		Protected Overrides Sub OnValidate(ByVal value As [Object])
			' Exact type comparison, so a class derived from PDF3DNode fails this check.
			If value.[GetType]() IsNot GetType(PDF3DNode) Then
				Throw New ArgumentException("value must be of type PDF3DNode.", "value")
			End If
		End Sub

		' Standard constructor
		Public Sub New()
			MyBase.New()
		End Sub
	End Class
End Namespace
