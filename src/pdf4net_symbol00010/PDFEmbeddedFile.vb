' Writes a file's bytes as a PDF stream object whose dictionary carries an optional /Subtype, the
' processed length, the original length, and the creation and modification dates. The owning
' attachment fills FileData, Subtype, the dates and Document before each write. Two paths produce
' the same output: pdf4net_symbol00003 writes to a stream and needs Document set, while SaveObject
' takes the document from its argument and records the object's byte length in the cross-reference
' list.
Imports System.IO
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00010
	Friend Class PDFEmbeddedFile
		Inherits PDFObject

		Protected _fileData() As Byte
		''' <summary>
		''' Selects which EncryptBytes overload prepares the data and whether /Filter /FlateDecode
		''' is declared.
		''' </summary>
		Protected _dataIsEncrypted As Boolean
		Protected _creationDate As DateTime
		Protected _modifyDate As DateTime
		Protected _document As PDFDocument
		''' <summary>
		''' An empty value leaves the /Subtype entry out altogether.
		''' </summary>
		Protected _subtype As String = ""

#Region "Constructor"

		Public Sub New()
		End Sub

#End Region

		Public Property FileData() As Byte()
			Get
				Return _fileData
			End Get
			Set(ByVal value() As Byte)
				_fileData = value
			End Set
		End Property

		Public Property DataIsEncrypted() As Boolean
			Get
				Return _dataIsEncrypted
			End Get
			Set(ByVal value As Boolean)
				_dataIsEncrypted = value
			End Set
		End Property

		Public Property Subtype() As String
			Get
				Return _subtype
			End Get
			Set(ByVal value As String)
				_subtype = value
			End Set
		End Property

		Public Property CreationDate() As DateTime
			Get
				Return _creationDate
			End Get
			Set(ByVal value As DateTime)
				_creationDate = value
			End Set
		End Property

		Public Property ModifyDate() As DateTime
			Get
				Return _modifyDate
			End Get
			Set(ByVal value As DateTime)
				_modifyDate = value
			End Set
		End Property

		Friend Property Document() As PDFDocument
			Get
				Return _document
			End Get
			Set(ByVal value As PDFDocument)
				_document = value
			End Set
		End Property

		Friend Overrides Sub pdf4net_symbol00003(ByVal s As Stream, ByRef bytesWritten As Integer)
			MyBase.pdf4net_symbol00003(s, bytesWritten)

			Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

			Dim fileDataStr() As Byte = Nothing

			' _document must be set here, because its SecurityManager is read in both branches.
			' The result is the byte sequence actually placed in the stream body.
			If _dataIsEncrypted Then
				fileDataStr = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(_fileData, _document.SecurityManager, CInt(objectID))
			Else
				fileDataStr = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(_document.SecurityManager, CInt(objectID), 0, _fileData)
			End If

			sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

			If Not String.Equals(_subtype, "") Then
				sb.AppendFormat("/Subtype /{0}" & vbLf, _subtype)
			End If

			' A Nothing result means there is no data to write, so the dictionary declares zero
			' length and the stream body stays empty.
			If Not fileDataStr Is Nothing Then
				Dim cDateStr As String = PdfCore.PdfUtils.FormatPdfDate(_creationDate)
				Dim mDateStr As String = PdfCore.PdfUtils.FormatPdfDate(_modifyDate)
				' Each date is formatted by FormatPdfDate and then passed through dwd with the
				' object number, like the names and descriptions written by the attachment.
				Dim cDateEnc As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(_document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(cDateStr))
				Dim mDateEnc As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(_document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(mDateStr))

				If (_dataIsEncrypted) Then
					sb.Append("/Filter /FlateDecode" & vbLf)
				End If

				' /Length counts the processed bytes, while /DL and /Size both give
				' _fileData.Length, so they differ whenever processing changes the size. For
				' example, 1000 raw bytes that come back as 400 give /Length 400 and /DL 1000.
				sb.AppendFormat("/Length {0}" & vbLf & "/DL {1}" & vbLf & "/Params<</Size {1} /CreationDate {2} /ModDate {3}>>" & vbLf, _
				fileDataStr.Length, _fileData.Length, cDateEnc, mDateEnc)
			Else
				sb.Append("/Length 0" & vbLf & "/DL 0" & vbLf)
			End If

			sb.Append(">>" & vbLf & "stream" & vbLf)

			writeStringToStream(s, sb.ToString())

			If Not fileDataStr Is Nothing Then
				s.Write(fileDataStr, 0, fileDataStr.Length)
			End If

			' endstream follows a line feed even when the body is empty.
			writeStringToStream(s, vbLf & "endstream" & vbLf & "endobj" & vbLf)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			' Written only once per save session.
			If IsSaved(doc.GetSaveSessionID()) Then Return

			MyBase.SaveObject(doc, pdfStream)

			Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

			Dim fileDataStr() As Byte = Nothing

			If _dataIsEncrypted Then
				fileDataStr = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(_fileData, doc.SecurityManager, CInt(objectID))
			Else
				fileDataStr = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, _fileData)
			End If

			sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

			If Not String.Equals(_subtype, "") Then
				sb.AppendFormat("/Subtype /{0}" & vbLf, _subtype)
			End If

			If Not fileDataStr Is Nothing Then
				Dim cDateStr As String = PdfCore.PdfUtils.FormatPdfDate(_creationDate)
				Dim mDateStr As String = PdfCore.PdfUtils.FormatPdfDate(_modifyDate)
				Dim cDateEnc As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(cDateStr))
				Dim mDateEnc As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(mDateStr))

				If (_dataIsEncrypted) Then
					sb.Append("/Filter /FlateDecode" & vbLf)
				End If

				sb.AppendFormat("/Length {0}" & vbLf & "/DL {1}" & vbLf & "/Params<</Size {1} /CreationDate {2} /ModDate {3}>>" & vbLf, _
				fileDataStr.Length, _fileData.Length, cDateEnc, mDateEnc)
			Else
				sb.Append("/Length 0" & vbLf & "/DL 0" & vbLf)
			End If

			sb.Append(">>" & vbLf & "stream" & vbLf)

			' The start is taken before the dictionary and the end after endobj, so the recorded
			' length covers the whole object, including the data bytes.
			Dim objectStartOffset As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, sb)

			If Not fileDataStr Is Nothing Then
				pdfStream.Write(fileDataStr, 0, fileDataStr.Length)
			End If

			WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
			Dim objectEndOffset As Long = pdfStream.Position

			doc.UpdateCrossRefList(objectID, objectEndOffset - objectStartOffset)

		End Sub
	End Class
End Namespace
