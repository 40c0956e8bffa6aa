' Tracks how one PDF object is written out: saveToStream gives it the next object number and
' records the stream position where it starts, and saveToXrefStream later turns that position into
' its cross-reference entry, so saveToStream has to run first. Counting passes hand a Guid session
' ID to countObjects, and isObjectSavedToStream treats that same Guid as already saved. The three
' numbered-name methods pass straight through to these steps.
#Region " Imports "

Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging

#End Region

Namespace GARSALIX.Components.PDF4NET.PDFFile

#Region " PDFImportedObject "	

	<ComVisible(True)>
	Public Class PDFImportedObject
		Inherits PDFBaseObject

#Region " Fields "

		Protected isObjectSaved As Boolean
		Protected isObjectCounted As Boolean
		Protected lastSaveObjectStream As System.IO.Stream
		Protected lastSaveXrefStream As System.IO.Stream
		Protected isXrefSaved As Boolean
		Protected inStreamOffset As Integer
		Protected sourceObjectID As Int32
		Protected document As PDFDocument
		''' <summary>
		''' Starts as a new Guid, so no session ID a caller passes matches it until countObjects or
		''' CountingSessionID stores one.
		''' </summary>
		Protected lastCountingSessionID As Guid = Guid.NewGuid()

#End Region

		Friend Sub New()
			Me.inStreamOffset = 0
		End Sub

#Region " Properties "

		Friend Property ObjectSaved() As Boolean
			Get
				Return isObjectSaved
			End Get
			Set(ByVal value As Boolean)
				isObjectSaved = value
			End Set
		End Property

#End Region

#Region " Methods "
	
		''' <summary>
		''' True for the session last stored by countObjects or CountingSessionID, whatever the
		''' saved flag says; any other session falls back to the saved flag.
		''' </summary>
		Friend Function isObjectSavedToStream(ByVal stream As Guid) As Boolean
			If stream = Me.lastCountingSessionID Then
				Return True
			Else
				Return Me.isObjectSaved
			End If
		End Function

#End Region

#Region " Properties "

		Friend WriteOnly Property CountingSessionID() As Guid
			Set(ByVal value As Guid)
				lastCountingSessionID = value
			End Set
		End Property

		Friend Property SaveObjectStream() As System.IO.Stream
			Get
				Return lastSaveObjectStream
			End Get
			Set(ByVal value As System.IO.Stream)
				lastSaveObjectStream = value
			End Set
		End Property

		Friend Property SaveXrefStream() As System.IO.Stream
			Get
				Return lastSaveXrefStream
			End Get
			Set(ByVal value As System.IO.Stream)
				lastSaveXrefStream = value
			End Set
		End Property

		Friend Property XrefSaved() As Boolean
			Get
				Return isXrefSaved
			End Get
			Set(ByVal value As Boolean)
				isXrefSaved = value
			End Set
		End Property

		Friend Property StreamOffset() As Integer
			Get
				Return inStreamOffset
			End Get
			Set(ByVal value As Integer)
				inStreamOffset = value
			End Set
		End Property

		Friend Property SourceObjectNumber() As Integer
			Get
				Return sourceObjectID
			End Get
			Set(ByVal value As Integer)
				sourceObjectID = value
			End Set
		End Property

		Friend Property SourceDocument() As PDFDocument
			Get
				Return document
			End Get
			Set(ByVal value As PDFDocument)
				document = value
			End Set
		End Property

#End Region

#Region " Methods "

		''' <summary>
		''' Takes the caller's current number and advances the shared counter by one: a counter of 7
		''' gives this object 7 and leaves 8 for the next object.
		''' </summary>
		Friend Overridable Sub generateReference(ByRef objectID As Int32)
			Me.objectID = objectID
			objectID = objectID + 1
		End Sub

		Friend Overridable Function isOriginalParsed() As Boolean
			Return False
		End Function

		Friend Overridable Sub saveToStream(ByVal stream As System.IO.Stream, ByRef objectID As Int32)
			Me.objectID = objectID
			objectID = objectID + 1
			' CInt throws OverflowException once the position passes Integer.MaxValue; the
			' ten-digit entry written later has room for any Integer offset.
			Me.StreamOffset = CInt(stream.Position)
			isObjectSaved = True
			lastSaveObjectStream = stream
		End Sub

		Friend Overridable Sub saveToXrefStream(ByVal stream As System.IO.Stream)
			' A second write to the same stream is skipped, but a different stream gets its own
			' entry.
			If isXrefSaved AndAlso lastSaveXrefStream Is stream Then
				Exit Sub
			End If
			Dim sb As StringBuilder = New StringBuilder(20)
			' Offset 1234 gives "0000001234 00000 n " plus a line feed, 20 bytes, with generation
			' 0 and the in-use marker n.
			sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, Me.StreamOffset)
			Me.writeStringToStream(stream, sb.ToString())
			lastSaveXrefStream = stream
			isXrefSaved = True
		End Sub

		Friend Overridable Function countObjects(ByVal stream As System.Guid) As Int32

			' isObjectCounted is True only when the session differs from the one seen before; the
			' base object returns 0 and adds nothing to the count.
			Me.isObjectCounted = stream <> Me.lastCountingSessionID
			Me.lastCountingSessionID = stream
			Return 0

		End Function

		Protected Sub writeStringToStream(ByVal outputStream As Stream, ByVal stringData As String)

			Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(stringData)
			outputStream.Write(bytes, 0, bytes.Length)

		End Sub

#End Region

#Region " Names the import classes use "

		' The stream-order passes call the write, its cross-reference entry and the count under
		' these names, and the import classes override them; each leads to the step above.

		Friend Overridable Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectID As Int32)
			Me.saveToStream(stream, objectID)
		End Sub

		Friend Overridable Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
			Me.saveToXrefStream(stream)
		End Sub

		Friend Overridable Function pdf4net_symbol00005(ByVal sessionID As Guid) As Int32
			Return Me.countObjects(sessionID)
		End Function

#End Region

	End Class

#End Region

End Namespace
