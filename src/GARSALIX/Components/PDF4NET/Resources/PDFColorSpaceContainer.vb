' Builds a dictionary object that maps each separation colour space's colorant name to an indirect
' reference of that colour space. Every save and ID-assignment method visits the child colour
' spaces before handling the container itself. This gives each child its object number and output
' before the dictionary refers to it. The memory-stream path and the document-stream path produce
' the same dictionary text. Only the document-stream path updates the document's cross-reference
' list.
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Resources
	Friend Class PDFColorSpaceContainer
		Inherits PDFObject
		Private m_document As PDFDocument
		Private m_separationColorSpaceCollection As PDFSeparationColorSpaceCollection

		Public Sub New()
			m_separationColorSpaceCollection = New PDFSeparationColorSpaceCollection()
		End Sub

		Friend Property Document() As PDFDocument
			Get
				Return m_document
			End Get
			Set(value As PDFDocument)
				m_document = value
			End Set
		End Property

		Public ReadOnly Property SeparatedColorSpaces() As PDFSeparationColorSpaceCollection
			Get
				Return m_separationColorSpaceCollection
			End Get
		End Property

		''' <summary>
		''' Each child gets this container's document only for the length of its own save, and is
		''' reset to Nothing afterwards.
		''' </summary>
		Friend Overrides Sub SaveObjectToMemoryInternal(pdfMemoryStream As System.IO.Stream, ByRef streamOffset As Integer)
			Dim i = 0
			While i < m_separationColorSpaceCollection.Count
				m_separationColorSpaceCollection(i).Document = m_document
				m_separationColorSpaceCollection(i).SaveObjectToMemoryInternal(pdfMemoryStream, streamOffset)
				m_separationColorSpaceCollection(i).Document = Nothing
				i += 1
			End While

			' The base call runs after the children are written.
			MyBase.SaveObjectToMemoryInternal(pdfMemoryStream, streamOffset)

			Dim sb = New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<", objectID)

			For i = 0 To m_separationColorSpaceCollection.Count - 1
				' Each entry is written as "/name N 0 R". For example, a colorant whose object
				' number is 12 gives "/name 12 0 R".
				sb.AppendFormat("/{0} {1} 0 R" & ControlChars.Lf, PdfUtils.PdfStringUtil.ConvertName(m_separationColorSpaceCollection(i).Colorant), DirectCast(m_separationColorSpaceCollection(i), PDFBaseObject).ObjectNumber)
			Next

			sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' Save object to stream
			writeStringToStream(pdfMemoryStream, sb.ToString())
		End Sub

		Friend Overrides Sub SaveObjectToStreamInternal(pdfStream As System.IO.Stream)
			For i = 0 To m_separationColorSpaceCollection.Count - 1
				' Children are streamed before the container.
				m_separationColorSpaceCollection(i).SaveObjectToStreamInternal(pdfStream)
			Next

			MyBase.SaveObjectToStreamInternal(pdfStream)
		End Sub
		Protected Friend Overrides Sub AssignObjectToFirstPage(firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)

			For i = 0 To m_separationColorSpaceCollection.Count - 1
				' The first-page page ID is passed on to every child, so they are classified the
				' same way as the container.
				m_separationColorSpaceCollection(i).AssignObjectToFirstPage(firstPageID)
			Next
		End Sub
		Protected Friend Overrides Sub AssignObjectID(saveSessionID As Integer, ByRef pdfObjectID As Long, assignMode As Integer)
			Dim assign As Boolean
			' With assignMode 0 every object is assigned. With mode 1 only first-page objects are
			' assigned, and with mode 2 only the others. For example, under mode 1 a container
			' that is not a first-page object skips its children and only reaches the base call.
			assign = (assignMode = 0 OrElse (assignMode = 1 AndAlso IsFirstPageObject(saveSessionID)) OrElse (assignMode = 2 AndAlso Not IsFirstPageObject(saveSessionID)))

			' Children draw numbers from the shared ByRef counter before the base call numbers the
			' container. The session check stops them being renumbered twice in one session.
			If assign AndAlso assignSessionID <> saveSessionID Then
				For i = 0 To m_separationColorSpaceCollection.Count - 1
					m_separationColorSpaceCollection(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(doc As PDFDocument, pdfStream As System.IO.Stream)
			If IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If

			Dim i = 0

			While i < m_separationColorSpaceCollection.Count
				m_separationColorSpaceCollection(i).SaveObject(doc, pdfStream)
				i += 1
			End While

			MyBase.SaveObject(doc, pdfStream)
			Dim sb = New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<", objectID)

			For i = 0 To m_separationColorSpaceCollection.Count - 1
				sb.AppendFormat("/{0} {1} 0 R" & ControlChars.Lf, PdfUtils.PdfStringUtil.ConvertName(m_separationColorSpaceCollection(i).Colorant), DirectCast(m_separationColorSpaceCollection(i), PDFBaseObject).ObjectNumber)
			Next

			sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			' The length is measured from the stream positions and recorded under objectID.
			Dim offset = pdfStream.Position

			WriteObjectToStream(pdfStream, sb)

			Dim length = pdfStream.Position - offset
			doc.UpdateCrossRefList(objectID, length)

		End Sub

	End Class
End Namespace
