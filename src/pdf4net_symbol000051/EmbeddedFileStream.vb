' Holds the bytes and dictionary entries of an embedded file and writes them as a PDF stream
' object of type /EmbeddedFile. Both writers first encrypt the data through a security manager,
' then emit optional /Subtype, /Filter and /DL entries, a /Length of the bytes actually written,
' and the stream body. pdf4net_symbol00003 writes to a raw stream once per stream, while
' SaveObject writes once per save session and records the object's byte length in the
' cross-reference list.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol000051
Friend Class EmbeddedFileStream
Inherits PDFImportedObject

	''' <summary>
	''' Written to the body as stored apart from encryption; neither writer applies a filter itself.
	''' </summary>
	Private m_StreamData As Byte()
	Private m_StreamFilter As String = ""
	''' <summary>
	''' -1 means the /DL entry is left out.
	''' </summary>
	Private m_StreamDecodeParms As Integer = -1
	Private m_subtype As String = ""
	Private m_creationDate As String = ""
	Private m_modifiedDate As String = ""

	Public Property StreamData As Byte()
		Get
			Return m_StreamData
		End Get
		Set(ByVal value As Byte())
			m_StreamData = value
		End Set
	End Property

	Public Property StreamFilter As String
		Get
			Return m_StreamFilter
		End Get
		Set(ByVal value As String)
			m_StreamFilter = value
		End Set
	End Property

	Public Property StreamDecodeParms As Integer
		Get
			Return m_StreamDecodeParms
		End Get
		Set(ByVal value As Integer)
			m_StreamDecodeParms = value
		End Set
	End Property

	Public Property Subtype As String
		Get
			Return m_subtype
		End Get
		Set(ByVal value As String)
			m_subtype = value
		End Set
	End Property

	Public Property CreationDate As String
		Get
			Return m_creationDate
		End Get
		Set(ByVal value As String)
			m_creationDate = value
		End Set
	End Property

	Public Property ModifiedDate As String
		Get
			Return m_modifiedDate
		End Get
		Set(ByVal value As String)
			m_modifiedDate = value
		End Set
	End Property

	Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectCount As Integer)
		If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return
		MyBase.pdf4net_symbol00003(stream, objectCount)
		Dim sb As New StringBuilder
		Dim data As Byte() = Me.m_StreamData
		If data IsNot Nothing Then
			' Encryption is keyed by this object's number with generation 0 and happens before
			' /Length is computed, so the length counts encrypted bytes.
			data = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(document.SecurityManager, CInt(Me.objectID), 0, data)
		End If
		sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<</Type /EmbeddedFile" & ChrW(10), Me.objectID)
		If Me.m_subtype <> "" Then
			sb.AppendFormat("/Subtype {0}" & ChrW(10), Me.m_subtype)
		End If
		If Me.m_StreamFilter <> "" Then
			sb.AppendFormat("/Filter {0}" & ChrW(10), Me.m_StreamFilter)
		End If
		' With no data the object still gets its header, Length 0 and an empty body between stream
		' and endstream.
		If data IsNot Nothing Then
			sb.AppendFormat("/Length {0}" & ChrW(10), data.Length)
		Else
			sb.Append("/Length 0" & ChrW(10))
		End If
		If Me.m_StreamDecodeParms <> -1 Then
			sb.AppendFormat("/DL {0}" & ChrW(10), Me.m_StreamDecodeParms)
		End If
		sb.Append(">>" & ChrW(10) & "stream" & ChrW(10))
		Me.writeStringToStream(stream, sb.ToString)
		If data IsNot Nothing Then
			stream.Write(data, 0, data.Length)
		End If
		Me.writeStringToStream(stream, ChrW(10) & "endstream" & ChrW(10) & "endobj" & ChrW(10))
	End Sub


	''' <summary>
	''' Same layout as pdf4net_symbol00003, but encryption uses the passed document's security
	''' manager.
	''' </summary>
	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
		If Me.IsSaved(doc.GetSaveSessionID()) Then Return
		MyBase.SaveObject(doc, pdfStream)

		Dim data As Byte() = Me.m_StreamData
		If data IsNot Nothing Then
			data = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(Me.objectID), 0, data)
		End If

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<</Type /EmbeddedFile" & ChrW(10), Me.objectID)
		If Me.m_subtype <> "" Then
			sb.AppendFormat("/Subtype {0}" & ChrW(10), Me.m_subtype)
		End If
		If Me.m_StreamFilter <> "" Then
			sb.AppendFormat("/Filter {0}" & ChrW(10), Me.m_StreamFilter)
		End If
		If data IsNot Nothing Then
			sb.AppendFormat("/Length {0}" & ChrW(10), data.Length)
		Else
			sb.Append("/Length 0" & ChrW(10))
		End If
		If Me.m_StreamDecodeParms <> -1 Then
			sb.AppendFormat("/DL {0}" & ChrW(10), Me.m_StreamDecodeParms)
		End If
		sb.Append(">>" & ChrW(10) & "stream" & ChrW(10))
		' startPos is taken after the header is built but before anything is written, so the
		' recorded size spans header, data and trailer, e.g. 70 + 100 + 18 = 188 bytes.
		Dim startPos As Long = pdfStream.Position
		Me.WriteObjectToStream(pdfStream, sb)
		If Me.m_StreamData IsNot Nothing Then
			pdfStream.Write(data, 0, data.Length)
		End If
		Me.WriteObjectToStream(pdfStream, ChrW(10) & "endstream" & ChrW(10) & "endobj" & ChrW(10))

		Dim endPos As Long = pdfStream.Position
		doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
	End Sub

End Class
End Namespace
