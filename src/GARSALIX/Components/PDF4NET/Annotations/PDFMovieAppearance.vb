Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET

Namespace PdfStreams

	''' <summary>
	''' A stream object of the movie annotation's appearance: a form XObject with its resources,
	''' or a stand-in for an object written elsewhere (the poster image), known by its number.
	''' </summary>
	Friend Class PDFStream
		Inherits PDFObject

		Private m_data As Byte() = New Byte() {}
		Private m_external As Boolean

		Friend Sub New()
		End Sub

		Friend Property BBox() As String = ""
		Friend Property Subtype() As String = ""
		Friend Property Matrix() As String = ""

		''' <summary>
		''' The filter the data is already encoded with ("/DCTDecode"); "" for plain data.
		''' </summary>
		Friend Property Filter() As String = ""

		Friend Property Resources() As PDFResources

		''' <summary>
		''' The document the stream is written for by WriteToStream.
		''' </summary>
		Friend Property Document() As PDFDocument

		''' <summary>
		''' The size of the form, when the stream is the poster's content.
		''' </summary>
		Friend Property Width() As Single
		Friend Property Height() As Single

		''' <summary>
		''' Whether the data is written as it is, without Flate compression.
		''' </summary>
		Friend Property DoNotCompress() As Boolean

		''' <summary>
		''' Whether the cross-reference entry of the object the stream stands for is written
		''' already.
		''' </summary>
		Friend Property HasOffset() As Boolean

		Friend Sub SetData(ByVal data As Byte())
			m_data = data
		End Sub

		''' <summary>
		''' The number of the object; setting it makes the stream stand for that object, which is
		''' written elsewhere.
		''' </summary>
		Friend Property ObjNum() As Integer
			Get
				Return CInt(objectID)
			End Get
			Set(ByVal value As Integer)
				objectID = value
				m_external = True
			End Set
		End Property

		Private Function GetReferences() As ArrayList
			Dim result As New ArrayList()
			If Resources IsNot Nothing AndAlso Resources.StreamList IsNot Nothing Then
				For Each entry As PdfDictionaries.PDFDictionaryEntry In Resources.StreamList
					If entry.Value IsNot Nothing Then result.Add(entry.Value)
				Next
			End If
			Return result
		End Function

		''' <summary>
		''' The stream object: dictionary and data, Flate-compressed unless DoNotCompress or
		''' already filtered, and encrypted for the object when the document is.
		''' </summary>
		Private Function GetObjectBytes(ByVal doc As PDFDocument) As Byte()
			Dim data As Byte() = m_data
			Dim filter As String = Filter
			If Not DoNotCompress AndAlso filter = "" Then
				data = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(data, doc.SecurityManager, CInt(objectID))
				filter = "/FlateDecode"
			Else
				data = GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, data)
			End If
			Dim sb As New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
			If Subtype <> "" Then sb.AppendFormat("/Type /XObject" & vbLf & "/Subtype {0}" & vbLf, Subtype)
			If BBox <> "" Then sb.AppendFormat("/BBox {0}" & vbLf, BBox)
			If Matrix <> "" Then sb.AppendFormat("/Matrix {0}" & vbLf, Matrix)
			If Resources IsNot Nothing Then sb.Append(Resources.GetDictionary())
			If filter <> "" Then sb.AppendFormat("/Filter {0}" & vbLf, filter)
			sb.AppendFormat("/Length {0}" & vbLf & ">>" & vbLf & "stream" & vbLf, data.Length)
			Dim result As New MemoryStream()
			Dim head As Byte() = Encoding.ASCII.GetBytes(sb.ToString())
			result.Write(head, 0, head.Length)
			result.Write(data, 0, data.Length)
			Dim tail As Byte() = Encoding.ASCII.GetBytes(vbLf & "endstream" & vbLf & "endobj" & vbLf)
			result.Write(tail, 0, tail.Length)
			Return result.ToArray()
		End Function

		''' <summary>
		''' Writes the streams the resources name, then this one, taking numbers from
		''' objectNumber; a stand-in writes nothing, and each stream is written once to a stream.
		''' </summary>
		Friend Overrides Sub WriteToStream(ByVal outStream As Stream, ByRef objectNumber As Integer)
			If m_external OrElse (isObjectSaved AndAlso lastSaveObjectStream Is outStream) Then Return
			For Each reference As PDFStream In GetReferences()
				reference.Document = Document
				reference.WriteToStream(outStream, objectNumber)
			Next
			MyBase._SaveObjectInStream(outStream, objectNumber)
			isObjectSaved = True
			lastSaveObjectStream = outStream
			Dim bytes As Byte() = GetObjectBytes(Document)
			outStream.Write(bytes, 0, bytes.Length)
		End Sub

		Friend Overrides Sub WriteToStream(ByVal outStream As Stream)
			If m_external OrElse HasOffset OrElse (isXrefSaved AndAlso lastSaveXrefStream Is outStream) Then Return
			For Each reference As PDFStream In GetReferences()
				reference.WriteToStream(outStream)
			Next
			MyBase._SaveXReference(outStream)
			isXrefSaved = True
			lastSaveXrefStream = outStream
		End Sub

		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			If m_external Then Return
			MyBase.AssignObjectToFirstPage(firstPageID)
			For Each reference As PDFStream In GetReferences()
				reference.AssignObjectToFirstPage(firstPageID)
			Next
		End Sub

		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If m_external Then Return
			For Each reference As PDFStream In GetReferences()
				reference.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			If m_external OrElse IsSaved(doc.GetSaveSessionID()) Then Return
			For Each reference As PDFStream In GetReferences()
				reference.SaveObject(doc, pdfStream)
			Next
			MyBase.SaveObject(doc, pdfStream)
			Dim bytes As Byte() = GetObjectBytes(doc)
			pdfStream.Write(bytes, 0, bytes.Length)
			doc.UpdateCrossRefList(objectID, bytes.Length)
		End Sub
	End Class

	''' <summary>
	''' The resources of a form: its procedure sets and the XObjects it draws, by name.
	''' </summary>
	Friend Class PDFResources
		Friend Property ProcSet() As String = ""

		''' <summary>
		''' PDFDictionaryEntry items: the name of an XObject and the stream it stands for.
		''' </summary>
		Friend Property StreamList() As ArrayList

		Friend Function GetDictionary() As String
			Dim sb As New StringBuilder("/Resources <<")
			If ProcSet <> "" Then sb.AppendFormat(" /ProcSet {0}", ProcSet)
			If StreamList IsNot Nothing AndAlso StreamList.Count > 0 Then
				sb.Append(" /XObject <<")
				For Each entry As PdfDictionaries.PDFDictionaryEntry In StreamList
					sb.AppendFormat(" {0} {1} 0 R", entry.Option, entry.Value.ObjNum)
				Next
				sb.Append(" >>")
			End If
			sb.Append(" >>" & vbLf)
			Return sb.ToString()
		End Function
	End Class

End Namespace

Namespace PdfDictionaries

	''' <summary>
	''' An entry of a resource dictionary: a name (Option, with its slash) and the stream.
	''' </summary>
	Friend Class PDFDictionaryEntry
		Friend Property [Option]() As String = ""
		Friend Property Value() As PdfStreams.PDFStream
	End Class

	''' <summary>
	''' The appearance characteristics (/MK) of a movie annotation: the form that draws the
	''' poster as its icon (/I).
	''' </summary>
	Friend Class PDFAppearanceCharacteristics
		Inherits PdfAppearances.PDFAppearance

		Friend Sub New()
			MyBase.New("/I")
		End Sub

		Friend Property FormStream() As PdfStreams.PDFStream
			Get
				Return Form
			End Get
			Set(ByVal value As PdfStreams.PDFStream)
				Form = value
			End Set
		End Property
	End Class

End Namespace

Namespace PdfAppearances

	''' <summary>
	''' The appearance dictionary (/AP) of a movie annotation: its normal appearance (/N), a form
	''' that draws the poster at the annotation's size. The form is written before the
	''' dictionary that refers to it.
	''' </summary>
	Friend Class PDFAppearance
		Inherits PDFObject

		Private ReadOnly m_key As String
		Protected Form As PdfStreams.PDFStream

		Friend Sub New()
			Me.New("/N")
		End Sub

		Protected Sub New(ByVal key As String)
			m_key = key
		End Sub

		Friend Property Document() As PDFDocument

		Friend Sub SetStream(ByVal form As PdfStreams.PDFStream)
			Me.Form = form
		End Sub

		Private Function GetDictionary() As String
			Dim sb As New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)
			If Form IsNot Nothing Then sb.AppendFormat(" {0} {1} 0 R", m_key, Form.ObjNum)
			sb.Append(" >>" & vbLf & "endobj" & vbLf)
			Return sb.ToString()
		End Function

		Friend Overrides Sub WriteToStream(ByVal outStream As Stream, ByRef objectNumber As Integer)
			If Form IsNot Nothing Then
				Form.Document = Document
				Form.WriteToStream(outStream, objectNumber)
			End If
			MyBase._SaveObjectInStream(outStream, objectNumber)
			writeStringToStream(outStream, GetDictionary())
		End Sub

		Friend Sub UpdateStreamOffsets(ByVal outStream As Stream)
			If Form IsNot Nothing Then Form.WriteToStream(outStream)
			MyBase._SaveXReference(outStream)
		End Sub

		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)
			If Form IsNot Nothing Then Form.AssignObjectToFirstPage(firstPageID)
		End Sub

		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If Form IsNot Nothing Then Form.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			If IsSaved(doc.GetSaveSessionID()) Then Return
			If Form IsNot Nothing Then Form.SaveObject(doc, pdfStream)
			MyBase.SaveObject(doc, pdfStream)
			Dim start As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, GetDictionary())
			doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
		End Sub
	End Class

End Namespace
