' Writes a raw byte buffer as a PDF stream object: a header dictionary giving the byte length,
' then the bytes, then the endstream/endobj trailer. There are two write paths. The overridden
' pdf4net_symbol00003 writes using the Document property. SaveObject takes the document as an
' argument, skips objects already saved in the current session and records the written size in the
' document's cross-reference list. Both paths replace Content with the bytes returned by
' EncryptBytes before writing, so Content must be set first and holds those returned bytes
' afterwards.
Imports GARSALIX.Components.PDF4NET
Imports System.Text
Imports System.IO


Namespace pdf4net_symbol00003
	Friend Class RawContentStreamObject
		Inherits PDFObject
		''' <summary>
		''' Document object
		''' </summary>
		Private m_document As PDFDocument
		''' <summary>
		''' Content bytes
		''' </summary>
		Private m_content() As Byte

		''' <summary>
		''' Initialize class
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Document object
		''' </summary>
		Friend Property Document() As PDFDocument
			Get
				Return m_document
			End Get
			Set(ByVal value As PDFDocument)
				m_document = value
			End Set
		End Property

		''' <summary>
		''' Content bytes
		''' </summary>
		Public Property Content() As Byte()
			Get
				Return m_content
			End Get
			Set(ByVal value As Byte())
				m_content = value
			End Set
		End Property

		''' <summary>
		''' Document must be set before this runs, because m_document is read without a check.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
			MyBase.pdf4net_symbol00003(outputStream, objID)
			Dim endObjectString As String = String.Concat(ChrW(10), "endstream", ChrW(10), "endobj", ChrW(10))
			Dim streamDictionary As New StringBuilder()
			' /Length is taken after EncryptBytes returns, so it matches the bytes actually
			' written; for example, a 100-byte buffer returned as 112 bytes is declared as /Length
			' 112.
			If m_document.UseCompression Then
				m_content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(m_content, m_document.SecurityManager, CInt(objectID))
				streamDictionary.AppendFormat((String.Concat("{0} 0 obj", ChrW(10), "<<", ChrW(10), "/Length {1}", ChrW(10), "/Filter /FlateDecode", ChrW(10), ">>", ChrW(10), "stream", ChrW(10))), objectID, m_content.Length)
			Else
				m_content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(m_document.SecurityManager, CInt(objectID), 0, m_content)
				streamDictionary.AppendFormat((String.Concat("{0} 0 obj", ChrW(10), "<<", ChrW(10), "/Length {1}", ChrW(10), ">>", ChrW(10), "stream", ChrW(10))), objectID, m_content.Length)
			End If
			writeStringToStream(outputStream, streamDictionary.ToString())
			outputStream.Write(m_content, 0, m_content.Length)
			writeStringToStream(outputStream, endObjectString)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			' Returning early here means an object reached more than once during one save session
			' is written only once.
			If IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If
			MyBase.SaveObject(doc, pdfStream)
			Dim endObjectString As String = String.Concat(ChrW(10), "endstream", ChrW(10), "endobj", ChrW(10))
			Dim streamDictionary As New StringBuilder()
			' The branching matches pdf4net_symbol00003, but here the filter is written as the
			' array [/FlateDecode].
			If doc.UseCompression Then
				m_content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(m_content, doc.SecurityManager, CInt(objectID))
				streamDictionary.AppendFormat((String.Concat("{0} 0 obj", ChrW(10), "<<", ChrW(10), "/Length {1}", ChrW(10), "/Filter [/FlateDecode]", ChrW(10), ">>", ChrW(10), "stream", ChrW(10))), objectID, m_content.Length)
			Else
				m_content = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, m_content)
				streamDictionary.AppendFormat((String.Concat("{0} 0 obj", ChrW(10), "<<", ChrW(10), "/Length {1}", ChrW(10), ">>", ChrW(10), "stream", ChrW(10))), objectID, m_content.Length)
			End If
			' Position is captured before the header, so the size passed to UpdateCrossRefList
			' covers the header, the bytes and the trailer. The stream's Position must therefore
			' be readable.
			Dim start As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, streamDictionary)
			pdfStream.Write(m_content, 0, m_content.Length)
			WriteObjectToStream(pdfStream, endObjectString)

			Dim [end] As Long = pdfStream.Position
			doc.UpdateCrossRefList(objectID, [end] - start)
		End Sub
	End Class
End Namespace
