' Builds the PDF ResetForm action dictionary, which names the form fields to reset or to leave
' alone, and writes it as an indirect object. ResetFields and Fields hold the state, and the Flags
' property turns ResetFields into the dictionary's flag integer and back. Save builds the /Next
' array of chained actions itself and writes with writeStringToStream. SaveObject returns early
' for an object already written in the current save session, appends GetNextKey, and records the
' object's byte length in the document's cross-reference list.
Imports System
Imports System.Collections.Specialized
Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Actions
<System.Runtime.InteropServices.ComVisible(true)> _
Public Class PDFResetFormAction
	Inherits PDFAction

#Region "Members"

	''' <summary>
	''' When this is null or empty, no /Fields key is written, so the action covers every field in
	''' the form.
	''' </summary>
	Protected _fields As StringCollection
	Protected _resetFields As Boolean

#End Region

	Public Sub New()
		_resetFields = True
		_fields = Nothing
	End Sub

#Region "Properties"

	Public Property Fields() As StringCollection
		Get
			Return Me._fields
		End Get
		Set (ByVal Value As StringCollection)
			Me._fields = Value
		End Set
	End Property

	Public Property ResetFields() As Boolean
		Get
			Return Me._resetFields
		End Get
		Set (ByVal Value As Boolean)
			Me._resetFields = Value
		End Set
	End Property

#End Region

#Region "Implementation"

	Friend Property Flags() As Integer
		Get
			' Only bit 1 is produced, so the result is 0 or 1: 1 means the listed fields are
			' excluded from the reset rather than reset.
			Dim result As Integer = 0

			If _resetFields = False Then
				result = result + 1
			End If

			Return result
		End Get
		Set (ByVal Value As Integer)
			' Only bit 1 is read and every other bit is dropped, so writing 3 and reading back
			' gives 1.
			_resetFields = ((Value And 1) = 0)
		End Set
	End Property

	Friend Overrides Sub Save(ByVal fs As Stream, ByRef eofPos As Integer)
		MyBase.Save(fs, eofPos)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /ResetForm" & vbLf)
		sb.AppendFormat("/Flags {0}" & vbLf, Me.Flags)

		If Me.actions.Count > 0 Then
			Dim sbNext As New StringBuilder

			Dim i As Integer
			For i = 0 To Me.actions.Count - 1
				Dim action As PDFAction = DirectCast(Me.actions(i), PDFAction)
				sbNext.AppendFormat("{0} 0 R ", action.ObjectID)
			Next

			sb.AppendFormat("/Next [{0}]" & vbLf, sbNext.ToString)
		End If

		If (Not (Me._fields) Is Nothing) AndAlso (Me._fields.Count > 0) Then

			sb.Append("/Fields [")
			Dim i As Integer
			For i = 0 To Me._fields.Count - 1
				' Each name is turned into ASCII bytes and passed to the security manager with
				' this object's number and generation 0, so the written string follows the
				' document's encryption settings.
				Dim fieldName As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.ObjectID), 0, Util.PDFUtil.StringToAsciiBytes(Me._fields(i)))
				sb.AppendFormat("{0}", fieldName)

				' A newline follows the entries at index 5, 10, 15 and so on, so the first line
				' holds six names and each later line five. This only splits long arrays across
				' lines.
				If i Mod 5 = 0 AndAlso i <> 0 Then
					sb.Append(vbLf)
				End If
			Next
			sb.Append("]" & vbLf)
		End If

		sb.Append(">>" & vbLf & "endobj" & vbLf)
		Me.writeStringToStream(fs, sb.ToString)
	End Sub

	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
		' A repeat call in the same save session stops here, so the object and its cross-reference
		' entry are produced once.
		If Me.IsSaved(doc.GetSaveSessionID()) Then Return
		MyBase.SaveObject(doc, pdfStream)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /ResetForm" & vbLf)
		sb.AppendFormat("/Flags {0}" & vbLf, Me.Flags)

		sb.Append(Me.GetNextKey())

		If (Not (Me._fields) Is Nothing) AndAlso (Me._fields.Count > 0) Then

			sb.Append("/Fields [")

			Dim i As Integer
			For i = 0 To Me._fields.Count - 1
				Dim fieldName As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.ObjectID), 0, Util.PDFUtil.StringToAsciiBytes(Me._fields(i)))
				sb.AppendFormat("{0}", fieldName)

				If i Mod 5 = 0 AndAlso i <> 0 Then
					sb.Append(vbLf)
				End If
			Next
			sb.Append("]" & vbLf)
		End If

		sb.Append(">>" & vbLf & "endobj" & vbLf)

		Dim objsStartPos, objsEndPos As Long

		objsStartPos = pdfStream.Position
		WriteObjectToStream(pdfStream, sb)
		objsEndPos = pdfStream.Position

		' The entry gets the number of bytes this object took, measured from the stream position
		' before and after the write.
		doc.UpdateCrossRefList(Me.objectID, objsEndPos - objsStartPos)

	End Sub

#End Region

End Class
End Namespace
