' Writes one PDF dictionary whose /Export, /Print, /View and /PageElement entries each wrap a
' single string value in a nested dictionary, leaving out any entry whose string is empty. The
' object has no children, so numbering and first-page assignment only delegate to the base class.
' The two save paths differ only in their repeat guard and in SaveObject reporting the written
' length to the document.
Imports System
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00002

	''' <summary>
	''' Alternate Presentations Class
	''' </summary>
	Friend Class PDFAlternatePresentationsDictionaryEx
		Inherits PDFImportedObject
#Region "Constructor"
		' <summary>
		' empty constructor of the class
		' </summary>
		Public Sub New()
		End Sub
#End Region

#Region "properties"
		Public Property ExportState() As String
			Get
				Return Me.exportStateValue
			End Get
			Set
				Me.exportStateValue = Value
			End Set
		End Property
		''' <summary>
		''' Written verbatim inside the nested dictionary: "/ON" gives "/Export &lt;&lt;/ExportState
		''' /ON&gt;&gt;". An empty value keeps the entry out, and the same holds for the three
		''' fields below.
		''' </summary>
		Private exportStateValue As String = ""
		Public Property PrintState() As String
			Get
				Return Me.printStateValue
			End Get
			Set
				Me.printStateValue = Value
			End Set
		End Property
		Private printStateValue As String = ""
		Public Property ViewState() As String
			Get
				Return Me.viewStateValue
			End Get
			Set
				Me.viewStateValue = Value
			End Set
		End Property
		Private viewStateValue As String = ""
		Public Property PageElementSubtype() As String
			Get
				Return Me.pageElementSubtypeValue
			End Get
			Set
				Me.pageElementSubtypeValue = Value
			End Set
		End Property
		Private pageElementSubtypeValue As String = ""
#End Region
#Region "Methods"
		' <summary>
		' save object to stream
		' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef totalObjects As Integer)
			' Skips only when the object is flagged as saved and that flag came from this same
			' stream.
			If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
				Return
			End If
			MyBase.pdf4net_symbol00003(pdfStream, totalObjects)

			Dim pdfContent As New StringBuilder()
			' No line break follows "<<", and the entries below are joined with no separator,
			' relying on PDF delimiters. With every value empty and objectID 7, the output is "7 0
			' obj", a line break, then "<<>>", a line break, "endobj" and a final line break.
			pdfContent.AppendFormat("{0} 0 obj" & vbLf & "<<", Me.objectID)

			If Me.exportStateValue <> "" Then
				pdfContent.AppendFormat("/Export <</ExportState {0}>>", Me.exportStateValue)
			End If
			If Me.printStateValue <> "" Then
				pdfContent.AppendFormat("/Print <</PrintState {0}>>", Me.printStateValue)
			End If
			If Me.viewStateValue <> "" Then
				pdfContent.AppendFormat("/View <</ViewState {0}>>", Me.viewStateValue)
			End If
			' This value is stored under /Subtype inside the nested dictionary, not under a key
			' named after the property.
			If Me.pageElementSubtypeValue <> "" Then
				pdfContent.AppendFormat("/PageElement <</Subtype {0}>>", Me.pageElementSubtypeValue)
			End If

			pdfContent.Append(">>" & vbLf & "endobj" & vbLf)

			Me.writeStringToStream(pdfStream, pdfContent.ToString())
		End Sub

		' <summary>
		' save cross reference table to stream
		' </summary>
		' <param name="pdfStream">pdf stream</param>
		Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
			' Cross-reference output has its own saved flag and stream, independent of the
			' object-write guard.
			If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is pdfStream Then
				Return
			End If
			MyBase.pdf4net_symbol00004(pdfStream)
		End Sub

		' <summary>
		' assign the object to has to be saved
		' </summary>
		' <param name="firstPageID">the first page id</param>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			' Only delegates: there are no child objects to pass the first page ID or the ByRef ID
			' counter to.
			MyBase.AssignObjectToFirstPage(firstPageID)
		End Sub

		' <summary>
		' assign object id for this object and child objects
		' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		' <summary>
		' save pdf object
		' </summary>
		' <param name="doc">pdf document</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
			' Keyed on doc.GetSaveSessionID(), so a second call within the same session returns
			' early whatever the stream.
			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If
			MyBase.SaveObject(doc, pdfStream)

			Dim pdfContent As New StringBuilder()
			pdfContent.AppendFormat("{0} 0 obj" & vbLf & "<<", Me.objectID)

			If Me.exportStateValue <> "" Then
				pdfContent.AppendFormat("/Export <</ExportState {0}>>", Me.exportStateValue)
			End If
			If Me.printStateValue <> "" Then
				pdfContent.AppendFormat("/Print <</PrintState {0}>>", Me.printStateValue)
			End If
			If Me.viewStateValue <> "" Then
				pdfContent.AppendFormat("/View <</ViewState {0}>>", Me.viewStateValue)
			End If
			If Me.pageElementSubtypeValue <> "" Then
				pdfContent.AppendFormat("/PageElement <</Subtype {0}>>", Me.pageElementSubtypeValue)
			End If

			pdfContent.Append(">>" & vbLf & "endobj" & vbLf)

			' The written length is the difference in Position, which UpdateCrossRefList receives
			' together with objectID. Reading Position requires a stream that supports seeking.
			Dim p As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, pdfContent)
			Dim p2 As Long = pdfStream.Position

			doc.UpdateCrossRefList(Me.objectID, p2 - p)
		End Sub
#End Region
	End Class
End Namespace
