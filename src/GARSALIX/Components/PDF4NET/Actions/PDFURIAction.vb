' Builds the PDF URI action, which holds a single target string, and writes it as an indirect
' object. Save lists chained actions in /Next itself and writes through writeStringToStream.
' SaveObject skips objects already written in the current save session, appends GetNextKey, and
' enters the written byte length in the document's cross-reference list.
Imports System
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.IO

Namespace GARSALIX.Components.PDF4NET.Actions
<System.Runtime.InteropServices.ComVisible(true)> _
Public Class PDFURIAction
	Inherits PDFAction

#Region "Members"

	''' <summary>
	''' Starts as an empty string, and both save methods write the /URI key even when it is empty.
	''' </summary>
	Protected _uri As String = ""

#End Region

#Region "Properties"

	Public Property URI() As String
		Get
			Return Me._uri
		End Get
		Set (ByVal Value As String)
			Me._uri = Value
		End Set
	End Property

#End Region

#Region "Implementation"

	Friend Overrides Sub Save(ByVal fs As Stream, ByRef eofPos As Integer)
		MyBase.Save(fs, eofPos)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /URI" & vbLf)

		If actions.Count > 0 Then
			Dim sbNext As New StringBuilder

			Dim i As Integer
			For i = 0 To Me.actions.Count - 1
				Dim action As PDFAction = DirectCast(Me.actions(i), PDFAction)
				sbNext.AppendFormat("{0} 0 R ", action.ObjectID)
			Next

			sb.AppendFormat("/Next [{0}]" & vbLf, sbNext.ToString)
		End If

		' The URI is turned into ASCII bytes and passed to the security manager with this object's
		' number and generation 0, the same encoding SaveObject uses.
		Dim encodedUri As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.ObjectID), 0, Util.PDFUtil.StringToAsciiBytes(Me._uri))
		sb.AppendFormat("/URI {0}" & vbLf, encodedUri)

		sb.Append(">>" & vbLf & "endobj" & vbLf)
		Me.writeStringToStream(fs, sb.ToString)
	End Sub

	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
		' Already written in this save session, so the object and its cross-reference entry are
		' not produced again.
		If Me.IsSaved(doc.GetSaveSessionID()) Then Return
		MyBase.SaveObject(doc, pdfStream)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
		sb.AppendFormat("/Type /Action" & vbLf)
		sb.AppendFormat("/S /URI" & vbLf)

		sb.Append(Me.GetNextKey())

		Dim encodedUri As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.ObjectID), 0, Util.PDFUtil.StringToAsciiBytes(Me._uri))
		sb.AppendFormat("/URI {0}" & vbLf, encodedUri)

		sb.Append(">>" & vbLf & "endobj" & vbLf)

		Dim objsStartPos, objsEndPos As Long

		objsStartPos = pdfStream.Position
		WriteObjectToStream(pdfStream, sb)
		objsEndPos = pdfStream.Position

		' The object's byte length is measured from the stream positions before and after the
		' write.
		doc.UpdateCrossRefList(Me.objectID, objsEndPos - objsStartPos)
	End Sub

#End Region

End Class
End Namespace
