Imports System.Runtime.InteropServices
Imports System.Text
Imports SD = System.Drawing

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports PDFContainerInternals
Imports PDFEncodingInternals
Imports PDFInternals

Namespace GARSALIX.Components.PDF4NET.Forms

    ''' <summary>
    ''' A form field node: either a terminal field that owns widget annotations, or a group whose
    ''' kids are other fields. It writes itself as a PDF field dictionary and exports its value to
    ''' XML, XFDF-style XML and FDF.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFField
        Inherits PDFObject

        Protected _document As PDFDocument
        Protected _ownerPage As PDFPage
        Protected _parent As PDFField
        Protected _fdfObjectID As Integer
        ''' <summary>
        ''' Index into _kids, not a count of widgets. ActivateFirstWidget sets it to -1 when no
        ''' suitable widget exists.
        ''' </summary>
        Protected _activeAnnotationIndex As Integer
        Protected _tooltip As String
        Protected _value As String
        Protected _modified As Boolean
        Protected _readOnly As Boolean = False
        Protected _required As Boolean = False
        Protected _noExport As Boolean = False
        Protected _align As FieldTextAlign
        Protected _updateInProgress As Boolean
        ''' <summary>
        ''' Actions are created with the field as owner, so every field has an actions object. It is
        ''' written only when it is not empty.
        ''' </summary>
        Protected _actions As PDFFieldActions = New PDFFieldActions(Me)
        Protected _calcOrderIndex As Integer

        Protected fieldType As String = ""
        Protected _kids As ArrayList = New ArrayList()

        Protected _name As String = ""
        Protected _partialName As String = ""
        Protected _mappingName As String = ""

        ''' <summary>
        ''' A field cannot be built without a name from outside the class.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The full name and the partial name start out equal. CreateFieldHierarchyFromName later
        ''' cuts the partial name down to the last dotted segment.
        ''' </summary>
        Friend Sub New(ByVal name As String)
            Me._name = name
            Me._partialName = name
        End Sub

        Friend Sub New(ByVal name As String, ByVal parent As PDFField)
            Me.New(name)
            Me._parent = parent
        End Sub

        Friend Property Document() As PDFDocument
            Get
                Return Me._document
            End Get
            Set(ByVal Value As PDFDocument)
                Me._document = Value

                ' The document is pushed down recursively to child fields only. Widget annotations
                ' in _kids are not touched here.
                If Not Me._kids Is Nothing Then
                    For i = 0 To Me._kids.Count - 1
                        If TypeOf Me._kids(i) Is PDFField Then
                            DirectCast(Me._kids(i), PDFField).Document = _document
                        End If
                    Next
                End If
            End Set
        End Property


        Friend Property OwnerPage() As PDFPage
            Get
                Return Me._ownerPage
            End Get
            Set(ByVal Value As PDFPage)
                Me._ownerPage = Value
            End Set
        End Property

        Friend Property Parent() As PDFField
            Get
                Return Me._parent
            End Get
            Set(ByVal Value As PDFField)
                Me._parent = Value
            End Set
        End Property

        Friend ReadOnly Property Kids() As ArrayList
            Get
                Return Me._kids
            End Get
        End Property

        '<summary>
        ' fdf export
        '</summary>
        Friend Property FDFObjectID() As Integer
            Get
                Return Me._fdfObjectID
            End Get
            Set(ByVal Value As Integer)
                Me._fdfObjectID = Value
            End Set
        End Property

        '<summary>
        ' index into kids array
        '</summary>
        Friend Property ActiveAnnotationIndex() As Integer
            Get
                Return Me._activeAnnotationIndex
            End Get
            Set(ByVal Value As Integer)
                Me._activeAnnotationIndex = Value
            End Set
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Me._name
            End Get
        End Property

        Friend Sub SetName(ByVal value As String)
            Me._name = value
        End Sub

        Friend Property PartialName() As String
            Get
                Return Me._partialName
            End Get
            Set(ByVal Value As String)
                Me._partialName = Value
            End Set
        End Property

        Public Property MappingName() As String
            Get
                Return Me._mappingName
            End Get
            Set(ByVal Value As String)
                Me._mappingName = Value
            End Set
        End Property

        '<summary>
        ' Gets or sets the tooltip that is displayed when cursor 
        ' is situated over this field.
        '</summary>
        Public Property Tooltip() As String
            Get
                Return Me._tooltip
            End Get
            Set(ByVal Value As String)
                ' A null tooltip is stored as "". A tooltip that was never set stays Nothing,
                ' which is why the save code checks for both.
                Me._tooltip = If(Value Is Nothing, "", Value)
            End Set
        End Property

        '<summary>
        ' Gets or sets the value associated with this field.
        '</summary>
        Public Property Value() As String
            Get
                Return GetFieldValue()
            End Get
            Set(ByVal Value As String)
                ' Assigning an equal value, or any value to a read-only field, does nothing.
                ' Modified stays as it was and no XFA sync runs. The comparison is ordinal and
                ' treats Nothing and "" as different.
                If Not String.Equals(GetFieldValue(), Value) AndAlso Not Me._readOnly Then
                    SetFieldValue(Value)
                    Me._modified = True
                    ' Runs after the value is stored, so the XFA data receives the new value.
                    SynchronizeXFAField()
                End If
            End Set
        End Property

        Friend Property Modified() As Boolean
            Get
                Return Me._modified
            End Get
            Set(ByVal Value As Boolean)
                Me._modified = Value
            End Set
        End Property

        '<summary>
        ' Gets or sets flag that specifies whether this field is locked down and 
        ' automatic user interaction is disabled.
        '</summary> 
        Public Property [ReadOnly]() As Boolean
            Get
                Return Me._readOnly
            End Get
            Set(ByVal Value As Boolean)
                ' The XFA mirror is updated only on a real change. The XFA field is looked up by
                ' the full dotted name, not the partial name.
                If Me._readOnly <> Value Then
                    Me._readOnly = Value
                    If Not _document Is Nothing AndAlso Not _document.XFAForm.Dataset Is Nothing Then
                        Dim xfaField As GARSALIX.Components.PDF4NET.Forms.XFA.XFAField = _document.XFAForm.GetIndexedField(_name)
                        If Not xfaField Is Nothing Then xfaField.Access = If(Me._readOnly, XFA.XFAContentAccess.[ReadOnly], XFA.XFAContentAccess.Open)
                    End If
                End If
            End Set
        End Property

        '<summary>
        ' Gets or sets user's entry requirement for a non-empty value.
        '</summary>
        Public Property Required() As Boolean
            Get
                Return Me._required
            End Get
            Set(ByVal Value As Boolean)
                Me._required = Value
            End Set
        End Property

        '<summary>
        ' If set, do not export the field's value in a submit or persist form action.
        '</summary>
        Public Property NoExport() As Boolean
            Get
                Return Me._noExport
            End Get
            Set(ByVal Value As Boolean)
                Me._noExport = Value
            End Set
        End Property

        '<summary>
        ' Gets or sets horizontal text alignment for this field. 
        '</summary>
        Public Property Align() As FieldTextAlign
            Get
                Return Me._align
            End Get
            Set(ByVal Value As FieldTextAlign)
                Me._align = Value
            End Set
        End Property

        Friend Property UpdateInProgress() As Boolean
            Get
                Return Me._updateInProgress
            End Get
            Set(ByVal Value As Boolean)
                Me._updateInProgress = Value
            End Set
        End Property

        Public ReadOnly Property FieldInfo() As PDFFieldInfo()
            Get
                Return GetFieldInfo()
            End Get
        End Property

        Public ReadOnly Property Actions() As PDFFieldActions
            Get
                Return Me._actions
            End Get
        End Property

        '<summary>
        ' Gets or sets calculation order of this field if it is of calculating type.
        ' Calculation index is used when fields in the document have to be calculated in particular order.
        '</summary>
        Public Property CalcOrderIndex() As Integer
            Get
                Return Me._calcOrderIndex
            End Get
            Set(ByVal Value As Integer)
                Me._calcOrderIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Needs _activeAnnotationIndex to point at a widget. At -1 the index is out of range, and
        ''' on a child field the cast fails.
        ''' </summary>
        Friend Property ActiveAppearanceIndex() As Integer
            Get
                Return DirectCast(Me._kids(Me._activeAnnotationIndex), PDFWidgetAnnotation).ActiveAppearanceIndex
            End Get
            Set(ByVal Value As Integer)
                DirectCast(Me._kids(Me._activeAnnotationIndex), PDFWidgetAnnotation).ActiveAppearanceIndex = Value
            End Set
        End Property

        '<summary>
        ' Gets the number of widget annotations associated with this field.
        '</summary>
        Public ReadOnly Property WidgetCount() As Integer
            Get
                ' With an owner page set, only widgets on that page are counted. Without one,
                ' every widget counts. WidgetCount_Nocheck always counts every widget.
                Dim res As Integer = 0
                For i = 0 To Me._kids.Count - 1
                    Dim aw As PDFWidgetAnnotation = TryCast(Me._kids(i), PDFWidgetAnnotation)
                    If Not aw Is Nothing Then
                        If Not Me._ownerPage Is Nothing Then
                            If aw.ParentPage Is Me._ownerPage Then res += 1
                        Else
                            res += 1
                        End If
                    End If
                Next

                Return res
            End Get
        End Property

        Friend ReadOnly Property WidgetCount_Nocheck() As Integer
            Get
                Dim res As Integer = 0
                For i = 0 To Me._kids.Count - 1
                    Dim aw As PDFWidgetAnnotation = TryCast(Me._kids(i), PDFWidgetAnnotation)
                    If Not aw Is Nothing Then res += 1
                Next

                Return res
            End Get
        End Property

        Friend ReadOnly Property FieldCount_Nocheck() As Integer
            Get
                Dim res As Integer = 0
                For i = 0 To Me._kids.Count - 1
                    If TypeOf Me._kids(i) Is PDFField Then res += 1
                Next

                Return res
            End Get
        End Property

        Friend Overridable Function GetRadioButtonList() As PDFField
            Return Nothing
        End Function

        ''' <summary>
        ''' Always returns exactly one element, taken from the first kid only. An empty _kids
        ''' throws. If the first kid is a child field, position, size and font are all zero and the
        ''' font name is "".
        ''' </summary>
        Protected Overridable Function GetFieldInfo() As PDFFieldInfo()
            Dim resultFieldInfo As PDFFieldInfo() = Nothing

            Dim x As Single = 0
            Dim y As Single = 0
            Dim w As Single = 0
            Dim h As Single = 0
            Dim fs As Single = 0
            Dim fn As String = ""

            ReDim resultFieldInfo(0 To 0)

            If TypeOf Me._kids(0) Is PDFWidgetAnnotation Then
                Dim wa As PDFWidgetAnnotation = DirectCast(Me._kids(0), PDFWidgetAnnotation)

                x = wa.Appearance.Left
                y = wa.Appearance.Top
                w = wa.Appearance.Width
                h = wa.Appearance.Height

                fn = wa.Appearance.Font.pdfFont.BaseFont
                fs = wa.Appearance.Font.Size
            End If

            resultFieldInfo(0) = New PDFFieldInfo(x, y, w, h, fn, fs)
            Return resultFieldInfo
        End Function

        '<summary>
        ' Activates first widget annotation that is on the currently visible page
        ' of the document.
        '</summary>
        Public Sub ActivateFirstWidget()
            ' Starts at -1 so the field is left with no active widget when no kid qualifies.
            Me._activeAnnotationIndex = -1

            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim aw As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    If Me._ownerPage Is Nothing Then
                        Me._activeAnnotationIndex = i
                        Return
                    End If

                    If aw.ParentPage Is Me._ownerPage Then
                        Me._activeAnnotationIndex = i
                        Return
                    End If
                End If
            Next
        End Sub

        '<summary>
        ' Activates last widget annotation that is on the currently visible page
        ' of the document.
        '</summary>
        Public Sub ActivateLastWidget()
            For i = Me._kids.Count - 1 To 0 Step -1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim aw As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    If Me._ownerPage Is Nothing Then
                        Me._activeAnnotationIndex = i
                        Return
                    End If

                    If aw.ParentPage Is Me._ownerPage Then
                        Me._activeAnnotationIndex = i
                        Return
                    End If
                End If
            Next
        End Sub

        '<summary>
        ' Activates next widget annotation that is on the currently visible page
        ' of the document.
        '</summary>
        Public Function ActivateNextWidget() As Boolean
            ' At -1 the search begins at kid 0. When nothing further qualifies, the index is
            ' unchanged and False is returned.
            Dim nextIndex As Integer = Me._activeAnnotationIndex

            For i = Me._activeAnnotationIndex + 1 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim aw As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    If Me._ownerPage Is Nothing Then
                        nextIndex = i
                        Exit For
                    End If

                    If aw.ParentPage Is Me._ownerPage Then
                        nextIndex = i
                        Exit For
                    End If
                End If
            Next

            If nextIndex <> Me._activeAnnotationIndex Then
                Me._activeAnnotationIndex = nextIndex
                Return True
            End If

            Return False
        End Function

        '<summary>
        ' Activates previous widget annotation that is on the currently visible page
        ' of the document.
        '</summary>
        Public Function ActivatePreviousWidget() As Boolean
            Dim nextIndex As Integer = Me._activeAnnotationIndex

            ' At index -1 or 0 the loop body never runs, so this returns False.
            For i = Me._activeAnnotationIndex - 1 To 0 Step -1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim aw As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    If Me._ownerPage Is Nothing Then
                        nextIndex = i
                        Exit For
                    End If

                    If aw.ParentPage Is Me._ownerPage Then
                        nextIndex = i
                        Exit For
                    End If
                End If
            Next

            If nextIndex <> Me._activeAnnotationIndex Then
                Me._activeAnnotationIndex = nextIndex
                Return True
            End If

            Return False
        End Function

        Protected Sub SetSubsetCharRanges()
            ' mark all characters that can be drawn with this truetype font
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim wa As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    For j = 0 To wa.AppearanceList.Count - 1
                        Dim app As PDFFieldAppearance = DirectCast(wa.AppearanceList(j), PDFFieldAppearance)

                        If Not app Is Nothing AndAlso TypeOf app.Font Is TrueTypeFont Then
                            Dim ttf As TrueTypeFont = DirectCast(app.Font, TrueTypeFont)

                            ttf.SetEncodedChars(False)

                            Dim sb As StringBuilder = New StringBuilder()

                            ' Registers every code from U+0000 to U+00FF for each TrueType
                            ' appearance font, so any single-byte character can be drawn later.
                            For charCode = 0 To 256 - 1
                                sb.Append(ChrW(charCode))
                            Next

                            ttf.SetEncodedChars(sb.ToString(), False)
                        End If
                    Next
                End If
            Next
        End Sub

        '<summary>
        ' Sets drawing version for all controls in widget annotations
        ' associated to this field.
        '</summary>        
        Friend Overridable Sub SetDrawVersion(ByVal version As Boolean)
            ' The base class only forwards to child fields. Widget annotations are not touched
            ' here.
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFField Then
                    DirectCast(Me._kids(i), PDFField).SetDrawVersion(version)
                End If
            Next
        End Sub

        Protected Sub DrawFieldBackground(ByVal appearance As PDFFieldAppearance, ByVal boxSize As SD.SizeF, _
                            <Out()> ByRef leftMargin As Single, <Out()> ByRef rightMargin As Single, <Out()> ByRef topMargin As Single, <Out()> ByRef bottomMargin As Single)

            Dim boxWidth As Single = boxSize.Width
            Dim boxHeight As Single = boxSize.Height

            Dim canvas As PDFBasicCanvas = appearance.Appearance.Canvas

            ' Margins stay zero when there is no border, no border colour, or a style not handled
            ' below. Callers can then use the whole box.
            leftMargin = 0
            rightMargin = 0
            topMargin = 0
            bottomMargin = 0

            If Not appearance.BackColor Is Nothing Then ' draw rectangle filled with background color
                Dim brush As PDFBrush = New PDFBrush(appearance.BackColor)
                canvas.DrawRectangle2(brush, 0, 0, boxWidth, boxHeight)
            End If

            If Not appearance.Border Is Nothing AndAlso Not appearance.Border.Color Is Nothing Then
                Dim pen As PDFPen = New PDFPen(appearance.Border.Color, appearance.Border.Width)

                pen.LineCap = Graphics.LineCap.Flat

                If appearance.Border.Style = FieldBorderStyle.Solid OrElse
                    appearance.Border.Style = FieldBorderStyle.Dashed OrElse
                    appearance.Border.Style = FieldBorderStyle.Beveled OrElse
                    appearance.Border.Style = FieldBorderStyle.Inset Then

                    If appearance.Border.Style = FieldBorderStyle.Dashed Then pen.DashStyle = Graphics.DashStyle.Dash

                    ' Strokes are centred on the path, so each line is inset by half the pen width
                    ' to keep the stroke inside the box. For example, width 2 puts the top line at
                    ' y = 1, covering 0 to 2.
                    canvas.DrawLine(pen, 0, appearance.Border.Width / 2, boxWidth, appearance.Border.Width / 2)
                    canvas.DrawLine(pen, 0, boxHeight - appearance.Border.Width / 2, boxWidth, boxHeight - appearance.Border.Width / 2)
                    canvas.DrawLine(pen, appearance.Border.Width / 2, 0, appearance.Border.Width / 2, boxHeight)
                    canvas.DrawLine(pen, boxWidth - appearance.Border.Width / 2, 0, boxWidth - appearance.Border.Width / 2, boxHeight)

                    leftMargin = appearance.Border.Width
                    rightMargin = appearance.Border.Width
                    topMargin = appearance.Border.Width
                    bottomMargin = appearance.Border.Width
                End If

                ' Underlined draws only the bottom edge, so only bottomMargin grows.
                If appearance.Border.Style = FieldBorderStyle.Underlined Then
                    canvas.DrawLine(pen, 0, boxHeight - appearance.Border.Width / 2, boxWidth, boxHeight - appearance.Border.Width / 2)
                    bottomMargin = appearance.Border.Width
                End If

                If appearance.Border.Style = FieldBorderStyle.Beveled Then
                    Dim pen1 As PDFPen = New PDFPen(New PDFColor(192, 192, 192), appearance.Border.Width)

                    pen1.LineCap = Graphics.LineCap.Flat

                    Dim pen2 As PDFPen = New PDFPen(New PDFColor(64, 64, 64), appearance.Border.Width)

                    pen2.LineCap = Graphics.LineCap.Flat

                    ' The bevel lines sit at 1.5 × width, just inside the outer border. Light grey
                    ' goes on the top and left edges and dark grey on the bottom and right. With
                    ' width 1 the outer stroke covers 0 to 1 and the bevel covers 1 to 2, so the
                    ' margins become 2.
                    canvas.DrawLine(pen1, appearance.Border.Width, 3 * appearance.Border.Width / 2, boxWidth - appearance.Border.Width, 3 * appearance.Border.Width / 2)
                    canvas.DrawLine(pen1, 3 * appearance.Border.Width / 2, appearance.Border.Width, 3 * appearance.Border.Width / 2, boxHeight - appearance.Border.Width)

                    canvas.DrawLine(pen2, appearance.Border.Width, boxHeight - 3 * appearance.Border.Width / 2, boxWidth - appearance.Border.Width, boxHeight - 3 * appearance.Border.Width / 2)
                    canvas.DrawLine(pen2, boxWidth - 3 * appearance.Border.Width / 2, appearance.Border.Width, boxWidth - 3 * appearance.Border.Width / 2, boxHeight - appearance.Border.Width)

                    leftMargin += appearance.Border.Width
                    rightMargin += appearance.Border.Width
                    topMargin += appearance.Border.Width
                    bottomMargin += appearance.Border.Width
                End If

                If appearance.Border.Style = FieldBorderStyle.Inset Then
                    Dim pen1 As PDFPen = New PDFPen(New PDFColor(192, 192, 192), appearance.Border.Width)
                    pen1.LineCap = Graphics.LineCap.Flat

                    Dim pen2 As PDFPen = New PDFPen(New PDFColor(64, 64, 64), appearance.Border.Width)
                    pen2.LineCap = Graphics.LineCap.Flat

                    ' Inset uses the same geometry as Beveled with the two colours swapped, dark
                    ' on the top and left.
                    canvas.DrawLine(pen2, appearance.Border.Width, 3 * appearance.Border.Width / 2, boxWidth - appearance.Border.Width, 3 * appearance.Border.Width / 2)
                    canvas.DrawLine(pen2, 3 * appearance.Border.Width / 2, appearance.Border.Width, 3 * appearance.Border.Width / 2, boxHeight - appearance.Border.Width)

                    canvas.DrawLine(pen1, appearance.Border.Width, boxHeight - 3 * appearance.Border.Width / 2, boxWidth - appearance.Border.Width, boxHeight - 3 * appearance.Border.Width / 2)
                    canvas.DrawLine(pen1, boxWidth - 3 * appearance.Border.Width / 2, appearance.Border.Width, boxWidth - 3 * appearance.Border.Width / 2, boxHeight - appearance.Border.Width)

                    leftMargin += appearance.Border.Width
                    rightMargin += appearance.Border.Width
                    topMargin += appearance.Border.Width
                    bottomMargin += appearance.Border.Width
                End If
            End If

        End Sub

        ''' <summary>
        ''' The text of a field (the canvas's DrawText and DrawTextBox with a box, margins and a
        ''' default appearance) is placed from the bottom-left corner of its box, while the
        ''' shapes of an appearance are drawn from the top-left corner: the form's content first
        ''' moves the origin up by the form's height, and AdjustAppearanceCoordinateSystem does
        ''' the same in a rotated box. BeginFieldText moves the origin down by the height of the
        ''' box AdjustAppearanceCoordinateSystem returned; EndFieldText moves it up again for
        ''' what is drawn after the text.
        ''' </summary>
        Friend Shared Sub BeginFieldText(ByVal canvas As PDFBasicCanvas, ByVal boxHeight As Single)
            canvas.Translate(1, 0, 0, 1, 0, -boxHeight)
        End Sub

        Friend Shared Sub EndFieldText(ByVal canvas As PDFBasicCanvas, ByVal boxHeight As Single)
            canvas.Translate(1, 0, 0, 1, 0, boxHeight)
        End Sub

        ''' <summary>
        ''' A font of size 0 in /DA is auto-sized (ISO 32000-1, 12.7.3.3): the appearance is drawn
        ''' at a size that fits the box. Multiline text and list items get 12; a single line gets
        ''' the size whose ascent-to-descent height fits the box less 2 points above and below
        ''' (about 0.76 of it), made smaller when the text is wider than the box less 2 points on
        ''' each side. The appearance's font takes that size; /DA keeps 0 (SizeUpdated).
        ''' </summary>
        Protected Shared Sub FitAutoFontSize(ByVal appearance As PDFFieldAppearance, ByVal text As String, ByVal boxWidth As Single, ByVal boxHeight As Single, ByVal multiline As Boolean)
            If Not appearance.SizeUpdated OrElse appearance.Font Is Nothing Then Return
            Dim font As PDFFont = appearance.Font
            If multiline Then
                font.Size = 12
                Return
            End If
            Dim size As Single = Math.Max(1.0F, (boxHeight - 4) * 0.76F)
            If Not String.IsNullOrEmpty(text) Then
                font.Size = 1
                Dim unitWidth As Single = font.MeasureString(text)
                If unitWidth > 0 Then size = Math.Max(1.0F, Math.Min(size, (boxWidth - 4) / unitWidth))
            End If
            font.Size = size
        End Sub

        ''' <summary>
        ''' The text state for an appearance's content: the /DA string, with an auto-sized font's
        ''' "0 Tf" replaced by the size FitAutoFontSize gave the font, as text drawn at size 0
        ''' would not show.
        ''' </summary>
        Protected Shared Function GetContentAppearanceString(ByVal appearance As PDFFieldAppearance, ByVal defaultAppearance As String) As String
            If Not appearance.SizeUpdated OrElse appearance.Font Is Nothing OrElse appearance.Font.Size <= 0 Then Return defaultAppearance
            Dim name As String = "/" & appearance.Font.pdfFont.Name & " "
            Return defaultAppearance.Replace(name & "0 Tf", name & appearance.Font.Size.ToString("0.###", Globalization.CultureInfo.InvariantCulture) & " Tf")
        End Function

        '<summary>
        ' Adjusts Y coordinate system to be top left and 
        ' takes in account rotation, etc.			
        '</summary>
        Protected Function AdjustAppearanceCoordinateSystem(ByVal appearance As PDFFieldAppearance, ByVal pageRotation As Integer) As SD.SizeF
            Dim width As Single = appearance.Width
            Dim height As Single = appearance.Height

            ' A page rotated 90 or 270 degrees swaps the box. An appearance rotated 90 or 270
            ' degrees swaps it again. For example, a 100 × 20 appearance on a page rotated 90
            ' degrees, with appearance rotation 0, returns 20 × 100.
            If pageRotation = 90 OrElse pageRotation = 270 Then
                width = appearance.Height
                height = appearance.Width
            End If

            Dim adjHeight As Single = If(appearance.Rotation = 90 OrElse appearance.Rotation = 270, width, height)
            Dim adjWidth As Single = If(appearance.Rotation = 90 OrElse appearance.Rotation = 270, height, width)

            ' The matrices are concatenated in this order, so reordering them changes the final
            ' placement. With rotation 0 no transform is applied at all.
            If appearance.Rotation <> 0 Then
                ' translate x -h
                appearance.Canvas.Translate(1, 0, 0, 1, 0, -height)
            End If

            If appearance.Rotation = 90 Then
                ' translate x width						
                appearance.Canvas.Translate(1, 0, 0, 1, width, 0)
                appearance.Canvas.Translate(0, 1, -1, 0, 0, 0)
            End If

            If appearance.Rotation = 180 Then
                ' translate x (width height)						
                appearance.Canvas.Translate(1, 0, 0, 1, width, height)
                ' flip both -w
                appearance.Canvas.Translate(-1, 0, 0, -1, 0, 0)
            End If

            If appearance.Rotation = 270 Then
                ' translate x height				
                appearance.Canvas.Translate(1, 0, 0, 1, 0, height)
                appearance.Canvas.Translate(0, -1, 1, 0, 0, 0)
            End If

            ' Rotations other than 0, 90, 180 and 270 only receive the two translations, with no
            ' turn.
            If appearance.Rotation <> 0 Then
                ' translate x height
                appearance.Canvas.Translate(1, 0, 0, 1, 0, adjHeight)
            End If

            Dim size As SD.SizeF = New SD.SizeF(adjWidth, adjHeight)

            Return size
        End Function

        '<summary>
        ' Creates text appearance defaults
        '</summary>
        Protected Function CreateDefaultAppearanceString(ByVal appearance As PDFFieldAppearance, <Out()> ByRef textBrush As PDFBrush, <Out()> ByRef textAlign As Graphics.Shapes.TextAlign) As String
            ' set text align
            textAlign = Graphics.Shapes.TextAlign.TopLeft
            ' Only Left, Center and Right are mapped. Any other alignment keeps TopLeft. Text is
            ' always anchored to the top.
            If appearance.Align = FieldTextAlign.Left Then textAlign = Graphics.Shapes.TextAlign.TopLeft
            If appearance.Align = FieldTextAlign.Center Then textAlign = Graphics.Shapes.TextAlign.TopCenter
            If appearance.Align = FieldTextAlign.Right Then textAlign = Graphics.Shapes.TextAlign.TopRight

            ' set brush
            Dim foreColor As PDFColor = appearance.ForeColor
            If foreColor Is Nothing Then foreColor = New PDFColor(0, 0, 0)
            textBrush = New PDFBrush(foreColor)

            ' construct appearance content
            Dim fs As Single = If(appearance.SizeUpdated, 0, appearance.Font.Size)
            Dim sb As StringBuilder = New StringBuilder()
            ' Needs _document to be set, because the colour operator depends on the document
            ' colour space.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/{0} {1:0.###} Tf", appearance.Font.pdfFont.Name, fs)

            If _document.ColorSpace = ColorSpace.RGB Then
                ' RGB components are scaled from 0–255 to 0–1 and written with at most three
                ' decimals. For example, (255, 128, 0) becomes "1 0.502 0 rg".
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} rg", foreColor.R / 255.0F, foreColor.G / 255.0F, foreColor.B / 255.0F)
            End If

            If _document.ColorSpace = ColorSpace.CMYK Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} {3:0.###} k", _
                                foreColor.C, foreColor.M, foreColor.Y, foreColor.K)
            End If

            If _document.ColorSpace = ColorSpace.Grayscale Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} g", foreColor.G / 255.0F)
            End If

            Return sb.ToString
        End Function

        '<summary>
        ' Gets field flags
        '</summary>	
        Protected Overridable Function GetFieldFlags() As Long
            ' The base field has no flag bits. Subclasses return the /Ff value written by both
            ' save paths.
            Return 0
        End Function

        '<summary>
        ' Gets additional custom keys for this field.
        ' This method is inherited in sub-classes in order to specify 
        ' additional property settings applicable to concrete field.
        '</summary>		
        Protected Overridable Function GetCustomKeys() As String
            ' Whatever is returned is appended inside the field dictionary just before ">>". It
            ' must be a sequence of complete key/value entries.
            Return ""
        End Function

        '<summary>
        ' Splits field name by dot, creates field hierarchy the leaf is
        ' returned as copy of this field with correct name (last part)
        ' other parts will be groups
        '</summary>
        Friend Function CreateFieldHierarchyFromName() As PDFField
            Dim leafField As PDFField = Me

            ' For example, "a.b.c" becomes group "a" → group "b" → this field with partial name
            ' "c", and the root "a" is returned. The leaf keeps its full name. A name with no dot
            ' returns Me, with the partial name equal to the whole name. An empty name returns Me
            ' unchanged.
            If Me._name.Length > 0 Then
                Dim parts As String() = Me._name.Split(New Char() {"."c})

                ' Any empty or blank segment, as in "a..c", "a." or " .b", throws before any group
                ' is linked to the leaf.
                If parts(parts.Length - 1).Trim = "" Then
                    Throw New PDFException("Value """ & Me._name & """ is not valid for a field name.")
                End If

                leafField.PartialName = parts(parts.Length - 1)

                For i = parts.Length - 2 To 0 Step -1
                    If parts(i).Trim() = "" Then
                        Throw New PDFException("Value """ & Me._name & """ is not valid for a field name.")
                    End If

                    Dim groupField As PDFField = Nothing
                    ' Each group is created without a parent. Its parent is set on the next pass,
                    ' so the returned root has no parent.
                    groupField = New PDFField(parts(i), Nothing)
                    groupField.Kids.Add(leafField)

                    leafField.Parent = groupField
                    groupField.Document = leafField.Document

                    leafField = groupField
                Next

                Return leafField
            End If

            Return Me
        End Function

        '<summary>
        ' Sets the value for this field.
        '</summary>
        Protected Friend Overridable Sub SetFieldValue(ByVal fieldValue As String)
            Me._value = fieldValue
        End Sub

        '<summary>
        ' Gets the value of this field.
        '</summary>
        Protected Friend Overridable Function GetFieldValue() As String
            Return Me._value
        End Function

        '<summary>
        ' Import FDF
        '</summary>
        Friend Overridable Sub Import(ByVal field As FDFField)
            ' Long.MaxValue means the key was absent. Full flags replace everything, so set and
            ' clear flags are ignored when they are present. Bit 1 is read-only, bit 2 is required
            ' and bit 4 is no-export.
            If field.FieldFlags <> Long.MaxValue Then
                Me._readOnly = ((field.FieldFlags And 1) = 1)
                Me._required = ((field.FieldFlags And 2) = 2)
                Me._noExport = ((field.FieldFlags And 4) = 4)
                Return
            End If

            ' Set flags are applied first and clear flags after them, so when both are present the
            ' clear flags decide the result.
            If field.SetFieldFlags <> Long.MaxValue Then
                Me._readOnly = Me._readOnly OrElse ((field.SetFieldFlags And 1) = 1)
                Me._required = Me._required OrElse ((field.SetFieldFlags And 2) = 2)
                Me._noExport = Me._noExport OrElse ((field.SetFieldFlags And 4) = 4)
            End If

            If field.ClearFieldFlags <> Long.MaxValue Then
                Me._readOnly = Me._readOnly AndAlso Not ((field.ClearFieldFlags And 1) = 1)
                Me._required = Me._required AndAlso Not ((field.ClearFieldFlags And 2) = 2)
                Me._noExport = Me._noExport AndAlso Not ((field.ClearFieldFlags And 4) = 4)
            End If
        End Sub

        Friend Overridable Sub Import(ByVal field As XFDFField)
            ' Goes through the Value setter, so a read-only field ignores the imported value and a
            ' change is synced to XFA.
            Me.Value = field.Value
        End Sub

        Friend Overridable Sub Import(ByVal value As String)
            Me.Value = value
        End Sub

        Protected Sub SynchronizeXFAField()
            ' Skipped while UpdateInProgress is set, so a value written in during an update is not
            ' pushed back to the XFA data.
            If Not Me._updateInProgress AndAlso Not _document Is Nothing AndAlso Not Me._document.XFAForm.Dataset Is Nothing Then
                Me._document.XFAForm.UpdateAcrofields(Me)
            End If
        End Sub

        Friend Sub ClearReferences()
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFField Then
                    Dim field As PDFField = DirectCast(Me._kids(i), PDFField)
                    field.ClearReferences()
                End If

                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim wa As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)
                    wa.Free()
                End If
            Next

            ' After this call _kids is Nothing. Most members here iterate it without a check, so
            ' the field must not be used afterwards.
            Me._kids.Clear()
            Me._kids = Nothing
            Me._document = Nothing
        End Sub

        Friend Sub SaveToStream(ByVal xmlWriter As System.Xml.XmlTextWriter)
            Dim hasKids As Boolean = False
            If Not Me._kids Is Nothing Then
                Dim i As Integer = 0
                While i < Me._kids.Count
                    hasKids = hasKids OrElse TypeOf Me._kids(i) Is PDFField
                    i += 1
                End While
            End If

            Dim val As String = Me.Value

            ' A field with field kids is written as a container even when its own value is empty.
            ' Its own value is then never written. This method does not check the field's own
            ' NoExport flag; only children are filtered.
            If Not String.IsNullOrEmpty(val) OrElse hasKids Then
                xmlWriter.WriteStartElement(Me.PartialName)

                If hasKids Then
                    For i = 0 To Me._kids.Count - 1
                        Dim field As PDFField = TryCast(Me._kids(i), PDFField)
                        If Not field Is Nothing AndAlso Not field.NoExport Then field.SaveToStream(xmlWriter)
                    Next

                Else
                    xmlWriter.WriteString(val)
                End If

                xmlWriter.WriteEndElement()
            End If
        End Sub

        Friend Sub SaveToFDFStream(ByVal xmlWriter As System.Xml.XmlTextWriter)
            Dim hasKids As Boolean = False
            If Not Me._kids Is Nothing Then
                Dim i As Integer = 0
                While i < Me._kids.Count
                    hasKids = hasKids OrElse TypeOf Me._kids(i) Is PDFField
                    i += 1
                End While
            End If

            Dim val As String = Me.Value

            If Not String.IsNullOrEmpty(val) OrElse hasKids Then
                ' The same rules as the XML export apply, but each node becomes a <field name="…">
                ' element and a leaf value goes into a <value> child.
                xmlWriter.WriteStartElement("field")
                xmlWriter.WriteAttributeString("name", Me._partialName)

                If hasKids Then
                    For i = 0 To Me._kids.Count - 1
                        Dim field As PDFField = TryCast(Me._kids(i), PDFField)
                        If Not field Is Nothing AndAlso Not field.NoExport Then
                            field.SaveToFDFStream(xmlWriter)
                        End If
                    Next

                Else
                    xmlWriter.WriteStartElement("value")
                    xmlWriter.WriteString(val)
                    xmlWriter.WriteEndElement()
                End If

                xmlWriter.WriteEndElement()
            End If
        End Sub

        '<summary>
        ' Exports this field to string representation that should conform to FDF dictionary.
        ' Thus may generate nested structure of FDF dictionaries (fdfObjectID shows the ID of that
        ' dictionary).
        '</summary>
        Friend Sub SaveToStream(ByVal pdfStream As System.IO.Stream, ByRef pdfObjectID As Integer)
            Dim hasKids As Boolean = False
            If Not Me._kids Is Nothing Then
                Dim i As Integer = 0
                While i < Me._kids.Count
                    hasKids = hasKids OrElse TypeOf Me._kids(i) Is PDFField
                    i += 1
                End While
            End If

            Dim val As String = Me.Value

            If Not String.IsNullOrEmpty(val) OrElse hasKids Then
                ' Children are written first so that their FDF object numbers exist before the
                ' parent lists them in /Kids. Numbering is post-order: with start 5, two leaves
                ' get 5 and 6 and the group gets 7.
                If hasKids Then
                    For i = 0 To Me._kids.Count - 1
                        Dim field As PDFField = TryCast(Me._kids(i), PDFField)
                        If Not field Is Nothing AndAlso Not field.NoExport Then
                            field.SaveToStream(pdfStream, pdfObjectID)
                        End If
                    Next

                    Me._fdfObjectID = pdfObjectID
                    pdfObjectID = pdfObjectID + 1

                    Dim sb As StringBuilder = New StringBuilder()
                    sb.AppendFormat("{0} 0 obj<</T <{1}> /Kids [", Me._fdfObjectID, PdfCore.PdfUtils.ToHexString(PdfCore.PdfUtils.EncodeText(Me._partialName)))
                    For i = 0 To Me._kids.Count - 1
                        Dim field As PDFField = TryCast(Me._kids(i), PDFField)
                        ' A child with an empty value writes nothing and keeps its FDFObjectID, so
                        ' the 0 test leaves out children that were never numbered.
                        If Not field Is Nothing AndAlso Not field.NoExport AndAlso field.FDFObjectID <> 0 Then
                            sb.AppendFormat("{0} 0 R ", field.FDFObjectID)
                        End If
                    Next
                    sb.Append("]>>endobj" & vbLf)

                    Dim buff As Byte() = PdfCore.PdfUtils.EncodeText(sb.ToString())
                    pdfStream.Write(buff, 0, buff.Length)
                    Return
                End If

                Me._fdfObjectID = pdfObjectID
                pdfObjectID = pdfObjectID + 1

                ' Checkbox and radio values are written as PDF names, for example "Yes" becomes
                ' /Yes. Other values are written as hex strings, for example "AB" becomes <4142>.
                If TypeOf Me Is PDFCheckBoxField OrElse TypeOf Me Is PDFRadioButtonListField Then
                    val = "/" & val
                Else
                    val = "<" & PdfCore.PdfUtils.ToHexString(PdfCore.PdfUtils.EncodeText(val)) & ">"
                End If

                Dim sb1 As StringBuilder = New StringBuilder()
                sb1.AppendFormat("{0} 0 obj<</T <{1}> /V {2} >>endobj" & vbLf, Me._fdfObjectID, PdfCore.PdfUtils.ToHexString(PdfCore.PdfUtils.EncodeText(Me._partialName)), val)
                Dim buff1 As Byte() = PdfCore.PdfUtils.EncodeText(sb1.ToString())
                pdfStream.Write(buff1, 0, buff1.Length)
            End If
        End Sub

        ''' <summary>
        ''' Builds the same font and colour string as CreateDefaultAppearanceString, without
        ''' alignment or brush. It is used for the /DA entry.
        ''' </summary>
        Friend Function GetFieldAppearance(ByVal widget As PDFWidgetAnnotation) As String
            Dim font As PDFFont = widget.Appearance.Font

            ' construct appearance content
            Dim fs As Single = If(widget.Appearance.SizeUpdated, 0, widget.Appearance.Font.Size)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/{0} {1:0.###} Tf", font.pdfFont.Name, fs)

            Dim foreColor As PDFColor = widget.Appearance.ForeColor
            If foreColor Is Nothing Then foreColor = New PDFColor(0, 0, 0)

            If _document.ColorSpace = ColorSpace.RGB Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} rg", foreColor.R / 255.0F, foreColor.G / 255.0F, foreColor.B / 255.0F)
            End If

            If _document.ColorSpace = ColorSpace.CMYK Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} {3:0.###} k", _
                                foreColor.C, foreColor.M, foreColor.Y, foreColor.K)
            End If

            If _document.ColorSpace = ColorSpace.Grayscale Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} g", foreColor.G / 255.0F)
            End If

            Return sb.ToString
        End Function

        '<summary>
        'Checks whether appropriate widget annotation is similar to specified rectangle.
        'Condition for similarity:
        '1. corresponding X, Y, W and H differs less than corresponding tolerance value;		    
        '</summary>		
        Friend Function HasSimilarWidgetAnnotation(ByVal rect As SD.RectangleF) As Boolean
            ' find appropriate widget annotation
            For i = 0 To Me._kids.Count - 1
                Dim wa As PDFWidgetAnnotation = TryCast(Me._kids(i), PDFWidgetAnnotation)

                If Not wa Is Nothing Then
                    ' Both bounds are inclusive. For example, a widget at (100, 200, 50, 20)
                    ' matches (103, 197, 52, 18). The first widget that matches returns True.
                    Dim xyTolerance As Single = 4
                    Dim whTolerance As Single = 2

                    Dim xmatches As Boolean = (Math.Abs(wa.Rectangle.X - rect.X) <= xyTolerance)
                    Dim ymatches As Boolean = (Math.Abs(wa.Rectangle.Y - rect.Y) <= xyTolerance)
                    Dim wmatches As Boolean = (Math.Abs(wa.Rectangle.Width - rect.Width) <= whTolerance)
                    Dim hmatches As Boolean = (Math.Abs(wa.Rectangle.Height - rect.Height) <= whTolerance)

                    If xmatches AndAlso ymatches AndAlso wmatches AndAlso hmatches Then Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Order: kids, actions, signature, object container, base class, then this dictionary.
        ''' Each dependent object is written before the field that refers to it.
        ''' </summary>
        Friend Overrides Sub SaveDependentObjects(ByVal pdfStream As System.IO.Stream, ByRef objNum As Integer)
            ' kids
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)

                    ' save dependent objects and add them into appropriate page structure
                    widget.SaveDependentObjects(pdfStream, objNum)
                End If

                If TypeOf Me._kids(i) Is PDFField Then
                    Dim field As PDFField = DirectCast(Me._kids(i), PDFField)

                    ' set document because it is already cleared
                    field.Document = Me._document

                    ' save dependent objects
                    field.SaveDependentObjects(pdfStream, objNum)

                    ' clear document
                    field.Document = Nothing
                End If
            Next

            ' actions
            If Not Me._actions.IsEmpty() Then
                ' set document because it is already cleared
                Me._actions.Document = Me._document

                Me._actions.SaveDependentObjects(pdfStream, objNum)

                ' clear document
                Me._actions.Document = Nothing
            End If

            If TypeOf Me Is PDFSignatureField Then
                Dim signatureField As PDFSignatureField = DirectCast(Me, PDFSignatureField)
                If Not signatureField.Signature Is Nothing Then
                    ' set document because it is already cleared
                    signatureField.Signature.ParentDocument = Me._document
                    signatureField.Signature.SaveDependentObjects(pdfStream, objNum)
                    ' clear document
                    signatureField.Signature.ParentDocument = Nothing
                End If
            End If

            If TypeOf Me Is IPDFFieldContainer Then
                Dim fieldContainer As IPDFFieldContainer = DirectCast(Me, IPDFFieldContainer)
                fieldContainer.ObjectContainer.SetDocument(Me._document)
                fieldContainer.ObjectContainer.SaveDependentObjects(pdfStream, objNum)
                fieldContainer.ObjectContainer.SetDocument(Nothing)
            End If

            Dim objBuilder As StringBuilder = New StringBuilder()

            ' Base objects are saved before this dictionary is built.
            MyBase.SaveDependentObjects(pdfStream, objNum)

            Dim fieldFlags As Long = Me.GetFieldFlags()
            objBuilder.AppendFormat("{0} 0 obj" & vbLf & "<</Parent <0000000000>" & vbLf & "/Ff {1}" & vbLf, Me.objectID, fieldFlags)

            If Me.fieldType <> "" Then
                objBuilder.AppendFormat("/FT {0}" & vbLf, Me.fieldType)
            End If

            ' /T field name, encode it with user encryption keys if encryption is active
            Dim fieldNameBuff As Byte() = PdfCore.PdfUtils.EncodeText(Me._partialName)
            ' Needs _document to be set here, because names are encrypted with its security
            ' manager. /T is written even when the partial name is empty.
            objBuilder.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(Me._document.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))

            ' /TM mapping name, encode it with user encryption keys if encryption is active
            If Not String.IsNullOrEmpty(Me._mappingName) Then
                fieldNameBuff = PdfCore.PdfUtils.EncodeText(Me._mappingName)
                objBuilder.AppendFormat("/TM {0}" & vbLf, PdfUtils.EncryptString(Me._document.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))
            End If

            ' /TU tooltip, encode it with user encryption keys if encryption is active
            If Not Me._tooltip Is Nothing AndAlso Me._tooltip <> "" Then
                fieldNameBuff = PdfCore.PdfUtils.EncodeText(Me._tooltip)
                objBuilder.AppendFormat("/TU {0}" & vbLf, PdfUtils.EncryptString(Me._document.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))
            End If

            ' determine the default appearance - get it from the first kid's appearance
            ' -------------------------------------------------------------
            Dim firstWidget As PDFWidgetAnnotation = Nothing
            If Me._kids.Count > 0 Then
                Dim oid As Long = 0

                ' add kids
                objBuilder.Append("/Kids [")
                Dim j As Integer = 0
                While j < Me._kids.Count
                    If TypeOf Me._kids(j) Is PDFField Then
                        oid = DirectCast(Me._kids(j), PDFField).ObjectNumber
                    End If

                    If TypeOf Me._kids(j) Is PDFWidgetAnnotation Then
                        oid = DirectCast(Me._kids(j), PDFWidgetAnnotation).ObjectNumber

                        ' look for first widget for appearance string
                        If firstWidget Is Nothing Then
                            firstWidget = DirectCast(Me._kids(j), PDFWidgetAnnotation)
                        End If
                    End If

                    objBuilder.AppendFormat("{0} 0 R ", oid)

                    ' A line break is added after every tenth reference (j = 10, 20, …), which
                    ' keeps long /Kids arrays readable.
                    If j > 0 AndAlso j Mod 10 = 0 Then objBuilder.Append(vbLf)
                    j += 1
                End While
                objBuilder.Append("]" & vbLf)
            End If

            ' set /DA
            ' ------------------------------------------------------
            If Not firstWidget Is Nothing Then
                ' Signature fields get no /DA or /DR. /AA is written only when at least one widget
                ' kid exists, so actions on a field with no widget are not referenced.
                If Me.fieldType <> "/Sig" Then
                    Dim font As PDFFont = firstWidget.Appearance.Font
                    Dim fieldAppearance As String = Me.GetFieldAppearance(firstWidget)

                    fieldNameBuff = PdfCore.PdfUtils.EncodeText(fieldAppearance)
                    objBuilder.AppendFormat("/DA {0}" & vbLf, PdfUtils.EncryptString(Me._document.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))

                    ' /DR
                    Dim appFont As AppearanceFont = TryCast(Me._document.AppearanceFonts(font.pdfFont.Name), AppearanceFont)

                    If Not appFont Is Nothing Then
                        objBuilder.AppendFormat("/DR <</Font <</{0} {1} 0 R>> >>" & vbLf, appFont.FontReference, appFont.ObjectNumber)
                    End If
                End If

                ' /AA actions (only if there is at least one action)
                If Not Me._actions.IsEmpty() Then
                    objBuilder.AppendFormat("/AA {0} 0 R" & vbLf, Me._actions.ObjectNumber)
                End If
            End If

            ' additional custom keys
            ' --------------------------------------
            Dim tmpOwnerPage As PDFPage = Me._ownerPage
            Me._ownerPage = Nothing
            Dim custom As String = Me.GetCustomKeys()
            objBuilder.Append(custom)
            Me._ownerPage = tmpOwnerPage

            objBuilder.Append(">>" & vbLf & "endobj" & vbLf)
            writeStringToStream(pdfStream, objBuilder.ToString())
        End Sub

        Friend Overrides Sub SaveDependentObjectsAssemblyLine(ByVal pdfStream As System.IO.Stream)

            ' kids
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)
                    widget.SaveDependentObjectsAssemblyLine(pdfStream)
                End If

                If TypeOf Me._kids(i) Is PDFField Then
                    Dim field As PDFField = DirectCast(Me._kids(i), PDFField)

                    field.SaveDependentObjectsAssemblyLine(pdfStream)
                End If
            Next

            ' actions
            If Not Me._actions.IsEmpty() Then
                Me._actions.SaveDependentObjectsAssemblyLine(pdfStream)
            End If

            If TypeOf Me Is PDFSignatureField Then
                Dim signatureField As PDFSignatureField = DirectCast(Me, PDFSignatureField)
                If Not signatureField.Signature Is Nothing Then
                    signatureField.Signature.SaveDependentObjectsAssemblyLine(pdfStream)
                End If
            End If


            If TypeOf Me Is IPDFFieldContainer Then
                Dim fieldContainer As IPDFFieldContainer = DirectCast(Me, IPDFFieldContainer)
                fieldContainer.ObjectContainer.SaveDependentObjectsAssemblyLine(pdfStream)
            End If

            MyBase.SaveDependentObjectsAssemblyLine(pdfStream)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' kids
            For i = 0 To Me._kids.Count - 1
                Dim field As PDFField = TryCast(Me._kids(i), PDFField)
                If Not field Is Nothing Then
                    field.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            Next

            ' actions
            If Not Me._actions.IsEmpty() Then
                Me._actions.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If TypeOf Me Is PDFSignatureField Then
                Dim signatureField As PDFSignatureField = DirectCast(Me, PDFSignatureField)
                If Not signatureField.Signature Is Nothing Then
                    signatureField.Signature.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If

            If TypeOf Me Is IPDFFieldContainer Then
                Dim fieldContainer As IPDFFieldContainer = DirectCast(Me, IPDFFieldContainer)
                fieldContainer.ObjectContainer.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' A field reached more than once in one save session is written only once.
            If IsSaved(doc.GetSaveSessionID()) Then Return

            ' kids
            For i = 0 To Me._kids.Count - 1
                If TypeOf Me._kids(i) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = DirectCast(Me._kids(i), PDFWidgetAnnotation)
                    widget.SaveObject(doc, pdfStream)
                End If

                If TypeOf Me._kids(i) Is PDFField Then
                    Dim field As PDFField = DirectCast(Me._kids(i), PDFField)
                    field.SaveObject(doc, pdfStream)
                End If
            Next


            ' actions
            If Not Me._actions.IsEmpty() Then
                Me._actions.SaveObject(doc, pdfStream)
            End If

            If TypeOf Me Is PDFSignatureField Then
                Dim signatureField As PDFSignatureField = DirectCast(Me, PDFSignatureField)
                If Not signatureField.Signature Is Nothing Then
                    signatureField.Signature.SaveObject(doc, pdfStream)
                End If
            End If

            If TypeOf Me Is IPDFFieldContainer Then
                Dim fieldContainer As IPDFFieldContainer = DirectCast(Me, IPDFFieldContainer)
                fieldContainer.ObjectContainer.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            ' save current object
            ' -----------------------------------
            Dim objBuilder As StringBuilder = New StringBuilder()

            Dim fieldFlags As Long = Me.GetFieldFlags()
            objBuilder.AppendFormat("{0} 0 obj" & vbLf & "<</Ff {1}" & vbLf, Me.objectID, fieldFlags)

            ' /Parent reference
            ' -------------------------------------
            If Not Me._parent Is Nothing Then
                objBuilder.AppendFormat("/Parent {0} 0 R" & vbLf, Me._parent.ObjectNumber)
            End If

            If fieldType <> "" Then
                objBuilder.AppendFormat("/FT {0}" & vbLf, fieldType)
            End If

            ' /T field name, encode it with user encryption keys if encryption is active
            Dim fieldNameBuff As Byte() = PdfCore.PdfUtils.EncodeText(Me._partialName)
            objBuilder.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))

            ' /TM mapping name, encode it with user encryption keys if encryption is active
            If Not String.IsNullOrEmpty(Me._mappingName) Then
                fieldNameBuff = PdfCore.PdfUtils.EncodeText(Me._mappingName)
                objBuilder.AppendFormat("/TM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))
            End If

            ' /TU tooltip, encode it with user encryption keys if encryption is active
            If Not Me._tooltip Is Nothing AndAlso Me._tooltip <> "" Then
                fieldNameBuff = PdfCore.PdfUtils.EncodeText(Me._tooltip)
                objBuilder.AppendFormat("/TU {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))
            End If

            ' determine the default appearance - get it from the first kid's appearance
            ' -------------------------------------------------------------
            Dim firstWidget As PDFWidgetAnnotation = Nothing
            If Me._kids.Count > 0 Then
                Dim oid As Long = 0

                ' add kids
                objBuilder.Append("/Kids [")
                Dim j As Integer = 0
                While j < Me._kids.Count
                    If TypeOf Me._kids(j) Is PDFField Then
                        oid = DirectCast(Me._kids(j), PDFField).ObjectNumber
                    End If

                    If TypeOf Me._kids(j) Is PDFWidgetAnnotation Then
                        oid = DirectCast(Me._kids(j), PDFWidgetAnnotation).ObjectNumber

                        ' look for first widget for appearance string
                        If firstWidget Is Nothing Then
                            firstWidget = DirectCast(Me._kids(j), PDFWidgetAnnotation)
                        End If
                    End If

                    objBuilder.AppendFormat("{0} 0 R ", oid)

                    If j > 0 AndAlso j Mod 10 = 0 Then objBuilder.Append(vbLf)
                    j += 1
                End While
                objBuilder.Append("]" & vbLf)
            End If

            ' set /DA
            ' ------------------------------------------------------
            If Not firstWidget Is Nothing Then
                If Me.fieldType <> "/Sig" Then
                    Dim font As PDFFont = firstWidget.Appearance.Font
                    Dim fieldAppearance As String = Me.GetFieldAppearance(firstWidget)

                    fieldNameBuff = PdfCore.PdfUtils.EncodeText(fieldAppearance)
                    objBuilder.AppendFormat("/DA {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, fieldNameBuff))

                    ' /DR
                    Dim fontObjectID As Long = If(font.GetType() Is GetType(PDFFont), font.ObjectNumber, font.pdfFont.ObjectNumber)
                    objBuilder.AppendFormat("/DR <</Font <</{0} {1} 0 R>> >>" & vbLf, font.pdfFont.Name, fontObjectID)
                End If

                ' /AA actions (only if there is at least one action)
                If Not Me._actions.IsEmpty() Then
                    objBuilder.AppendFormat("/AA {0} 0 R" & vbLf, Me._actions.ObjectNumber)
                End If
            End If

            ' additional custom keys
            ' --------------------------------------
            Dim tmpOwnerPage As PDFPage = Me._ownerPage
            Me._ownerPage = Nothing
            Dim custom As String = Me.GetCustomKeys
            objBuilder.Append(custom)
            Me._ownerPage = tmpOwnerPage

            objBuilder.Append(">>" & vbLf & "endobj" & vbLf)

            ' save object offset
            Dim pos1 As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, objBuilder)
            Dim pos2 As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.objectID, pos2 - pos1)
        End Sub

        ''' <summary>
        ''' -1 until the field is added to a page; then the order in which it was added, in steps
        ''' of 100 per page. The widgets take it as their tab order.
        ''' </summary>
        Protected _creationOrderIndex As Integer = -1
        ''' <summary>
        ''' The save session in which the appearances were last prepared, so that they are drawn
        ''' once per save however many widgets the field has.
        ''' </summary>
        Private _preparedSessionID As Integer

        ''' <summary>
        ''' Gets or sets the creation order of the field. Setting it gives every widget of the
        ''' field that tab order, so widgets are listed on their page in the order their fields
        ''' were added.
        ''' </summary>
        Friend Property CreationOrderIndex() As Integer
            Get
                Return Me._creationOrderIndex
            End Get
            Set(ByVal value As Integer)
                Me._creationOrderIndex = value
                For i = 0 To Me._kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(Me._kids(i), PDFWidgetAnnotation)
                    If Not widget Is Nothing Then widget.TabOrder = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Returns a field of the same kind and settings, without kids. The base field copies the
        ''' settings common to every field; the field kinds override it with their own settings.
        ''' </summary>
        Friend Overridable Function Clone() As PDFField
            Dim field As PDFField = New PDFField(Me._name)
            field.fieldType = Me.fieldType
            field.PartialName = Me._partialName
            field.MappingName = Me._mappingName
            field.Tooltip = Me._tooltip
            field.Align = Me._align
            field.CalcOrderIndex = Me._calcOrderIndex
            field.NoExport = Me._noExport
            field.Required = Me._required
            field.SetFieldValue(Me._value)
            field.ReadOnly = Me._readOnly
            Return field
        End Function

        ''' <summary>
        ''' Returns the copy of this field that a fields collection stores: a clone that takes over
        ''' the widgets of this field (the widgets then refer to the clone), below group fields
        ''' built from the dotted name. For example "a.b" gives group "a" with the clone "b" as its
        ''' kid. Subfields are not copied.
        ''' </summary>
        Friend Function CloneWithoutChildren() As PDFField
            Dim field As PDFField = Me.Clone()
            field.Kids.Clear()
            field.CreationOrderIndex = Me._creationOrderIndex
            For i = 0 To Me._kids.Count - 1
                Dim widget As PDFWidgetAnnotation = TryCast(Me._kids(i), PDFWidgetAnnotation)
                If Not widget Is Nothing Then
                    field.Kids.Add(widget)
                    widget.Field = field
                End If
            Next
            field.TakeContentOf(Me)
            field.Document = Me._document
            field.ActivateFirstWidget()
            Return field.CreateFieldHierarchyFromName()
        End Function

        ''' <summary>
        ''' Takes over what the original field holds besides its settings and widgets (the items
        ''' and the selection of a choice or radio field), once the widgets have moved to this
        ''' clone. The base field has nothing more to take.
        ''' </summary>
        Friend Overridable Sub TakeContentOf(ByVal original As PDFField)
        End Sub

        ''' <summary>
        ''' Returns a new field of the same kind and settings as this one, without widgets, that a
        ''' widget of this field can be moved to.
        ''' </summary>
        Friend Function GetOrCreateParentField() As PDFField
            Dim field As PDFField = Me.Clone()
            field.Kids.Clear()
            field.Document = Me._document
            field.Parent = Nothing
            Return field
        End Function

        ''' <summary>
        ''' Removes the subfields of this field, and theirs, so that none of them refers to it any
        ''' more. The widgets stay.
        ''' </summary>
        Friend Sub DetachSubfields()
            For i = Me._kids.Count - 1 To 0 Step -1
                Dim subfield As PDFField = TryCast(Me._kids(i), PDFField)
                If Not subfield Is Nothing Then
                    subfield.DetachSubfields()
                    subfield.Parent = Nothing
                    Me._kids.RemoveAt(i)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws the appearance streams of the widgets from the field's current value and
        ''' settings. A group field has no widget of its own and draws nothing.
        ''' </summary>
        Friend Overridable Sub PrepareAppearances(ByVal forceRegeneration As Boolean)
        End Sub

        ''' <summary>
        ''' Prepares the appearances once in the save session saveSessionID, before the widgets
        ''' and their appearance streams are numbered.
        ''' </summary>
        Friend Sub PrepareAppearancesForSave(ByVal saveSessionID As Integer)
            If Me._preparedSessionID <> saveSessionID Then
                Me._preparedSessionID = saveSessionID
                PrepareAppearances(False)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' A field that carries objects of its own besides its widgets; they are numbered and saved
    ''' with the field. ObjectContainer is bound late: it takes the document with SetDocument and
    ''' the PDFObject members AssignObjectID, SaveObject, SaveDependentObjects and
    ''' SaveDependentObjectsAssemblyLine.
    ''' </summary>
    Friend Interface IPDFFieldContainer
        ReadOnly Property ObjectContainer() As Object
    End Interface

    ''' <summary>
    ''' A font of the document's appearance fonts (PDFDocument.AppearanceFonts, keyed by the font
    ''' resource name) that a field's /DR refers to.
    ''' </summary>
    Friend Class AppearanceFont
        Inherits PDFObject

        Private _fontReference As String = ""

        ''' <summary>
        ''' The resource name of the font, without the slash.
        ''' </summary>
        Friend Property FontReference() As String
            Get
                Return _fontReference
            End Get
            Set(ByVal value As String)
                _fontReference = value
            End Set
        End Property
    End Class

End Namespace
