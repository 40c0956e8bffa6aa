' Writes one PDF dictionary that carries an /OCGs array, a /D reference and a /Configs array, each
' pointing at separate child objects held by this instance. Every traversal visits the children in
' a fixed order: the OCGs list, then the single D object, then the Configs list. A null field or
' an empty list is skipped both when visiting and when writing keys. Children are numbered through
' the shared ByRef counter in AssignObjectID and written ahead of this object in both save paths.
' SaveObject also reports the written byte count to the document.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00007

	''' <summary>
	''' Additional Data Declaration Dictionary Class
	''' </summary>
	Friend Class PDFAdditionalDataDeclarationEx
		Inherits PDFImportedObject
#Region "Constructor"
		' <summary>
		' Empty constructor of the class
		' </summary>
		Public Sub New()
		End Sub
#End Region

#Region "Properties"
		Public Property OCGs() As System.Collections.ArrayList
			Get
				Return Me.ocgList
			End Get
			Set
				Me.ocgList = Value
			End Set
		End Property
		''' <summary>
		''' Children for /OCGs. Among the children, every override walks this list before D and
		''' Configs.
		''' </summary>
		Private ocgList As System.Collections.ArrayList

		''' <summary>
		''' Exposes defaultConfig under the name D, matching the /D key it is written to.
		''' </summary>
		Public Property D() As Global.pdf4net_symbol000051.pdf4net_symbol00007
			Get
				Return Me.defaultConfig
			End Get
			Set
				Me.defaultConfig = Value
			End Set
		End Property
		''' <summary>
		''' A single child written as "/D n 0 R" when set. Nothing omits both the key and every
		''' visit to it.
		''' </summary>
		Private defaultConfig As Global.pdf4net_symbol000051.pdf4net_symbol00007
		Public Property Configs() As System.Collections.ArrayList
			Get
				Return Me.configList
			End Get
			Set
				Me.configList = Value
			End Set
		End Property
		''' <summary>
		''' Children referenced from /Configs, of the same type as D. Every pass visits them after
		''' D.
		''' </summary>
		Private configList As System.Collections.ArrayList
#End Region

#Region "Methods"
		' <summary>
		' save object to stream
		' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef totalObjects As Integer)
			' Skips a repeat write only when the saved flag came from this same stream.
			If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
				Return
			End If

			' The three groups are saved ahead of this object in a fixed order. Each child
			' receives this object's document through pdf4net_symbol00006 for its own write and is
			' then reset with Nothing.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					ocg.pdf4net_symbol00006(Me.document)
					ocg.pdf4net_symbol00003(pdfStream, totalObjects)
					ocg.pdf4net_symbol00006(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
				Next
			End If
			If Me.defaultConfig IsNot Nothing Then
				Me.defaultConfig.pdf4net_symbol00006(Me.document)
				Me.defaultConfig.pdf4net_symbol00003(pdfStream, totalObjects)
				Me.defaultConfig.pdf4net_symbol00006(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
			End If
			If Me.configList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.configList.Count - 1
					Dim cfgDict As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(loopVar), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					cfgDict.pdf4net_symbol00006(Me.document)
					cfgDict.pdf4net_symbol00003(pdfStream, totalObjects)
					cfgDict.pdf4net_symbol00006(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
				Next
			End If
			' Only after every child has been written do the base call and this object's own text
			' follow.
			MyBase.pdf4net_symbol00003(pdfStream, totalObjects)

			Dim pdfContent As New StringBuilder()
			pdfContent.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf, Me.objectID)

			If Me.ocgList IsNot Nothing AndAlso Me.ocgList.Count > 0 Then
				pdfContent.Append("/OCGs [")
				For j As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg1 As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(j), Global.pdf4net_symbol000041.z)
					' Each OCG adds "n 0 R ", so children numbered 3 and 4 give "/OCGs [3 0 R 4 0
					' R ]".
					pdfContent.AppendFormat("{0} 0 R ", CType(ocg1, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
				Next j
				pdfContent.Append("]" + vbLf)
			End If
			If Me.defaultConfig IsNot Nothing Then
				' A single reference on its own line: D numbered 9 gives "/D 9 0 R".
				pdfContent.AppendFormat("/D {0} 0 R" + vbLf, CType(Me.defaultConfig, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
			End If
			If Me.configList IsNot Nothing AndAlso Me.configList.Count > 0 Then
				pdfContent.Append("/Configs [")
				For j As Integer = 0 To Me.configList.Count - 1
					Dim pdfObj As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(j), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					' Two configs numbered 10 and 11 produce "/Configs [10 0 R 11 0 R ]".
					pdfContent.AppendFormat("{0} 0 R ", CType(pdfObj, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
				Next j
				pdfContent.Append("]" + vbLf)
			End If

			pdfContent.Append(">>" + vbLf + "endobj" + vbLf)

			' A direct write with no length recorded; SaveObject is the path that reports the
			' size.
			Me.writeStringToStream(pdfStream, pdfContent.ToString())
		End Sub

		' <summary>
		' save cross reference table to stream
		' </summary>
		' <param name="pdfStream">pdf stream</param>
		Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
			' The cross-reference guard uses its own flag and stream, separate from the
			' object-write guard.
			If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is pdfStream Then
				Return
			End If
			' Cross-reference entries follow the same child order as the object write, with this
			' object's own entry last.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					ocg.pdf4net_symbol00004(pdfStream)
				Next
			End If
			If Me.defaultConfig IsNot Nothing Then
				Me.defaultConfig.pdf4net_symbol00004(pdfStream)
			End If
			If Me.configList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.configList.Count - 1
					Dim cfgDict As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(loopVar), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					cfgDict.pdf4net_symbol00004(pdfStream)
				Next
			End If
			MyBase.pdf4net_symbol00004(pdfStream)
		End Sub

		' <summary>
		' assign the object to has to be saved
		' </summary>
		' <param name="firstPageID">the first page id</param>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			' The base runs first, then the children in the usual order, so here this object is
			' handled before its children, unlike in AssignObjectID.
			MyBase.AssignObjectToFirstPage(firstPageID)
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					ocg.AssignObjectToFirstPage(firstPageID)
				Next
			End If
			If Me.defaultConfig IsNot Nothing Then
				Me.defaultConfig.AssignObjectToFirstPage(firstPageID)
			End If
			If Me.configList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.configList.Count - 1
					Dim cfgDict As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(loopVar), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					cfgDict.AssignObjectToFirstPage(firstPageID)
				Next
			End If
		End Sub

		' <summary>
		' assign object id fro all child objects
		' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			' All children draw from the same ByRef counter before the base call handles this
			' object. The caller sees whatever value the children and the base leave in it.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					ocg.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
			If Me.defaultConfig IsNot Nothing Then
				Me.defaultConfig.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If Me.configList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.configList.Count - 1
					Dim cfgDict As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(loopVar), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					cfgDict.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		' <summary>
		' save pdf object
		' </summary>
		' <param name="doc">pdf document</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
			' Keyed on doc.pdf4net_symbol00001(), so a repeat call with the same value returns
			' before any child is touched.
			If Me.IsSaved(doc.pdf4net_symbol00001()) Then
				Return
			End If

			' Same child order as pdf4net_symbol00003, with SaveObject called on each child
			' against the same doc and stream.
			If Me.ocgList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.ocgList.Count - 1
					Dim ocg As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(loopVar), Global.pdf4net_symbol000041.z)
					ocg.SaveObject(doc, pdfStream)
				Next
			End If
			If Me.defaultConfig IsNot Nothing Then
				Me.defaultConfig.SaveObject(doc, pdfStream)
			End If
			If Me.configList IsNot Nothing Then
				For loopVar As Integer = 0 To Me.configList.Count - 1
					Dim cfgDict As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(loopVar), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					cfgDict.SaveObject(doc, pdfStream)
				Next
			End If
			MyBase.SaveObject(doc, pdfStream)

			Dim pdfContent As New StringBuilder()
			' The text built below matches pdf4net_symbol00003 entry for entry; it only uses Do
			' While loops instead of For.
			pdfContent.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf, Me.objectID)

			If Me.ocgList IsNot Nothing AndAlso Me.ocgList.Count > 0 Then
				pdfContent.Append("/OCGs [")
				Dim j As Integer = 0
				Do While j < Me.ocgList.Count
					Dim ocg1 As Global.pdf4net_symbol000041.z = TryCast(Me.ocgList(j), Global.pdf4net_symbol000041.z)
					pdfContent.AppendFormat("{0} 0 R ", CType(ocg1, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
					j += 1
				Loop
				pdfContent.Append("]" + vbLf)
			End If
			If Me.defaultConfig IsNot Nothing Then
				pdfContent.AppendFormat("/D {0} 0 R" + vbLf, CType(Me.defaultConfig, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
			End If

			If Me.configList IsNot Nothing AndAlso Me.configList.Count > 0 Then
				pdfContent.Append("/Configs [")
				Dim j As Integer = 0
				Do While j < Me.configList.Count
					Dim pdfObj As Global.pdf4net_symbol000051.pdf4net_symbol00007 = TryCast(Me.configList(j), Global.pdf4net_symbol000051.pdf4net_symbol00007)
					pdfContent.AppendFormat("{0} 0 R ", CType(pdfObj, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001())
					j += 1
				Loop
				pdfContent.Append("]" + vbLf)
			End If

			pdfContent.Append(">>" + vbLf + "endobj" + vbLf)

			' The length is the change in Position, so 1200 to 1290 reports 90 with objectID to
			' doc.pdf4net_symbol00001. Children are not counted in that span, because their saves
			' finished before startPosition was read.
			Dim startPosition As Long = pdfStream.Position
			Me.WriteObjectToStream(pdfStream, pdfContent)
			Dim endPosition As Long = pdfStream.Position

			doc.pdf4net_symbol00001(Me.objectID, endPosition - startPosition)
		End Sub
#End Region
	End Class
End Namespace
