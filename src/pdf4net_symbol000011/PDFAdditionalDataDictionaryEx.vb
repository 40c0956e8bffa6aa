' Builds one PDF dictionary object that holds an /Event value, an /OCGs array of indirect
' references and a /Category array, and writes it through either pdf4net_symbol00003 or
' SaveObject. Every pass over the object first visits each entry of the OCGs list in the same way,
' so those referenced objects are numbered, written and indexed alongside this one. AssignObjectID
' threads one ByRef counter through all children before this object. The saved text names each
' child by the value its pdf4net_symbol00001 returns.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol000011

	''' <summary>
	''' Additional Data Dictionary Class
	''' </summary>
	Friend Class PDFAdditionalDataDictionaryEx
		Inherits PDFImportedObject
#Region "Constructor"
		' <summary>
		' Empty constructor of the class
		' </summary>
		Public Sub New()
		End Sub
#End Region

#Region "Properties"
		Public Property EventName() As String
			Get
				Return Me.eventText
			End Get
			Set
				Me.eventText = Value
			End Set
		End Property
		''' <summary>
		''' Written verbatim after /Event, so it must already be in PDF syntax. The empty default
		''' leaves the entry out.
		''' </summary>
		Private eventText As String = ""


		Public Property OCGs() As System.Collections.ArrayList
			Get
				Return Me.ocgList
			End Get
			Set
				Me.ocgList = Value
			End Set
		End Property
		''' <summary>
		''' Holds the children written as /OCGs. Nothing or an empty list leaves the key out. Every
		''' override in this class walks this list.
		''' </summary>
		Private ocgList As System.Collections.ArrayList
		Public Property Category() As System.Collections.ArrayList
			Get
				Return Me.categoryList
			End Get
			Set
				Me.categoryList = Value
			End Set
		End Property
		''' <summary>
		''' Written as-is into /Category, each item followed by a space: {"/View", "/Print"} gives
		''' "/Category [/View /Print ]". An item that is not a string becomes Nothing through
		''' TryCast and is formatted as empty text.
		''' </summary>
		Private categoryList As System.Collections.ArrayList
#End Region

#Region "Methods"
		' <summary>
		' save object to stream
		' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef totalObjects As Integer)
			' Skips a second write of this object into the same stream. A different stream passes
			' the check and gets a fresh copy.
			If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
				Return
			End If

			' Children go out before this object's own text. Each child is given this object's
			' document through pdf4net_symbol00006 for its write and is then handed Nothing again.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					oocg.pdf4net_symbol00006(Me.document)
					oocg.pdf4net_symbol00003(pdfStream, totalObjects)
					oocg.pdf4net_symbol00006(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
				Next
			End If
			MyBase.pdf4net_symbol00003(pdfStream, totalObjects)

			Dim pdfContent As New StringBuilder()
			' With objectID 12 this produces "12 0 obj", a line break, then "<<" and a line break.
			pdfContent.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf, Me.objectID)
			If Me.eventText <> "" Then
				pdfContent.AppendFormat("/Event {0}" + vbLf, Me.eventText)
			End If
			If Me.ocgList IsNot Nothing AndAlso Me.ocgList.Count > 0 Then
				pdfContent.Append("/OCGs [")
				For j As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg1 As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(j), Global.pdf4net_symbol000041.z)
					' Each child is referenced by the value of pdf4net_symbol00001 on its
					' PDFBaseObject view. Children numbered 12 and 15 give "/OCGs [12 0 R 15 0 R
					' ]".
					pdfContent.AppendFormat("{0} 0 R ", CType(oocg1, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
				Next j
				pdfContent.Append("]" + vbLf)
			End If
			If Me.categoryList IsNot Nothing AndAlso Me.categoryList.Count > 0 Then
				pdfContent.Append("/Category [")
				For j As Integer = 0 To Me.categoryList.Count - 1
					Dim cat As String = TryCast(Me.categoryList(j), String)
					pdfContent.AppendFormat("{0} ", cat)
				Next j
				pdfContent.Append("]" + vbLf)
			End If
			pdfContent.Append(">>" + vbLf + "endobj" + vbLf)

			' This path writes the text directly and records no byte length, unlike SaveObject
			' below.
			Me.writeStringToStream(pdfStream, pdfContent.ToString())
		End Sub

		' <summary>
		' save cross reference table to stream
		' </summary>
		' <param name="pdfStream">pdf stream</param>
		Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
			' Same same-stream guard as the object write, but kept by its own flag pair, so
			' cross-reference output and object output are tracked separately.
			If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is pdfStream Then
				Return
			End If

			' Child entries are emitted in list order before this object's own entry.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					oocg.pdf4net_symbol00004(pdfStream)
				Next
			End If
			MyBase.pdf4net_symbol00004(pdfStream)
		End Sub

		' <summary>
		' assign the object to has to be saved
		' </summary>
		' <param name="firstPageID">the first page id</param>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			' The base handles this object first and the children follow, which is the reverse of
			' the order used by AssignObjectID.
			MyBase.AssignObjectToFirstPage(firstPageID)

			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					oocg.AssignObjectToFirstPage(firstPageID)
				Next
			End If
		End Sub

		' <summary>
		' assign object id fro all child objects
		' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			' Children draw from the shared ByRef counter before MyBase.AssignObjectID runs for
			' this object.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					oocg.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		' <summary>
		' save pdf object
		' </summary>
		' <param name="doc">pdf document</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
			' The guard is keyed on the value doc.pdf4net_symbol00001() returns, not on the
			' stream. A repeat call with that same value returns before any child is touched.
			If Me.IsSaved(doc.pdf4net_symbol00001()) Then
				Return
			End If

			' Children are saved through the same doc and stream before this object, in the same
			' order as pdf4net_symbol00003.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim oocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					oocg.SaveObject(doc, pdfStream)
				Next
			End If
			MyBase.SaveObject(doc, pdfStream)

			Dim pdfContent As New StringBuilder()
			' The text is built the same way as in pdf4net_symbol00003; only the write call and
			' the bookkeeping after it differ.
			pdfContent.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf, Me.objectID)
			If Me.eventText <> "" Then
				pdfContent.AppendFormat("/Event {0}" + vbLf, Me.eventText)
			End If
			If Me.ocgList IsNot Nothing AndAlso Me.ocgList.Count > 0 Then
				pdfContent.Append("/OCGs [")
				Dim j As Integer = 0
				Do While j < Me.ocgList.Count
					Dim oocg1 As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(j), Global.pdf4net_symbol000041.z)
					pdfContent.AppendFormat("{0} 0 R ", CType(oocg1, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
					j += 1
				Loop
				pdfContent.Append("]" + vbLf)
			End If
			If Me.categoryList IsNot Nothing AndAlso Me.categoryList.Count > 0 Then
				pdfContent.Append("/Category [")
				Dim j As Integer = 0
				Do While j < Me.categoryList.Count
					Dim cat As String = TryCast(Me.categoryList(j), String)
					pdfContent.AppendFormat("{0} ", cat)
					j += 1
				Loop
				pdfContent.Append("]" + vbLf)
			End If
			pdfContent.Append(">>" + vbLf + "endobj" + vbLf)

			' The bytes taken by this object are measured as the change in stream Position around
			' the write, so the stream must support Position. A write from 500 to 580 passes 80,
			' together with objectID, to doc.pdf4net_symbol00001.
			Dim p As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, pdfContent)
			Dim p2 As Long = pdfStream.Position

			doc.pdf4net_symbol00001(Me.objectID, p2 - p)
		End Sub
#End Region
	End Class
End Namespace
