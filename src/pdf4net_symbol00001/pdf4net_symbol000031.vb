Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Actions

Namespace pdf4net_symbol00001
    '''<exclude/>
    Friend Class pdf4net_symbol000031

        ''' <summary>
        ''' One instance serves one imported page. Every creator maps its widget rectangle against
        ''' sourcePage.
        ''' </summary>
        Dim sourcePage As PDFImportedPage
        ''' <summary>
        ''' The page passed here is stored once and handed to the rectangle mapping call in every
        ''' creator, so one instance yields rectangles for widgets of that single page only.
        ''' </summary>
        Friend Sub New(ByVal sourcePage As PDFImportedPage)
            Me.sourcePage = sourcePage
        End Sub


        ''' <summary>
        ''' Resolves a field's inherited values along the pdf4net_symbol00001() chain, builds the
        ''' matching field type, then applies actions. Returns Nothing for unsupported types.
        ''' </summary>
        Friend Function pdf4net_symbol00001(ByVal start As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFField
            ' field stays Nothing unless one of the type branches further down assigns it.
            Dim field As PDFField = Nothing
            ' Each value in this block is read from start itself first. The chain loop below only
            ' fills a value that is still at its unset marker, so a value present on start always
            ' wins over any value from its chain.
            Dim fieldName As String = start.pdf4net_symbol00002()
            Dim mappingName As String = start.pdf4net_symbol00007()
            Dim tooltip As String = start.pdf4net_symbol00006()
            Dim fieldValue As String = start.pdf4net_symbol00008()
            Dim defaultValue As String = start.pdf4net_symbol00009()
            Dim defaultAppearance As String = start.pdf4net_symbol000021()
            Dim fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041 = start.pdf4net_symbol00001()
            ' fieldType picks the creator at the end of the method. It is read here so that
            ' start's own type beats every type found further up the chain.
            Dim fieldType As String = start.pdf4net_symbol00001()
            ' A flag word of 0 counts as unset. A field whose flags really are all clear therefore
            ' takes the first non-zero flag word found in its chain.
            Dim flag As Integer = start.pdf4net_symbol00002()
            Dim visibility As Integer = start.pdf4net_symbol00009()
            Dim align As Integer = start.pdf4net_symbol00008()
            Dim maxLen As Integer = start.pdf4net_symbol00006()
            ' options is an ArrayList reference, not a copy. It is written back onto start before
            ' the creators run, and the radio, drop-down and list creators then read it from
            ' there.
            Dim options As ArrayList = start.pdf4net_symbol00002()
            ' additionalActions is resolved along the chain in the same nearest-first way as the
            ' other values in this block.
            Dim additionalActions As Global.pdf4net_symbol00008.pdf4net_symbol00008 = start.pdf4net_symbol00001()

            Dim calcOrderIndex As Integer = 0
            ' calcOrderIndex is start's position in the list from
            ' start.pdf4net_symbol00001().pdf4net_symbol00002(). If start is not found it stays 0.
            If start.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then

                ' The comparison uses Is, so only the same node object matches, never an equal
                ' copy. Exit For stops at the first match, and the list is fetched again on each
                ' pass.
                For j = 0 To start.pdf4net_symbol00001().pdf4net_symbol00002().Count - 1
                    If start Is start.pdf4net_symbol00001().pdf4net_symbol00002()(j) Then
                        calcOrderIndex = j
                        Exit For
                    End If
                Next
            End If

            ' The walk begins at the first node of start's chain, not at start, because start's
            ' own values were already read above.
            Dim item As Global.pdf4net_symbol000051.pdf4net_symbol00010 = start.pdf4net_symbol00001()
            ' Each pass handles one chain node, from the nearest to the farthest, and the loop
            ' ends when pdf4net_symbol00001() returns Nothing.
            While item IsNot Nothing
                ' Builds the dotted full name from the nearest node outward. For example start
                ' "city" with chain names "address" then "form" gives "form.address.city".
                If fieldName.Length > 0 Then
                    ' The dot is added only when a name is already present, so an empty name on
                    ' start gives no leading dot. An empty name on a node in the middle still adds
                    ' one: "city" under "" under "form" gives "form..city".
                    fieldName = "." & fieldName
                End If

                ' Each node's name is put in front, so the farthest node ends up leftmost in the
                ' full name.
                fieldName = item.pdf4net_symbol00002() & fieldName

                ' Every value below is taken from the first chain node that supplies it. An empty
                ' string, Nothing, flag 0, or -1 for visibility, align and maxLen counts as "not
                ' set", so an explicit empty or zero on the field itself cannot stop inheritance.
                If fieldType.Length = 0 Then
                    ' Because the type comes from the nearest node that has one, a node with no
                    ' type of its own is built with the creator for its nearest typed ancestor.
                    fieldType = item.pdf4net_symbol00001()
                End If

                If mappingName.Length = 0 Then
                    ' The mapping name, tooltip and the two values follow the same rule: an empty
                    ' string is replaced, and a non-empty one is kept for good.
                    mappingName = item.pdf4net_symbol00007()
                End If

                If tooltip.Length = 0 Then
                    tooltip = item.pdf4net_symbol00006()
                End If

                If fieldValue.Length = 0 Then
                    fieldValue = item.pdf4net_symbol00008()
                End If

                If defaultValue.Length = 0 Then
                    defaultValue = item.pdf4net_symbol00009()
                End If


                If defaultAppearance.Length = 0 Then
                    defaultAppearance = item.pdf4net_symbol000021()
                End If


                ' fieldAppearance and options are checked against Nothing, not against emptiness,
                ' so an empty but present object on a nearer node stops the search.
                If fieldAppearance Is Nothing Then
                    fieldAppearance = item.pdf4net_symbol00001()
                End If

                If flag = 0 Then
                    ' The flag word is taken whole from the first node that has a non-zero one,
                    ' never merged bit by bit. Bits set only on a farther node are lost once a
                    ' nearer node supplies any flags.
                    flag = item.pdf4net_symbol00002()
                End If

                If visibility = -1 Then
                    ' For visibility, align and maxLen, -1 is the unset marker, so 0 is a real
                    ' value that stops inheritance.
                    visibility = item.pdf4net_symbol00009()
                End If

                If options Is Nothing Then
                    ' The first non-Nothing option list wins, even an empty one, so an empty list
                    ' on a nearer node hides a full list further up.
                    options = item.pdf4net_symbol00002()
                End If

                If align = -1 Then
                    align = item.pdf4net_symbol00008()
                End If

                If maxLen = -1 Then
                    maxLen = item.pdf4net_symbol00006()
                End If

                ' An index of 0 is read as "not found", so chain nodes are searched too. A field
                ' that truly sits at position 0 can be moved to a chain node's position.
                If calcOrderIndex = 0 AndAlso start.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then

                    ' This is the same reference search as for start, now made with the chain
                    ' node. Because calcOrderIndex stays 0 until a match, the nearest node found
                    ' in the list sets the index.
                    For j = 0 To start.pdf4net_symbol00001().pdf4net_symbol00002().Count - 1
                        If item Is start.pdf4net_symbol00001().pdf4net_symbol00002()(j) Then
                            calcOrderIndex = j
                            Exit For
                        End If
                    Next
                End If

                If additionalActions Is Nothing Then
                    ' Only the first non-Nothing actions object is kept. A farther node's actions
                    ' are ignored once a nearer node has one.
                    additionalActions = item.pdf4net_symbol00001()
                End If


                ' The chain advances only after every value on this node has been looked at, so
                ' each node is checked in full before its parent.
                item = item.pdf4net_symbol00001()
            End While
            ' The last fallback for the default appearance and resources, used only when no node
            ' in the chain provided one.
            If defaultAppearance.Length = 0 Then
                ' This fallback is read only after the whole chain, so any node's own default
                ' appearance outranks it.
                defaultAppearance = start.pdf4net_symbol00001().pdf4net_symbol00002()
            End If
            If fieldAppearance Is Nothing Then
                ' fieldAppearance gets the same last-resort treatment from the object returned by
                ' start.pdf4net_symbol00001().
                fieldAppearance = start.pdf4net_symbol00001().apg()
            End If
            ' Writes the resolved options back onto start before any creator runs. The radio,
            ' drop-down and list creators read their options from the context and would otherwise
            ' miss options inherited from the chain.
            start.pdf4net_symbol00002(options)
            ' Visibility still unset after the chain defaults to 0.
            If visibility = -1 Then visibility = 0
            ' Exactly one branch matches a given type and flag combination. An unknown field type
            ' leaves field as Nothing, and the method then returns Nothing.
            If fieldType = "/Tx" Then field = CreateTextBoxField(fieldName, fieldValue, defaultValue, defaultAppearance, fieldAppearance, flag, visibility, align, maxLen, start)
            ' For /Btn the pushbutton bit (65536) is tested first. A check box needs both the
            ' pushbutton and the radio (32768) bits clear, and a radio list needs only the radio
            ' bit.
            If fieldType = "/Btn" AndAlso (flag And 65536) = 65536 Then field = CreatePushbuttonField(fieldName, fieldValue, defaultAppearance, fieldAppearance, flag, visibility, start)
            ' The three /Btn tests check different bit masks, so at most one of the button
            ' creators runs for a given flag word.
            If fieldType = "/Btn" AndAlso (flag And 65536) = 0 AndAlso (flag And 32768) = 0 Then field = CreateCheckBoxField(fieldName, fieldValue, defaultAppearance, fieldAppearance, flag, visibility, start)
            If fieldType = "/Btn" AndAlso (flag And 65536) = 0 AndAlso (flag And 32768) = 32768 Then field = CreateRadioButtonListField(fieldName, fieldValue, defaultAppearance, fieldAppearance, flag, visibility, start)
            ' For /Ch the combo bit (131072) selects a drop-down list; without it the field
            ' becomes a list box.
            If fieldType = "/Ch" AndAlso (flag And 131072) = 131072 Then field = CreateDropDownListField(fieldName, fieldValue, defaultAppearance, fieldAppearance, flag, visibility, start)
            ' Only the combo bit separates the two /Ch creators. Every other bit of the flag word
            ' is passed on unchanged for the creator to read.
            If fieldType = "/Ch" AndAlso (flag And 131072) = 0 Then field = CreateListBoxField(fieldName, fieldValue, defaultAppearance, fieldAppearance, flag, visibility, start)
            ' A type other than /Tx, /Btn, /Ch or /Sig, including an empty one, matches no branch
            ' and leaves field as Nothing.
            If fieldType = "/Sig" Then field = CreateSignatureField(fieldName, fieldValue, defaultValue, defaultAppearance, fieldAppearance, flag, visibility, align, maxLen, start)



            If field Is Nothing Then
                ' This early return also skips the action loop, so nothing from the chain is
                ' attached to an unsupported field.
                Return Nothing
            End If

            ' These values overwrite the Tooltip each creator set from its context alone, so the
            ' inherited tooltip is the one kept.
            field.MappingName = mappingName
            ' The mapping name is set only here, after the creator returns, because no creator
            ' receives it.
            field.Tooltip = tooltip
            ' The index is stored as resolved above. A value of 0 can mean position 0 or that no
            ' node was found in the list.
            field.CalcOrderIndex = calcOrderIndex

            'apply actions
            While start IsNot Nothing

                ' The start parameter is reused as the walk cursor. From here on it moves up the
                ' chain and ends as Nothing, so code placed after this loop cannot read the
                ' original node through it.
                If start.pdf4net_symbol00001() IsNot Nothing Then

                    ' Each trigger slot is filled only while it is still Nothing, so the nearest
                    ' node defining a trigger wins and farther nodes only fill gaps. This mirrors
                    ' the value inheritance above.
                    If field.Actions.MouseEnter Is Nothing Then field.Actions.MouseEnter = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00001())
                    If field.Actions.MouseExit Is Nothing Then field.Actions.MouseExit = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00002())

                    ' If the conversion returns Nothing, the slot stays empty and a farther node
                    ' can still fill it on a later pass.
                    If field.Actions.MouseUp Is Nothing Then field.Actions.MouseUp = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00007())
                    If field.Actions.MouseDown Is Nothing Then field.Actions.MouseDown = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00006())

                    If field.Actions.Blur Is Nothing Then field.Actions.Blur = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00009())
                    If field.Actions.Focus Is Nothing Then field.Actions.Focus = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00008())

                    If field.Actions.KeyPress Is Nothing Then field.Actions.KeyPress = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol00010())

                    ' Calculate, Validate and Format follow the same nearest-first rule as the
                    ' mouse, focus and key triggers.
                    If field.Actions.Calculate Is Nothing Then field.Actions.Calculate = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol000031())
                    If field.Actions.Validate Is Nothing Then field.Actions.Validate = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol000021())
                    If field.Actions.Format Is Nothing Then field.Actions.Format = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001().pdf4net_symbol000011())

                End If


                ' This runs after the node's trigger entries, so a MouseUp found there on the same
                ' node takes precedence over this one.
                If field.Actions.MouseUp Is Nothing Then field.Actions.MouseUp = PDFAction.pdf4net_symbol00001(start.pdf4net_symbol00001())

                ' Moving to the parent here is what lets an ancestor supply triggers that the
                ' nearer nodes left empty.
                start = start.pdf4net_symbol00001()
            End While

            ' The field comes back with inherited values, tooltip, calc index and actions all in
            ' place. Only the appearance settings were taken from start alone.
            Return field
        End Function

        ''' <summary>
        ''' Builds a text box. The value, default value, default appearance, flag word, alignment
        ''' and maxLen arrive already resolved along the chain. The rectangle, border, colours,
        ''' rotation, stream and the tooltip set here are read from context alone, so they are not
        ''' inherited.
        ''' </summary>
        Private Function CreateTextBoxField(ByVal name As String, ByVal value As String, ByVal defaultValue As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal align As Integer, ByVal maxLen As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFTextBoxField

            Dim textBox As PDFTextBoxField = New PDFTextBoxField(name)
            ' The caller overwrites this tooltip with the inherited one after the method returns.
            textBox.Tooltip = context.pdf4net_symbol00006()
            ' An empty value is not assigned, so the new field keeps its own default value.
            If value.Length > 0 Then textBox.Value = value
            ' The default value is assigned even when it is empty, unlike the value above.
            textBox.DefaultValue = defaultValue

            ' The rectangle is mapped from context's widget data against the page held by this
            ' instance. Its height also drives the automatic font size further down.
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)

            textBox.Appearance.Rectangle = rect
            ' visibility is never -1 here, because the caller has already turned a still-unset
            ' value into 0.
            textBox.Appearance.VisibilityStatus = visibility
            ' A fresh border replaces any earlier one. A width of -1 means unset and leaves the
            ' default width.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                textBox.Appearance.Border = New PDFFieldBorder()
                ' The width is applied only to the border created just above, so it is never
                ' carried over from an earlier border.
                If context.pdf4net_symbol00001().ats() <> -1 Then textBox.Appearance.Border.Width = context.pdf4net_symbol00001().ats()

                ' Only the five style names listed are mapped. An empty or unrecognised name
                ' leaves the border style as it is.
                If context.pdf4net_symbol00001().ats() <> "" Then
                    ' These are separate If lines rather than ElseIf, but the names differ, so at
                    ' most one of them sets the style.
                    If context.pdf4net_symbol00001().ats() = "/B" Then textBox.Appearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then textBox.Appearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then textBox.Appearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then textBox.Appearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then textBox.Appearance.Border.Style = FieldBorderStyle.Underlined
                End If


            End If


            ' The border is created if missing because the border colour below is set on it. Empty
            ' colour strings leave colours untouched.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                ' A border may already exist from the block above. It is created here only if that
                ' block did not run.
                If textBox.Appearance.Border Is Nothing Then textBox.Appearance.Border = New PDFFieldBorder()
                ' Each colour string is converted by PDFColor.pdf4net_symbol00001 only when
                ' non-empty, so a missing entry leaves the library default colour in place.
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then textBox.Appearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then textBox.Appearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                ' In the text box a rotation of 0 is skipped. Other creators skip -1 instead.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> 0 Then textBox.Appearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()
            End If

            ' A stream is copied only when context supplies one. GetAppearanceData puts any
            ' transform in front of the stream bytes before they reach the canvas.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then
                textBox.Appearance.Canvas.pdf4net_symbol00001(GetAppearanceData(context.pdf4net_symbol00001().pdf4net_symbol00002()))
                textBox.Appearance.Canvas.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00002().pdf4net_symbol00002())


                ' For the text box the override is set to True whenever a stream was copied. The
                ' button types read it from a string instead, and the generic creator sets False.
                textBox.Appearance.OverrideExistingAppearance = True
            End If


            ' The font is set before the size test because GetFont leaves Size at 0 when the
            ' string gave no usable size.
            textBox.Appearance.Font = GetFont(defaultAppearance, context)
            ' Size 0 means the string gave no usable size, so the size is fitted to the rectangle.
            ' A height of 20 gives 14.6 for TrueType and 15.2 for other fonts, and multiline
            ' fields are capped at 12.
            If textBox.Appearance.Font.Size = 0 Then
                ' The multiline bit is read here for the size cap, before it is applied to the
                ' field itself further down.
                Dim isMultiline As Boolean = (flag And 4096) = 4096


                If TypeOf (textBox.Appearance.Font) Is TrueTypeFont Then
                    ' For example, a rectangle 30 high with a TrueType font gets 30 × 0.73 = 21.9.
                    ' The same rectangle in a multiline field is then cut down to 12.
                    textBox.Appearance.Font.Size = rect.Height * 0.73F
                Else
                    textBox.Appearance.Font.Size = rect.Height * 0.76F
                End If

                If isMultiline Then
                    ' The cap only lowers the size. A multiline field 10 high keeps 7.3 or 7.6,
                    ' depending on the font type.
                    If textBox.Appearance.Font.Size > 12 Then textBox.Appearance.Font.Size = 12
                End If

                ' This flag is set only on the auto-size path.
                textBox.Appearance.pdf4net_symbol00001(True)
            End If


            textBox.Appearance.pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())
            ' GetColor returns Nothing when the string has no g or rg operator, so ForeColor may
            ' be set to Nothing here.
            textBox.Appearance.ForeColor = GetColor(defaultAppearance)

            ' Bits 1, 2 and 4 are the standard read-only, required and no-export flags shared by
            ' all field kinds. 4096 is multiline, 8192 password and 16777216 comb.
            textBox.ReadOnly = (flag And 1) = 1
            textBox.Required = (flag And 2) = 2
            textBox.NoExport = (flag And 4) = 4
            textBox.Multiline = (flag And 4096) = 4096
            ' Each property reads exactly one bit, so any mix of these flags can be set together.
            textBox.Password = (flag And 8192) = 8192
            ' The standard flag bit here means "do not spell check", so the property is its
            ' inverse. The same holds for ScrollLongText with the "do not scroll" bit (8388608).
            textBox.CheckSpelling = (flag And 4194304) = 0
            ' For example, a flag word of 8392704 (4194304 + 4096 + 4194304) is not possible, but
            ' 4198400 (4194304 + 4096) gives Multiline True and CheckSpelling False, while
            ' ScrollLongText stays True.
            textBox.ScrollLongText = (flag And 8388608) = 0
            textBox.Comb = (flag And 16777216) = 16777216
            textBox.pdf4net_symbol00001((flag And 33554432) = 33554432)

            ' maxLen -1 means no limit was found in the chain and is stored as 0.
            textBox.MaxLen = If(maxLen = -1, 0, maxLen)

            ' The alignment is applied to both the field and its appearance so they agree; -1
            ' leaves both at their defaults.
            If align <> -1 Then
                ' align has already been resolved along the chain, so the nearest node that sets
                ' it decides the alignment of both the field and its appearance.
                textBox.Align = align
                textBox.Appearance.Align = align
            End If


            ' The caller still sets MappingName, Tooltip, CalcOrderIndex and actions on the
            ' returned field.
            Return textBox
        End Function


        ''' <summary>
        ''' Builds a generic field with the same border, colour and font steps as the text box, and
        ''' also attaches the additional actions. Unlike the text box it has no multiline cap and
        ''' sets OverrideExistingAppearance to False.
        ''' </summary>
        Private Function CreateFormField(ByVal name As String, ByVal value As String, ByVal defaultValue As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal align As Integer, ByVal maxLen As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010, _
            ByVal additionalActions As Global.pdf4net_symbol00008.pdf4net_symbol00008) As Global.pdf4net_symbol000041.pdf4net_symbol000041

            ' The generic field is created with the resolved full name, just as the typed creators
            ' do.
            Dim formField As Global.pdf4net_symbol000041.pdf4net_symbol000041 = New Global.pdf4net_symbol000041.pdf4net_symbol000041(name)
            formField.Tooltip = context.pdf4net_symbol00006()
            If value.Length > 0 Then
            End If

            ' The rectangle and visibility rules match the text box. The only difference is that
            ' they are set on the appearance object returned by formField.pdf4net_symbol00001().
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)

            formField.pdf4net_symbol00001().Rectangle = rect
            formField.pdf4net_symbol00001().VisibilityStatus = visibility
            ' The border block matches the text box: a fresh border, a width unless -1, and one of
            ' five mapped style names.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                formField.pdf4net_symbol00001().Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then formField.pdf4net_symbol00001().Border.Width = context.pdf4net_symbol00001().ats()

                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then formField.pdf4net_symbol00001().Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then formField.pdf4net_symbol00001().Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then formField.pdf4net_symbol00001().Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then formField.pdf4net_symbol00001().Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then formField.pdf4net_symbol00001().Border.Style = FieldBorderStyle.Underlined
                End If


            End If


            ' As in the text box, a border is made here if none exists, and a rotation of 0 is
            ' skipped.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                If formField.pdf4net_symbol00001().Border Is Nothing Then formField.pdf4net_symbol00001().Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then formField.pdf4net_symbol00001().Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then formField.pdf4net_symbol00001().BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> 0 Then formField.pdf4net_symbol00001().Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()
            End If

            ' The stream is copied as in the text box, but the override is set to False.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then
                formField.pdf4net_symbol00001().Canvas.pdf4net_symbol00001(GetAppearanceData(context.pdf4net_symbol00001().pdf4net_symbol00002()))
                formField.pdf4net_symbol00001().Canvas.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00002().pdf4net_symbol00002())
                formField.pdf4net_symbol00001().OverrideExistingAppearance = False
            End If

            formField.pdf4net_symbol00001().Font = GetFont(defaultAppearance, context)
            ' The size is fitted to the rectangle with the same 0.73 and 0.76 factors as the text
            ' box, and no multiline cap follows.
            If formField.pdf4net_symbol00001().Font.Size = 0 Then

                If TypeOf (formField.pdf4net_symbol00001().Font) Is TrueTypeFont Then
                    formField.pdf4net_symbol00001().Font.Size = rect.Height * 0.73F
                Else
                    formField.pdf4net_symbol00001().Font.Size = rect.Height * 0.76F
                End If

                formField.pdf4net_symbol00001().pdf4net_symbol00001(True)
            End If


            formField.pdf4net_symbol00001().ForeColor = GetColor(defaultAppearance)

            ' Only the three shared bits are applied. No type-specific flag bits are read for the
            ' generic field.
            formField.ReadOnly = (flag And 1) = 1
            formField.Required = (flag And 2) = 2
            formField.NoExport = (flag And 4) = 4
            ' The actions object passed in is attached to the field here. The typed creators take
            ' no such argument.
            formField.pdf4net_symbol00001(additionalActions)

            ' The caller's tooltip, mapping name and action steps do not apply here, because this
            ' creator is not one of the branches in the dispatcher.
            Return formField
        End Function


        ''' <summary>
        ''' Builds a pushbutton. The normal appearance is filled first, because the rollover and
        ''' down appearances are created from it or copy its stream.
        ''' </summary>
        Private Function CreatePushbuttonField(ByVal name As String, ByVal value As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFPushbuttonField

            ' The button is created with the resolved full name. The caller replaces the tooltip
            ' set next.
            Dim pushbutton As PDFPushbuttonField = New PDFPushbuttonField(name)
            pushbutton.Tooltip = context.pdf4net_symbol00006()

            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)
            ' The rectangle is set only on the normal appearance. Down and rollover appearances
            ' created later are built from the normal one, so they start with its settings.
            pushbutton.NormalAppearance.Rectangle = rect

            ' These bits are the same read-only, required and no-export bits used by every
            ' creator. Here they are applied before the appearances are built.
            pushbutton.ReadOnly = (flag And 1) = 1
            pushbutton.Required = (flag And 2) = 2
            pushbutton.NoExport = (flag And 4) = 4

            pushbutton.NormalAppearance.VisibilityStatus = visibility
            ' As in the other creators, the border is created fresh on the normal appearance only.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                pushbutton.NormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then pushbutton.NormalAppearance.Border.Width = context.pdf4net_symbol00001().ats()

                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then pushbutton.NormalAppearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then pushbutton.NormalAppearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then pushbutton.NormalAppearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then pushbutton.NormalAppearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then pushbutton.NormalAppearance.Border.Style = FieldBorderStyle.Underlined
                End If


            End If


            ' The normal stream is copied into the rollover and down appearances only if those
            ' already exist. Their own streams further below then overwrite the copy.
            If context.pdf4net_symbol00001() IsNot Nothing Then
                If context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then
                    Dim normalApp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00002()
                    ' Filling the normal canvas first is what lets the rollover and down canvases
                    ' below copy from it.
                    pushbutton.NormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(normalApp))
                    pushbutton.NormalAppearance.Canvas.pdf4net_symbol00001(normalApp.pdf4net_symbol00002())
                    ' Only the exact lowercase string "true" enables the override. Any other
                    ' value, including "True", leaves it False.
                    pushbutton.NormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    If pushbutton.RolloverAppearance IsNot Nothing Then
                        ' The rollover canvas takes what the normal canvas returns, rather than
                        ' calling GetAppearanceData again.
                        pushbutton.RolloverAppearance.Canvas.pdf4net_symbol00001(pushbutton.NormalAppearance.Canvas.pdf4net_symbol00001())
                        pushbutton.RolloverAppearance.Canvas.pdf4net_symbol00001(normalApp.pdf4net_symbol00002())
                        pushbutton.RolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                    ' The down appearance is handled in the same way as the rollover one: it is
                    ' copied only if it already exists at this point.
                    If pushbutton.DownAppearance IsNot Nothing Then
                        pushbutton.DownAppearance.Canvas.pdf4net_symbol00001(pushbutton.NormalAppearance.Canvas.pdf4net_symbol00001())
                        pushbutton.DownAppearance.Canvas.pdf4net_symbol00001(normalApp.pdf4net_symbol00002())
                        pushbutton.DownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                End If


                ' A down stream of its own replaces anything copied from the normal stream. If no
                ' down appearance exists yet, one is created first.
                If context.pdf4net_symbol00001().pdf4net_symbol00007() IsNot Nothing Then
                    Dim downApp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00007()
                    If pushbutton.DownAppearance Is Nothing Then
                        ' A missing down or rollover appearance is created from the normal
                        ' appearance, so it starts with the normal settings.
                        pushbutton.DownAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                    End If

                    ' The down canvas gets the down stream, with its own transform in front,
                    ' through GetAppearanceData.
                    pushbutton.DownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(downApp))

                    pushbutton.DownAppearance.Canvas.pdf4net_symbol00001(downApp.pdf4net_symbol00002())
                    pushbutton.DownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                End If

                ' The rollover stream follows the same create-then-fill steps as the down stream
                ' just above.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() IsNot Nothing Then
                    Dim rolloverApp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00006()
                    If pushbutton.RolloverAppearance Is Nothing Then
                        pushbutton.RolloverAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                    End If

                    ' The rollover canvas is filled with the rollover stream, not the normal one.
                    pushbutton.RolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(rolloverApp))

                    pushbutton.RolloverAppearance.Canvas.pdf4net_symbol00001(rolloverApp.pdf4net_symbol00002())
                    pushbutton.RolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                End If
            End If


            ' This block runs after the stream block. Icons and captions set here switch
            ' OverrideExistingAppearance back to False on the states they touch.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                ' A border is guaranteed here so that the border colour can be set even when the
                ' border block above did not run.
                If pushbutton.NormalAppearance.Border Is Nothing Then pushbutton.NormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then pushbutton.NormalAppearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then pushbutton.NormalAppearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())


                ' -1 means no icon layout was given and leaves the default.
                If context.pdf4net_symbol00001().pdf4net_symbol00007() <> -1 Then pushbutton.NormalAppearance.IconLayout = context.pdf4net_symbol00001().pdf4net_symbol00007()


                ' An icon stream, if present, becomes the normal appearance's icon. Its canvas is
                ' filled the same way as the field canvases above.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() IsNot Nothing Then
                    Dim normalIconApp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00006()
                    ' Each icon is a form object built from the stream, with width and height
                    ' taken from that stream.
                    Dim icon As New PDFFormXObject()
                    icon.Canvas.pdf4net_symbol00001(GetAppearanceData(normalIconApp))
                    icon.Canvas.pdf4net_symbol00001(normalIconApp.pdf4net_symbol00002())
                    ' The icon's size comes from its own stream and is set apart from the field
                    ' rectangle.
                    icon.Width = normalIconApp.pdf4net_symbol00002()
                    icon.Height = normalIconApp.pdf4net_symbol00006()

                    icon.pdf4net_symbol00001().pdf4net_symbol00001(normalIconApp)

                    ' Setting the icon does not change the override flag of the normal appearance.
                    ' Only the rollover and down states are set to False below.
                    pushbutton.NormalAppearance.Icon = icon


                End If

                ' The normal caption is assigned only when it is non-empty, so an empty string
                ' leaves the library default.
                If context.pdf4net_symbol00001().pdf4net_symbol00008().Length > 0 Then
                    pushbutton.NormalAppearance.Caption = context.pdf4net_symbol00001().pdf4net_symbol00008()


                End If

                ' A rollover icon stream is built into its own form object in the same way as the
                ' normal icon.
                If context.pdf4net_symbol00001().pdf4net_symbol00007() IsNot Nothing Then
                    Dim rolloverAppearance As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00007()
                    Dim icon As New PDFFormXObject()
                    icon.Canvas.pdf4net_symbol00001(GetAppearanceData(rolloverAppearance))
                    icon.Canvas.pdf4net_symbol00001(rolloverAppearance.pdf4net_symbol00002())
                    icon.Width = rolloverAppearance.pdf4net_symbol00002()
                    icon.Height = rolloverAppearance.pdf4net_symbol00006()
                    icon.pdf4net_symbol00001().pdf4net_symbol00001(rolloverAppearance)

                    ' If no rollover stream created the rollover appearance earlier, it is created
                    ' here from the normal one.
                    If pushbutton.RolloverAppearance Is Nothing Then

                        pushbutton.RolloverAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())


                    End If

                    pushbutton.RolloverAppearance.Icon = icon
                    ' Rollover and down icons reuse the normal icon layout, which must already be
                    ' set above.
                    pushbutton.RolloverAppearance.IconLayout = pushbutton.NormalAppearance.IconLayout


                    ' Once an icon is set, the rollover state is marked False, replacing any
                    ' "true" read from the string in the stream block.
                    pushbutton.RolloverAppearance.OverrideExistingAppearance = False


                End If

                ' A rollover caption also creates the rollover appearance on demand, and it clears
                ' that state's override flag.
                If context.pdf4net_symbol00001().ato().Length > 0 Then


                    If pushbutton.RolloverAppearance Is Nothing Then


                        pushbutton.RolloverAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())


                    End If

                    pushbutton.RolloverAppearance.Caption = context.pdf4net_symbol00001().ato()


                    pushbutton.RolloverAppearance.OverrideExistingAppearance = False


                End If


                ' The down icon repeats the rollover icon steps, writing to the down appearance
                ' instead.
                If context.pdf4net_symbol00001().pdf4net_symbol00008() IsNot Nothing Then
                    Dim downAppearance As Global.pdf4net_symbol00004.pdf4net_symbol00007 = context.pdf4net_symbol00001().pdf4net_symbol00008()

                    Dim icon As New PDFFormXObject()


                    icon.Canvas.pdf4net_symbol00001(GetAppearanceData(downAppearance))


                    icon.Canvas.pdf4net_symbol00001(downAppearance.pdf4net_symbol00002())
                    icon.Width = downAppearance.pdf4net_symbol00002()
                    icon.Height = downAppearance.pdf4net_symbol00006()
                    icon.pdf4net_symbol00001().pdf4net_symbol00001(downAppearance)

                    ' The down appearance may already exist from the stream block. It is created
                    ' here only when neither path has made it.
                    If pushbutton.DownAppearance Is Nothing Then

                        pushbutton.DownAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())


                    End If

                    pushbutton.DownAppearance.Icon = icon


                    pushbutton.DownAppearance.IconLayout = pushbutton.NormalAppearance.IconLayout


                    pushbutton.DownAppearance.OverrideExistingAppearance = False

                End If

                ' A down caption follows the same on-demand creation and override reset as the
                ' rollover caption.
                If context.pdf4net_symbol00001().pdf4net_symbol00010().Length > 0 Then


                    If pushbutton.DownAppearance Is Nothing Then


                        pushbutton.DownAppearance = New PDFPushbuttonAppearance(CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())


                    End If


                    pushbutton.DownAppearance.Caption = context.pdf4net_symbol00001().pdf4net_symbol00010()


                    pushbutton.DownAppearance.OverrideExistingAppearance = False


                End If

                ' In the pushbutton, only -1 is treated as "no rotation". 0 is applied.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> -1 Then pushbutton.NormalAppearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()


            End If


            ' The font is assigned after all appearances exist, so every state created above
            ' shares it.
            pushbutton.NormalAppearance.Font = GetFont(defaultAppearance, context)
            ' Rollover and down share the same font instance as the normal appearance.
            If pushbutton.RolloverAppearance IsNot Nothing Then pushbutton.RolloverAppearance.Font = pushbutton.NormalAppearance.Font
            If pushbutton.DownAppearance IsNot Nothing Then pushbutton.DownAppearance.Font = pushbutton.NormalAppearance.Font
            ' Only the normal appearance gets the fore colour, and it may be Nothing when the
            ' string has no colour operator.
            pushbutton.NormalAppearance.ForeColor = GetColor(defaultAppearance)

            ' /P and /T both map to Push. An empty or unrecognised mode leaves the default
            ' highlight.
            If context.pdf4net_symbol000012().Length > 0 Then


                ' Each mode name is tested on its own, so at most one assignment matches.
                If context.pdf4net_symbol000012() = "/N" Then pushbutton.HighlightMode = HighlightMode.None
                If context.pdf4net_symbol000012() = "/I" Then pushbutton.HighlightMode = HighlightMode.Invert
                If context.pdf4net_symbol000012() = "/O" Then pushbutton.HighlightMode = HighlightMode.Outline


                If context.pdf4net_symbol000012() = "/P" OrElse context.pdf4net_symbol000012() = "/T" Then pushbutton.HighlightMode = HighlightMode.Push


            End If


            ' This step runs on the normal appearance through its PDFFieldAppearance view, after
            ' every state has been built.
            CType(pushbutton.NormalAppearance, PDFFieldAppearance).pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())

            ' As with the other creators, the caller still fills in the mapping name, tooltip,
            ' calc order and actions.
            Return pushbutton
        End Function

        ''' <summary>
        ''' Builds a check box. An appearance state named "/Off" drives the unchecked look, and any
        ''' other state name drives the checked look and the export value.
        ''' </summary>
        Private Function CreateCheckBoxField(ByVal name As String, ByVal value As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFCheckBoxField

            ' The check box is created with the resolved full name. Its tooltip is replaced later
            ' by the caller.
            Dim checkbox As PDFCheckBoxField = New PDFCheckBoxField(name)
            checkbox.Tooltip = context.pdf4net_symbol00006()

            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)
            ' Only the checked normal appearance gets the rectangle. Every other state is created
            ' from it on demand, so they share its placement.
            checkbox.CheckedNormalAppearance.Rectangle = rect

            checkbox.CheckedNormalAppearance.VisibilityStatus = visibility
            ' The border and its colours go on the checked normal appearance only. Other states
            ' pick them up when they are created from it.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                checkbox.CheckedNormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then checkbox.CheckedNormalAppearance.Border.Width = context.pdf4net_symbol00001().ats()
                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then checkbox.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then checkbox.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then checkbox.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then checkbox.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then checkbox.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Underlined

                End If


            End If


            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                If checkbox.CheckedNormalAppearance.Border Is Nothing Then checkbox.CheckedNormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then checkbox.CheckedNormalAppearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then checkbox.CheckedNormalAppearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                ' Only the first character of the style string is used.
                If context.pdf4net_symbol00001().pdf4net_symbol00008().Length > 0 Then checkbox.Style = PDFCheckBoxField.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00008().Chars(0))

                ' In the check box, only -1 means "no rotation", so 0 is applied.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> -1 Then checkbox.CheckedNormalAppearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()

            End If

            Dim desiredFont As PDFFont = GetFont(defaultAppearance, context)
            ' GetFont always returns an object, so in practice this guard always lets the font
            ' through.
            If desiredFont IsNot Nothing Then checkbox.CheckedNormalAppearance.Font = desiredFont

            checkbox.CheckedNormalAppearance.ForeColor = GetColor(defaultAppearance)


            ' The state name is resolved nearest-first along the chain, in the same way as the
            ' values in the dispatcher. An empty string counts as unset.
            Dim stateValue As String = context.pdf4net_symbol000091()
            Dim item As Global.pdf4net_symbol000051.pdf4net_symbol00010 = context.pdf4net_symbol00001()
            While item IsNot Nothing
                If stateValue.Length = 0 Then
                    stateValue = item.pdf4net_symbol000091()
                End If

                ' The walk ends at the top of the chain, so stateValue stays empty only when no
                ' node has a state.
                item = item.pdf4net_symbol00001()
            End While

            ' An empty or "/Off" state means unchecked. The export value then comes from the first
            ' of the first two appearance state names that is not "/Off".
            If stateValue = "/Off" OrElse stateValue = "" Then
                ' When the box is off, its export value still has to be found, because the checked
                ' value is what the box exports once it is ticked.
                If context.pdf4net_symbol00001() IsNot Nothing Then
                    If context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 0 Then
                        Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                        ' If dwl returns "/Yes", Substring(1) gives "Yes" as the export value. A
                        ' first entry named "/Off" sends the search on to the second entry.
                        If comp.pdf4net_symbol00002() <> "/Off" Then


                            ' Substring(1) drops the first character, which for a PDF name is the
                            ' leading slash.
                            checkbox.ExportValue = pdf4net_symbol00009.dwl(comp.pdf4net_symbol00002()).Substring(1)


                        Else
                            ' A second entry is looked at only when the first is "/Off". If both
                            ' are "/Off", the export value stays unset.
                            If context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 1 Then
                                comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                                If comp.pdf4net_symbol00002() <> "/Off" Then


                                    checkbox.ExportValue = pdf4net_symbol00009.dwl(comp.pdf4net_symbol00002()).Substring(1)


                                End If

                            End If

                        End If

                    Else


                        ' With no appearance states at all, the export value defaults to "Yes".
                        checkbox.ExportValue = "Yes"


                    End If

                Else
                    ' A one-character value is ignored here, because dropping the slash would
                    ' leave nothing.
                    If context.pdf4net_symbol00008().Length > 1 Then
                        ' This branch runs only when the appearance object exists but has no
                        ' states, and it uses context's own value in place of a state name.
                        checkbox.ExportValue = pdf4net_symbol00009.dwl(context.pdf4net_symbol00008()).Substring(1)
                    End If

                End If

            Else
                ' Any other state means the box is saved as checked, and that state's name becomes
                ' its export value.
                checkbox.ExportValue = pdf4net_symbol00009.dwl(stateValue).Substring(1)
                ' Checked is set to True only on this path. On the unchecked path the box keeps
                ' its default state.
                checkbox.Checked = True


            End If

            ' Each normal-state stream goes to the unchecked canvas if its name is "/Off" and to
            ' the checked canvas otherwise. If both entries are not "/Off", the second one
            ' overwrites the first on the checked canvas.
            If context.pdf4net_symbol00001() IsNot Nothing Then
                ' Only the first two entries of each state list are examined. Extra states are
                ' ignored.
                If context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then
                        checkbox.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        checkbox.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        ' Like the pushbutton, the override becomes True only for the exact string
                        ' "true".
                        checkbox.UncheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else
                        checkbox.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        checkbox.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        checkbox.CheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If


                    If context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 1 Then
                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)

                        If comp.pdf4net_symbol00002() = "/Off" Then
                            checkbox.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            checkbox.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.UncheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else
                            checkbox.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            checkbox.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.CheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If
                    End If
                End If

                ' The down states use the same "/Off" split as the normal states. The missing
                ' appearance is created on demand before its canvas is filled.
                If context.pdf4net_symbol00001().pdf4net_symbol00007() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00007().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00007()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then


                        ' Down and rollover appearances are created on demand from the checked
                        ' normal appearance.
                        If checkbox.UncheckedDownAppearance Is Nothing Then

                            ' The new appearance starts from the checked normal appearance's
                            ' settings, so it shares its rectangle and border even when it is an
                            ' unchecked state.
                            checkbox.UncheckedDownAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                        End If

                        checkbox.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                        checkbox.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        checkbox.UncheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else


                        If checkbox.CheckedDownAppearance Is Nothing Then

                            checkbox.CheckedDownAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                        End If

                        checkbox.CheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                        checkbox.CheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        checkbox.CheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                    ' A second down entry is handled the same way as the first, and it can
                    ' overwrite the canvas the first one filled.
                    If context.pdf4net_symbol00001().pdf4net_symbol00007().Count > 1 Then


                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00007()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)

                        If comp.pdf4net_symbol00002() = "/Off" Then


                            If checkbox.UncheckedDownAppearance Is Nothing Then

                                checkbox.UncheckedDownAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                            End If

                            checkbox.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))


                            checkbox.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.UncheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else


                            If checkbox.CheckedDownAppearance Is Nothing Then

                                checkbox.CheckedDownAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                            End If

                            checkbox.CheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))


                            checkbox.CheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.CheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If

                    End If


                End If

                ' The rollover states repeat the same two-entry, "/Off"-split handling as the down
                ' states.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00006().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00006()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then
                        If checkbox.UncheckedRolloverAppearance Is Nothing Then checkbox.UncheckedRolloverAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                        checkbox.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                        checkbox.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        checkbox.UncheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else
                        If checkbox.CheckedRolloverAppearance Is Nothing Then checkbox.CheckedRolloverAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                        checkbox.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                        checkbox.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        checkbox.CheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                    If context.pdf4net_symbol00001().pdf4net_symbol00006().Count > 1 Then
                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00006()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                        If comp.pdf4net_symbol00002() = "/Off" Then
                            If checkbox.UncheckedRolloverAppearance Is Nothing Then checkbox.UncheckedRolloverAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                            checkbox.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                            checkbox.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.UncheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else
                            If checkbox.CheckedRolloverAppearance Is Nothing Then checkbox.CheckedRolloverAppearance = New PDFCheckBoxAppearance(CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                            checkbox.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))

                            checkbox.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            checkbox.CheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If
                    End If
                End If

            End If

            ' This runs once, on the checked normal appearance only, after all states are filled.
            CType(checkbox.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())

            ' The three shared bits are applied last. Check box specific bits in the flag word are
            ' not read here.
            checkbox.ReadOnly = (flag And 1) = 1
            checkbox.Required = (flag And 2) = 2
            checkbox.NoExport = (flag And 4) = 4

            ' The returned box carries its export value, checked state and state canvases. The
            ' caller adds the rest.
            Return checkbox
        End Function


        ''' <summary>
        ''' Builds a radio list that holds only this widget's item. The item follows the same "/Off"
        ''' rule as the check box.
        ''' </summary>
        Private Function CreateRadioButtonListField(ByVal name As String, ByVal value As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFRadioButtonListField


            ' Circle is the style used when no style string is present.
            Dim style As SymbolStyle = SymbolStyle.Circle

            ' The single item is built first, before its list field exists, because the list is
            ' created later and the item is only added at the end.
            Dim radioButtonItem = New PDFRadioButtonItem()

            ' As in the check box, only the checked normal appearance gets the rectangle, and the
            ' other states copy it when they are created.
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)
            radioButtonItem.CheckedNormalAppearance.Rectangle = rect
            radioButtonItem.CheckedNormalAppearance.VisibilityStatus = visibility
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                radioButtonItem.CheckedNormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then radioButtonItem.CheckedNormalAppearance.Border.Width = context.pdf4net_symbol00001().ats()
                If context.pdf4net_symbol00001().ats() <> "" Then


                    If context.pdf4net_symbol00001().ats() = "/B" Then radioButtonItem.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then radioButtonItem.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then radioButtonItem.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then radioButtonItem.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then radioButtonItem.CheckedNormalAppearance.Border.Style = FieldBorderStyle.Underlined

                End If


            End If


            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                If radioButtonItem.CheckedNormalAppearance.Border Is Nothing Then radioButtonItem.CheckedNormalAppearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then radioButtonItem.CheckedNormalAppearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then radioButtonItem.CheckedNormalAppearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                ' The style string sets a local variable, not the item. It is applied to the list
                ' field after the item is built, using the same first-character conversion as the
                ' check box.
                If context.pdf4net_symbol00001().pdf4net_symbol00008().Length > 0 Then style = PDFCheckBoxField.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00008().Chars(0))

                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> -1 Then radioButtonItem.CheckedNormalAppearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()

            End If


            ' The font and fore colour go on the checked normal appearance only. Other states get
            ' them only by being created from it.
            radioButtonItem.CheckedNormalAppearance.Font = GetFont(defaultAppearance, context)
            radioButtonItem.CheckedNormalAppearance.ForeColor = GetColor(defaultAppearance)

            ' The state name is resolved nearest-first along the chain, exactly as in the check
            ' box.
            Dim stateValue As String = context.pdf4net_symbol000091()

            Dim item As Global.pdf4net_symbol000051.pdf4net_symbol00010 = context.pdf4net_symbol00001()
            While item IsNot Nothing
                If stateValue.Length = 0 Then
                    stateValue = item.pdf4net_symbol000091()
                End If

                item = item.pdf4net_symbol00001()
            End While

            ' Unlike the check box, no "Yes" default is set, so with no appearance states the item
            ' value stays unset.
            If stateValue = "/Off" OrElse stateValue = "" Then


                ' Here the appearance object and its count are checked in one condition, so a
                ' missing object just leaves the item value unset.
                If context.pdf4net_symbol00001() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() <> "/Off" Then
                        ' The item value comes from the first non-"/Off" state name, minus its
                        ' first character, as in the check box export value.
                        radioButtonItem.Value = pdf4net_symbol00009.dwl(comp.pdf4net_symbol00002()).Substring(1)
                    Else
                        If context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 1 Then
                            comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                            If comp.pdf4net_symbol00002() <> "/Off" Then


                                radioButtonItem.Value = pdf4net_symbol00009.dwl(comp.pdf4net_symbol00002()).Substring(1)


                            End If

                        End If

                    End If

                End If

            Else
                ' Any state other than "/Off" or empty becomes the item value and marks the item
                ' as checked.
                radioButtonItem.Value = pdf4net_symbol00009.dwl(stateValue).Substring(1)
                radioButtonItem.Checked = True


            End If

            ' The canvas filling matches the check box: two entries per list at most, split by the
            ' "/Off" name.
            If context.pdf4net_symbol00001() IsNot Nothing Then
                If context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then
                        radioButtonItem.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.UncheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else
                        radioButtonItem.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.CheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If


                    If context.pdf4net_symbol00001().pdf4net_symbol00002().Count > 1 Then
                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00002()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                        If comp.pdf4net_symbol00002() = "/Off" Then
                            radioButtonItem.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.UncheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.UncheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else
                            radioButtonItem.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.CheckedNormalAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.CheckedNormalAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If


                    End If


                End If

                If context.pdf4net_symbol00001().pdf4net_symbol00007() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00007().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00007()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then

                        ' Missing down and rollover appearances are created from the checked
                        ' normal appearance, as in the check box.
                        If radioButtonItem.UncheckedDownAppearance Is Nothing Then

                            radioButtonItem.UncheckedDownAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                        End If

                        radioButtonItem.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.UncheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else

                        If radioButtonItem.CheckedDownAppearance Is Nothing Then

                            radioButtonItem.CheckedDownAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                        End If

                        radioButtonItem.CheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.CheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.CheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                    If context.pdf4net_symbol00001().pdf4net_symbol00007().Count > 1 Then
                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00007()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                        If comp.pdf4net_symbol00002() = "/Off" Then

                            If radioButtonItem.UncheckedDownAppearance Is Nothing Then

                                radioButtonItem.UncheckedDownAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                            End If

                            radioButtonItem.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.UncheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.UncheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else

                            If radioButtonItem.CheckedDownAppearance Is Nothing Then

                                radioButtonItem.CheckedDownAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())

                            End If

                            radioButtonItem.CheckedDownAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.CheckedDownAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.CheckedDownAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If
                    End If


                End If

                ' Rollover states repeat the down-state handling, writing to the rollover
                ' appearances.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00006().Count > 0 Then
                    Dim comp As Global.pdf4net_symbol00004.pdf4net_symbol00007 = CType(context.pdf4net_symbol00001().pdf4net_symbol00006()(0), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    If comp.pdf4net_symbol00002() = "/Off" Then
                        If radioButtonItem.UncheckedRolloverAppearance Is Nothing Then radioButtonItem.UncheckedRolloverAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                        radioButtonItem.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.UncheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    Else
                        If radioButtonItem.CheckedRolloverAppearance Is Nothing Then radioButtonItem.CheckedRolloverAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                        radioButtonItem.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                        radioButtonItem.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                        radioButtonItem.CheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                    End If

                    If context.pdf4net_symbol00001().pdf4net_symbol00006().Count > 1 Then
                        comp = CType(context.pdf4net_symbol00001().pdf4net_symbol00006()(1), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                        If comp.pdf4net_symbol00002() = "/Off" Then
                            If radioButtonItem.UncheckedRolloverAppearance Is Nothing Then radioButtonItem.UncheckedRolloverAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                            radioButtonItem.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.UncheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.UncheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        Else
                            If radioButtonItem.CheckedRolloverAppearance Is Nothing Then radioButtonItem.CheckedRolloverAppearance = New PDFRadioButtonAppearance(CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001())
                            radioButtonItem.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(GetAppearanceData(comp))
                            radioButtonItem.CheckedRolloverAppearance.Canvas.pdf4net_symbol00001(comp.pdf4net_symbol00002())
                            radioButtonItem.CheckedRolloverAppearance.OverrideExistingAppearance = context.pdf4net_symbol00001().apg() = "true"
                        End If
                    End If


                End If

            End If

            ' This runs once, on the checked normal appearance, after all the item's states are
            ' filled.
            CType(radioButtonItem.CheckedNormalAppearance, PDFFieldAppearance).pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())

            ' The list field is created only now, with the full name. It receives the style,
            ' tooltip and flags and then the single item.
            Dim radioButtonListField As PDFRadioButtonListField = New PDFRadioButtonListField(name)
            radioButtonListField.Style = style
            radioButtonListField.Tooltip = context.pdf4net_symbol00006()

            ' The three shared bits are set on the list field, not on the item.
            radioButtonListField.ReadOnly = (flag And 1) = 1
            radioButtonListField.Required = (flag And 2) = 2
            radioButtonListField.NoExport = (flag And 4) = 4


            ' The standard no-toggle-to-off bit (16384) keeps the selected button from being
            ' turned off by clicking it again.
            radioButtonListField.NoToggleToOff = (flag And 16384) = 16384

            ' The options come from the value written back onto start in the caller. Each entry is
            ' converted with CStr, so it must be convertible to a string.
            If context.pdf4net_symbol00002() IsNot Nothing Then


                ' A new collection is set each time, so only the options resolved by the caller
                ' end up in it.
                radioButtonListField.pdf4net_symbol00001(New System.Collections.Specialized.StringCollection())


                For j = 0 To context.pdf4net_symbol00002().Count - 1


                    ' The entries are added in the order of the option list.
                    radioButtonListField.pdf4net_symbol00001().Add(CStr(context.pdf4net_symbol00002()(j)))


                Next

            End If


            ' The returned list holds just this one item. Other widgets of the same group would
            ' each be built by a separate call.
            radioButtonListField.Items.Add(radioButtonItem)

            ' The caller fills in the tooltip, mapping name, calc order and actions on this list
            ' field.
            Return radioButtonListField
        End Function


        ''' <summary>
        ''' Builds a drop-down list. Its options come from context, where the caller wrote the
        ''' inherited list, and its selected value is the value resolved along the chain.
        ''' </summary>
        Private Function CreateDropDownListField(ByVal name As String, ByVal value As String, ByVal defaultAppearance As String, _
        ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFDropDownListField
            ' The drop-down is created with the resolved full name, and its tooltip is replaced
            ' later by the caller.
            Dim combo As PDFDropDownListField = New PDFDropDownListField(name)


            combo.Tooltip = context.pdf4net_symbol00006()


            ' The rectangle mapping and visibility are the same as in every other creator.
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)
            combo.Appearance.Rectangle = rect
            combo.Appearance.VisibilityStatus = visibility
            ' The edit bit (262144) makes the drop-down accept typed text.
            combo.Edit = (flag And 262144) = 262144


            ' The border steps match the text box, but here the rotation rule skips only -1, so 0
            ' is applied.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                combo.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then combo.Appearance.Border.Width = context.pdf4net_symbol00001().ats()
                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then combo.Appearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then combo.Appearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then combo.Appearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then combo.Appearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then combo.Appearance.Border.Style = FieldBorderStyle.Underlined
                End If


            End If



            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                If combo.Appearance.Border Is Nothing Then combo.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then combo.Appearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then combo.Appearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> -1 Then combo.Appearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()
            End If

            combo.Appearance.Font = GetFont(defaultAppearance, context)
            combo.Appearance.ForeColor = GetColor(defaultAppearance)

            ' An empty or missing option list skips both the items and the selection, so the value
            ' is not applied at all in that case.
            If context.pdf4net_symbol00002() IsNot Nothing AndAlso context.pdf4net_symbol00002().Count > 0 Then

                For j = 0 To context.pdf4net_symbol00002().Count - 1
                    Dim itemValue As String = ""
                    Dim display As String = ""

                    ' A plain string entry is both the value and the display text. Any other entry
                    ' is cast to an ArrayList with the display text at 0 and the value at 1.
                    If TypeOf context.pdf4net_symbol00002()(j) Is String Then
                        itemValue = CStr(context.pdf4net_symbol00002()(j))
                        display = itemValue
                    Else
                        ' For example, an entry holding "Red" and "R" gives the display text "Red"
                        ' and the value "R". An entry that is neither a String nor an ArrayList
                        ' makes the CType throw.
                        Dim item As ArrayList = CType(context.pdf4net_symbol00002()(j), ArrayList)
                        display = CStr(item(0))
                        itemValue = CStr(item(1))
                    End If


                    ' PDFListItem receives the value first and the display text second, the
                    ' reverse of the order they are read from the entry.
                    Dim listItem As PDFListItem = New PDFListItem(itemValue, display)
                    combo.Items.Add(listItem)


                Next


                ' The selected value is set only when options exist, after the items are added, so
                ' it can match one of them.
                combo.SelectedValue = value


            End If


            combo.Appearance.pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())

            ' The three shared bits apply here as in every creator, alongside the choice-specific
            ' bits below.
            combo.ReadOnly = (flag And 1) = 1
            combo.Required = (flag And 2) = 2
            combo.NoExport = (flag And 4) = 4
            ' Sort is bit 524288 and CommitOnSelChange is bit 67108864. The spell-check property
            ' is inverted for the same reason as in the text box.
            combo.Sort = (flag And 524288) = 524288
            combo.CheckSpelling = (flag And 4194304) = 0
            combo.CommitOnSelChange = (flag And 67108864) = 67108864

            ' The caller adds the tooltip, mapping name, calc order and actions to the returned
            ' drop-down.
            Return combo
        End Function


        ''' <summary>
        ''' Builds a list box. Options and selection follow the same rules as the drop-down list.
        ''' </summary>
        Private Function CreateListBoxField(ByVal name As String, ByVal value As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFListBoxField
            ' The list box is created with the resolved full name. Like the drop-down, it uses
            ' only context's appearance data.
            Dim list As PDFListBoxField = New PDFListBoxField(name)


            list.Tooltip = context.pdf4net_symbol00006()


            ' The same rectangle mapping and visibility steps are used as in every other creator.
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)
            list.Appearance.Rectangle = rect
            list.Appearance.VisibilityStatus = visibility


            ' The border, colours and rotation follow the drop-down exactly, including applying a
            ' rotation of 0.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                list.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then list.Appearance.Border.Width = context.pdf4net_symbol00001().ats()
                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then list.Appearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then list.Appearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then list.Appearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then list.Appearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then list.Appearance.Border.Style = FieldBorderStyle.Underlined

                End If


            End If


            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then

                If list.Appearance.Border Is Nothing Then list.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then list.Appearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then list.Appearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> -1 Then list.Appearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()
            End If

            list.Appearance.Font = GetFont(defaultAppearance, context)
            list.Appearance.ForeColor = GetColor(defaultAppearance)

            If context.pdf4net_symbol00002() IsNot Nothing AndAlso context.pdf4net_symbol00002().Count > 0 Then
                For j = 0 To context.pdf4net_symbol00002().Count - 1
                    Dim itemValue As String = ""
                    Dim display As String = ""
                    ' The two entry shapes are handled as in the drop-down: a String, or an
                    ' ArrayList with the display text first and the value second.
                    If TypeOf context.pdf4net_symbol00002()(j) Is String Then
                        itemValue = CStr(context.pdf4net_symbol00002()(j))
                        display = itemValue
                    Else
                        Dim item As ArrayList = CType(context.pdf4net_symbol00002()(j), ArrayList)
                        display = CStr(item(0))
                        itemValue = CStr(item(1))
                    End If

                    Dim listItem As PDFListItem = New PDFListItem(itemValue, display)
                    list.Items.Add(listItem)

                Next

                ' As in the drop-down, the selection is made only when options exist, after every
                ' item has been added.
                list.SelectedValue = value


            End If

            list.Appearance.pdf4net_symbol00001().pdf4net_symbol00001(context.pdf4net_symbol00006())

            list.ReadOnly = (flag And 1) = 1
            list.Required = (flag And 2) = 2
            list.NoExport = (flag And 4) = 4
            ' Only sort and commit-on-change are read from the choice bits. Unlike the drop-down,
            ' no edit or spell-check bit is applied.
            list.Sort = (flag And 524288) = 524288


            list.CommitOnSelChange = (flag And 67108864) = 67108864

            ' The caller adds the tooltip, mapping name, calc order and actions to the returned
            ' list box.
            Return list
        End Function


        ''' <summary>
        ''' Builds a signature field with the text box's appearance steps. On the auto-size path the
        ''' size is always capped at 12, not only for multiline fields.
        ''' </summary>
        Private Function CreateSignatureField(ByVal name As String, ByVal value As String, ByVal defaultValue As String, ByVal defaultAppearance As String, _
            ByVal fieldAppearance As Global.pdf4net_symbol00004.pdf4net_symbol000041, ByVal flag As Integer, ByVal visibility As Integer, ByVal align As Integer, ByVal maxLen As Integer, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFSignatureField
            ' The signature field is created with the resolved full name. The caller replaces its
            ' tooltip afterwards.
            Dim sigField As PDFSignatureField = New PDFSignatureField(name)


            sigField.Tooltip = context.pdf4net_symbol00006()


            ' The rectangle mapping is the same as elsewhere, and its height feeds the auto-size
            ' below.
            Dim rect As RectangleF = pdf4net_symbol00009.pdf4net_symbol00001(context.pdf4net_symbol000051(), sourcePage)

            sigField.Appearance.Rectangle = rect
            sigField.Appearance.VisibilityStatus = visibility


            ' The border block matches the text box, so an earlier border is replaced by a fresh
            ' one.
            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not CType(context.pdf4net_symbol00001(), PDFImportedObject).pdf4net_symbol00002() Then
                sigField.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().ats() <> -1 Then sigField.Appearance.Border.Width = context.pdf4net_symbol00001().ats()
                If context.pdf4net_symbol00001().ats() <> "" Then
                    If context.pdf4net_symbol00001().ats() = "/B" Then sigField.Appearance.Border.Style = FieldBorderStyle.Beveled
                    If context.pdf4net_symbol00001().ats() = "/D" Then sigField.Appearance.Border.Style = FieldBorderStyle.Dashed
                    If context.pdf4net_symbol00001().ats() = "/I" Then sigField.Appearance.Border.Style = FieldBorderStyle.Inset
                    If context.pdf4net_symbol00001().ats() = "/S" Then sigField.Appearance.Border.Style = FieldBorderStyle.Solid
                    If context.pdf4net_symbol00001().ats() = "/U" Then sigField.Appearance.Border.Style = FieldBorderStyle.Underlined
                End If


            End If


            If context.pdf4net_symbol00001() IsNot Nothing AndAlso Not context.pdf4net_symbol00001().pdf4net_symbol00002() Then
                If sigField.Appearance.Border Is Nothing Then sigField.Appearance.Border = New PDFFieldBorder()
                If context.pdf4net_symbol00001().pdf4net_symbol00006().Length > 0 Then sigField.Appearance.Border.Color = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00006())
                If context.pdf4net_symbol00001().pdf4net_symbol00007().Length > 0 Then sigField.Appearance.BackColor = PDFColor.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00007())
                ' In the signature, as in the text box, a rotation of 0 is skipped.
                If context.pdf4net_symbol00001().pdf4net_symbol00006() <> 0 Then sigField.Appearance.Rotation = context.pdf4net_symbol00001().pdf4net_symbol00006()
            End If

            If context.pdf4net_symbol00001() IsNot Nothing AndAlso context.pdf4net_symbol00001().pdf4net_symbol00002() IsNot Nothing Then
                sigField.Appearance.Canvas.pdf4net_symbol00001(GetAppearanceData(context.pdf4net_symbol00001().pdf4net_symbol00002()))
                sigField.Appearance.Canvas.pdf4net_symbol00001(context.pdf4net_symbol00001().pdf4net_symbol00002().pdf4net_symbol00002())

                ' As in the text box, the override is set to True whenever a stream was copied.
                sigField.Appearance.OverrideExistingAppearance = True
            End If

            sigField.Appearance.Font = GetFont(defaultAppearance, context)
            If sigField.Appearance.Font.Size = 0 Then

                If TypeOf (sigField.Appearance.Font) Is TrueTypeFont Then
                    sigField.Appearance.Font.Size = rect.Height * 0.73F
                Else
                    sigField.Appearance.Font.Size = rect.Height * 0.76F
                End If

                ' For example, a height of 30 gives 21.9 and is cut to 12, while a height of 10
                ' keeps 7.3 or 7.6.
                If sigField.Appearance.Font.Size > 12 Then sigField.Appearance.Font.Size = 12

                sigField.Appearance.pdf4net_symbol00001(True)
            End If


            sigField.Appearance.ForeColor = GetColor(defaultAppearance)

            ' Only the three shared bits are read for a signature field.
            sigField.ReadOnly = (flag And 1) = 1
            sigField.Required = (flag And 2) = 2
            sigField.NoExport = (flag And 4) = 4

            Return sigField
        End Function


        ''' <summary>
        ''' Turns a default appearance string into a font object. It parses the size and the
        ''' resource name before "Tf", looks the name up in resources from context outward, and
        ''' builds either a TrueTypeFont with metrics or a plain PDFFont. A size of 0 tells the
        ''' caller to fit the size itself.
        ''' </summary>
        Private Function GetFont(ByVal defaultAppearance As String, ByVal context As Global.pdf4net_symbol000051.pdf4net_symbol00010) As PDFFont
            ' This bare font is what comes back when the string has no "Tf" operator.
            Dim pdfFont As PDFFont = New PDFFont()

            ' Parses a default appearance string of the form "/Helv 12 Tf 0 g". LastIndexOf("Tf")
            ' is 9, so rowBefore is "/Helv 12". The last space is at 5, which gives fontSizeStr "
            ' 12" and a size of 12. The name before it gives fontCode "/Helv". Without "Tf" a bare
            ' default PDFFont comes back.
            Dim index As Integer = defaultAppearance.LastIndexOf("Tf")
            If index = -1 Then Return pdfFont
            ' Only text before the last "Tf" is used, so anything after it, such as the colour
            ' part, is ignored here.
            Dim rowBefore As String = defaultAppearance.Substring(0, index).Trim()

            ' The text before "Tf" must hold a space and then, further left, a "/". If either is
            ' missing, LastIndexOf gives -1 and Substring throws.
            index = rowBefore.LastIndexOf(" ")
            ' fontSizeStr keeps the leading space. That space is harmless, because
            ' NumberStyles.Float allows leading white space.
            Dim fontSizeStr As String = rowBefore.Substring(index, rowBefore.Length - index)
            Dim fontSize As Single = 0
            ' A size that will not parse is swallowed and stays 0. Callers treat 0 as "fit the
            ' size to the rectangle".
            Try
                ' The invariant culture makes "12.5" parse as 12.5 whatever the machine's locale
                ' is.
                fontSize = Single.Parse(fontSizeStr, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
            Catch
            End Try

            ' After the size is cut off, "/Helv 12" becomes "/Helv". The last "/" is then found at
            ' 0, so fontCode is "/Helv".
            rowBefore = rowBefore.Substring(0, index).Trim()
            index = rowBefore.LastIndexOf("/")
            ' Taking the text from the last "/" means that in "/F1 /Helv" only "/Helv" is used as
            ' the name.
            Dim fontCode As String = rowBefore.Substring(index, rowBefore.Length - index).Trim()

            Dim da As Global.pdf4net_symbol00005.pdf4net_symbol00003 = Nothing
            Dim current As Global.pdf4net_symbol000051.pdf4net_symbol00010 = context
            Dim resources As Global.pdf4net_symbol00004.pdf4net_symbol000041

            ' Searches resources from the context outward along the pdf4net_symbol00001() chain.
            ' The first resource set that knows fontCode wins, so a nearer definition hides one
            ' further up.
            Do
                ' The resources are taken from each node in turn, starting with context itself,
                ' which may have none.
                resources = current.pdf4net_symbol00001()
                If resources IsNot Nothing Then
                    da = resources.pdf4net_symbol00002(Global.pdf4net_symbol00006.pdf4net_symbol000061.Font, fontCode)
                    If da IsNot Nothing Then Exit Do

                End If

                ' The loop moves to the next chain node only when the current one did not resolve
                ' the font.
                current = current.pdf4net_symbol00001()
            Loop While current IsNot Nothing

            Dim parentResources As Global.pdf4net_symbol00004.pdf4net_symbol000041
            ' Only when no node in the chain resolves the font is the resource set reached through
            ' context.pdf4net_symbol00001().apg() consulted.
            If da Is Nothing Then
                ' This is the same source the dispatcher uses as the last fallback for
                ' fieldAppearance.
                parentResources = context.pdf4net_symbol00001().apg()
                If parentResources IsNot Nothing Then da = parentResources.pdf4net_symbol00002(Global.pdf4net_symbol00006.pdf4net_symbol000061.Font, fontCode)
            End If


            ' An unresolved font returns early after dwr(), so the size parsed from the string is
            ' not applied on this path.
            If da Is Nothing Then
                ' The early return skips both the TrueType and the plain branch, so no name or
                ' parsed size is set on this font.
                pdfFont.dwr()
                Return pdfFont
            End If

            ' The resolved entry is cast straight to the font type. A value of any other type
            ' makes CType throw.
            Dim pdfFontPointer As Global.pdf4net_symbol00008.pdf4net_symbol00009 = CType(da.pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol00009)

            ' fontContentsGuid is taken from the descriptor when one exists and otherwise from
            ' baf(). Either way it is passed to the font at the end.
            Dim fontContentsGuid As String
            If pdfFontPointer.pdf4net_symbol00001() IsNot Nothing Then
                fontContentsGuid = pdfFontPointer.pdf4net_symbol00001().pdf4net_symbol00001()
            Else
                fontContentsGuid = pdfFontPointer.baf()
            End If

            ' Fonts of type /TrueType, and /Type1 fonts that carry pdf4net_symbol00001(), are
            ' rebuilt as TrueTypeFont from their metrics. Every other font becomes a plain PDFFont
            ' built from its name and the parsed size.
            If pdfFontPointer.pdf4net_symbol00007() = "/TrueType" OrElse (pdfFontPointer.pdf4net_symbol00007() = "/Type1" AndAlso pdfFontPointer.pdf4net_symbol00001() IsNot Nothing) Then


                ' This branch is reached only for /TrueType fonts, or /Type1 fonts with a
                ' descriptor, and every metric passed below is read from that descriptor.
                Dim fontDescriptor As Global.pdf4net_symbol000051.pdf4net_symbol000011 = pdfFontPointer.pdf4net_symbol00001()


                ' The first character of the font name and of a non-empty fontContentsGuid is
                ' dropped here. The full fontContentsGuid is still passed on at the end of the
                ' method.
                pdfFont = New TrueTypeFont(pdfFontPointer.pdf4net_symbol00008().Substring(1), fontDescriptor.pdf4net_symbol00006(), fontDescriptor.pdf4net_symbol00001(), pdfFontPointer.pdf4net_symbol00001(), _
                    fontDescriptor.pdf4net_symbol00001(), fontDescriptor.pdf4net_symbol00002(), fontDescriptor.pdf4net_symbol00006(), fontDescriptor.pdf4net_symbol00007(), fontDescriptor.pdf4net_symbol00008(), fontDescriptor.pdf4net_symbol00009(), _
                    fontDescriptor.pdf4net_symbol00010(), fontDescriptor.azf(), fontDescriptor.pdf4net_symbol000021(), fontDescriptor.pdf4net_symbol000031(), fontDescriptor.pdf4net_symbol000041(), pdfFontPointer.pdf4net_symbol00002(), If(fontContentsGuid.Length > 0, fontContentsGuid.Substring(1), ""))


                ' These calls copy the subtype and related entries onto the font's inner object,
                ' each with its leading character removed where Substring(1) is used.
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00001(pdfFontPointer.pdf4net_symbol00001())
                ' Only a non-empty value is passed, so an empty one never reaches Substring(1).
                If pdfFontPointer.pdf4net_symbol00006().Length > 0 Then pdfFont.pdf4net_symbol00005().pdf4net_symbol00001(pdfFontPointer.pdf4net_symbol00006().Substring(1))
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00002(pdfFontPointer.pdf4net_symbol00007().Substring(1))
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00001(pdfFontPointer.pdf4net_symbol00001().pdf4net_symbol00001())
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00006(pdfFontPointer.pdf4net_symbol00001().pdf4net_symbol00009())
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00007(pdfFontPointer.pdf4net_symbol00001().pdf4net_symbol00010())
                pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00005(pdfFontPointer.pdf4net_symbol00001().pdf4net_symbol000051())

                ' The value set here is 3 for /Type1 and 2 for every other type, and it is only
                ' set when pdf4net_symbol00001() returned something.
                If pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00001() IsNot Nothing Then
                    If pdfFontPointer.pdf4net_symbol00007() = "/Type1" Then
                        pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00001(3)
                    Else
                        pdfFont.pdf4net_symbol00005().pdf4net_symbol00001().pdf4net_symbol00001(2)
                    End If

                End If

                ' A size of 0 is kept on purpose, so the calling creator runs its auto-size
                ' branch.
                pdfFont.Size = fontSize


            Else


                ' The plain font keeps the name exactly as stored, without dropping the first
                ' character as the TrueType branch does. The parsed size is passed straight in.
                pdfFont = New PDFFont(pdfFontPointer.pdf4net_symbol00008(), fontSize)


            End If

            ' Both the TrueType and the plain branch end here, so every resolved font carries the
            ' full fontContentsGuid.
            pdfFont.pdf4net_symbol00001(fontContentsGuid)

            ' The returned font always exists. A size of 0 signals the caller to fit the size to
            ' the rectangle.
            Return pdfFont
        End Function


        ''' <summary>
        ''' Reads the fill colour from the operators in a default appearance string. Grayscale and
        ''' RGB are supported; anything else yields Nothing.
        ''' </summary>
        Private Function GetColor(ByVal defaultAppearance As String) As PDFColor
            ' color stays Nothing unless a g or rg operator with enough operands is found.
            Dim color As PDFColor = Nothing
            Dim arguments As ArrayList = New ArrayList()
            Dim offset As Integer = 0
            ' The tokenizer works on the ASCII bytes of the string. Numbers are stored as Single
            ' and other tokens as byte arrays, and the loop below tells them apart by type.
            Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(defaultAppearance)

            ' offset is passed into each tokenizer call, and the loop depends on those calls
            ' moving past each token until the type comes back as None.
            Dim pdfTokenType As Global.pdf4net_symbol00006.pdf4net_symbol00002 = Global.pdf4net_symbol000011.pdf4net_symbol00002.pdf4net_symbol00001(data, offset, 2)
            While pdfTokenType <> Global.pdf4net_symbol00006.pdf4net_symbol00002.None

                If pdfTokenType = Global.pdf4net_symbol00006.pdf4net_symbol00002.Number Then
                    ' Numbers are added as Single values, which the colour branches below convert
                    ' again with CSng.
                    Dim number As Single = Global.pdf4net_symbol000011.pdf4net_symbol00002.egj(data, offset, offset)
                    arguments.Add(number)


                Else
                    Dim str As Byte() = Global.pdf4net_symbol000011.pdf4net_symbol00002.pdf4net_symbol00006(data, offset, offset)
                    ' Tokens that come back as Nothing are dropped, so the j - 1 to j - 3 offsets
                    ' below count only kept tokens.
                    If str IsNot Nothing Then arguments.Add(str)
                End If

                pdfTokenType = Global.pdf4net_symbol000011.pdf4net_symbol00002.pdf4net_symbol00001(data, offset, 2)
            End While
            ' Scans the tokens from the end, so the last colour operator in the string decides the
            ' colour. A string with neither a "g" nor an "rg" operator returns Nothing.
            For j As Integer = arguments.Count - 1 To 0 Step -1
                ' TryCast gives Nothing for number entries, so only non-number tokens can be
                ' tested as operators.
                Dim arg As Byte() = TryCast(arguments.Item(j), Byte())
                If arg IsNot Nothing Then


                    ' Only the first byte is compared, so any token beginning with "g" counts. The
                    ' gray operand is the token just before it. A non-numeric operand falls back
                    ' to black (0).
                    If arg(0) = AscW("g"c) AndAlso j > 0 Then
                        Try
                            ' If the operand before "g" is a byte array rather than a number, CSng
                            ' throws and the Catch falls back to black.
                            Dim co As Single = CSng(arguments.Item(j - 1))
                            color = New PDFColor(co)
                        Catch
                            color = New PDFColor(0.0F)
                        End Try

                        Exit For
                    ElseIf arg.Length >= 2 AndAlso arg(0) = AscW("r"c) AndAlso arg(1) = AscW("g"c) AndAlso j > 2 Then


                        ' These three conversions sit outside a Try, so a non-numeric operand
                        ' before "rg" makes the method throw instead of falling back.
                        Dim blue As Single = CSng(arguments.Item(j - 1))


                        Dim green As Single = CSng(arguments.Item(j - 2))


                        Dim red As Single = CSng(arguments.Item(j - 3))


                        ' Each component runs from 0..1 to a byte with rounding. For example 0.5
                        ' gives 0.5*255+0.5 = 128 and 1.0 gives 255.5, truncated to 255.
                        ' Out-of-range input wraps: 1.2 gives 306, And 255 gives 50.
                        color = New PDFColor(CByte(CInt(Fix(red * 255.0F + 0.5F)) And 255), CByte(CInt(Fix(green * 255.0F + 0.5F)) And 255), CByte(CInt(Fix(blue * 255.0F + 0.5F)) And 255))


                        Exit For
                    End If

                End If

            Next

            ' Only the last matching operator counts, so "0 g 1 0 0 rg" gives red. Callers assign
            ' the result directly, Nothing included.
            Return color
        End Function


        ''' <summary>
        ''' Returns the widget's stream bytes with any transform prefixed, so the copied canvas
        ''' draws under the same placement.
        ''' </summary>
        Private Function GetAppearanceData(ByVal widget As Global.pdf4net_symbol00004.pdf4net_symbol00007) As Byte()
            ' Turns the widget's bracketed value into a transform placed in front of the stream.
            ' For example "[1 0 0 1 5 5]" becomes "1 0 0 1 5 5 cm" plus a line feed. Substring
            ' strips the first and last character, so a one-character value throws.
            Dim extraCM As String = widget.pdf4net_symbol000011().Trim()
            ' An all-blank value trims to empty, so no transform is added and extraCMbytes ends up
            ' empty.
            If extraCM.Length > 0 Then
                extraCM = extraCM.Substring(1, extraCM.Length - 2)
                extraCM = String.Concat(extraCM, " cm", ChrW(10))
            End If

            ' ASCII encoding gives one byte per character of the transform text.
            Dim extraCMbytes As Byte() = System.Text.Encoding.ASCII.GetBytes(extraCM)
            ' When no stream bytes come back, only the transform prefix is returned. That prefix
            ' is an empty array when the widget had no transform.
            Dim annotAppearance As Byte() = pdf4net_symbol00009.pdf4net_symbol00001(widget.pdf4net_symbol00002(), widget.pdf4net_symbol00009())
            ' The buffer size is the transform length plus the stream length when there is a
            ' stream. A widget with neither gives a length of 0 and an empty array.
            Dim iNrBytes As Integer = extraCMbytes.Length
            If annotAppearance IsNot Nothing Then iNrBytes += annotAppearance.Length
            Dim data As Byte() = New Byte(iNrBytes - 1) {}
            ' The transform is copied first and the stream after it, so the transform comes before
            ' every drawing operator in the stream.
            Array.Copy(extraCMbytes, 0, data, 0, extraCMbytes.Length)
            If annotAppearance IsNot Nothing Then Array.Copy(annotAppearance, 0, data, extraCMbytes.Length, annotAppearance.Length)
            ' The returned array is new, and callers hand it straight to a canvas.
            Return data
        End Function

    End Class

End Namespace
