' Models a drop-down choice field built on the list field's items and selection, with one widget
' annotation that holds a single appearance. Its editable, sort, spell-check and commit-on-change
' settings become field flag bits in GetFieldFlags, and the FDF Import reads them back from flags.
' GetCustomKeys writes the selected value and the item list into the field dictionary.
' PrepareAppearances draws the displayed text into each widget's appearance and switches to a CJK
' font when Unicode text calls for one.
Option Strict Off
Option Explicit On

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Graphics.Canvas
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Forms
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class PDFDropDownListField
        Inherits PDFListField

#Region "Fields"
        ''' <summary>
        ''' Each of these settings maps to one field flag bit. Spell checking is on by default, and
        ''' its bit records the opposite, being set only when checking is off.
        ''' </summary>
        Protected _sort As Boolean = False
        Protected _checkSpelling As Boolean = True

        Protected _commitOnSelChange As Boolean = False
#End Region

#Region "Public constructors"
        Public Sub New(ByVal name As String)
            MyBase.New(name)
            Me.activeAnnotationIndex = 0
            ' Choice fields use the field type /Ch; the combo bit set in GetFieldFlags makes this
            ' one a drop-down.
            fieldType = "/Ch"

            ' One widget with one appearance in slot 0, which both Appearance and
            ' PrepareAppearances read.
            Dim annotation As New PDFWidgetAnnotation(Me)
            Me.kids.Add(annotation)

            Dim da As New PDFFieldAppearance(annotation)
            annotation.Appearances.Add(da)
        End Sub
#End Region

#Region "Public properties"
        Public ReadOnly Property Appearance() As PDFFieldAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(0), PDFFieldAppearance)
            End Get
        End Property

        ''' <summary>
        ''' Edit lets SelectedValue accept text that matches no item. The flag itself lives in the
        ''' base list field.
        ''' </summary>
        Public Property Edit() As Boolean
            Get
                Return MyBase.edit
            End Get
            Set(ByVal Value As Boolean)
                MyBase.edit = Value
            End Set
        End Property

        Public Property Sort() As Boolean
            Get
                Return Me._sort
            End Get
            Set(ByVal Value As Boolean)
                Me._sort = Value
            End Set
        End Property

        Public Property CheckSpelling() As Boolean
            Get
                Return Me._checkSpelling
            End Get
            Set(ByVal Value As Boolean)
                Me._checkSpelling = Value
            End Set
        End Property

        Public Property CommitOnSelChange() As Boolean
            Get
                Return Me._commitOnSelChange
            End Get
            Set(ByVal Value As Boolean)
                Me._commitOnSelChange = Value
            End Set
        End Property
#End Region

#Region "Friend functions"
        Friend Overrides Function Clone() As PDFField
            ' The clone's default widget is removed, and this method copies only settings, not
            ' items or the selection.
            Dim cloneField As New PDFDropDownListField(name)

            cloneField.Kids.Clear()
            cloneField.Align = align

            cloneField.MappingName = mappingName
            cloneField.CheckSpelling = Me._checkSpelling
            cloneField.CommitOnSelChange = Me._commitOnSelChange
            cloneField.Edit = Me.edit
            cloneField.NoExport = noExport
            cloneField.ReadOnly = Me.readOnly
            cloneField.Required = required
            cloneField.Tooltip = tooltip

            cloneField.Sort = Me._sort
            cloneField.Actions.Calculate = Me.Actions.Calculate
            cloneField.Actions.Validate = Me.Actions.Validate
            cloneField.Actions.Format = Me.Actions.Format
            cloneField.Actions.KeyPress = Me.Actions.KeyPress
            Return cloneField
        End Function
#End Region

#Region "Protected functions"
        ''' <summary>
        ''' Bits: read-only 1, required 2, no-export 4, combo 1&lt;&lt;17 (always set), edit
        ''' 1&lt;&lt;18, sort 1&lt;&lt;19, no spell check 1&lt;&lt;22, commit on selection change
        ''' 1&lt;&lt;26. For example, an editable field with otherwise default settings gives 131072
        ''' + 262144 = 393216.
        ''' </summary>
        Protected Overrides Function GetFieldFlags() As Long
            Dim flags As Long = 0

            If Me.readOnly Then
                flags += 1
            End If
            If Me.required Then
                flags += 2
            End If
            If Me.noExport Then
                flags += 4
            End If
            ' set combo flag
            flags += 1 << 17
            If Me.edit Then
                flags += 1 << 18
            End If
            If Me._sort Then
                flags += 1 << 19
            End If
            If Not Me._checkSpelling Then
                flags += 1 << 22
            End If
            If Me._commitOnSelChange Then
                flags += 1 << 26
            End If
            Return flags
        End Function

        Protected Overrides Function GetCustomKeys() As String
            Dim result As StringBuilder = New StringBuilder
            ' add /V  key
            Dim value() As Byte = Nothing
            Dim exportValue() As Byte = Nothing
            ' /V and /DV get the same selected value. It is text-encoded, then passed through the
            ' document's security manager with this field's object number and generation 0. With
            ' no selected value, both keys are omitted.
            If Not Me.SelectedValue Is Nothing Then
                value = PdfCore.PdfUtils.EncodeText(Me.SelectedValue)
                result.AppendFormat("/V {0}" & ControlChars.Lf & "/DV {0}" & ControlChars.Lf, PdfUtils.EncryptString(document.SecurityManager, CInt(Me.objectID), 0, value))
            End If

            ' /Opt is written only when there are items. Each entry is a two-element array of the
            ' item's Value followed by its Name, each encoded and encrypted the same way as /V.
            If items.Count > 0 Then
                ' add /Opt key
                result.Append("/Opt [")
                Dim i As Integer = 0
                While i < items.Count
                    value = PdfCore.PdfUtils.EncodeText(CType(items(i), PDFListItem).Value)
                    exportValue = PdfCore.PdfUtils.EncodeText(CType(items(i), PDFListItem).Name)
                    result.AppendFormat("[{0}{1}]" & ControlChars.Lf, PdfUtils.EncryptString(document.SecurityManager, CInt(Me.objectID), 0, value), PdfUtils.EncryptString(document.SecurityManager, CInt(Me.objectID), 0, exportValue))
                    i += 1
                End While
                result.Append("]" & ControlChars.Lf)
            End If
            Return result.ToString
        End Function

        ' this method is used to provide default appearance for widget annotations
        Friend Overrides Sub PrepareAppearances(ByVal fromForm As Boolean)
            SetSubsetCharRanges()

            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids.Item(i) Is PDFWidgetAnnotation Then
                    Dim w As PDFWidgetAnnotation = CType(kids.Item(i), PDFWidgetAnnotation)
                    Dim da As PDFFieldAppearance = w.Appearances.Item(0)

                    ' The document is taken from each widget's page before drawing and later
                    ' assigned to the appearance's form XObject.
                    document = da.WidgetAnnotation.Page.Document
                    da.FormXObject.Width = da.Width
                    da.FormXObject.Height = da.Height

                    Dim pageRotation = 0
                    If TypeOf da.WidgetAnnotation.Page Is pdf4net.PDFFile.PDFImportedPage Then
                        pageRotation = CType(da.WidgetAnnotation.Page, pdf4net.PDFFile.PDFImportedPage).RotationDegree
                    End If
                    Dim boundaries As SizeF = AdjustAppearanceCoordinateSystem(da, pageRotation)
                    Dim leftMargin As Single = 0
                    Dim rightMargin As Single = 0
                    Dim topMargin As Single = 0
                    Dim bottomMargin As Single = 0
                    DrawFieldBackground(da, boundaries, leftMargin, rightMargin, topMargin, bottomMargin)

                    Dim foreBrush As PDFBrush = Nothing
                    Dim textAlignment As TextAlign = TextAlign.TopLeft
                    ' CreateDefaultAppearanceString also supplies the brush and alignment used for
                    ' the text below.
                    Dim backXObjDAString As String = CreateDefaultAppearanceString(da, foreBrush, textAlignment)

                    Dim selectedItemName As String = ""
                    ' The displayed text is the selected item's Name. With no selection, it is the
                    ' typed SelectedValue on an editable field, and otherwise nothing is drawn.
                    If selectedIndex = -1 Then
                        If edit Then
                            selectedItemName = Me.SelectedValue
                        End If
                    Else
                        selectedItemName = SelectedItem.Name
                    End If
                    ' The font is fitted to the text and box first, and the content appearance
                    ' string is then built from the default one.
                    FitAutoFontSize(da, selectedItemName, boundaries.Width, boundaries.Height, False)
                    backXObjDAString = GetContentAppearanceString(da, backXObjDAString)
                    Dim font = da.Font
                    ' For Unicode text, a CJK font is chosen by the detected language; Western
                    ' text keeps the appearance font.
                    If PdfCore.PdfUtils.IsUnicode(selectedItemName) Then
                        Select Case Util.PDFUtil.GetFontLanguage(selectedItemName)
                            Case Util.PDFFontCharset.Chinese
                                font = New CJKFont(CJKFontFace.SinoTypeSongLight, font.Size)
                            Case Util.PDFFontCharset.Japanese
                                font = New CJKFont(CJKFontFace.KozMinProVIRegular, font.Size)
                            Case Util.PDFFontCharset.Korean
                                font = New CJKFont(CJKFontFace.HanyangSystemsShinMyeongJoMedium, font.Size)
                            Case Util.PDFFontCharset.Western

                        End Select
                        ' When the font in hand is a TrueType font, a new instance is made from it
                        ' at the same size and cached on the canvas.
                        Dim trueFont As TrueTypeFont = TryCast(font, TrueTypeFont)

                        ' A TrueType font is copied from its own data and cached before drawing.
                        If TypeOf (trueFont) Is TrueTypeFont Then
                            font = New TrueTypeFont(trueFont, trueFont.Size)

                            da.Canvas.CacheFont(font)
                        End If
                    End If
                    ' Empty or Nothing text skips drawing and leaves only the background.
                    If Not selectedItemName Is Nothing AndAlso selectedItemName.Length > 0 Then
                        BeginFieldText(da.Canvas, boundaries.Height)
                        da.Canvas.DrawText(selectedItemName, font, foreBrush, textAlignment, da.Width, da.Height, 0, leftMargin, rightMargin, topMargin, bottomMargin, da.Rotation, _
                                           pageRotation, _
                                           backXObjDAString, False)
                        EndFieldText(da.Canvas, boundaries.Height)
                    End If
                    da.FormXObject.Document = document
                    ' The appearance's own font is cached for every widget, whatever font drew the
                    ' text.
                    da.Canvas.CacheFont(da.Font)
                End If
            Next
        End Sub
#End Region

#Region "Friend methods"
        Friend Overrides Sub Import(ByVal fieldData As FDFField)
            ' Read-only is lifted only while the FDF value is applied. The edit flag read further
            ' down is not yet in effect at this point, so the current flag decides whether an
            ' unlisted value is accepted.
            Dim isReadOnly As Boolean = Me.ReadOnly
            Me.ReadOnly = False
            Me.SelectedValue = fieldData.FieldValue
            Me.ReadOnly = isReadOnly

            MyBase.Import(fieldData)

            ' Long.MaxValue marks flags as absent. The field's own flags win, then those of a
            ' single kid. Otherwise, set flags turn settings on and clear flags turn them off,
            ' with the spell-check bit working in reverse; e.g. SetFieldFlags 1<<18 makes the
            ' field editable.
            If fieldData.FieldFlags <> Long.MaxValue Then
                Me.edit = (fieldData.FieldFlags And (1 << 18)) = (1 << 18)
                Me._sort = (fieldData.FieldFlags And (1 << 19)) = (1 << 19)
                Me._checkSpelling = ((fieldData.FieldFlags And (1 << 22)) <> (1 << 22))
                Me._commitOnSelChange = (fieldData.FieldFlags And (1 << 26)) = (1 << 26)
            ElseIf fieldData.Kids.Count = 1 AndAlso CType(fieldData.Kids.Item(0), FDFField).FieldFlags <> Long.MaxValue Then
                Me.edit = (CType(fieldData.Kids.Item(0), FDFField).FieldFlags And (1 << 18)) = (1 << 18)
                Me._sort = (CType(fieldData.Kids.Item(0), FDFField).FieldFlags And (1 << 19)) = (1 << 19)
                Me._checkSpelling = ((CType(fieldData.Kids.Item(0), FDFField).FieldFlags And (1 << 22)) <> (1 << 22))
                Me._commitOnSelChange = (CType(fieldData.Kids.Item(0), FDFField).FieldFlags And (1 << 26)) = (1 << 26)
            Else
                If fieldData.SetFieldFlags <> Long.MaxValue Then
                    Me.edit = Me.edit OrElse ((fieldData.SetFieldFlags And (1 << 18)) = (1 << 18))
                    Me._sort = Me._sort OrElse ((fieldData.SetFieldFlags And (1 << 19)) = (1 << 19))
                    Me._checkSpelling = Me._checkSpelling AndAlso ((fieldData.SetFieldFlags And (1 << 22)) <> (1 << 22))
                    Me._commitOnSelChange = Me._commitOnSelChange OrElse ((fieldData.SetFieldFlags And (1 << 26)) = (1 << 26))
                End If
                If fieldData.ClearFieldFlags <> Long.MaxValue Then
                    Me.edit = Me.edit AndAlso ((fieldData.ClearFieldFlags And (1 << 18)) <> (1 << 18))
                    Me._sort = Me._sort AndAlso ((fieldData.ClearFieldFlags And (1 << 19)) <> (1 << 19))
                    Me._checkSpelling = Me._checkSpelling OrElse ((fieldData.ClearFieldFlags And (1 << 22)) = (1 << 22))
                    Me._commitOnSelChange = Me._commitOnSelChange AndAlso ((fieldData.ClearFieldFlags And (1 << 26)) <> (1 << 26))
                End If
            End If

            ' The active widget imports the same data last.
            Me.Appearance.WidgetAnnotation.Import(fieldData)
        End Sub

        ''' <summary>
        ''' XFDF import only sets the selected value inside the same read-only bracket and leaves
        ''' the flags untouched.
        ''' </summary>
        Friend Overrides Sub Import(ByVal fieldData As XFDFField)
            Dim isReadOnly As Boolean = Me.ReadOnly
            Me.ReadOnly = False
            Me.SelectedValue = fieldData.Value
            Me.ReadOnly = isReadOnly
        End Sub
#End Region

    End Class

  
End Namespace
