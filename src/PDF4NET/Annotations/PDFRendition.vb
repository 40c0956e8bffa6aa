Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Annotations

Namespace PDF4NET.Annotations

	''' <summary>
	''' A media rendition (/Type /Rendition /S /MR): the clip to play, embedded in the document,
	''' and how to play it. A rendition action plays it; the embedded file is written as its own
	''' object before the rendition.
	''' </summary>
	Friend Class PDFRendition
		Inherits PDFObject

		Private m_document As PDFDocument
		Private m_title As String = ""
		Private m_show As Boolean
		Private m_duration As Single = -1
		Private m_movie As New PDFMediaClip()
		Private m_embeddedFile As New pdf4net_symbol00010.PDFEmbeddedFile()

		Friend Sub New()
		End Sub

		''' <summary>
		''' The name of the rendition and of its clip (/N).
		''' </summary>
		Friend Property Title() As String
			Get
				Return m_title
			End Get
			Set(ByVal value As String)
				m_title = value
			End Set
		End Property

		''' <summary>
		''' Whether the player shows its controls (/C of the play parameters).
		''' </summary>
		Friend Property Show() As Boolean
			Get
				Return m_show
			End Get
			Set(ByVal value As Boolean)
				m_show = value
			End Set
		End Property

		''' <summary>
		''' Seconds to play from the start of the clip; a negative value plays the whole clip.
		''' </summary>
		Friend Property Duration() As Single
			Get
				Return m_duration
			End Get
			Set(ByVal value As Single)
				m_duration = value
			End Set
		End Property

		Friend ReadOnly Property Movie() As PDFMediaClip
			Get
				Return m_movie
			End Get
		End Property

		Friend Sub SetDocument(ByVal document As PDFDocument)
			m_document = document
		End Sub

		Private ReadOnly Property HasFile() As Boolean
			Get
				Return m_movie.FileSpec.EmbeddedFile IsNot Nothing
			End Get
		End Property

		''' <summary>
		''' Adds to count the objects Save writes: the embedded file, when there is data, and the
		''' rendition.
		''' </summary>
		Friend Sub AssignID(ByRef count As Integer)
			If HasFile Then count += 1
			count += 1
		End Sub

		''' <summary>
		''' The rendition dictionary, with the clip, its file specification and the play
		''' parameters written in it; the embedded file must be numbered already.
		''' </summary>
		Private Function GetDictionary(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager) As String
			Dim number As Integer = CInt(objectID)
			Dim sb As New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Rendition" & vbLf & "/S /MR" & vbLf, objectID)
			If m_title <> "" Then
				sb.AppendFormat("/N {0}" & vbLf, PdfUtils.EncryptString(securityManager, number, 0, PdfCore.PdfUtils.EncodeText(m_title)))
			End If
			sb.Append("/C <</Type /MediaClip /S /MCD")
			If m_movie.ContentType <> "" Then
				sb.AppendFormat(" /CT {0}", PdfUtils.EncryptString(securityManager, number, 0, GARSALIX.Components.PDF4NET.Util.PDFUtil.StringToAsciiBytes(m_movie.ContentType)))
			End If
			' A viewer may copy the clip to a temporary file to play it.
			sb.AppendFormat(" /P <</TF {0}>>", PdfUtils.EncryptString(securityManager, number, 0, GARSALIX.Components.PDF4NET.Util.PDFUtil.StringToAsciiBytes("TEMPACCESS")))
			Dim name As String = PdfUtils.EncryptString(securityManager, number, 0, PdfCore.PdfUtils.EncodeText(m_movie.FileSpecName))
			sb.AppendFormat(" /D <</Type /Filespec /F {0} /UF {0}", name)
			If HasFile Then
				sb.AppendFormat(" /EF <</F {0} 0 R>>", m_embeddedFile.ObjectNumber)
			End If
			sb.Append(">> >>" & vbLf)
			sb.AppendFormat("/P <</Type /MediaPlayParams /BE <</C {0}", If(m_show, "true", "false"))
			If m_duration >= 0 Then
				sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, " /D <</Type /MediaDuration /S /T /T <</Type /Timespan /S /S /V {0:0.###}>> >>", m_duration)
			End If
			sb.Append(">> >>" & vbLf & ">>" & vbLf & "endobj" & vbLf)
			Return sb.ToString()
		End Function

		Private Sub PrepareEmbeddedFile()
			m_embeddedFile.FileData = m_movie.FileSpec.EmbeddedFile
			m_embeddedFile.Subtype = m_movie.FileSpec.EmbeddedFileSubtype
			m_embeddedFile.DataIsEncrypted = True
			m_embeddedFile.CreationDate = DateTime.Now
			m_embeddedFile.ModifyDate = DateTime.Now
		End Sub

		''' <summary>
		''' Writes the embedded file and then the rendition, taking object numbers from
		''' objectNumber.
		''' </summary>
		Friend Overrides Sub Save(ByVal outStream As Stream, ByRef objectNumber As Integer)
			If HasFile Then
				PrepareEmbeddedFile()
				m_embeddedFile.Document = m_document
				m_embeddedFile.pdf4net_symbol00003(outStream, objectNumber)
				m_embeddedFile.Document = Nothing
			End If
			MyBase._SaveObjectInStream(outStream, objectNumber)
			writeStringToStream(outStream, GetDictionary(m_document.SecurityManager))
		End Sub

		Friend Sub SetPositionInFile(ByVal outStream As Stream)
			If HasFile Then m_embeddedFile.pdf4net_symbol00004(outStream)
			MyBase._SaveXReference(outStream)
		End Sub

		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)
			m_embeddedFile.AssignObjectToFirstPage(firstPageID)
		End Sub

		''' <summary>
		''' The embedded file is numbered before the rendition that refers to it.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If HasFile Then m_embeddedFile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			If IsSaved(doc.GetSaveSessionID()) Then Return
			If HasFile Then
				PrepareEmbeddedFile()
				m_embeddedFile.SaveObject(doc, pdfStream)
			End If
			MyBase.SaveObject(doc, pdfStream)

			Dim start As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, GetDictionary(doc.SecurityManager))
			doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
		End Sub
	End Class

	''' <summary>
	''' The clip of a media rendition: its content type, file name and file.
	''' </summary>
	Friend Class PDFMediaClip
		Private m_contentType As String = ""
		Private m_fileSpecName As String = ""
		Private m_fileSpec As New PDFMediaFileSpec()

		''' <summary>
		''' The MIME type of the clip (/CT), such as "video/mpeg".
		''' </summary>
		Friend Property ContentType() As String
			Get
				Return m_contentType
			End Get
			Set(ByVal value As String)
				m_contentType = value
			End Set
		End Property

		''' <summary>
		''' The file name the clip's file specification shows (/F, /UF).
		''' </summary>
		Friend Property FileSpecName() As String
			Get
				Return m_fileSpecName
			End Get
			Set(ByVal value As String)
				m_fileSpecName = value
			End Set
		End Property

		Friend ReadOnly Property FileSpec() As PDFMediaFileSpec
			Get
				Return m_fileSpec
			End Get
		End Property
	End Class

	''' <summary>
	''' The file a media clip embeds: its bytes and the subtype of the embedded file stream, a
	''' MIME type written as a name ("video#2Fmpeg").
	''' </summary>
	Friend Class PDFMediaFileSpec
		Private m_embeddedFile As Byte()
		Private m_embeddedFileSubtype As String = ""

		Friend Property EmbeddedFile() As Byte()
			Get
				Return m_embeddedFile
			End Get
			Set(ByVal value As Byte())
				m_embeddedFile = value
			End Set
		End Property

		Friend Property EmbeddedFileSubtype() As String
			Get
				Return m_embeddedFileSubtype
			End Get
			Set(ByVal value As String)
				m_embeddedFileSubtype = value
			End Set
		End Property
	End Class

End Namespace

Namespace pdf4net

	''' <summary>
	''' The action of a movie annotation: a rendition action that plays the movie, its rendition.
	''' </summary>
	Friend Class MovieAction
		Inherits PDF4NET.Security.PDFRenditionAction
	End Class

End Namespace
