' Turns parsed action dictionaries into typed action objects, and writes an action together with
' the actions chained after it. wrapPDFActionFromDictionary picks a wrapper from the dictionary's
' Subtype. It then wraps each entry of the Next list recursively and appends the result to
' Actions. On output, every save, numbering and cross-reference pass visits the chained actions
' before the action itself. As a result, chained actions receive lower object numbers, their
' cross-reference entries come first, and GetNextKey can cite their numbers in this action's /Next
' entry. Chained actions are given this action's document only while they are being written.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports PDFDictionary = GARSALIX.Components.PDF4NET.PDFFile.PDFRestoredAction

Namespace GARSALIX.Components.PDF4NET.Actions
	<ComVisible(True)> Public MustInherit Class PDFAction
		Inherits PDFObject

		''' <summary>
		''' The document the action is written into; chained actions receive it only while their
		''' parent writes them, and it is reset to Nothing afterwards.
		''' </summary>
		Protected Friend document As PDFDocument
		Protected annotation As Annotations.PDFAnnotation
		''' <summary>
		''' Actions chained after this one (the /Next entry), each a PDFAction; every save pass
		''' walks this list before handling the action itself.
		''' </summary>
		Protected actionList As New ArrayList()

		Protected Sub New()
		End Sub

		Friend Property ActionDocument() As PDFDocument
			Get
				Return document
			End Get
			Set(value As PDFDocument)
				document = value
			End Set
		End Property

		Friend Property ActionAnnotation() As Annotations.PDFAnnotation
			Get
				Return annotation
			End Get
			Set(value As Annotations.PDFAnnotation)
				annotation = value
			End Set
		End Property

		Public ReadOnly Property Actions() As ArrayList
			Get
				Return actionList
			End Get
		End Property


#Region "Wrapping method"
		''' <summary>
		''' Returns Nothing when the dictionary is Nothing, when its Subtype matches none of the
		''' nine names, or when the matching wrapper returns Nothing; in those cases the Next chain
		''' is not wrapped either. Chained dictionaries that wrap to Nothing are skipped, so Actions
		''' can be shorter than Next.
		''' </summary>
		Friend Shared Function wrapPDFActionFromDictionary(actionDictionary As PDFDictionary) As PDFAction
			Dim action As PDFAction = Nothing

			If actionDictionary IsNot Nothing Then
				' The Subtype tests are separate Ifs, but the names are distinct, so at most one
				' wrapper runs.
				If (actionDictionary.Subtype = "/GoTo") Then
					action = wrapGoToAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/GoToR") Then
					action = wrapRemoteGoToAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/Launch") Then
					action = wrapLaunchAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/URI") Then
					action = wrapURIAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/JavaScript") Then
					action = wrapJavaScriptAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/SubmitForm") Then
					action = wrapSubmitFormAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/ResetForm") Then
					action = wrapResetFormAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/Hide") Then
					action = wrapHideAction(actionDictionary)
				End If
				If (actionDictionary.Subtype = "/Named") Then
					action = wrapNamedAction(actionDictionary)
				End If

				If actionDictionary.Next IsNot Nothing AndAlso action IsNot Nothing Then
					Dim i As Integer = 0
					' Each chained dictionary is wrapped by this same method, so chains nested
					' inside chained actions are wrapped at any depth.
					While i < actionDictionary.Next.Count
						Dim nextActionDic As PDFDictionary = CType(actionDictionary.Next(i), PDFDictionary)
						Dim nextAction As PDFAction = wrapPDFActionFromDictionary(nextActionDic)
						If nextAction IsNot Nothing Then
							action.Actions.Add(nextAction)
						End If
						i += 1
					End While
				End If
			End If

			Return action
		End Function

		''' <summary>
		''' This wrapper is the only one that keeps the source dictionary on its result
		''' (ActionDictionary).
		''' </summary>
		Friend Shared Function wrapGoToAction(actionDictionary As PDFDictionary) As PDFGoToAction
			Dim res As New PDFGoToAction()
			res.ActionDictionary = actionDictionary

			If actionDictionary.DestArray IsNot Nothing Then
				res.MagnificationMode = actionDictionary.DestArray.MagnificationMode

				' Each coordinate is parsed in its own Try, so a missing or unparsable value
				' leaves only that property at its default while the others are still read.
				' Invariant culture makes "12.5" parse the same way under any locale.
				Try
					If actionDictionary.DestArray.LeftArray.Length > 0 Then
						res.Left = Single.Parse(actionDictionary.DestArray.LeftArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.RightArray.Length > 0 Then
						res.Right = Single.Parse(actionDictionary.DestArray.RightArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.TopArray.Length > 0 Then
						res.Top = Single.Parse(actionDictionary.DestArray.TopArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.BottomArray.Length > 0 Then
						res.Bottom = Single.Parse(actionDictionary.DestArray.BottomArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					' A zoom written as "null" means no zoom value, so it is left unset rather
					' than parsed.
					If actionDictionary.DestArray.ZoomArray.Length > 0 AndAlso actionDictionary.DestArray.ZoomArray <> "null" Then
						res.Zoom = Single.Parse(actionDictionary.DestArray.ZoomArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
			End If

			Return res
		End Function

		'Method gets the PDFActionDictionary for the parameter and wraps and returns the Action
		'PDFAction.wrap with PDFActionDictionary of type RemoteGoTo
		Friend Shared Function wrapRemoteGoToAction(actionDictionary As PDFDictionary) As PDFRemoteGoToAction
			Dim action As New PDFRemoteGoToAction()

			If actionDictionary.DestArray IsNot Nothing Then
				action.MagnificationMode = actionDictionary.DestArray.MagnificationMode

				Try
					If actionDictionary.DestArray.LeftArray.Length > 0 Then
						action.Left = Single.Parse(actionDictionary.DestArray.LeftArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.RightArray.Length > 0 Then
						action.Right = Single.Parse(actionDictionary.DestArray.RightArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.TopArray.Length > 0 Then
						action.Top = Single.Parse(actionDictionary.DestArray.TopArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				Try
					If actionDictionary.DestArray.BottomArray.Length > 0 Then
						action.Bottom = Single.Parse(actionDictionary.DestArray.BottomArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				' Here a "null" zoom is passed to Single.Parse; the FormatException is caught, so
				' Zoom stays at its default, as in the GoTo wrapper.
				Try
					If actionDictionary.DestArray.ZoomArray.Length > 0 Then
						action.Zoom = Single.Parse(actionDictionary.DestArray.ZoomArray, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
					End If
				Catch
				End Try
				action.PageNumber = actionDictionary.DestArray.PageNumber
			End If

			' The target comes from the file-specification object when there is one, otherwise
			' from the plain FS string; the launch and submit-form wrappers use the same rule.
			If actionDictionary.file IsNot Nothing Then
				action.RemoteFile = actionDictionary.file.EncodedFilePath
			Else
				action.RemoteFile = actionDictionary.FS
			End If

			Return action
		End Function

		Friend Shared Function wrapLaunchAction(actionDictionary As PDFDictionary) As PDFLaunchAction
			Dim action As New PDFLaunchAction()
			If actionDictionary.file IsNot Nothing Then
				action.File = actionDictionary.file.EncodedFilePath
			Else
				action.File = actionDictionary.FS
			End If

			Return action
		End Function

		Friend Shared Function wrapURIAction(actionDictionary As PDFDictionary) As PDFURIAction
			Dim action As New PDFURIAction()
			action.URI = actionDictionary.URI
			Return action
		End Function

		Friend Shared Function wrapJavaScriptAction(actionDictionary As PDFDictionary) As PDFJavaScriptAction
			Dim action As New PDFJavaScriptAction()
			' An inline JS string takes priority; otherwise the script stream is decoded through
			' its Filter and the bytes are turned into text by PdfUtils.DecodeText. If neither is
			' present, Script stays at its default.
			If actionDictionary.JS.Length > 0 Then
				action.Script = actionDictionary.JS
			ElseIf actionDictionary.Stream IsNot Nothing AndAlso actionDictionary.Stream.DecodeBytes() IsNot Nothing Then
				Dim js As Byte() = PDFFile.DecodeData(actionDictionary.Stream.DecodeBytes(), actionDictionary.Stream.Filter)
				action.Script = PdfCore.PdfUtils.DecodeText(js)
			End If
			Return action
		End Function

		Friend Shared Function wrapSubmitFormAction(actionDictionary As PDFDictionary) As PDFSubmitFormAction
			Dim action As New PDFSubmitFormAction()
			If actionDictionary.file IsNot Nothing Then
				action.Url = actionDictionary.file.EncodedFilePath
			Else
				action.Url = actionDictionary.FS
			End If

			' -1 marks the flags as absent in the dictionary, which leaves the action's own
			' default Flags.
			If actionDictionary.SubmitFlags <> -1 Then
				action.Flags = actionDictionary.SubmitFlags
			End If
			Return action
		End Function

		Friend Shared Function wrapResetFormAction(actionDictionary As PDFDictionary) As PDFResetFormAction
			Dim action As New PDFResetFormAction()

			If actionDictionary.ResetFlags <> -1 Then
				action.Flags = actionDictionary.ResetFlags
			End If

			' Fields is created only when at least one name exists, so it keeps its default for an
			' empty list. Entries that are not strings become Nothing through TryCast before the
			' whitespace check.
			If actionDictionary.ResetFormFields IsNot Nothing AndAlso actionDictionary.ResetFormFields.Count > 0 Then
				action.Fields = New StringCollection()
				For i As Integer = 0 To actionDictionary.ResetFormFields.Count - 1
					Dim s As String = TryCast(actionDictionary.ResetFormFields(i), String)
					' Entries for which PDFFile.checkWhiteSpaces returns True are left out.
					If Not PDFFile.checkWhiteSpaces(s) Then
						action.Fields.Add(s)
					End If
				Next
			End If
			Return action
		End Function

		Friend Shared Function wrapHideAction(actionDictionary As PDFDictionary) As PDFHideAction
			Dim action As New PDFHideAction()
			action.FieldName = actionDictionary.FieldNameString
			' An absent flag (empty string) counts as hide, matching the PDF default; otherwise
			' only the exact text "true" hides, so "false" or any other value shows the field.
			action.Hide = actionDictionary.Flag = "" OrElse actionDictionary.Flag = "true"
			Return action
		End Function

		''' <summary>
		''' The stored name includes its leading slash, so "/Name" is cut to "Name" and matched
		''' case-insensitively against NamedAction. An unknown name or any other failure returns
		''' Nothing, which makes wrapPDFActionFromDictionary return Nothing as well.
		''' </summary>
		Friend Shared Function wrapNamedAction(actionDictionary As PDFDictionary) As PDFNamedAction
			Try
				Dim result As New PDFNamedAction()
				Dim nameWithOutSlash As String = actionDictionary.NameData
				If nameWithOutSlash.Length > 0 Then
					nameWithOutSlash = nameWithOutSlash.Substring(1)
				End If

				result.NamedAction = DirectCast([Enum].Parse(GetType(NamedAction), nameWithOutSlash, True), NamedAction)
				Return result
			Catch
				Return Nothing
			End Try
		End Function
#End Region

		''' <summary>
		''' Chained actions are written first so they take the lower running numbers. For example,
		''' with b = 5 and two chained actions, those become objects 5 and 6, this action becomes 7,
		''' and b ends at 8.
		''' </summary>
		Friend Overrides Sub _SaveObjectInStream(outStream As Stream, ByRef b As Int32)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).ActionDocument = document
				CType(actionList(i), PDFAction)._SaveObjectInStream(outStream, b)
				CType(actionList(i), PDFAction).ActionDocument = Nothing
			Next i
			MyBase._SaveObjectInStream(outStream, b)
		End Sub

		''' <summary>
		''' Entries are emitted in the same children-first order as _SaveObjectInStream, so each
		''' line lines up with its object number.
		''' </summary>
		Friend Overrides Sub _SaveXReference(outStream As Stream)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction)._SaveXReference(outStream)
			Next i
			MyBase._SaveXReference(outStream)
		End Sub

		''' <summary>
		''' Must run after the chained actions have their numbers. With objects 5 and 6 chained it
		''' returns "/Next [5 0 R 6 0 R ]" plus a line feed; with nothing chained it returns an
		''' empty string.
		''' </summary>
		Protected Function GetNextKey() As String
			Dim res As New StringBuilder()
			If actionList.Count > 0 Then
				res.Append("/Next [")
				For i As Integer = 0 To actionList.Count - 1
					res.AppendFormat("{0} 0 R ", CType(actionList(i), PDFAction).objectID)
				Next i
				res.AppendFormat("]" & ControlChars.Lf)
			End If
			Return res.ToString()
		End Function


		Protected Friend Overrides Sub AssignObjectToFirstPage(firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)
			For i As Integer = 0 To actionList.Count - 1
				' Every chained action, at any depth, receives the same first-page id as this
				' action.
				TryCast(actionList(i), PDFAction).AssignObjectToFirstPage(firstPageID)
			Next i
		End Sub

		''' <summary>
		''' Chained actions are numbered before this one, consuming pdfObjectID in the same
		''' children-first order the write uses.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(saveSessionID As Integer, ByRef pdfObjectID As Long, assignMode As Integer)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		''' <summary>
		''' Chained actions are saved first; then the base method stamps this action with the
		''' document's current save session.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(doc As PDFDocument, pdfStream As Stream)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).SaveObject(doc, pdfStream)
			Next
			MyBase.SaveObject(doc, pdfStream)
		End Sub
#Region "Writing by running object number"

		''' <summary>
		''' Writes the chained actions, then takes the next object number for this action and
		''' records where it starts. Each action overrides it to write its dictionary after this
		''' call.
		''' </summary>
		Friend Overrides Sub Save(ByVal fs As Stream, ByRef eofPos As Integer)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).ActionDocument = document
				CType(actionList(i), PDFAction).Save(fs, eofPos)
				CType(actionList(i), PDFAction).ActionDocument = Nothing
			Next i
			MyBase._SaveObjectInStream(fs, eofPos)
		End Sub

		''' <summary>
		''' Writes the cross-reference entries of the chained actions and of this one, in the order
		''' Save wrote them.
		''' </summary>
		Friend Overridable Sub SetPositionInFile(ByVal fs As Stream)
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).SetPositionInFile(fs)
			Next i
			MyBase._SaveXReference(fs)
		End Sub

		''' <summary>
		''' Adds to count the objects Save writes: this action and its chained actions.
		''' </summary>
		Friend Overridable Sub AssignID(ByRef count As Integer)
			' For example, an action with two chained actions that have none of their own adds 3
			' to count.
			For i As Integer = 0 To actionList.Count - 1
				CType(actionList(i), PDFAction).AssignID(count)
			Next i
			count += 1
		End Sub

#End Region
	End Class
End Namespace
