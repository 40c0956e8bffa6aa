Imports System.Globalization
Imports System.Text

Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser
Imports PDFTokenType = pdf4net_symbol00006.PdfTokenType

Namespace GARSALIX.Components.PDF4NET.Forms

    ''' <summary>
    ''' Turns the widget annotations of an imported page into form fields. A widget's field is
    ''' read from the widget and the field dictionaries above it (/Parent), where the entries
    ''' /FT, /Ff, /V, /DV, /DA, /Q, /MaxLen and /Opt are inherited (ISO 32000-1, 12.7.3.1) and the
    ''' partial names /T make the full name, as "form.address.city". Text fields, check boxes,
    ''' radio buttons, push buttons, combo boxes and list boxes are built; their appearances are
    ''' drawn again from the value when the document is saved. Each widget of a radio field
    ''' gives a radio field of one item (its on state); the page's fields join those of one name
    ''' into one field. Signatures and widgets without a field type give Nothing, so they stay
    ''' copied annotations.
    ''' </summary>
    Friend Class PDFFieldFactory

        Private sourcePage As PDFImportedPage

        Friend Sub New(ByVal page As PDFImportedPage)
            Me.sourcePage = page
        End Sub

        Friend Function CreateField(ByVal annotation As PDFImportedAnnotation) As PDFField
            If annotation Is Nothing OrElse annotation.Subtype <> "/Widget" Then Return Nothing

            Dim fieldType As String = GetInheritedString(annotation, "/FT")
            Dim flags As Long = CLng(GetInheritedNumber(annotation, "/Ff", 0))
            Dim fullName As String = GetFullName(annotation)
            If fullName.Length = 0 Then Return Nothing

            Dim field As PDFField = Nothing
            Dim appearance As PDFFieldAppearance = Nothing
            Select Case fieldType
                Case "/Tx"
                    Dim textBox As New PDFTextBoxField(fullName)
                    textBox.Multiline = (flags And 4096) = 4096
                    textBox.Password = (flags And 8192) = 8192
                    textBox.CheckSpelling = (flags And 4194304) = 0
                    textBox.ScrollLongText = (flags And 8388608) = 0
                    textBox.Comb = (flags And 16777216) = 16777216
                    textBox.IsRichText = (flags And 33554432) = 33554432
                    textBox.MaxLen = CInt(GetInheritedNumber(annotation, "/MaxLen", 0))
                    Dim value As String = GetInheritedText(annotation, "/V")
                    If value.Length > 0 Then textBox.Value = value
                    textBox.DefaultValue = GetInheritedText(annotation, "/DV")
                    appearance = textBox.Appearance
                    field = textBox
                Case "/Btn"
                    If (flags And 65536) = 65536 Then
                        Dim button As New PDFPushbuttonField(fullName)
                        button.NormalAppearance.Caption = GetCaption(annotation)
                        appearance = button.NormalAppearance
                        field = button
                    ElseIf (flags And 32768) = 0 Then
                        Dim checkBox As New PDFCheckBoxField(fullName)
                        Dim onState As String = GetOnState(annotation)
                        If onState.Length > 0 Then checkBox.ExportValue = onState
                        appearance = checkBox.CheckedNormalAppearance
                        field = checkBox
                    Else
                        Dim onState As String = GetOnState(annotation)
                        If onState.Length = 0 Then Return Nothing
                        Dim radio As New PDFRadioButtonListField(fullName)
                        radio.NoToggleToOff = (flags And 16384) = 16384
                        Dim item As New PDFRadioButtonItem()
                        item.Value = onState
                        radio.Items.Add(item)
                        appearance = item.CheckedNormalAppearance
                        field = radio
                    End If
                Case "/Ch"
                    Dim listField As PDFListField
                    If (flags And 131072) = 131072 Then
                        Dim comboBox As New PDFDropDownListField(fullName)
                        comboBox.Edit = (flags And 262144) = 262144
                        comboBox.CheckSpelling = (flags And 4194304) = 0
                        comboBox.CommitOnSelChange = (flags And 67108864) = 67108864
                        appearance = comboBox.Appearance
                        listField = comboBox
                    Else
                        Dim listBox As New PDFListBoxField(fullName)
                        listBox.CommitOnSelChange = (flags And 67108864) = 67108864
                        appearance = listBox.Appearance
                        listField = listBox
                    End If
                    AddOptions(annotation, listField)
                    Dim value As String = GetInheritedText(annotation, "/V")
                    For i As Integer = 0 To listField.Items.Count - 1
                        If listField.Items(i).Value = value Then listField.SelectedIndex = i
                    Next
                    field = listField
            End Select
            If field Is Nothing Then Return Nothing

            field.Tooltip = GetInheritedText(annotation, "/TU")
            field.MappingName = GetInheritedText(annotation, "/TM")
            field.ReadOnly = (flags And 1) = 1
            field.Required = (flags And 2) = 2
            field.NoExport = (flags And 4) = 4
            SetAppearance(annotation, field, appearance)

            ' The check box's state is set after the appearances, as it is the widget's state.
            Dim checkBoxField As PDFCheckBoxField = TryCast(field, PDFCheckBoxField)
            If Not checkBoxField Is Nothing Then
                Dim state As String = GetStateName(annotation)
                If state.Length > 0 AndAlso state <> PDFCheckBoxField.OFF_STATE AndAlso state = checkBoxField.ExportValue Then
                    Dim isReadOnly As Boolean = checkBoxField.ReadOnly
                    checkBoxField.ReadOnly = False
                    checkBoxField.Checked = True
                    checkBoxField.ReadOnly = isReadOnly
                End If
            End If
            Dim radioField As PDFRadioButtonListField = TryCast(field, PDFRadioButtonListField)
            If Not radioField Is Nothing AndAlso GetStateName(annotation) = radioField.Items(0).Value Then
                Dim isReadOnly As Boolean = radioField.ReadOnly
                radioField.ReadOnly = False
                radioField.Items(0).Checked = True
                radioField.ReadOnly = isReadOnly
            End If
            Return field
        End Function

#Region "Widget and appearance"

        ''' <summary>
        ''' Places the widget where the source widget was (/Rect mapped onto the page), with its
        ''' flags, rotation, border and colours and the font, size, colour and alignment of /DA.
        ''' </summary>
        Private Sub SetAppearance(ByVal annotation As PDFImportedAnnotation, ByVal field As PDFField, ByVal appearance As PDFFieldAppearance)
            Dim rect As RectangleF = Util.PDFUtil.MeasureText(annotation.Rect, sourcePage)
            Dim widget As PDFWidgetAnnotation = appearance.WidgetAnnotation
            widget.Rectangle = rect

            Dim visibility As Integer = annotation.Flag
            If visibility = 0 OrElse visibility = 4 OrElse visibility = 6 OrElse visibility = 36 Then
                widget.Visibility = CType(visibility, FieldVisibilityStatus)
            End If

            Dim characteristics As pdf4net_symbol000041.pdf4net_symbol00005 = GetDictionary(annotation, "/MK")
            If Not characteristics Is Nothing Then
                widget.RotationAngle = CInt(ParseNumber(characteristics("/R"), 0))
                Dim borderColor As PDFColor = PDFColor.Parse(characteristics.GetText("/BC"))
                If Not borderColor Is Nothing Then
                    widget.FieldBorder = New PDFFieldBorder()
                    widget.FieldBorder.Color = borderColor
                End If
                widget.BackgroundColor = PDFColor.Parse(characteristics.GetText("/BG"))
            End If

            Dim borderStyle As pdf4net_symbol000041.pdf4net_symbol00005 = GetDictionary(annotation, "/BS")
            If Not borderStyle Is Nothing AndAlso Not widget.FieldBorder Is Nothing Then
                If Not borderStyle("/W") Is Nothing Then widget.FieldBorder.Width = ParseNumber(borderStyle("/W"), widget.FieldBorder.Width)
                Select Case borderStyle.GetText("/S")
                    Case "/D"
                        widget.FieldBorder.Style = FieldBorderStyle.Dashed
                    Case "/B"
                        widget.FieldBorder.Style = FieldBorderStyle.Beveled
                    Case "/I"
                        widget.FieldBorder.Style = FieldBorderStyle.Inset
                    Case "/U"
                        widget.FieldBorder.Style = FieldBorderStyle.Underlined
                End Select
            End If

            Dim quadding As Integer = CInt(GetInheritedNumber(annotation, "/Q", 0))
            If quadding >= 0 AndAlso quadding <= 2 Then
                field.Align = CType(quadding, FieldTextAlign)
                widget.TextAlign = CType(quadding, FieldTextAlign)
            End If

            ' /DA: "/Helv 12 Tf 0 0 1 rg". Size 0 means auto size: the font keeps size 0 for /DA
            ' and the appearance is drawn at a size that fits the box.
            Dim tokens As String() = GetInheritedString(annotation, "/DA").Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim face As FontFace = FontFace.Helvetica
            Dim size As Single = 0
            For i As Integer = 0 To tokens.Length - 1
                If tokens(i) = "Tf" AndAlso i >= 2 Then
                    face = GetFontFace(tokens(i - 2))
                    size = ParseNumber(Encoding.ASCII.GetBytes(tokens(i - 1)), 0)
                ElseIf tokens(i) = "g" AndAlso i >= 1 Then
                    appearance.ForeColor = PDFColor.Parse(tokens(i - 1))
                ElseIf tokens(i) = "rg" AndAlso i >= 3 Then
                    appearance.ForeColor = PDFColor.Parse(String.Join(" ", tokens, i - 3, 3))
                End If
            Next
            If TypeOf field Is PDFCheckBoxField OrElse TypeOf field Is PDFRadioButtonListField Then
                ' The symbol of /MK /CA in ZapfDingbats: "4" check, "l" circle, "8" cross, ...
                face = FontFace.ZapfDingbats
                Dim symbol As String = GetCaption(annotation)
                If symbol.Length = 1 AndAlso PDFCheckBoxField.GetSymbolStyle(symbol(0)) <> SymbolStyle.Custom Then
                    If TypeOf field Is PDFCheckBoxField Then
                        CType(field, PDFCheckBoxField).Style = PDFCheckBoxField.GetSymbolStyle(symbol(0))
                    Else
                        CType(field, PDFRadioButtonListField).Style = PDFCheckBoxField.GetSymbolStyle(symbol(0))
                    End If
                End If
            End If
            appearance.Font = New PDFFont(face, size)
            If size = 0 Then
                appearance.Font.Size = If(TypeOf field Is PDFTextBoxField AndAlso CType(field, PDFTextBoxField).Multiline, Math.Min(12.0F, rect.Height * 0.76F), rect.Height * 0.76F)
            End If
        End Sub

        ''' <summary>
        ''' The name of the widget's on state: the key of /AP /N other than /Off, without its
        ''' slash; "" when the widget has no such appearance.
        ''' </summary>
        Private Function GetOnState(ByVal annotation As PDFImportedAnnotation) As String
            Dim appearances As pdf4net_symbol000041.pdf4net_symbol00005 = GetDictionary(annotation, "/AP")
            If appearances Is Nothing OrElse appearances("/N") Is Nothing Then Return ""
            Dim normal As pdf4net_symbol000041.pdf4net_symbol00005 = ToDictionary(annotation.SourceFile, appearances("/N"))
            If normal Is Nothing Then Return ""
            For Each key As String In normal.Keys
                If key <> "/Off" Then Return Util.PDFUtil.FromPDFString(key.Substring(1))
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The state the widget shows (/AS), else the field's value (/V), as a name without its
        ''' slash.
        ''' </summary>
        Private Function GetStateName(ByVal annotation As PDFImportedAnnotation) As String
            Dim state As String = annotation.GetName("/AS")
            If state.Length = 0 Then state = GetInheritedString(annotation, "/V")
            If state.StartsWith("/") Then Return Util.PDFUtil.FromPDFString(state.Substring(1))
            Return ""
        End Function

        Private Function GetCaption(ByVal annotation As PDFImportedAnnotation) As String
            Dim characteristics As pdf4net_symbol000041.pdf4net_symbol00005 = GetDictionary(annotation, "/MK")
            If characteristics Is Nothing Then Return ""
            Return DecodeText(characteristics("/CA"))
        End Function

        ''' <summary>
        ''' Adds the /Opt entries as items: a string gives an item whose name and value are that
        ''' string, a pair [export value, text] an item named by the text.
        ''' </summary>
        Private Sub AddOptions(ByVal annotation As PDFImportedAnnotation, ByVal listField As PDFListField)
            Dim options As Byte() = GetInheritedEntry(annotation, "/Opt")
            If options Is Nothing OrElse PDFParser.GetTokenType(options) <> PDFTokenType.Array Then Return
            For Each element As Byte() In PDFParser.ParseArray(Resolve(annotation.SourceFile, options))
                Dim item As Byte() = Resolve(annotation.SourceFile, element)
                If PDFParser.GetTokenType(item) = PDFTokenType.Array Then
                    Dim pair As ArrayList = PDFParser.ParseArray(item)
                    If pair.Count >= 2 Then
                        listField.Items.Add(New PDFListItem(DecodeText(CType(pair(1), Byte())), DecodeText(CType(pair(0), Byte()))))
                    End If
                Else
                    Dim text As String = DecodeText(item)
                    listField.Items.Add(New PDFListItem(text, text))
                End If
            Next
        End Sub

#End Region

#Region "Inherited entries"

        ''' <summary>
        ''' The partial names /T of the widget and the fields above it, joined with dots from the
        ''' top down.
        ''' </summary>
        Private Function GetFullName(ByVal annotation As PDFImportedAnnotation) As String
            Dim name As String = ""
            Dim node As PDFImportedStream = annotation
            Dim depth As Integer = 0
            While Not node Is Nothing AndAlso depth < 64
                Dim partialName As String = DecodeText(node.GetEntry("/T"))
                If partialName.Length > 0 Then
                    name = If(name.Length = 0, partialName, partialName & "." & name)
                End If
                node = node.Parent
                depth += 1
            End While
            Return name
        End Function

        ''' <summary>
        ''' The raw value of the first of the widget and the fields above it that holds key, or
        ''' Nothing.
        ''' </summary>
        Private Function GetInheritedEntry(ByVal annotation As PDFImportedAnnotation, ByVal key As String) As Byte()
            Dim node As PDFImportedStream = annotation
            Dim depth As Integer = 0
            While Not node Is Nothing AndAlso depth < 64
                Dim value As Byte() = node.GetEntry(key)
                If Not value Is Nothing Then Return value
                node = node.Parent
                depth += 1
            End While
            Return Nothing
        End Function

        Private Function GetInheritedString(ByVal annotation As PDFImportedAnnotation, ByVal key As String) As String
            Dim value As Byte() = GetInheritedEntry(annotation, key)
            If value Is Nothing Then Return ""
            If PDFParser.GetTokenType(value) = PDFTokenType.String Then Return DecodeText(value)
            Return Encoding.ASCII.GetString(value).Trim()
        End Function

        ''' <summary>
        ''' The text of a string entry; "" when absent or not a string.
        ''' </summary>
        Private Function GetInheritedText(ByVal annotation As PDFImportedAnnotation, ByVal key As String) As String
            Dim value As Byte() = GetInheritedEntry(annotation, key)
            If value Is Nothing OrElse PDFParser.GetTokenType(value) <> PDFTokenType.String Then Return ""
            Return DecodeText(value)
        End Function

        Private Function GetInheritedNumber(ByVal annotation As PDFImportedAnnotation, ByVal key As String, ByVal absent As Single) As Single
            Return ParseNumber(GetInheritedEntry(annotation, key), absent)
        End Function

#End Region

#Region "Values"

        ''' <summary>
        ''' The dictionary an entry holds or refers to, or Nothing.
        ''' </summary>
        Private Function GetDictionary(ByVal annotation As PDFImportedAnnotation, ByVal key As String) As pdf4net_symbol000041.pdf4net_symbol00005
            Return ToDictionary(annotation.SourceFile, annotation.GetEntry(key))
        End Function

        Private Shared Function ToDictionary(ByVal file As PDFFile.PDFFile, ByVal value As Byte()) As pdf4net_symbol000041.pdf4net_symbol00005
            value = Resolve(file, value)
            If value Is Nothing OrElse PDFParser.GetTokenType(value) <> PDFTokenType.Dictionary Then Return Nothing
            Return PDFParser.ParseDictionary(value, Nothing)
        End Function

        Private Shared Function Resolve(ByVal file As PDFFile.PDFFile, ByVal value As Byte()) As Byte()
            If value Is Nothing OrElse file Is Nothing Then Return value
            Return file.ResolveValue(value)
        End Function

        ''' <summary>
        ''' The text of a string token, literal or hexadecimal; "" for any other value.
        ''' </summary>
        Private Shared Function DecodeText(ByVal value As Byte()) As String
            If value Is Nothing OrElse value.Length = 0 OrElse PDFParser.GetTokenType(value) <> PDFTokenType.String Then Return ""
            Return PdfCore.PdfUtils.DecodeText(PdfCore.PdfUtils.DecodeStringToken(value))
        End Function

        Private Shared Function ParseNumber(ByVal value As Byte(), ByVal absent As Single) As Single
            If value Is Nothing Then Return absent
            Dim result As Single
            If Single.TryParse(Encoding.ASCII.GetString(value).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return result
            Return absent
        End Function

        ''' <summary>
        ''' The standard font a /DA font resource name stands for: Times, Courier, Symbol or
        ''' ZapfDingbats names by their usual prefixes, else Helvetica.
        ''' </summary>
        Private Shared Function GetFontFace(ByVal resourceName As String) As FontFace
            Dim name As String = resourceName.TrimStart("/"c).ToLowerInvariant()
            If name.StartsWith("ti") OrElse name.StartsWith("times") Then Return FontFace.TimesRoman
            If name.StartsWith("co") Then Return FontFace.Courier
            If name.StartsWith("sy") Then Return FontFace.Symbol
            If name.StartsWith("za") Then Return FontFace.ZapfDingbats
            Return FontFace.Helvetica
        End Function

#End Region

    End Class

End Namespace
