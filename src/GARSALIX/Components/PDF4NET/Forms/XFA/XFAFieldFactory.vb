' Turns an XFA template XmlNode into a typed XFAField object. CreateField reads the node's ui type
' and hands the node to the matching private Create method. That method builds the field and sets
' its Id, Name and value from child nodes. CreateField then copies access, geometry, visibility
' and margins onto the result. Nodes not named "field" are treated as radio-button groups, whose
' child "field" nodes are built as check buttons and turned into radio buttons. No state is kept
' between calls.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Forms

Imports System.Xml
Imports XFAUtilities

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
#If Not REMOVE_XFA_CODE Then

    Friend Class XFAFieldFactory
        ''' <summary>
        ''' Protected, so the factory cannot be created from outside; every member is Shared and is
        ''' called on the class.
        ''' </summary>
        Protected Sub New()
        End Sub
#Region "Initialization"

        ''' <summary>
        ''' Returns Nothing when the node is named "field" but its ui type matches none of the nine
        ''' handled names. The common properties below are set only on "field" nodes, so
        ''' radio-button groups built in the Else branch get none of them.
        ''' </summary>
        Public Shared Function CreateField(ByVal fieldDefinition As XmlNode) As XFAField
            Dim [field] As XFAField = Nothing
            ' Nodes with any other name, not only radio-button groups, go to
            ' CreateRadioButtonListField.
            If fieldDefinition.Name = "field" Then
                Dim uiType As String = XFADomUtils.GetUIType(fieldDefinition)
                ' The ui type names are distinct, so at most one of these independent If blocks
                ' assigns the field.
                If (uiType = "textEdit") Then
                    [field] = CreateTextEditField(fieldDefinition)
                End If
                If (uiType = "passwordEdit") Then
                    [field] = CreatePasswordEditField(fieldDefinition)
                End If
                If (uiType = "numericEdit") Then
                    [field] = CreateNumericEditField(fieldDefinition)
                End If
                If (uiType = "imageEdit") Then
                    [field] = CreateImageEditField(fieldDefinition)
                End If
                If (uiType = "dateTimeEdit") Then
                    [field] = CreateDateTimeEditField(fieldDefinition)
                End If
                If (uiType = "choiceList") Then
                    [field] = CreateChoiceListField(fieldDefinition)
                End If
                If (uiType = "checkButton") Then
                    [field] = CreateCheckButtonField(fieldDefinition, "")
                End If
                If (uiType = "button") Then
                    [field] = CreateButtonField(fieldDefinition)
                End If
                If (uiType = "barcode") Then
                    [field] = CreateBarcodeField(fieldDefinition)
                End If
                ' Each attribute is read separately, so a template that sets only "w" and "h"
                ' still goes through the getter for all eight size attributes.
                If [field] IsNot Nothing Then
                    [field].Access = XFADomUtils.GetNodeAccess(fieldDefinition)
                    [field].AccessNote = XFADomUtils.GetAccessNote(fieldDefinition)
                    [field].X = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "x")
                    [field].Y = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "y")
                    [field].Width = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "w")
                    [field].Height = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "h")
                    [field].MinimumWidth = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "minW")
                    [field].MaximumWidth = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "maxW")
                    [field].MinimumHeight = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "minH")
                    [field].MaximumHeight = XFADomUtils.GetSizeAttributeValue(fieldDefinition, "maxH")
                    [field].SetVisibility(XFADomUtils.GetNodeVisibility(fieldDefinition))
                    ' Every "margin" child is applied in turn, so when there are several, the last
                    ' one's insets win.
                    For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                        If fieldDefinition.ChildNodes(i).Name = "margin" Then
                            Dim marginDefinition As XmlNode = fieldDefinition.ChildNodes(i)
                            [field].MarginLeft = XFADomUtils.GetSizeAttributeValue(marginDefinition, "leftInset")
                            [field].MarginTop = XFADomUtils.GetSizeAttributeValue(marginDefinition, "topInset")
                            [field].MarginRight = XFADomUtils.GetSizeAttributeValue(marginDefinition, "rightInset")
                            [field].MarginBottom = XFADomUtils.GetSizeAttributeValue(marginDefinition, "bottomInset")
                        End If
                    Next i
                End If
            Else
                'check radio button
                [field] = CreateRadioButtonListField(fieldDefinition)
            End If
            Return [field]

        End Function

        ''' <summary>
        ''' Reads the value, paragraph alignment, multi-line flag and picture clause from the
        ''' field's child nodes, in whatever order they appear.
        ''' </summary>
        Private Shared Function CreateTextEditField(ByVal fieldDefinition As XmlNode) As XFATextEditField
            Dim textEdit As New XFATextEditField()

            CType(textEdit, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(textEdit, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim baseNode As XmlNode = fieldDefinition.ChildNodes(i)
                If (baseNode.Name = "value") Then
                    textEdit.Value = XFADomUtils.GetNodeValue(baseNode)
                End If
                If baseNode.Name = "para" Then
                    Dim vAlign As String = XFADomUtils.GetNodeAttributeValue(baseNode, "vAlign")
                    ' Alignment counts as top both when vAlign is "top" and when the attribute
                    ' value is empty; any other value such as "middle" sets it to False.
                    textEdit.VerticalAlignTop = vAlign = "top" OrElse vAlign.Length = 0
                End If
                If baseNode.Name = "ui" Then
                    For j As Integer = 0 To baseNode.ChildNodes.Count - 1
                        If baseNode.ChildNodes(j).Name = "textEdit" Then
                            ' Only the exact string "1" turns multi-line on; "0", an empty value
                            ' or any other text leaves it False.
                            textEdit.MultiLine = (XFADomUtils.GetNodeAttributeValue(baseNode.ChildNodes(j), "multiLine") = "1")
                        End If
                    Next
                End If
                If baseNode.Name = "format" Then
                    Dim formatList As XmlNodeList = baseNode.ChildNodes
                    ' Each "picture" child overwrites PictureClause, so the last one in the format
                    ' node is kept.
                    For k As Integer = 0 To formatList.Count - 1
                        If formatList(k).Name = "picture" Then
                            textEdit.PictureClause = formatList(k).InnerText
                        End If
                    Next
                End If
            Next
            Return textEdit
        End Function

        ''' <summary>
        ''' Only the id, the name and a "value" child are read; all other children of a password
        ''' field are skipped.
        ''' </summary>
        Private Shared Function CreatePasswordEditField(ByVal fieldDefinition As XmlNode) As XFAPasswordEditField
            Dim passwordEdit As New XFAPasswordEditField()
            CType(passwordEdit, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(passwordEdit, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim baseNode As XmlNode = fieldDefinition.ChildNodes(i)
                If (baseNode.Name = "value") Then
                    passwordEdit.Value = XFADomUtils.GetNodeValue(baseNode)
                End If
            Next
            Return passwordEdit
        End Function

        Private Shared Function CreateNumericEditField(ByVal fieldDefinition As XmlNode) As XFANumericEditField
            Dim numericEdit As New XFANumericEditField()
            CType(numericEdit, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(numericEdit, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim baseNode As XmlNode = fieldDefinition.ChildNodes(i)
                If baseNode.Name = "value" Then
                    ' The content type has to be set before SetCanonicalValue, because the
                    ' canonical text is read under the field's current value type.
                    Dim contentType As XFAContentType = XFADomUtils.GetNodeContentType(baseNode)

                    ' A Null content type leaves the value type the field already has.
                    If contentType <> XFAContentType.Null Then
                        numericEdit.SetValueType(contentType)
                    End If

                    Dim canonicalValue As String = XFADomUtils.GetNodeValue(baseNode)
                    numericEdit.SetCanonicalValue(canonicalValue)
                ElseIf baseNode.Name = "format" Then
                    Dim formatList As XmlNodeList = baseNode.ChildNodes
                    For j As Integer = 0 To formatList.Count - 1
                        If formatList(j).Name = "picture" Then
                            numericEdit.PictureClause = formatList(j).InnerText
                        End If
                    Next j
                End If
            Next
            Return numericEdit
        End Function

        ''' <summary>
        ''' Reads the image bytes, content type and aspect from the "value" node, and the storage
        ''' mode from the "ui" node.
        ''' </summary>
        Private Shared Function CreateImageEditField(ByVal fieldDefinition As XmlNode) As XFAImageEditField
            Dim imageEdit As New XFAImageEditField()
            CType(imageEdit, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(imageEdit, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)
                If value.Name = "value" Then
                    imageEdit.SetValueType(XFADomUtils.GetNodeContentType(value))
                    Dim uriValue As String = XFADomUtils.GetNodeValue(value)
                    ' Non-empty text is decoded with Convert.FromBase64String, which throws
                    ' FormatException for text that is not Base64; nothing in this method catches
                    ' it.
                    If uriValue <> "" Then
                        imageEdit.ImageData = Convert.FromBase64String(uriValue)
                    End If
                    ' The first child of the value node is taken as the image element; its
                    ' contentType and aspect attributes are copied.
                    Dim e_image As XmlNode = value.FirstChild
                    If e_image IsNot Nothing Then
                        imageEdit.ContentType = XFADomUtils.GetNodeAttributeValue(e_image, "contentType")
                        Dim imageAspect As String = XFADomUtils.GetNodeAttributeValue(e_image, "aspect")
                        ' The aspect is parsed ignoring case; an empty or unknown aspect throws,
                        ' the exception is swallowed, and ImageAspect keeps whatever value it had.
                        Try
                            imageEdit.ImageAspect = CType([Enum].Parse(GetType(XFAImageAspect), imageAspect, True), XFAImageAspect)
                        Catch e As Exception
                        End Try
                    End If
                End If
                If value.Name = "ui" Then
                    Dim e_image As XmlNode = value.FirstChild
                    Dim dataAttributeValue As String = XFADomUtils.GetNodeAttributeValue(e_image, "data")
                    ' Only the exact string "embed" selects Embed; an empty or any other data
                    ' value gives Export.
                    imageEdit.ImageStorageMode = If(dataAttributeValue = "embed", XFAImageStorageMode.Embed, XFAImageStorageMode.Export)
                End If
            Next
            Return imageEdit
        End Function

        ''' <summary>
        ''' XFADateTimeEditField starts with the DateTime content type, and a "value" node whose
        ''' content type is not Null switches it to Date or Time before the value is parsed.
        ''' </summary>
        Private Shared Function CreateDateTimeEditField(ByVal fieldDefinition As XmlNode) As XFADateTimeEditField
            Dim dateTimeField As New XFADateTimeEditField()
            CType(dateTimeField, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(dateTimeField, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)
                If value.Name = "value" Then
                    Dim contentType As XFAContentType = XFADomUtils.GetNodeContentType(value)
                    If contentType <> XFAContentType.Null Then
                        dateTimeField.SetValueType(contentType)
                    End If
                    ' The text is trimmed first, so spaces or line breaks around it in the XML do
                    ' not reach the parser. SetCanonicalValue picks the parser from the value type
                    ' and sets Value to Nothing when parsing throws.
                    Dim canonicalValue As String = XFADomUtils.GetNodeValue(value).Trim()
                    dateTimeField.SetCanonicalValue(canonicalValue)
                End If
            Next
            Return dateTimeField
        End Function

        ''' <summary>
        ''' The selected value is held in a local and applied only after every child has been read,
        ''' so the items are already in the list whatever the order of the XML nodes.
        ''' </summary>
        Private Shared Function CreateChoiceListField(ByVal fieldDefinition As XmlNode) As XFAChoiceListField

            Dim choiceList As New XFAChoiceListField()
            CType(choiceList, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(choiceList, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            Dim canonicalValue As String = Nothing
            Dim usedefault As Boolean = True
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)

                If value.Name = "ui" Then
                    Dim e_image As XmlNode = value.FirstChild
                    ' The "open" attribute is parsed into a display mode ignoring case, and only
                    ' when it is not empty.
                    Dim openAttrValue As String = XFADomUtils.GetNodeAttributeValue(e_image, "open")
                    If openAttrValue.Length > 0 Then
                        choiceList.SetDisplayMode(CType([Enum].Parse(GetType(XFAChoiceListDisplayMode), openAttrValue, True), XFAChoiceListDisplayMode))
                    End If
                    ' Unlisted values are allowed only when textEntry is exactly "1".
                    choiceList.AllowUnlistedValue = XFADomUtils.GetNodeAttributeValue(e_image, "textEntry") = "1"
                End If

                If value.Name = "value" Then
                    canonicalValue = XFADomUtils.GetNodeValue(value)
                End If


                If value.Name = "items" Then
                    ' The first "items" node creates the list, with each item's name and value
                    ' both set to the same text. Every later "items" node only overwrites existing
                    ' entries by position.
                    If usedefault Then
                        For j As Integer = 0 To value.ChildNodes.Count - 1
                            Dim v As String = value.ChildNodes(j).InnerText
                            Dim itm As New XFAListItem(v, v)
                            choiceList.Items.Add(itm)
                        Next
                        usedefault = False
                    Else
                        ' With save="1" a later node sets the stored values; otherwise it sets the
                        ' display names. For example, first items A and B followed by save="1"
                        ' items 1 and 2 give the pairs (A,1) and (B,2).
                        Dim save As Boolean = XFADomUtils.GetNodeAttributeValue(value, "save") = "1"
                        For j As Integer = 0 To value.ChildNodes.Count - 1
                            Dim v As String = value.ChildNodes(j).InnerText
                            ' Entries past the end of the list the first node built are ignored,
                            ' so later nodes never add items.
                            If j < choiceList.Items.Count Then
                                If save Then
                                    choiceList.Items(j).Value = v
                                Else
                                    choiceList.Items(j).Name = v
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            choiceList.SelectedValue = canonicalValue
            Return choiceList
        End Function

        ''' <summary>
        ''' defaultName is used when the node has no name; a radio-button group passes its own name
        ''' here so that its unnamed children take the group's name.
        ''' </summary>
        Private Shared Function CreateCheckButtonField(ByVal fieldDefinition As XmlNode, ByVal defaultName As String) As XFACheckButtonField
            Dim checkButton As New XFACheckButtonField()
            CType(checkButton, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(checkButton, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            If checkButton.Name.Length = 0 Then
                CType(checkButton, XFABasicContainer).Name = defaultName
            End If
            Dim canonicalValue As String = Nothing
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)
                If value.Name = "ui" Then
                    Dim e_image As XmlNode = value.FirstChild
                    Dim allowNeutralVal As String = XFADomUtils.GetNodeAttributeValue(e_image, "allowNeutral")
                    ' The neutral state is allowed only when allowNeutral is exactly "1".
                    checkButton.SetAllowNeutral(allowNeutralVal = "1")
                End If
                If value.Name = "value" Then
                    canonicalValue = XFADomUtils.GetNodeValue(value, Nothing)
                End If
                ' The position of each item sets its meaning: the first is the checked value, the
                ' second the unchecked value and the third the neutral value. Any further items
                ' are ignored.
                If value.Name = "items" Then
                    For j As Integer = 0 To value.ChildNodes.Count - 1
                        Dim v As String = value.ChildNodes(j).InnerText
                        If j = 0 Then
                            checkButton.CheckedValueString = v
                        End If
                        If j = 1 Then
                            checkButton.UncheckedValueString = v
                        End If
                        If j = 2 Then
                            checkButton.NeutralValueString = v
                        End If
                    Next
                End If
            Next
            ' The value is applied after the loop, so the checked, unchecked and neutral strings
            ' from "items" are already set when it is assigned. It stays Nothing when there is no
            ' "value" child.
            checkButton.Value = canonicalValue
            Return checkButton
        End Function

        ''' <summary>
        ''' Looks for a "submit" child inside a click event. If one is found, an HTTP submit button
        ''' is built; otherwise a plain button with the node's id and name is built.
        ''' </summary>
        Private Shared Function CreateButtonField(ByVal fieldDefinition As XmlNode) As XFAButtonField
            Dim submit As XmlNode = Nothing
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim eventDef As XmlNode = fieldDefinition.ChildNodes(i)
                If eventDef.Name = "event" Then
                    Dim activityValue As String = XFADomUtils.GetNodeAttributeValue(eventDef, "activity")
                    ' The activity is lower-cased before the comparison, so "Click" and "CLICK"
                    ' also match.
                    If activityValue.ToLower() = "click" Then
                        Dim j As Integer = 0
                        Do While j < eventDef.ChildNodes.Count
                            If eventDef.ChildNodes(j).Name = "submit" Then
                                submit = eventDef.ChildNodes(j)
                                Exit Do
                            End If
                            j += 1
                        Loop
                        ' The first submit found under a click event stops both loops; later
                        ' events are not examined.
                        If submit IsNot Nothing Then
                            Exit For
                        End If
                    End If
                End If
            Next i

            Dim button As XFAButtonField = Nothing
            If submit Is Nothing Then
                button = New XFAButtonField()
                CType(button, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
                CType(button, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            Else
                Dim httpSubmitButton As New XFAHttpSubmitButtonField()
                ' The submit node's "target" attribute becomes the button's Url; no other property
                ' is set on this branch.
                httpSubmitButton.Url = XFADomUtils.GetNodeAttributeValue(submit, "target")
                button = httpSubmitButton
            End If
            Return button
        End Function

        Private Shared Function CreateBarcodeField(ByVal fieldDefinition As XmlNode) As XFABarcodeField
            Dim barcode As New XFABarcodeField()
            CType(barcode, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            CType(barcode, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)
                If value.Name = "ui" Then
                    Dim e_image As XmlNode = value.FirstChild
                    Dim typeString As String = XFADomUtils.GetNodeAttributeValue(e_image, "type")
                    Try
                        ' The barcode type is parsed ignoring case; an empty or unknown type name
                        ' makes Enum.Parse throw, and the Catch sets the Unknown type instead.
                        barcode.SetBarcodeType(CType([Enum].Parse(GetType(XFABarcodeType), typeString, True), XFABarcodeType))
                    Catch
                        barcode.SetBarcodeType(XFABarcodeType.Unknown)
                    End Try
                End If
                If value.Name = "value" Then
                    ' If there are several "value" children, each overwrites Data, so the last one
                    ' is kept.
                    barcode.Data = XFADomUtils.GetNodeValue(value)
                End If
            Next
            Return barcode
        End Function

        Private Shared Function CreateRadioButtonListField(ByVal fieldDefinition As XmlNode) As XFARadioButtonListField
            Dim radioButtonGroup As New XFARadioButtonListField()
            CType(radioButtonGroup, XFABasicContainer).Id = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "id")
            ' The group's name must be set before the loop, because it is passed as the default
            ' name for each child check button.
            CType(radioButtonGroup, XFABasicContainer).Name = XFADomUtils.GetNodeAttributeValue(fieldDefinition, "name")
            For i As Integer = 0 To fieldDefinition.ChildNodes.Count - 1
                Dim value As XmlNode = fieldDefinition.ChildNodes(i)
                ' Only child nodes named "field" become radio buttons; each is read as a check
                ' button and then converted, and the buttons are added in document order.
                If value.Name = "field" Then
                    Dim radio As XFACheckButtonField = CreateCheckButtonField(value, radioButtonGroup.Name)
                    Dim groupedRadio As XFARadioButtonField = radio.CreateRadioButtonField()
                    radioButtonGroup.Items.Add(groupedRadio)
                End If
            Next i
            Return radioButtonGroup
        End Function

#End Region

    End Class

#End If

End Namespace
