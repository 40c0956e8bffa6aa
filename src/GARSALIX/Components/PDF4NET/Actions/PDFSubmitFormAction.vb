' Builds the PDF SubmitForm action dictionary from three parts: the target Url, the fields to
' include or exclude, and a flag integer that packs the submit format and its options. The public
' properties only store values. Flags is where they meet: its getter emits format-specific bits
' only for the chosen DataFormat, and its setter rebuilds every option from one integer. Save and
' SaveObject both pass the URL and field names through the document's security manager. Save
' builds /Next itself, while SaveObject returns early for an object already written in the current
' save session, appends GetNextKey and records the byte length in the cross-reference list.
Imports System
Imports System.Collections.Specialized
Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Actions
<System.Runtime.InteropServices.ComVisible(true)> _
Public Class PDFSubmitFormAction
	Inherits PDFAction

#Region "Members"

	Protected _url As String
	Protected _dataFormat As SubmitDataFormat

	'Submit fields
	Protected _fields As StringCollection
	''' <summary>
	''' True means Fields lists the fields to submit, and False sets flag bit 1 so that Fields lists
	''' the fields to leave out. With Fields null or empty, no /Fields key is written.
	''' </summary>
	Protected _submitFields As Boolean
	Protected _includeNoValueFields As Boolean

	'Submit data format
	Protected _useHttpGet As Boolean
	''' <summary>
	''' Only the URL format uses this option; under any other DataFormat the Flags getter leaves its
	''' bit out.
	''' </summary>
	Protected _submitCoordinates As Boolean
	Protected _includeAppendSaves As Boolean
	Protected _includeAnnotations As Boolean
	''' <summary>
	''' The constructor does not set this, so it starts at the Boolean default of False.
	''' </summary>
	Protected _useCanonicalDateTimeFormat As Boolean
	Protected _excludeNonUserAnnotations As Boolean
	Protected _embedForm As Boolean

#End Region

	Public Sub New()
		' With these defaults the Flags getter returns 0.
		_dataFormat = SubmitDataFormat.FDF
		_submitFields = True
		_fields = Nothing
		' An empty URL still produces an /F entry, because both save methods write /F
		' unconditionally.
		_url = ""
		_includeNoValueFields = False
		_useHttpGet = False
		_submitCoordinates = False
		_includeAppendSaves = False
		_includeAnnotations = False
		_excludeNonUserAnnotations = False
		_embedForm = False
	End Sub

#Region "Properties"

	Public Property Url() As String
		Get
			Return Me._url
		End Get
		Set (ByVal Value As String)
			Me._url = Value
		End Set
	End Property

	Public Property DataFormat() As SubmitDataFormat
		Get
			Return Me._dataFormat
		End Get
		Set (ByVal Value As SubmitDataFormat)
			Me._dataFormat = Value
		End Set
	End Property

	Public Property Fields() As StringCollection
		Get
			Return Me._fields
		End Get
		Set (ByVal Value As StringCollection)
			Me._fields = Value
		End Set
	End Property

	Public Property SubmitFields() As Boolean
		Get
			Return Me._submitFields
		End Get
		Set (ByVal Value As Boolean)
			Me._submitFields = Value
		End Set
	End Property

	Public Property IncludeNoValueFields() As Boolean
		Get
			Return Me._includeNoValueFields
		End Get
		Set (ByVal Value As Boolean)
			Me._includeNoValueFields = Value
		End Set
	End Property

	Public Property UseHttpGet() As Boolean
		Get
			Return Me._useHttpGet
		End Get
		Set (ByVal Value As Boolean)
			Me._useHttpGet = Value
		End Set
	End Property

	Public Property SubmitCoordinates() As Boolean
		Get
			Return Me._submitCoordinates
		End Get
		Set (ByVal Value As Boolean)
			Me._submitCoordinates = Value
		End Set
	End Property

	Public Property IncludeAppendSaves() As Boolean
		Get
			Return Me._includeAppendSaves
		End Get
		Set (ByVal Value As Boolean)
			Me._includeAppendSaves = Value
		End Set
	End Property

	Public Property IncludeAnnotations() As Boolean
		Get
			Return Me._includeAnnotations
		End Get
		Set (ByVal Value As Boolean)
			Me._includeAnnotations = Value
		End Set
	End Property

	Public Property UseCanonicalDateTimeFormat() As Boolean
		Get
			Return Me._useCanonicalDateTimeFormat
		End Get
		Set (ByVal Value As Boolean)
			Me._useCanonicalDateTimeFormat = Value
		End Set
	End Property

	Public Property ExcludeNonUserAnnotations() As Boolean
		Get
			Return Me._excludeNonUserAnnotations
		End Get
		Set (ByVal Value As Boolean)
			Me._excludeNonUserAnnotations = Value
		End Set
	End Property

	Public Property EmbedForm() As Boolean
		Get
			Return Me._embedForm
		End Get
		Set (ByVal Value As Boolean)
			Me._embedForm = Value
		End Set
	End Property

#End Region

#Region "Implementation"

	Friend Property Flags() As Integer
		Get
			' Each bit is added at most once, so the sum acts as a bitwise OR. Options tied to a
			' format count only under that format. For example, URL with UseHttpGet and
			' SubmitCoordinates gives 4 + 8 + 16 = 28, while the same options under FDF give 0.
			Dim result As Integer = 0

			If _submitFields = False Then
				result = result + 1
			End If

			If _includeNoValueFields = True Then
				result = result + 2
			End If

			'FDF flags
			If Me._dataFormat = SubmitDataFormat.FDF Then
				If _includeAppendSaves = True Then
					result = result + 64
				End If
				If _includeAnnotations = True Then
					result = result + 128

					' This is nested under IncludeAnnotations, so 1024 is added only when
					' annotations are included too.
					If _excludeNonUserAnnotations = True Then
						result = result + 1024
					End If
				End If
				If _embedForm = True Then
					result = result + 8192
				End If
			End If

			'URL flags
			If Me._dataFormat = SubmitDataFormat.URL Then
				result = result + 4
				If _useHttpGet = True Then
					result = result + 8
				End If
				If _submitCoordinates = True Then
					result = result + 16
				End If
			End If

			'XFDF
			If Me._dataFormat = SubmitDataFormat.XFDF Then
				result = result + 32
			End If

			'PDF
			If Me._dataFormat = SubmitDataFormat.PDF Then
				' The PDF format shares bit 8 with URL for UseHttpGet, but SubmitCoordinates is
				' never emitted here.
				result = result + 256
				If _useHttpGet = True Then
					result = result + 8
				End If
			End If

			If _useCanonicalDateTimeFormat = True Then
				result = result + 512
			End If

			Return result
		End Get
		Set (ByVal Value As Integer)
			' Later checks override earlier ones for the format, so bit 256 beats 32, which beats
			' 4, and no format bit leaves FDF. For example, 36 (4 + 32) yields XFDF. Every Boolean
			' is read from its bit whatever the format, so writing back a value read from the
			' getter can clear options the format does not emit. For example, FDF with UseHttpGet
			' reads as 0, and setting 0 turns UseHttpGet off.
			_submitFields = ((Value And 1) = 0)
			_includeNoValueFields = ((Value And 2) = 2)
			_dataFormat = If((Value And 4) = 4, SubmitDataFormat.URL, SubmitDataFormat.FDF)
			_useHttpGet = ((Value And 8) = 8)
			_submitCoordinates = ((Value And 16) = 16)
			If (Value And 32) = 32 Then
				_dataFormat = SubmitDataFormat.XFDF
			End If
			_includeAppendSaves = ((Value And 64) = 64)
			_includeAnnotations = ((Value And 128) = 128)
			If (Value And 256) = 256 Then
				_dataFormat = SubmitDataFormat.PDF
			End If
			_useCanonicalDateTimeFormat = ((Value And 512) = 512)
			_excludeNonUserAnnotations = ((Value And 1024) = 1024)
			_embedForm = ((Value And 8192) = 8192)
		End Set
	End Property

	Friend Overrides Sub Save(ByVal fs As Stream, ByRef eofPos As Integer)
		MyBase.Save(fs, eofPos)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /SubmitForm" & vbLf)

		If actions.Count > 0 Then
			Dim sbNext As New StringBuilder

			Dim i As Integer
			For i = 0 To Me.actions.Count - 1
				Dim action As PDFAction = DirectCast(Me.actions(i), PDFAction)
				sbNext.AppendFormat("{0} 0 R ", action.ObjectID)
			Next

			sb.AppendFormat("/Next [{0}]" & vbLf, sbNext.ToString)
		End If

		' The URL is encoded with EncodeText, while field names below use StringToAsciiBytes. Both
		' results then go through the same encryption call with this object's number and
		' generation 0.
		Dim encodedUrl As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.ObjectID), 0, PdfCore.PdfUtils.EncodeText(Me._url))
		' Flags is computed at write time, so /Flags reflects the property values when saving.
		sb.AppendFormat("/F {0}" & vbLf & "/Flags {1}" & vbLf, encodedUrl, Me.Flags)

		If (Not (Me._fields) Is Nothing) AndAlso (Me._fields.Count > 0) Then
			sb.Append("/Fields [")

			Dim i As Integer
			For i = 0 To Me._fields.Count - 1
				Dim fieldName As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.ObjectID), 0, Util.PDFUtil.StringToAsciiBytes(Me._fields(i)))
				sb.AppendFormat("{0}", fieldName)

				' Same line-break rule as before: a newline after the entries at index 5, 10, 15
				' and so on.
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
		' A second call in the same save session returns here, so the object and its
		' cross-reference entry are written once per session.
		If Me.IsSaved(doc.GetSaveSessionID()) Then Return
		MyBase.SaveObject(doc, pdfStream)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /SubmitForm" & vbLf)

		sb.Append(Me.GetNextKey())

		Dim encodedUrl As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.ObjectID), 0, PdfCore.PdfUtils.EncodeText(Me._url))
		sb.AppendFormat("/F {0}" & vbLf & "/Flags {1}" & vbLf, encodedUrl, Me.Flags)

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

		' The entry gets the object's byte length, taken from the stream positions around the
		' write.
		doc.UpdateCrossRefList(Me.objectID, objsEndPos - objsStartPos)

	End Sub

#End Region

End Class
End Namespace
