' Holds the ordered list of a document's attachments and writes them out, followed by one names
' object whose /Names array pairs a generated key with each attachment's object reference. Insert
' hands the collection's document to each attachment. Both write paths emit every attachment
' before the collection's own object, and AssignObjectID numbers the attachments before the
' collection. The collection is its own enumerator, with the cursor kept in enumeratorIndex.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET
	''' <summary>
	''' A publicly visible class through which you can manage document attachments.
	''' </summary>
	<ComVisible(True)> _
	Public NotInheritable Class PDFDocumentAttachmentCollection
		Inherits PDFObject
		Implements IEnumerator, IEnumerable

		Private _document As PDFDocument
		''' <summary>
		''' A value of -1 means before the first item. The index is shared by every enumeration,
		''' because GetEnumerator returns the collection itself and resets it.
		''' </summary>
		Private enumeratorIndex As Integer = -1
		Private attachmentsList As ArrayList = New ArrayList()

#Region "Constructor"

		''' <summary>
		''' Initializes a new instance of the PDFDocumentAttachmentCollection class.
		''' </summary>
		Friend Sub New(ByVal document As PDFDocument)
			_document = document
		End Sub

#End Region

#Region "Properties"

		Friend Property Document() As PDFDocument
			Get
				Return _document
			End Get
			Set(ByVal value As PDFDocument)
				_document = value
			End Set
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return attachmentsList.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As PDFDocumentAttachment
			Get
				' Checks the range here so callers get an ArgumentOutOfRangeException naming the
				' index. For example, index 3 on a 3-item list fails.
				If index < 0 OrElse index >= attachmentsList.Count Then
					Throw New ArgumentOutOfRangeException("Index", index, "The index for the document attachment you are trying to access is out of range.")
				End If
				Return DirectCast(attachmentsList(index), PDFDocumentAttachment)
			End Get
		End Property
#End Region

#Region "Properties implementing IEnumerable"

		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				' Valid only after MoveNext has returned True. At -1 the ArrayList indexer throws.
				Return attachmentsList(enumeratorIndex)
			End Get
		End Property

		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			enumeratorIndex += 1
			' Resetting on exhaustion lets the next loop start from the beginning without an
			' explicit Reset call.
			If enumeratorIndex >= attachmentsList.Count Then
				Reset()
				Return False
			End If
			Return True
		End Function

		Public Sub Reset() Implements IEnumerator.Reset
			enumeratorIndex = -1
		End Sub

		Public Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Reset()
			Return Me
		End Function

#End Region

#Region "Add, Insert, Remove, RemoveAt, Clear Methods"

		''' <summary>
		''' Adds a publicly visible class through which you can manage document attachments.
		''' </summary>
		Public Sub Add(ByVal attachment As PDFDocumentAttachment)
			' Appending is done as an insert at Count, so Add goes through the same document
			' assignment as Insert.
			Insert(attachmentsList.Count, attachment)
		End Sub

		Public Sub Insert(ByVal index As Integer, ByVal attachment As PDFDocumentAttachment)
			' Every attachment entering the collection receives its document here. RemoveAt,
			' Remove and Clear leave that reference in place.
			attachment.Document = _document
			attachmentsList.Insert(index, attachment)
		End Sub

		''' <summary>
		''' Removes the publicly visible class at the specified index.
		''' </summary>
		Public Sub RemoveAt(ByVal index As Integer)
			attachmentsList.RemoveAt(index)
		End Sub

		Public Sub Remove(ByVal attachment As PDFDocumentAttachment)
			attachmentsList.Remove(attachment)
		End Sub

		Public Sub Clear()
			attachmentsList.Clear()
		End Sub

#End Region

#Region "Internal Methods - Overriden"
		Friend Sub WriteObject(ByVal s As Stream, ByRef bytesWritten As Integer)
			' Skips the write when the base class flags this object as already written to the same
			' stream.
			If isObjectSaved AndAlso lastSaveObjectStream Is s Then Return

			Dim rand As New Random()
			' With no attachments the array has length zero, and the names object is written with
			' an empty /Names array.
			Dim namesArray(attachmentsList.Count - 1) As String
			Dim i As Integer

			For i = 0 To attachmentsList.Count - 1
				' Each key is a random number below 1000 printed with four integer digits, e.g.
				' 0.4213 gives 0421.300000. The zero padding makes text order match numeric order.
				namesArray(i) = (1000 * rand.NextDouble()).ToString("0000.000000", Globalization.CultureInfo.InvariantCulture)
			Next

			' Sorted so the keys appear in ascending order. Keys are paired with attachments by
			' position only, so an attachment's key can differ between writes.
			Array.Sort(namesArray)

			Dim attachEntry As PDFDocumentAttachment
			For i = 0 To attachmentsList.Count - 1
				attachEntry = Item(i)
				' Document is set only for the duration of this write and is cleared afterwards.
				attachEntry.Document = _document
				attachEntry.pdf4net_symbol00003(s, bytesWritten)
				attachEntry.Document = Nothing
			Next

			MyBase.pdf4net_symbol00003(s, bytesWritten)

			Dim sb As StringBuilder = New StringBuilder()
			Dim enc As Encoding = Encoding.GetEncoding("windows-1252")

			sb.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)
			sb.Append("/Names [")
			Dim nameMD5 As String

			For i = 0 To attachmentsList.Count - 1
				Dim currentName() As Byte = enc.GetBytes(namesArray(i))
				' Each key is converted to windows-1252 bytes and passed through dwd with the
				' collection's object number before being written next to the attachment's
				' reference.
				nameMD5 = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(_document.SecurityManager, CInt(objectID), 0, currentName)
				sb.AppendFormat("{0} {1} 0 R " & vbLf, nameMD5, Item(i).ObjectNumber)
				' Adds a blank line after entries 5, 10, 15 and so on. Entry 0 is excluded by the
				' second test.
				If (i Mod 5 = 0) AndAlso (i <> 0) Then sb.Append(vbLf)
			Next

			sb.Append("]" & vbLf & ">>" & vbLf & "endobj" & vbLf)
			writeStringToStream(s, sb.ToString())

		End Sub

		Friend Sub WriteObjectImage(ByVal s As Stream)
			Dim i As Integer

			For i = 0 To attachmentsList.Count - 1
				Item(i).pdf4net_symbol00004(s)
			Next

			MyBase.pdf4net_symbol00004(s)
		End Sub

		''' <summary>
		''' pdfObjectID is passed ByRef through every attachment before it reaches the collection
		''' itself.
		''' </summary>
		''' <summary>
		''' WriteObject and WriteObjectImage under the names the names dictionary calls.
		''' </summary>
		Friend Overloads Sub pdf4net_symbol00001(ByVal s As Stream, ByRef bytesWritten As Integer)
			WriteObject(s, bytesWritten)
		End Sub

		Friend Overloads Sub pdf4net_symbol00001(ByVal s As Stream)
			WriteObjectImage(s)
		End Sub

		''' <summary>
		''' In list order, each attachment numbers its embedded file and then itself, so the
		''' collection's own number comes after all of them.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Int64, ByVal assignMode As Integer)
			Dim i As Integer

			For i = 0 To attachmentsList.Count - 1
				Item(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			' A second call in the same save session returns at once.
			If IsSaved(doc.GetSaveSessionID()) Then Return

			Dim rand As New Random()
			Dim namesArray(attachmentsList.Count - 1) As String
			Dim i As Integer

			For i = 0 To attachmentsList.Count - 1
				namesArray(i) = (1000 * rand.NextDouble()).ToString("0000.000000", Globalization.CultureInfo.InvariantCulture)
			Next

			Array.Sort(namesArray)

			'First save the attachments
			For i = 0 To attachmentsList.Count - 1
				' Each attachment writes its embedded file and file specification before the names
				' object, which refers to them by ObjectNumber.
				Item(i).SaveObject(doc, pdfStream)
			Next

			MyBase.SaveObject(doc, pdfStream)

			'Then create the Names entry
			Dim sb As StringBuilder = New StringBuilder()
			Dim enc As Encoding = Encoding.GetEncoding("windows-1252")

			sb.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)
			sb.Append("/Names [")
			Dim nameMD5 As String

			For i = 0 To attachmentsList.Count - 1
				Dim currentName() As Byte = enc.GetBytes(namesArray(i))
				nameMD5 = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, currentName)
				sb.AppendFormat("{0} {1} 0 R " & vbLf, nameMD5, Item(i).ObjectNumber)
				If (i Mod 5 = 0) AndAlso (i <> 0) Then sb.Append(vbLf)
			Next

			sb.Append("]" & vbLf & ">>" & vbLf & "endobj" & vbLf)

			' The offset difference around the write is the byte length recorded in the
			' cross-reference list.
			Dim objectStartOffset As Long = pdfStream.Position

			WriteObjectToStream(pdfStream, sb)
			Dim objectEndOffset As Long = pdfStream.Position
			doc.UpdateCrossRefList(objectID, objectEndOffset - objectStartOffset)
		End Sub
#End Region

	End Class
End Namespace
