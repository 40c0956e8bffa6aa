Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports PDFFileStream = pdf4net_symbol00010.PDFEmbeddedFile


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' A PDFFileAttachmentAnnotation represents an icon on the document page that gives access to an embedded file. 
''' The Icon property sets the icon that represents the attached file. 
''' A PDFFileAttachmentAnnotation can be opened in any pdf viewer satisfying PDF 1.3 standard.
''' </summary>
<ComVisible(True)> _
Public Class PDFFileAttachmentAnnotation
	Inherits PDFAnnotation

#Region "Members"

	''' <summary>
	''' The embedded file is written as its own stream object, which the /EF entry references.
	''' </summary>
	Private pdfFileStream As New PDFFileStream()

	Protected pFileData As Byte()

	Protected pCreationDate As DateTime

	Protected pFile As String = ""

	Protected pCompress As Boolean = True
	Protected pIcon As FileAttachmentAnnotationIcon = FileAttachmentAnnotationIcon.PushPin

	Protected pMimeType As String = ""

#End Region

#Region "Constructors"

	''' <summary>
	''' Creates a PDFAttachmentAnnotation .
	''' </summary>
	Public Sub New()
		pFileData = Nothing
		' Both fields take one timestamp, so a new attachment starts with equal creation and
		' modification dates.
		Dim currentTime As DateTime = DateTime.Now
		pCreationDate = currentTime
		lastModified = currentTime
	End Sub

	''' <summary>
	''' Creates a PDFFileAttachment Annotation . The <c>caption</c> parameter will be the <c>Caption</c> member set in base class and
	''' the <c>contents</c> parameter the <c>Contents</c> member from base class.
	''' </summary>
	''' <param name="caption">Text to be displayed for the title of the annotation.</param>
	''' <param name="contents">The contents of the annotation.</param>
	Public Sub New(ByVal caption As String, ByVal contents As String)
		Me.New()
		Me.caption = caption
		Me.contents = contents
	End Sub

#End Region

#Region "Public methods & properties"

	''' <summary>
	''' Gets or sets the file associated with the structure of the PDFAttachmentAnnotation
	''' </summary>
	''' <remarks>This method will not be used if FileData method is invoked.</remarks>
	''' <value>The file to be attached.</value>
	Public Property File() As String
		Get
			Return pFile
		End Get
		Set(ByVal value As String)
			pFile = value
			lastModified = DateTime.Now
		End Set
	End Property


	''' <summary>
	''' Gets or sets the array data associated with the structure of the PDFFileAttachmentAnnotation
	''' </summary>
	''' <remarks>If this will be used, the previous settings on File property will be cancelled.</remarks>
	''' <seealso cref="File">File</seealso>
	Public Property FileData() As Byte()
		Get
			Return pFileData
		End Get
		Set(ByVal value As Byte())
			pFileData = value
			lastModified = DateTime.Now
		End Set
	End Property

	''' <summary>
	''' Gets or sets the date and time at which the pdf object was created.
	''' </summary>
	''' <value>The creation date of the attached file.</value>
	Public Property CreationDate() As DateTime
		Get
			Return pCreationDate
		End Get
		Set(ByVal value As DateTime)
			pCreationDate = value
		End Set
	End Property

	''' <summary>
	''' Gets or sets a value that determines if the attached file should be compressed or not.
	''' </summary>
	Public Property Compress() As Boolean
		Get
			Return pCompress
		End Get
		Set(ByVal value As Boolean)
			pCompress = value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the icon displayed to represent attached file.
	''' </summary>
	Public Property Icon() As FileAttachmentAnnotationIcon
		Get
			Return pIcon
		End Get
		Set(ByVal value As FileAttachmentAnnotationIcon)
			pIcon = value
		End Set
	End Property

	''' <summary>
	''' Gets the Mime-type for this subtype
	''' <example> 
	''' <code language="VB" title="Setting the mime-type">
	''' <![CDATA[
	''' ' create a new PDF FileAttachment annotation
	''' Dim fileAttach As New PDFFileAttachmentAnnotation("Attached file:", "This is the content of the annotation")
	''' ' read the content of a zip file
	''' Dim input As New System.IO.FileStream("x:\test.zip", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
	''' Dim content As Byte() =  New Byte((CInt(input.Length)) - 1) {}
	''' input.Read(content, 0, content.Length)
	''' input.Close()
	''' fileAttach.FileData = content		
	''' 
	''' ' set the proper MIME type for the embedded file
	''' fileAttach.MimeType = "application/x-zip-compressed"
	''' ]]>
	''' </code>
	''' </example>
	''' </summary>
	Public Property MimeType() As String
		Get
			Return pMimeType
		End Get
		Set(ByVal value As String)
			' Unlike File and FileData, the modification date changes only when the MIME type
			' actually changes.
			If pMimeType <> value Then
				pMimeType = value
				lastModified = DateTime.Now
			End If
		End Set
	End Property

	Friend Function GetFileData() As Byte()
		' FileData takes precedence over File. The path is then used only for the name written in
		' /FS.
		If pFileData IsNot Nothing Then
			Return pFileData
		End If

		' The file is read on each save, so the embedded content reflects the file at save time. A
		' missing file throws here, during saving.
		Dim fileStream As New System.IO.FileStream(pFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
		' VB arrays are sized by upper bound, so Length - 1 gives exactly Length bytes, and an
		' empty file gives an empty array. CInt throws OverflowException for lengths above
		' Int32.MaxValue.
		Dim retData As Byte() = New Byte(CInt(Fix(fileStream.Length)) - 1) {}
		fileStream.Read(retData, 0, retData.Length)
		fileStream.Close()

		Return retData
	End Function
#End Region


#Region "Overriding methods"

	''' <exclude/>
	Friend Overrides Sub IncrementObjectCount(ByRef count As Integer)
		' One extra object is counted for the embedded file stream, on top of the annotation
		' itself.
		count += 1
		MyBase.IncrementObjectCount(count)
	End Sub

	''' <exclude/>
	Friend Overrides Sub savePDFObjectToStream(ByVal fileStream As Stream, ByRef objectCount As Integer)
		' The file stream is built and written before the annotation, because the annotation's /FS
		' entry refers to its object number. This path needs page and page.Document.
		pdfFileStream.FileData = GetFileData()
		pdfFileStream.DataIsEncrypted = pCompress
		' The MIME type is written as a PDF name, hence the name encoding.
		pdfFileStream.Subtype = Util.PDFUtil.ToPDFString(pMimeType)
		pdfFileStream.CreationDate = pCreationDate
		pdfFileStream.ModifyDate = lastModified
		pdfFileStream.Document = page.Document
		pdfFileStream.pdf4net_symbol00003(fileStream, objectCount)

		MyBase.savePDFObjectToStream(fileStream, objectCount)

		Dim objectData As New System.Text.StringBuilder()

		Dim rect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, rotate)

		' The name is UTF-16BE with a byte order mark only when NeedUnicode reports it; otherwise
		' EncodeData is used. With only FileData set, File may be empty, and then so is the name.
		Dim fileName As Byte() = If(PdfCore.PdfUtils.IsUnicode(System.IO.Path.GetFileName(pFile)), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & System.IO.Path.GetFileName(pFile)), Util.PDFUtil.StringToAsciiBytes(System.IO.Path.GetFileName(pFile)))
		Dim nameString As String = PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, fileName)

		' The arguments are not in text order: {5}, the flags, is written before the rectangle {1}
		' to {4}. /Name uses the icon's enum member name as the PDF name, so renaming a member
		' changes the output.
		objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /FileAttachment" & vbLf & _
		"/F {5}" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & _
		"/Name /{6}" & vbLf & "/FS <</Type /Filespec /F {7} /EF <</F {8} 0 R>> >>" & vbLf & _
		"/CA {9:0.###}" & vbLf, Me.objectID, rect.LLX, rect.LLY, rect.URX, rect.URY, CInt(flags), Me.pIcon.ToString(), nameString, pdfFileStream.ObjectNumber, opacity / 100)

		' This annotation is associated to a page
		If page IsNot Nothing Then
			objectData.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
		End If

		If caption <> "" Then
			Dim title As String = caption.Replace(vbCrLf, vbCr)
			' CRLF is replaced before LF so that a CRLF pair becomes one CR, not two.
			title = title.Replace(vbLf, vbCr)

			Dim unicodeTitleData As Byte() = If(PdfCore.PdfUtils.IsUnicode(title), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & title), Util.PDFUtil.StringToAsciiBytes(title))
			objectData.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, unicodeTitleData))
		End If

		If contents <> "" Then
			Dim contentsValue As String = contents.Replace(vbCrLf, vbCr)
			contentsValue = contentsValue.Replace(vbLf, vbCr)

			Dim contentsData As Byte() = If(PdfCore.PdfUtils.IsUnicode(contentsValue), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & contentsValue), Util.PDFUtil.StringToAsciiBytes(contentsValue))

			objectData.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, contentsData))
		End If

		If id <> "" AndAlso id IsNot Nothing Then
			Dim tempUnicode As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
			objectData.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, tempUnicode))
		End If

		Dim modDateArray As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
		' /M is written even when no date was set explicitly, because the constructors set
		' lastModified.
		objectData.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, modDateArray))

		If borderColor IsNot Nothing Then
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
		End If

		objectData.Append(">>" & vbLf & "endobj" & vbLf)

		writeStringToStream(fileStream, objectData.ToString())

	End Sub

	''' <exclude/>
	Friend Overrides Sub saveOffsetsToFile(ByVal fileStream As Stream)
		' Offsets are saved in write order: the file stream first, then the annotation.
		pdfFileStream.pdf4net_symbol00004(fileStream)
		MyBase.saveOffsetsToFile(fileStream)
	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
		MyBase.AssignObjectToFirstPage(firstPageID)
		pdfFileStream.AssignObjectToFirstPage(firstPageID)
	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
		' The file stream gets its number before the annotation, matching the order in which the
		' objects are written.
		pdfFileStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
		' Already-written objects are skipped, and so is their file stream.
		If IsSaved(doc.GetSaveSessionID()) Then
			Exit Sub
		End If

		pdfFileStream.FileData = GetFileData()
		pdfFileStream.DataIsEncrypted = pCompress
		pdfFileStream.Subtype = Util.PDFUtil.ToPDFString(pMimeType)
		pdfFileStream.CreationDate = pCreationDate
		pdfFileStream.ModifyDate = lastModified

		' The stream is written through the document passed in. Unlike the older path, assignPage
		' is not called here.
		pdfFileStream.SaveObject(doc, pdfStream)

		MyBase.SaveObject(doc, pdfStream)

		Dim objectData As New System.Text.StringBuilder()

		Dim rect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, rotate)

		Dim fileTitle As String = System.IO.Path.GetFileName(pFile)
		Dim fileName As Byte() = If(PdfCore.PdfUtils.IsUnicode(fileTitle), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & fileTitle), Util.PDFUtil.StringToAsciiBytes(fileTitle))
		Dim fileNameString As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, fileName)

		objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /FileAttachment" & vbLf & _
			"/F {5}" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & _
			"/Name /{6}" & vbLf & "/FS <</Type /Filespec /F {7} /EF <</F {8} 0 R>> >>" & vbLf & _
			"/CA {9:0.###}" & vbLf, Me.objectID, rect.LLX, rect.LLY, rect.URX, rect.URY, CInt(flags), Me.pIcon.ToString(), fileNameString, pdfFileStream.ObjectNumber, opacity / 100)

		' This annotation is associated to a page
		If page IsNot Nothing Then
			objectData.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
		End If

		If caption <> "" Then
			Dim title As String = caption.Replace(vbCrLf, vbCr)
			title = title.Replace(vbLf, vbCr)

			Dim unicodeTitleData As Byte() = If(PdfCore.PdfUtils.IsUnicode(title), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & title), Util.PDFUtil.StringToAsciiBytes(title))
			objectData.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, unicodeTitleData))
		End If

		If contents <> "" Then
			Dim contentsValue As String = contents.Replace(vbCrLf, vbCr)
			contentsValue = contentsValue.Replace(vbLf, vbCr)

			Dim contentsData As Byte() = If(PdfCore.PdfUtils.IsUnicode(contentsValue), System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & contentsValue), Util.PDFUtil.StringToAsciiBytes(contentsValue))

			objectData.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, contentsData))
		End If

		If id <> "" AndAlso id IsNot Nothing Then
			Dim tempUnicode As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & id)
			objectData.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, tempUnicode))
		End If

		Dim modDateArray As Byte() = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
		objectData.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, modDateArray))

		If borderColor IsNot Nothing Then
			objectData.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
		End If

		objectData.Append(">>" & vbLf & "endobj" & vbLf)

		Dim position As Long = pdfStream.Position

		WriteObjectToStream(pdfStream, objectData)

		Dim newPosition As Long = pdfStream.Position
		' This stores the byte length of the annotation object, indexed by its object number.
		doc.UpdateCrossRefList(CInt(Fix(objectID)), newPosition - position)
	End Sub

#End Region

End Class

End Namespace
