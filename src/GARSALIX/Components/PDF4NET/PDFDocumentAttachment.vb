' Describes one file attached to a PDF and writes it out as two objects: an embedded-file stream
' held in embeddedFile and a /Filespec dictionary that points at it. The bytes come from FileData
' when set; otherwise they are read from FileName at write time. Both write paths copy the
' subtype, dates and document into embeddedFile, write it, and then emit the file specification,
' so any property change made before a write reaches the output. AssignObjectID hands the running
' object number to embeddedFile before this object takes its own.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET
	''' <summary>
	''' A publicly visible class through which you can manage document attachments.
	''' </summary>
	<ComVisible(True)> _
	Public Class PDFDocumentAttachment
		Inherits PDFObject

		''' <summary>
		''' Takes priority over _fileName as the attachment content. Nothing means the file named by
		''' _fileName is read when the object is written.
		''' </summary>
		Protected _fileData() As Byte
		Protected _fileName As String = ""
		Protected _mimeType As String = ""
		Protected _description As String = ""

		''' <summary>
		''' Both dates start at construction time. The FileName, FileData, MimeType and Description
		''' setters move _modifyDate forward, while _creationDate only changes through its own
		''' property.
		''' </summary>
		Protected _creationDate As Date
		Protected _modifyDate As Date

		''' <summary>
		''' Needed at write time for its SecurityManager. The collection sets it on Insert and again
		''' around each write.
		''' </summary>
		Protected _document As PDFDocument
		''' <summary>
		''' Created once per attachment and refilled from this object's fields on every write, so it
		''' mirrors the values current at that moment.
		''' </summary>
		Private embeddedFile As Global.pdf4net_symbol00010.PDFEmbeddedFile

#Region "Constructor"

		Public Sub New()
			embeddedFile = New Global.pdf4net_symbol00010.PDFEmbeddedFile
			_creationDate = Date.Now
			_modifyDate = _creationDate
		End Sub

		''' <summary>
		''' Initializes a new instance of the PDFDocumentAttachment class publicly visible in the PDF document.
		''' </summary>
		''' <param name="fileName">The filename of the file to be injected in the PDF document.</param>
		Public Sub New(ByVal fileName As String)
			Me.New()
			_fileName = fileName
		End Sub

		''' <summary>
		''' Initializes a new instance of the PDFDocumentAttachment class publicly visible in the PDF document. 
		''' </summary>
		''' <param name="fileData">The data which constitutes the content of the file is given as a byte array.</param>
		Public Sub New(ByVal fileData() As Byte)
			' The array is kept by reference, so later edits to the caller's array change what
			' gets embedded.
			Me.New()
			_fileData = fileData
		End Sub

#End Region

#Region "Properties"

		Public Property FileName() As String
			Get
				Return _fileName
			End Get
			Set(ByVal value As String)
				' Assigning an equal string returns early, so ModifyDate changes only on a real
				' edit. String.Equals also treats two Nothing values as equal.
				If String.Equals(_fileName, value) Then Return
				_fileName = value
				_modifyDate = Date.Now
			End Set
		End Property

		Public Property FileData() As Byte()
			Get
				Return _fileData
			End Get
			Set(ByVal value() As Byte)
				' Compares references, not contents. Changing bytes inside the same array and
				' assigning it back leaves ModifyDate untouched.
				If _fileData Is value Then Return
				_fileData = value
				_modifyDate = Date.Now
			End Set
		End Property

		Public Property MimeType() As String
			Get
				Return _mimeType
			End Get
			Set(ByVal value As String)
				If String.Equals(_mimeType, value) Then Return
				_mimeType = value
				_modifyDate = Date.Now
			End Set
		End Property

		Public Property Description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				If String.Equals(_description, value) Then Return
				_description = value
				_modifyDate = Date.Now
			End Set
		End Property

		Public Property CreationDate() As Date
			Get
				Return _creationDate
			End Get
			Set(ByVal value As Date)
				' Sets the date directly, with no effect on ModifyDate.
				_creationDate = value
			End Set
		End Property

		Public Property ModifyDate() As Date
			Get
				Return _modifyDate
			End Get
			Set(ByVal value As Date)
				_modifyDate = value
			End Set
		End Property

#End Region

#Region "Internal Functions"
		Friend Property Document() As PDFDocument
			Get
				Return _document
			End Get
			Set(ByVal value As PDFDocument)
				_document = value
			End Set
		End Property

		''' <summary>
		''' Returns the in-memory data when present; otherwise it reads the whole file again on each
		''' call, and the bytes read are not cached in _fileData. A missing or locked file surfaces
		''' as the exception from FileStream.
		''' </summary>
		Private Function GetRawFileData() As Byte()
			Dim rawData() As Byte = _fileData

			If rawData Is Nothing Then
				Using fs As FileStream = New FileStream(_fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
					' ReDim with Length - 1 sizes the array to exactly the file length, e.g. a
					' 10-byte file gives indexes 0 to 9. A file over Integer.MaxValue bytes makes
					' CType throw OverflowException.
					ReDim rawData(CType(fs.Length, Integer) - 1)
					fs.Read(rawData, 0, rawData.Length)
				End Using
			End If

			Return rawData
		End Function

#End Region

#Region "Overriden Methods"
		''' <summary>
		''' The embedded stream object is written first. This file specification points to it by
		''' object number in its /EF entry.
		''' </summary>
		''' <summary>
		''' Sets Document (the name the names dictionary calls it by).
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00001(ByVal document As PDFDocument)
			Me.Document = document
		End Sub

		''' <summary>
		''' Requires _document to be set, since its SecurityManager is read here and handed to
		''' embeddedFile. The collection sets it just before calling and clears it afterwards.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal s As Stream, ByRef bytesWritten As Integer)
			embeddedFile.FileData = GetRawFileData()
			embeddedFile.Subtype = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwh(_mimeType)
			embeddedFile.CreationDate = _creationDate
			embeddedFile.ModifyDate = _modifyDate
			embeddedFile.Document = _document
			embeddedFile.pdf4net_symbol00003(s, bytesWritten)
			MyBase.pdf4net_symbol00003(s, bytesWritten)

			Dim sb As StringBuilder = New StringBuilder()

			GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(_fileData, _document.SecurityManager, CInt(objectID))
			sb.AppendFormat("", objectID)
			Dim sFn As String = ""

			' Keeps only the last path segment, e.g. C:\docs\report.txt becomes report.txt. If
			' GetFileName throws, the unaltered _fileName is used instead.
			Try
				sFn = If(_fileName IsNot Nothing, Path.GetFileName(_fileName), "")
			Catch
				sFn = _fileName
			End Try

			' The file name and the description are each passed through dwd, together with this
			' object's number, before being placed in the dictionary.
			sFn = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(_document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(sFn))

			Dim sDesc As String = If(_description IsNot Nothing, _description, "")
			sDesc = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(_document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00002(sDesc))

			' /EF refers to embeddedFile by its object number, so embeddedFile must already have
			' been numbered by AssignObjectID when this text is built.
			sb.AppendFormat("{0} 0 obj" & vbLf & _
			"<</Type /Filespec /F {1} /Desc {2}" & vbLf & _
			"/EF <</F {3} 0 R>> >>" & vbLf & _
			"endobj" & vbLf, _
			objectID, sFn, sDesc, embeddedFile.ObjectNumber)

			writeStringToStream(s, sb.ToString())
		End Sub

		Friend Overrides Sub pdf4net_symbol00004(ByVal s As Stream)
			embeddedFile.pdf4net_symbol00004(s)
			MyBase.pdf4net_symbol00004(s)
		End Sub

		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Int64, ByVal assignMode As Integer)
			embeddedFile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			' Returns early if this save session already wrote the object, so reaching it from
			' several places writes it only once.
			If IsSaved(doc.GetSaveSessionID()) Then Return

			' Same refresh of embeddedFile as in the stream path. Here, though, the dwd and
			' EncryptBytes calls below take the security manager from doc rather than from
			' _document.
			embeddedFile.FileData = GetRawFileData()
			embeddedFile.Subtype = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwh(_mimeType)
			embeddedFile.CreationDate = _creationDate
			embeddedFile.ModifyDate = _modifyDate
			embeddedFile.Document = _document
			embeddedFile.SaveObject(doc, pdfStream)

			MyBase.SaveObject(doc, pdfStream)

			Dim sb As StringBuilder = New StringBuilder()

			GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(_fileData, doc.SecurityManager, CInt(objectID))
			Dim sFn As String = ""

			Try
				sFn = If(_fileName IsNot Nothing, Path.GetFileName(_fileName), "")
			Catch
				sFn = _fileName
			End Try

			sFn = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(sFn))

			Dim sDesc As String = If(_description IsNot Nothing, _description, "")
			sDesc = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00002(sDesc))

			sb.AppendFormat("{0} 0 obj" & vbLf & _
			"<</Type /Filespec /F {1} /Desc {2}" & vbLf & _
			"/EF <</F {3} 0 R>> >>" & vbLf & _
			"endobj" & vbLf, _
			objectID, sFn, sDesc, embeddedFile.ObjectNumber)

			' The stream position before and after the write gives the object's byte length, which
			' UpdateCrossRefList records under objectID.
			Dim objectStartOffset As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, sb)

			Dim objectEndOffset As Long = pdfStream.Position
			doc.UpdateCrossRefList(objectID, objectEndOffset - objectStartOffset)
		End Sub

#End Region
	End Class
End Namespace
