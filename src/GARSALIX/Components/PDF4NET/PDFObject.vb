' Provides the numbering, offset tracking and cross-reference writing shared by objects written to
' a PDF, plus helpers that turn text and bytes into PDF hex strings. PDFBaseObject numbers objects
' once per save session, optionally restricted to first-page objects or to the rest, and stamps
' the session once saved. PDFObject adds a running-number writer: an object takes the next number
' and records the stream position where its body starts, and _SaveXReference later turns that
' position into its cross-reference line. Its many overridable aliases forward to those two
' methods or to _AssignObjectCodes and _CountRefs, so overriding an underlying method changes
' every alias a subclass has not overridden itself.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET
	<ComVisible(True)> _
	Public MustInherit Class PDFBaseObject
		''' <summary>
		''' PDF object number, cited in references as "n 0 R".
		''' </summary>
		Protected Friend objectID As Long
		''' <summary>
		''' Save session in which the object was last saved; IsSaved compares against it.
		''' </summary>
		Protected saveSessionID As Integer
		''' <summary>
		''' Session in which objectID was last assigned, so a second AssignObjectID call in the same
		''' session keeps the first number.
		''' </summary>
		Protected assignSessionID As Integer
		Protected firstPageID As Integer
		''' <summary>
		''' Read by MatchesSaveMode to separate shared objects from non-shared ones.
		''' </summary>
		Protected isShared As Boolean = False

		Public Sub New()
		End Sub

		Friend Property ObjectNumber() As Long
			Get
				Return objectID
			End Get
			Set(value As Long)
				objectID = value
			End Set
		End Property

		Friend Property SaveSession() As Integer
			Get
				Return saveSessionID
			End Get
			Set(value As Integer)
				saveSessionID = value
			End Set
		End Property

		Friend Property IsSharedObject() As Boolean
			Get
				Return isShared
			End Get
			Set(value As Boolean)
				isShared = value
			End Set
		End Property

		Protected Friend Overridable Sub AssignObjectToFirstPage(firstPageID As Integer)
			Me.firstPageID = firstPageID
		End Sub

		''' <summary>
		''' Compares firstPageID with the id passed in; AssignObjectID passes its save session id
		''' here.
		''' </summary>
		Protected Function IsFirstPageObject(documentID As Integer) As Boolean
			Return (firstPageID = documentID)
		End Function

		Protected Function IsSaved(saveSessionID As Integer) As Boolean 'check if the object is already Saved
			Return (Me.saveSessionID = saveSessionID)
		End Function

		''' <summary>
		''' Mode 0 numbers every object, mode 1 only objects whose firstPageID equals the session
		''' id, and mode 2 only the others; any other mode numbers nothing. A numbered object takes
		''' pdfObjectID and the counter advances by one, for example from 10 to 11.
		''' </summary>
		Protected Friend Overridable Sub AssignObjectID(saveSessionID As Integer, ByRef pdfObjectID As Long, assignMode As Integer)
			Dim assignObject As Boolean

			Select Case assignMode
				Case 0
					assignObject = True
				Case 1
					assignObject = IsFirstPageObject(saveSessionID)
				Case 2
					assignObject = Not IsFirstPageObject(saveSessionID)
				Case Else
					assignObject = False
			End Select

			If assignObject AndAlso (Me.assignSessionID <> saveSessionID) Then
				objectID = pdfObjectID
				pdfObjectID += 1
				Me.assignSessionID = saveSessionID
			End If
		End Sub

		''' <summary>
		''' Mode value 0 accepts any object; values other than 0, SharedObjects and NonSharedObjects
		''' accept none.
		''' </summary>
		Friend Function MatchesSaveMode(mode As PDFSaveMode) As Boolean
			If CInt(mode) = 0 Then
				Return True
			ElseIf mode = PDFSaveMode.SharedObjects Then
				Return Me.IsSharedObject
			ElseIf mode = PDFSaveMode.NonSharedObjects Then
				Return Not Me.IsSharedObject
			End If
			Return False
		End Function

		''' <summary>
		''' Only records the current save session; subclasses write the bytes.
		''' </summary>
		Protected Friend Overridable Sub SaveObject(doc As PDFDocument, pdfStream As Stream)
			Me.saveSessionID = doc.GetSaveSessionID()
		End Sub

		Protected Sub WriteObjectToStream(pdfStream As Stream, objectData As StringBuilder)
			WriteObjectToStream(pdfStream, objectData.ToString())
		End Sub

		Protected Sub WriteObjectToStream(pdfStream As Stream, objectData As String)
			' ASCII encoding turns each non-ASCII character into '?', so such text has to be
			' hex-encoded first, for example with encodeStringUnicode.
			Dim data As Byte() = Encoding.ASCII.GetBytes(objectData)
			pdfStream.Write(data, 0, data.Length)
		End Sub
	End Class

	<ComVisible(True)> Public MustInherit Class PDFObject
		Inherits PDFBaseObject
		''' <summary>
		''' _IsCounted treats an object already saved as counted.
		''' </summary>
		Protected isObjectSaved As Boolean
		Protected lastSaveObjectStream As Stream
		Protected lastSaveXrefStream As Stream
		Protected isXrefSaved As Boolean
		''' <summary>
		''' Stream position where the object's body begins; _SaveXReference and SaveXRef write it as
		''' the cross-reference offset.
		''' </summary>
		Protected inStreamOffset As Long = 0
		Protected isObjectCounted As Boolean
		''' <summary>
		''' Starts as a fresh Guid, so a new object matches no counting session a caller passes in.
		''' </summary>
		Protected lastCountingSessionID As Guid = Guid.NewGuid()

		Public Sub New()
		End Sub

		Friend Property ObjectSaved() As Boolean
			Get
				Return isObjectSaved
			End Get
			Set(value As Boolean)
				isObjectSaved = value
			End Set
		End Property

		Friend Property LastObjectStream() As Stream
			Get
				Return lastSaveObjectStream
			End Get
			Set(value As Stream)
				lastSaveObjectStream = value
			End Set
		End Property

		Friend Property LastXrefStream() As Stream
			Get
				Return lastSaveXrefStream
			End Get
			Set(value As Stream)
				lastSaveXrefStream = value
			End Set
		End Property

		Friend Property XrefSaved() As Boolean
			Get
				Return isXrefSaved
			End Get
			Set(value As Boolean)
				isXrefSaved = value
			End Set
		End Property

		Friend Property StreamOffset() As Long
			Get
				Return inStreamOffset
			End Get
			Set(value As Long)
				inStreamOffset = value
			End Set
		End Property

		Friend Shared Function _NewCodeID() As String
			' 32 uppercase hex digits with no hyphens.
			Return Guid.NewGuid().ToString("N").ToUpper()
		End Function

		Friend Function _IsCounted(countingSessionID As Guid) As Boolean
			' True when the object was already counted in this session or is already saved.
			Return (countingSessionID = Me.lastCountingSessionID) OrElse Me.isObjectSaved
		End Function

		Friend WriteOnly Property CountingSessionID() As Guid
			Set(value As Guid)
				lastCountingSessionID = value
			End Set
		End Property

		Friend Overridable Function _CountRefs(id As Guid) As Integer
			' isObjectCounted becomes True on the first visit in a session and False on repeat
			' visits with the same id. The base object references nothing, so it returns 0.
			Me.isObjectCounted = id <> Me.lastCountingSessionID
			Me.lastCountingSessionID = id
			Return 0
		End Function

		Friend Overridable Sub _AssignObjectCodes(ByRef b As Int32)
			objectID = b
			b = b + 1
		End Sub

		''' <summary>
		''' The position is captured before this object's body is written; for example, b = 7 makes
		''' this object number 7 and leaves b at 8. Overriding writers must call this before writing
		''' their own body so the offset points at it.
		''' </summary>
		Friend Overridable Sub _SaveObjectInStream(outStream As Stream, ByRef b As Int32)
			MyBase.ObjectNumber = CLng(b)
			b += 1
			Me.StreamOffset = outStream.Position
		End Sub

		Friend Overridable Sub _SaveXReference(outStream As Stream)
			' Produces the fixed 20-byte entry: a ten-digit zero-padded offset, generation 00000,
			' "n", a space and a line feed. For example, offset 1234 gives "0000001234 00000 n "
			' plus LF.
			writeStringToStream(outStream, [String].Format("{0:0000000000} 00000 n " & Convert.ToChar(10), Me.inStreamOffset))
		End Sub


		''' <summary>
		''' The document an object is written for, bound by the stream-order writer for the time of
		''' the write (Nothing afterwards).
		''' </summary>
		Protected Friend boundDocument As PDFDocument

		''' <summary>
		''' Only stores the reference; nothing in this class clears it.
		''' </summary>
		Friend Overridable Overloads Sub pdf4net_symbol00001(document As PDFDocument)
			boundDocument = document
		End Sub

		''' <summary>
		''' The members of the writer that numbers objects as it writes them, under the names the
		''' classes built on PDFObject override: each saves in stream (_SaveObjectInStream), writes
		''' the cross-reference entry (_SaveXReference), numbers (_AssignObjectCodes) or counts
		''' (_CountRefs).
		''' </summary>
		Friend Overridable Overloads Function pdf4net_symbol00001(countingSessionID As Guid) As Integer
			Return _CountRefs(countingSessionID)
		End Function

		''' <summary>
		''' Numbers the object through _AssignObjectCodes, as ReadFormatedContent does below.
		''' </summary>
		Friend Overridable Sub pdf4net_symbol00002(ByRef objectNumber As Integer)
			_AssignObjectCodes(objectNumber)
		End Sub

		Friend Overridable Sub ReadFormatedContent(ByRef objectNumber As Integer)
			_AssignObjectCodes(objectNumber)
		End Sub

		''' <summary>
		''' This method and the following overloads that take a running number all forward to
		''' _SaveObjectInStream. They take the next number and record the offset without writing
		''' bytes, unless a subclass overrides them or _SaveObjectInStream.
		''' </summary>
		Friend Overridable Sub pdf4net_symbol00003(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overloads Overridable Sub SaveObject(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub Save(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub SaveDependentObjects(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub SaveObjectToMemoryInternal(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub SaveXRefEntries(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub WriteFormatedContent(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overloads Overridable Sub WriteObjectToStream(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub WriteToStream(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		Friend Overridable Sub PrepareForSave(outStream As Stream, ByRef objectNumber As Integer)
			_SaveObjectInStream(outStream, objectNumber)
		End Sub

		''' <summary>
		''' This method and the following single-stream methods, including the one-argument
		''' WriteToStream overload, all write the cross-reference line through _SaveXReference.
		''' </summary>
		Friend Overridable Sub pdf4net_symbol00004(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub SaveXRefStream(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub WriteToStream(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub WriteTrailer(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub WriteXrefToStream(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub SaveDependentObjectsAssemblyLine(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub SaveObjectToStreamInternal(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		Friend Overridable Sub WriteObjectOffset(outStream As Stream)
			_SaveXReference(outStream)
		End Sub

		''' <summary>
		''' Numbers the same way as _SaveObjectInStream; the document argument is not used here.
		''' </summary>
		Protected Friend Overridable Sub SavePDFObject(document As PDFDocument, outputStream As Stream, ByRef objID As Int32)
			MyBase.ObjectNumber = CLng(objID)
			objID += 1
			Me.StreamOffset = outputStream.Position
		End Sub

		Protected Friend Overridable Sub SaveXRef(outputStream As Stream)
			writeStringToStream(outputStream, [String].Format("{0:0000000000} 00000 n " & Convert.ToChar(10), Me.inStreamOffset))
		End Sub


		Protected Sub writeStringToStream(outputStream As Stream, stringData As String)
			' Produces UTF-8 bytes; for the ASCII-only cross-reference lines this gives one byte
			' per character, which keeps each entry at 20 bytes.
			Dim data As Byte() = UTF8Encoding.UTF8.GetBytes(stringData)
			outputStream.Write(data, 0, data.Length)
		End Sub

		Protected Function encodeString(str As String) As String
			Return encodeStringUnicode(str, False)
		End Function


		Protected Function encodeStringUnicode(str As String, unicode As Boolean) As String
			Return encodeStringUnicode(str, unicode, True)
		End Function

		Protected Function encodeStringUnicode(str As String, unicode As Boolean, lineBreak As Boolean) As String
			Dim value As New StringBuilder("")
			If unicode Then
				' UTF-16LE bytes are emitted high byte first, which gives big-endian hex: "A" (41
				' 00) becomes "0041". No byte order mark is added.
				Dim data As Byte() = Encoding.Unicode.GetBytes(str)

				Dim i As Integer = 0
				While i < data.Length
					value.AppendFormat("{0:X2}{1:X2}", data(i + 1), data(i))
					' i counts bytes, so a line feed follows the pairs that start at bytes 64, 128
					' and so on: 33 characters on the first line and 32 on each line after. PDF
					' readers ignore white space inside hex strings.
					If lineBreak AndAlso i Mod 64 = 0 AndAlso i <> 0 Then
						value.Append(Convert.ToChar(10))
					End If
					i += 2
				End While
			Else
				' One byte per character in windows-1252; the encoder replaces characters outside
				' that code page.
				Dim data As Byte() = Encoding.GetEncoding("windows-1252").GetBytes(str)

				For i As Integer = 0 To data.Length - 1
					value.AppendFormat("{0:X2}", data(i))
					' Breaks after bytes 64, 128 and so on: 65 bytes on the first line and 64 on
					' each line after.
					If lineBreak AndAlso i Mod 64 = 0 AndAlso i <> 0 Then
						value.Append(Convert.ToChar(10))
					End If
				Next
			End If
			Return value.ToString()
		End Function

		Protected Function encodeByteArrayAsHex(data As Byte()) As String
			Dim value As New StringBuilder("")
			For i As Integer = 0 To data.Length - 1

				value.AppendFormat("{0:X2}", data(i))
				' Breaks after bytes 32, 64 and so on: 33 bytes on the first line and 32 on each
				' line after.
				If i Mod 32 = 0 AndAlso i <> 0 Then
					value.Append(Convert.ToChar(10))
				End If
			Next
			Return value.ToString()
		End Function

		Protected Function xmlEncodeString(str As String) As String
			' "&" is escaped first so the entities added by later replacements are not escaped
			' again: "<" becomes "&lt;", not "&amp;lt;".
			Dim result As String = str.Replace("&", "&amp;")
			result = result.Replace("'", "&apos;")
			result = result.Replace("""", "&quot;")
			result = result.Replace("<", "&lt;")
			result = result.Replace(">", "&gt;")
			Return result
		End Function
	End Class
End Namespace
