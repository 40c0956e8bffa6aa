' Models a check box form field whose state lives in its widget annotations. Each widget holds six
' appearance slots, and a widget counts as checked when its value is anything other than the off
' state. The public properties read and write the slots of whichever widget is currently active.
' SetFieldValue, GetFieldValue and GetCheckedValue instead walk the widgets with
' ActivateFirstWidget and ActivateNextWidget, then put the previously active index back. Before
' output, PrepareAppearances draws each non-empty slot, putting the style's symbol character only
' into the checked slots, and GetCustomKeys writes the checked value as the field's /V and /DV
' names.
Option Strict Off
Option Explicit On 

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace GARSALIX.Components.PDF4NET.Forms
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class PDFCheckBoxField
        Inherits PDFField

#Region "Fields"
        ''' <summary>
        ''' Value a widget holds when unchecked. Checked treats it, and an empty value, as not
        ''' checked, and GetFieldValue and GetCheckedValue fall back to it when no widget is
        ''' checked.
        ''' </summary>
        Friend Const OFF_STATE As String = "Off"
        ''' <summary>
        ''' Symbol drawn into the checked appearances. PrepareAppearances turns it into a character
        ''' through GetSymbolValue, and the constructor starts it at Check.
        ''' </summary>
        Protected _style As SymbolStyle
#End Region


#Region "Public constructors"
        ''' <summary>
        ''' Initializes a new instance of PDFCheckBoxField class.
        ''' </summary>
        ''' <param name="name">The partial name of the field.</param>
        Public Sub New(ByVal name As String)
            MyBase.New(name)
            _value = Nothing
            Me.activeAnnotationIndex = 0
            ' Check boxes are written with the PDF button field type /Btn.
            fieldType = "/Btn"
            Me._style = SymbolStyle.Check

            ' A new field gets exactly one widget, which the active index 0 points at.
            Dim annotation As New PDFWidgetAnnotation(Me)
            Me.kids.Add(annotation)

            ' The slot order is fixed and every property below indexes it directly: 0 checked
            ' normal, 1 unchecked normal, 2 checked rollover, 3 unchecked rollover, 4 checked
            ' down, 5 unchecked down.
            Dim checkedNormalAppearance As New PDFCheckBoxAppearance(annotation)
            annotation.Appearances.Add(checkedNormalAppearance)
            Dim uncheckedNormalAppearance As New PDFCheckBoxAppearance(annotation)
            annotation.Appearances.Add(uncheckedNormalAppearance)
            ' The rollover and down slots start empty. PrepareAppearances skips empty slots, so
            ' these are only drawn once the matching property is set.
            annotation.Appearances.Add(Nothing)
            annotation.Appearances.Add(Nothing)
            annotation.Appearances.Add(Nothing)
            annotation.Appearances.Add(Nothing)
        End Sub
#End Region

#Region "Public properties"
        ''' <summary>
        ''' Gets field appearance object when check box is checked, and pointer is not over it.
        ''' </summary>
        Public ReadOnly Property CheckedNormalAppearance() As PDFCheckBoxAppearance
            Get
                ' Reads slot 0 of the active widget only; the other widgets are reached by moving
                ' the active index first.
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(0), PDFCheckBoxAppearance)
            End Get
        End Property

        ''' <summary>
        ''' Gets field appearance object when check box is unchecked, and pointer is not over it.
        ''' </summary>
        Public ReadOnly Property UncheckedNormalAppearance() As PDFCheckBoxAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(1), PDFCheckBoxAppearance)
            End Get
        End Property


        ''' <summary>
        ''' Gets or sets field appearance object when check box is checked, and pointer is over it.
        ''' </summary>
        Public Property CheckedRolloverAppearance() As PDFCheckBoxAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(2), PDFCheckBoxAppearance)
            End Get
            Set(ByVal Value As PDFCheckBoxAppearance)
                ' The assigned appearance has its font checked, is bound to the active widget and
                ' replaces slot 2. Calling CheckFont on a Nothing value throws, so the slot cannot
                ' be emptied this way.
                Dim annot As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Value.CheckFont()
                Value.WidgetAnnotation = annot
                annot.Appearances(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets field appearance object when check box is unchecked, and pointer is over it.
        ''' </summary>
        Public Property UncheckedRolloverAppearance() As PDFCheckBoxAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(3), PDFCheckBoxAppearance)
            End Get
            Set(ByVal Value As PDFCheckBoxAppearance)
                ' Same binding steps as CheckedRolloverAppearance, stored into slot 3.
                Dim annot As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Value.CheckFont()
                Value.WidgetAnnotation = annot
                annot.Appearances(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets field appearance object when check box is checked, and pointer is down.
        ''' </summary>
        Public Property CheckedDownAppearance() As PDFCheckBoxAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(4), PDFCheckBoxAppearance)
            End Get
            Set(ByVal Value As PDFCheckBoxAppearance)
                ' Same binding steps as CheckedRolloverAppearance, stored into slot 4.
                Dim annot As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Value.CheckFont()
                Value.WidgetAnnotation = annot
                annot.Appearances(4) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets field appearance object when check box is unchecked, and pointer is down.
        ''' </summary>
        Public Property UncheckedDownAppearance() As PDFCheckBoxAppearance
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return CType(annotation.Appearances(5), PDFCheckBoxAppearance)
            End Get
            Set(ByVal Value As PDFCheckBoxAppearance)
                ' Same binding steps as CheckedRolloverAppearance, stored into slot 5.
                Dim annot As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Value.CheckFont()
                Value.WidgetAnnotation = annot
                annot.Appearances(5) = Value
            End Set
        End Property

        ''' <summary>
        ''' The style is only read when PrepareAppearances draws the checked slots; setting it draws
        ''' nothing by itself.
        ''' </summary>
        Public Property Style() As SymbolStyle
            Get
                Return Me._style
            End Get
            Set(ByVal Value As SymbolStyle)
                Me._style = Value
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Dim annotation As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                ' An empty widget value counts as unchecked, and so does OFF_STATE; any other
                ' string, e.g. "Yes", counts as checked.
                If annotation.Value.Length > 0 Then
                    Return (annotation.Value <> OFF_STATE)
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                ' On a read-only field the assignment is ignored without error.
                If Not Me.readOnly Then
                    Dim fieldValue As String
                    If Value Then
                        ' Checking stores the active widget's checked export value. SetFieldValue
                        ' then checks every widget whose export value matches and unchecks the
                        ' others.
                        fieldValue = CheckedNormalAppearance.ExportValue
                    Else
                        fieldValue = OFF_STATE
                    End If
                    Me.SetFieldValue(fieldValue)
                    Me.SynchronizeXFAField()
                End If
            End Set
        End Property

        Public Property ExportValue() As String
            Get
                ' The export value belongs to the checked normal appearance of the active widget,
                ' not to the field as a whole.
                Return CheckedNormalAppearance.ExportValue
            End Get
            Set(ByVal Value As String)
                ' Nothing is rejected, and an empty string falls back to "Yes", so the stored
                ' export value is never empty.
                If Value Is Nothing Then
                    Throw New PDFException("Export value for field """ & name & """ can not be null.")
                Else
                    If Value.Length = 0 Then
                        CheckedNormalAppearance.ExportValue = "Yes"
                    Else
                        CheckedNormalAppearance.ExportValue = Value
                    End If
                End If
            End Set
        End Property
#End Region

#Region "Friend functions"
        Friend Overrides Function Clone() As PDFField
            ' The clone starts from a fresh field and then drops its default widget. It therefore
            ' has no widgets, appearances or checked state, and only the field-level settings
            ' below are copied.
            Dim cloneField As New PDFCheckBoxField(name)
            cloneField.Kids.Clear()
            cloneField.Align = align

            cloneField.MappingName = mappingName
            cloneField.NoExport = noExport
            cloneField.ReadOnly = Me.readOnly
            cloneField.Required = required
            cloneField.Tooltip = tooltip

            cloneField.Style = style
            cloneField.Actions.Calculate = Me.Actions.Calculate
            cloneField.Actions.Validate = Me.Actions.Validate
            cloneField.Actions.Format = Me.Actions.Format
            cloneField.Actions.KeyPress = Me.Actions.KeyPress

            Return cloneField
        End Function
#End Region

#Region "Private functions"
        ' Read the check value
        Private Function GetCheckedValue() As String
            ' Returns the value of the first checked widget, or OFF_STATE when none is checked.
            ' The previously active index is restored before returning.
            Dim retValue As String = OFF_STATE
            Dim index As Integer = Me.activeAnnotationIndex
            ActivateFirstWidget()

            ' If the first widget is checked, its value is taken directly. Otherwise the loop
            ' advances until ActivateNextWidget reports no more widgets.
            If Not Me.Checked Then
                While ActivateNextWidget()
                    If Me.Checked Then
                        retValue = Me.Value
                        Exit While
                    End If
                End While
            Else
                retValue = Me.Value
            End If
            Me.activeAnnotationIndex = index

            Return retValue
        End Function
#End Region

#Region "Protected functions"
        ''' <summary>
        ''' Flags are summed from single bits: read-only 1, required 2, no-export 4. For example, a
        ''' read-only required field yields 3.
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
            Return flags
        End Function

        ' this method is used to provide default appearance for widget annotations
        Friend Overrides Sub PrepareAppearances(ByVal fromForm As Boolean)
            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids.Item(i) Is PDFWidgetAnnotation Then
                    Dim dString As String = GetSymbolValue(style)
                    Dim w As PDFWidgetAnnotation = CType(kids.Item(i), PDFWidgetAnnotation)
                    For k As Integer = 0 To w.Appearances.Count - 1
                        ' Even slots (0, 2, 4) are the checked appearances and get the symbol
                        ' character. Odd slots get an empty string, so SetAppearance draws only
                        ' their background.
                        Dim normal As Boolean = (k Mod 2) = 0
                        Dim f As PDFCheckBoxAppearance = CType(w.Appearances.Item(k), PDFCheckBoxAppearance)
                        If Not f Is Nothing Then
                            ' A plain Symbol base font is replaced by ZapfDingbats at the same
                            ' size. The type test is exact, so other fonts, including subclasses
                            ' of PDFFont, are kept.
                            If f.Font.GetType() Is GetType(GARSALIX.Components.PDF4NET.Graphics.PDFFont) AndAlso CType(f.Font, GARSALIX.Components.PDF4NET.Graphics.PDFFont).FontFace = FontFace.Symbol Then
                                f.Font = New GARSALIX.Components.PDF4NET.Graphics.PDFFont(FontFace.ZapfDingbats, f.Font.Size)
                            End If
                            ' The field's document is taken from the widget's page; SetAppearance
                            ' prepares the canvas with it.
                            document = f.WidgetAnnotation.Page.Document
                            ' The form XObject takes the appearance's size before it is drawn.
                            f.FormXObject.Width = f.Width
                            f.FormXObject.Height = f.Height
                            SetAppearance(IIf(normal, dString, ""), f)
                            ' The font is cached on the canvas after drawing, for every non-empty
                            ' slot.
                            f.Canvas.CacheFont(f.Font)
                        End If
                    Next
                End If
            Next
        End Sub
        Private Sub SetAppearance(ByVal fontSymbol As String, ByVal checkAppearance As PDFCheckBoxAppearance)
            ' A slot that does not override its existing appearance is left untouched, so the
            ' symbol style has no effect on it.
            If checkAppearance.OverrideExistingAppearance Then
                checkAppearance.FormXObject.Canvas.Prepare(document)

                ' Only imported pages carry a rotation; every other page is drawn with rotation 0.
                Dim pageRotation = 0
                If TypeOf checkAppearance.WidgetAnnotation.Page Is pdf4net.PDFFile.PDFImportedPage Then
                    pageRotation = CType(checkAppearance.WidgetAnnotation.Page, pdf4net.PDFFile.PDFImportedPage).RotationDegree
                End If
                Dim boundaries As SizeF = AdjustAppearanceCoordinateSystem(checkAppearance, pageRotation)
                Dim leftMargin As Single = 0
                Dim rightMargin As Single = 0
                Dim topMargin As Single = 0
                Dim bottomMargin As Single = 0

                ' The background is drawn before the symbol so the symbol lands on top of it.
                DrawFieldBackground(checkAppearance, boundaries, leftMargin, rightMargin, topMargin, bottomMargin)
                If Not fontSymbol = "" Then
                    ' Alignment always anchors to the top. Any alignment other than Center or
                    ' Right keeps TopLeft.
                    Dim symbolAlign As TextAlign = TextAlign.TopLeft
                    If checkAppearance.Align = FieldTextAlign.Left Then
                        symbolAlign = TextAlign.TopLeft
                    End If
                    If checkAppearance.Align = FieldTextAlign.Center Then
                        symbolAlign = TextAlign.TopCenter
                    End If
                    If checkAppearance.Align = FieldTextAlign.Right Then
                        symbolAlign = TextAlign.TopRight
                    End If
                    ' check color of the font
                    Dim foreColor As PDFColor = checkAppearance.ForeColor
                    ' No fore color means black (0, 0, 0).
                    If foreColor Is Nothing Then
                        foreColor = New PDFColor(CByte(0), CByte(0), CByte(0))
                    End If
                    Dim fBrush As PDFBrush = New PDFBrush(foreColor)
                    Dim font As PDFFont = checkAppearance.Font
                    ' A font size of 0 means auto-size. A copy of the font is sized to the
                    ' appearance height, e.g. height 12 gives 12, or 11 for the check symbol "4".
                    ' The appearance's own font is not changed.
                    If font.Size = 0 Then
                        ' set as height

                        font = New PDFFont(checkAppearance.Font)
                        font.Size = checkAppearance.Height
                        ' Little work around so as to make it render appropriately.
                        If fontSymbol = "4" Then
                            font.Size = font.Size - 1
                        End If
                    End If

                    Dim fontBuilder As System.Text.StringBuilder = New System.Text.StringBuilder

                    ' The appearance string holds a PDF font selection (Tf) and a fill color (rg).
                    ' Color components are scaled from 0-255 to 0-1 and formatted with the
                    ' invariant culture to at most three decimals, e.g. 128 becomes 0.502.
                    fontBuilder.AppendFormat(CultureInfo.InvariantCulture, "/{0} {1:0.###} Tf", font.pdfFont.Name, font.Size)
                    fontBuilder.AppendFormat(CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} rg", (foreColor.R / 255), (foreColor.G / 255), (foreColor.B / 255))


                    BeginFieldText(checkAppearance.Canvas, boundaries.Height)
                    ' The Cross symbol "8" is drawn as "5"; every other symbol character is drawn
                    ' as GetSymbolValue returned it.
                    checkAppearance.Canvas.DrawText(If(fontSymbol = "8", "5", fontSymbol), font, fBrush, symbolAlign,
                     checkAppearance.Width, checkAppearance.Height, 0, leftMargin, rightMargin, topMargin, bottomMargin, checkAppearance.Rotation, pageRotation, fontBuilder.ToString, False)
                    EndFieldText(checkAppearance.Canvas, boundaries.Height)
                End If
            End If
        End Sub

        Protected Overrides Function GetCustomKeys() As String
            Dim result As System.Text.StringBuilder = New System.Text.StringBuilder
            ' The value of the first checked widget, or OFF_STATE, is written as a PDF name for
            ' both the current and the default value, e.g. "/V /Yes" and "/DV /Yes" on separate
            ' lines.
            Dim val As String = GetCheckedValue()
            result.AppendFormat("/V /{0}" & ControlChars.Lf & "/DV /{0}" & ControlChars.Lf, Util.PDFUtil.ToPDFString(val))
            Return result.ToString
        End Function

        ''' <summary>
        ''' Maps a style to the single character drawn for it. Custom and any unlisted style give an
        ''' empty string, which makes the checked slots draw only their background.
        ''' </summary>
        Friend Shared Function GetSymbolValue(ByVal ss As SymbolStyle) As String
            Dim dString As String = ""
            Select Case ss
                Case SymbolStyle.Check
                    dString = "4"
                Case SymbolStyle.Circle
                    dString = "l"   ' little "L" not one
                Case SymbolStyle.Cross
                    dString = "8"
                Case SymbolStyle.Cross2
                    dString = "6"
                Case SymbolStyle.Cross3
                    dString = "7"
                Case SymbolStyle.Diamond
                    dString = "u"
                Case SymbolStyle.Square
                    dString = "n"
                Case SymbolStyle.Star
                    dString = "H"
            End Select
            Return dString
        End Function

        ''' <summary>
        ''' Reverses GetSymbolValue, with "m" also mapping to Square; any other character yields
        ''' Custom. For example, Cross gives "8" and "8" gives Cross.
        ''' </summary>
        Friend Shared Function GetSymbolStyle(ByVal fontSymbol As Char) As SymbolStyle
            Dim ss As SymbolStyle = SymbolStyle.Custom
            Select Case fontSymbol
                Case "4"
                    ss = SymbolStyle.Check
                Case "l"   ' little "L" not one
                    ss = SymbolStyle.Circle
                Case "8"
                    ss = SymbolStyle.Cross
                Case "6"
                    ss = SymbolStyle.Cross2
                Case "7"
                    ss = SymbolStyle.Cross3
                Case "u"
                    ss = SymbolStyle.Diamond
                Case "n"
                    ss = SymbolStyle.Square
                Case "m"
                    ss = SymbolStyle.Square
                Case "H"
                    ss = SymbolStyle.Star
            End Select
            Return ss

        End Function

        Friend Overrides Sub Import(ByVal fieldData As FDFField)
            ' HACK :
            ' this fix is mad because /V can often mess things about
            ' in acrobat v references a object number (no idea why)
            ' and when we re set it, it does not use the exported value
            ' but maybe can just use the object number instead of normally
            ' the EXPORT value which is what we want!!!
            Dim isReadOnly As Boolean = Me.ReadOnly
            ' Read-only is lifted only around the value assignment so that the imported value is
            ' applied, then restored.
            Me.ReadOnly = False
            ' An empty FDF value leaves the current value unchanged. A leading "/" is stripped,
            ' e.g. "/Yes" becomes "Yes".
            If fieldData.FieldValue.Length > 0 Then
                Dim start As Integer = 0
                If fieldData.FieldValue.StartsWith("/") Then
                    start = 1
                End If
                Me.Value = fieldData.FieldValue.Substring(start)
            End If
            Me.ReadOnly = isReadOnly

            ' The base import runs after the value is set, and then the active widget imports the
            ' same data.
            MyBase.Import(fieldData)
            Me.CheckedNormalAppearance.WidgetAnnotation.Import(fieldData)
        End Sub

        ''' <summary>
        ''' Uses the same read-only bracket as the FDF import, but the XFDF value is assigned as is,
        ''' with no slash stripping and no widget import.
        ''' </summary>
        Friend Overrides Sub Import(ByVal fieldData As XFDFField)
            Dim isReadOnly As Boolean = Me.ReadOnly
            Me.ReadOnly = False
            Me.Value = fieldData.Value
            Me.ReadOnly = isReadOnly
        End Sub

        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            ' Each widget is processed in turn. One whose export value equals the new value takes
            ' that value, and any other checked widget is switched to OFF_STATE. For example,
            ' setting "Yes" with widgets exporting "Yes" and "No" checks the first and unchecks
            ' the second. The active index is restored at the end.
            Dim index As Integer = Me.activeAnnotationIndex
            Me.ActivateFirstWidget()
            If CheckedNormalAppearance.ExportValue = fieldValue Then
                CheckedNormalAppearance.WidgetAnnotation.Value = fieldValue
            ElseIf Me.Checked Then
                CheckedNormalAppearance.WidgetAnnotation.Value = OFF_STATE
            End If
            While Me.ActivateNextWidget()
                If CheckedNormalAppearance.ExportValue = fieldValue Then
                    CheckedNormalAppearance.WidgetAnnotation.Value = fieldValue
                ElseIf Me.Checked Then
                    CheckedNormalAppearance.WidgetAnnotation.Value = OFF_STATE
                End If
            End While
            Me.activeAnnotationIndex = index

        End Sub

        Protected Friend Overrides Function GetFieldValue() As String
            Dim index As Integer = Me.activeAnnotationIndex
            Dim result As String = OFF_STATE
            Me.ActivateFirstWidget()
            ' Do...Loop While tests the first widget before advancing, so a single-widget field is
            ' still examined. The result is the first checked widget's export value, else
            ' OFF_STATE.
            Do
                If Me.Checked Then
                    result = Me.ExportValue
                    Exit Do
                End If
            Loop While Me.ActivateNextWidget()
            Me.activeAnnotationIndex = index
            Return result

        End Function

        ''' <summary>
        ''' Reports whether s is an acceptable state. OFF_STATE and Nothing always are; any other
        ''' value must equal some widget's checked export value.
        ''' </summary>
        Private Function SetCheckedValue(ByVal s As String) As Boolean
            If s = OFF_STATE OrElse s Is Nothing Then
                Return True
            End If
            Dim index As Integer = Me.activeAnnotationIndex
            Me.ActivateFirstWidget()
            If CheckedNormalAppearance.ExportValue = s Then
                Return True
            End If
            While Me.ActivateNextWidget()
                If CheckedNormalAppearance.ExportValue = s Then
                    Return True
                End If
            End While
            Me.activeAnnotationIndex = index
            Return False
        End Function


#End Region
    End Class
End Namespace
