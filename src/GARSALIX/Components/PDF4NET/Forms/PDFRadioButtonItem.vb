' Models a PDF radio-button group as a field that owns a collection of widget items, plus a
' signature appearance that sends drawing to a separate form XObject. Each item keeps its own
' checked flag and value, while the field's selected index decides which item is on. Selecting
' through the field unchecks the old item and checks the new one through a flag setter that does
' nothing else. The collection shifts that index as items are inserted or removed, and it mirrors
' each change into the field's Kids list. At write time, PrepareAppearances draws each non-empty
' appearance slot of each widget, with the style's symbol in the checked slots; GetFieldFlags and
' GetCustomKeys then emit the radio flags, current value and export values. FDF and XFDF import
' and the generic value accessors all go through SelectedValue.
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports PDFInternal

Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents a PDF form radio button item.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRadioButtonItem
        Inherits PDFWidgetAnnotation
        ''' <summary>
        ''' Backing flag for Checked. The field's SelectedIndex setter also writes it, through
        ''' InternalChecked, to keep it in step with the selection.
        ''' </summary>
        Private checkedFlag As Boolean = False
        ''' <summary>
        ''' Starts as "", a value the Value setter itself refuses. An item never given a value
        ''' therefore reports "", and that is the item SelectedValue = "" picks.
        ''' </summary>
        Protected _value As String = ""
        ''' <summary>
        ''' Creates a radio button item.
        ''' </summary>
        Public Sub New()
            ' add appearance streams.
            Dim checkedNormalAppearance As New PDFRadioButtonAppearance(Me)
            ' Slot order is fixed: 0 checked normal, 1 unchecked normal, 2 checked rollover, 3
            ' unchecked rollover, 4 checked down, 5 unchecked down. Even slots are the checked
            ' states; PrepareAppearances draws the symbol only into those.
            appearances.Add(checkedNormalAppearance)
            Dim uncheckedNormalAppearance As New PDFRadioButtonAppearance(Me)
            appearances.Add(uncheckedNormalAppearance)
            ' The four rollover and down slots start as Nothing until assigned through their
            ' properties. PrepareAppearances skips slots that hold Nothing.
            appearances.Add(Nothing)
            appearances.Add(Nothing)
            appearances.Add(Nothing)
            appearances.Add(Nothing)
        End Sub

        ''' <summary>
        ''' Gets or sets the value.
        ''' </summary>
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                ' Nothing and "" are rejected even on a read-only group, because this check runs
                ' before ReadOnly is read.
                If value Is Nothing OrElse value = "" Then Throw New PDFException("Value for radio button item can not be null or empty.")
                Dim radioBtnListField As PDFRadioButtonListField = Nothing
                Dim isReadOnly As Boolean = False
                If Not [field] Is Nothing Then
                    ' An item attached through PDFRadioButtonItemCollection.Insert always has its
                    ' field set to the owning radio list, so this cast matches it.
                    radioBtnListField = CType([field], PDFRadioButtonListField)
                    isReadOnly = radioBtnListField.ReadOnly
                End If
                ' On a read-only group the assignment is dropped silently, with no exception.
                If Not isReadOnly Then _value = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the flag indicating whether this item is checked.
        ''' </summary>
        Public Property Checked() As Boolean
            Get
                Return checkedFlag
            End Get
            Set(ByVal value As Boolean)
                Dim radioBtnListField As PDFRadioButtonListField = Nothing
                Dim isReadOnly As Boolean = False
                If Not [field] Is Nothing Then
                    radioBtnListField = CType([field], PDFRadioButtonListField)
                    isReadOnly = radioBtnListField.ReadOnly
                End If
                ' A read-only group keeps the old flag, and the next line still acts on that kept
                ' flag.
                If Not isReadOnly Then checkedFlag = value
                ' A check is routed through the field so that the previously selected item is
                ' unchecked. Setting False does not clear the field's selection, so SelectedIndex
                ' can still point at this item afterwards.
                If Not radioBtnListField Is Nothing AndAlso checkedFlag Then radioBtnListField.SelectedItem = Me
            End Set
        End Property

        ''' <summary>
        ''' Sets the checked flag without any further processing.
        ''' </summary>
        Friend WriteOnly Property InternalChecked() As Boolean
            Set(ByVal value As Boolean)
                ' PDFRadioButtonListField.SelectedIndex uses this property. Going through Checked
                ' instead would call back into SelectedItem and SelectedIndex.
                checkedFlag = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the page to which this annotation belongs.
        ''' </summary>
        Public ReadOnly Property Page() As PDFPage
            Get
                Return MyBase.page
            End Get
        End Property

        ''' <summary>
        ''' Gets the reference to the checked normal appearance.
        ''' </summary>
        Public ReadOnly Property CheckedNormalAppearance() As PDFRadioButtonAppearance
            Get
                ' Slot 0 is also the appearance whose bounds and font GetFieldInfo reports for the
                ' item.
                Return CType(appearances(0), PDFRadioButtonAppearance)
            End Get
        End Property

        ''' <summary>
        ''' Gets the reference to the unchecked normal appearance.
        ''' </summary>
        Public ReadOnly Property UncheckedNormalAppearance() As PDFRadioButtonAppearance
            Get
                Return CType(appearances(1), PDFRadioButtonAppearance)
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the reference to the checked rollover appearance.
        ''' </summary>
        Public Property CheckedRolloverAppearance() As PDFRadioButtonAppearance
            Get
                ' Returns Nothing until a rollover appearance is assigned.
                Return CType(appearances(2), PDFRadioButtonAppearance)
            End Get
            Set(ByVal value As PDFRadioButtonAppearance)
                ' Assigning Nothing empties the slot again, and PrepareAppearances then skips it.
                appearances(2) = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the reference to the unchecked rollover appearance.
        ''' </summary>
        Public Property UncheckedRolloverAppearance() As PDFRadioButtonAppearance
            Get
                Return CType(appearances(3), PDFRadioButtonAppearance)
            End Get
            Set(ByVal value As PDFRadioButtonAppearance)
                appearances(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the reference to the checked down appearance.
        ''' </summary>
        Public Property CheckedDownAppearance() As PDFRadioButtonAppearance
            Get
                Return CType(appearances(4), PDFRadioButtonAppearance)
            End Get
            Set(ByVal value As PDFRadioButtonAppearance)
                appearances(4) = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the reference to the unchecked down appearance.
        ''' </summary>
        Public Property UncheckedDownAppearance() As PDFRadioButtonAppearance
            Get
                Return CType(appearances(5), PDFRadioButtonAppearance)
            End Get
            Set(ByVal value As PDFRadioButtonAppearance)
                appearances(5) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Represents the collection of PDFRadioButtonItem object.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRadioButtonItemCollection
        Inherits PDFObject
        Implements System.Collections.IEnumerator
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' The owning field. Insert, RemoveAt and Clear mirror each change into its Kids list and
        ''' keep its selected index on the same item.
        ''' </summary>
        Private radioBtnListField As PDFRadioButtonListField
        ''' <summary>
        ''' Cursor used only by this class's own IEnumerator members. For Each uses GetEnumerator,
        ''' which does not touch it.
        ''' </summary>
        Private position As Integer = -1
        Private itemList As New System.Collections.ArrayList()
        Friend Sub New(ByVal radioButtonListField As PDFRadioButtonListField)
            Me.radioBtnListField = radioButtonListField
        End Sub

        ''' <summary>
        ''' Gets the number of PDFRadioButtonItem objects in the collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return itemList.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the PDFRadioButtonItem object at the specified index.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As PDFRadioButtonItem
            Get
                ' The valid range is 0 to Count - 1, so every index fails on an empty collection.
                If index < 0 OrElse index >= itemList.Count Then Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
                Return CType(itemList(index), PDFRadioButtonItem)
            End Get
        End Property

        ''' <summary>
        ''' Gets the current element in the collection.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Valid only after MoveNext has returned True. The position is -1 before the first
                ' call and again once the end has been passed.
                Return itemList(position)
            End Get
        End Property

        ''' <summary>
        ''' Advances the enumerator to the next element in the collection.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            position += 1
            If position >= itemList.Count Then
                ' Passing the end rewinds the cursor, so the next MoveNext starts over at the
                ' first item.
                Reset()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Sets the enumerator to its initial position, which is before the first element in the collection.
        ''' </summary>
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            position = -1
        End Sub

        ''' <summary>
        ''' Returns an enumerator that iterates through a collection.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' Enumerates a snapshot array, so adding or removing items during a For Each loop does
            ' not disturb the loop.
            Return itemList.ToArray().GetEnumerator()
        End Function

        ''' <summary>
        ''' Adds the specified PDFRadioButtonItem object to the collection.
        ''' </summary>
        Public Sub Add(ByVal item As PDFRadioButtonItem)
            ' Appending is Insert at Count, so Kids and the selection are updated the same way as
            ' in Insert.
            Insert(itemList.Count, item)
        End Sub

        ''' <summary>
        ''' Inserts the specified PDFRadioButtonItem object into the collection at the specified index.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal item As PDFRadioButtonItem)
            If item Is Nothing Then Throw New ArgumentNullException("item", "The radio button item can not be null.")
            ' ArrayList.Insert accepts 0 to Count. An index outside that range throws here, before
            ' Kids or the selection are touched.
            itemList.Insert(index, item)
            Dim kidsList As ArrayList = radioBtnListField.Kids
            ' An item already among the Kids is not added twice. A new one goes in at the same
            ' index, so Kids and the item list line up.
            If kidsList.IndexOf(item) = -1 Then kidsList.Insert(index, item)
            ' Once attached, the item's Value and Checked setters consult this field's ReadOnly
            ' flag.
            item.field = radioBtnListField
            If item.Checked Then
                ' A checked item becomes the selection, which unchecks the previously selected
                ' item.
                radioBtnListField.SelectedItem = item
            ElseIf index <= radioBtnListField.SelectedIndex Then
                ' An unchecked item inserted at or before the selection pushes it down one place,
                ' so it stays on the same item. With item 2 selected, inserting at 1 makes
                ' SelectedIndex 3. With no selection (-1) nothing changes, since index cannot be
                ' negative once the insert above has succeeded.
                radioBtnListField.SelectedIndex += 1
            End If
        End Sub

        ''' <summary>
        ''' Return the index of PDFRadioButtonItem in the collection.
        ''' </summary>
        Public Function IndexOf(ByVal item As PDFRadioButtonItem) As Integer
            Return itemList.IndexOf(item)
        End Function

        ''' <summary>
        ''' Removes the specified PDFRadioButtonItem object from the collection.
        ''' </summary>
        Public Sub Remove(ByVal item As PDFRadioButtonItem)
            Dim index As Integer = IndexOf(item)
            ' An item that is not in the collection is ignored.
            If index <> -1 Then RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Removes the item at specified index from the collection.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer)
            itemList.RemoveAt(index)
            ' Kids is removed at the same index, which relies on Kids and the item list holding
            ' the same entries in the same order.
            radioBtnListField.Kids.RemoveAt(index)
            ' The selection stays on its item, as in Insert: it moves down when an earlier item
            ' goes, and none is left when the selected item goes.
            If index < radioBtnListField._selectedIndex Then
                radioBtnListField._selectedIndex -= 1
            ElseIf index = radioBtnListField._selectedIndex Then
                ' The removed item's own checked flag is left as it was.
                radioBtnListField._selectedIndex = -1
            End If
        End Sub

        ''' <summary>
        ''' Removes all items from the collection.
        ''' </summary>
        Public Sub Clear()
            itemList.Clear()
            radioBtnListField.Kids.Clear()
            ' Writes the backing field directly, because the SelectedIndex setter would index into
            ' the now empty list to uncheck the old item.
            radioBtnListField._selectedIndex = -1
        End Sub
    End Class

    ''' <summary>
    '''  Represents a PDF form radio button list field object.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRadioButtonListField
        Inherits PDFField

        ''' <summary>
        ''' Defaults to True, which sets the NoToggleToOff bit in GetFieldFlags.
        ''' </summary>
        Private noToggleToOffFlag As Boolean = True
        ''' <summary>
        ''' Nothing unless assigned. GetCustomKeys writes an /Opt array only when it is set.
        ''' </summary>
        Private exportValuesList As System.Collections.Specialized.StringCollection
        Protected _items As PDFRadioButtonItemCollection
        Protected _style As SymbolStyle
        ''' <summary>
        ''' -1 means no item is selected; any other value is an index into _items. It is Protected
        ''' Friend so the collection can shift it without the SelectedIndex setter's checks and side
        ''' effects.
        ''' </summary>
        Protected Friend _selectedIndex As Integer
        ''' <summary>
        ''' Creates a radio button field with specified field name.
        ''' </summary>
        Public Sub New(ByVal name As String)
            MyBase.New(name)

            _value = Nothing
            activeAnnotationIndex = 0
            ' Radio groups are button fields; the radio bit added in GetFieldFlags sets them
            ' apart.
            fieldType = "/Btn"
            _style = SymbolStyle.Check
            _items = New PDFRadioButtonItemCollection(Me)
            _selectedIndex = -1
            noToggleToOffFlag = True
            align = FieldTextAlign.Center
        End Sub

        ''' <summary>
        ''' Gets or sets the no toggle to off flag.
        ''' </summary>
        Public Property NoToggleToOff() As Boolean
            Get
                Return noToggleToOffFlag
            End Get
            Set(ByVal value As Boolean)
                noToggleToOffFlag = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the collection of export values for the items.
        ''' </summary>
        Friend Property ExportValues() As System.Collections.Specialized.StringCollection
            Get
                Return exportValuesList
            End Get
            Set(ByVal value As System.Collections.Specialized.StringCollection)
                exportValuesList = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the items collection.
        ''' </summary>
        Public ReadOnly Property Items() As PDFRadioButtonItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the symbol style.
        ''' </summary>
        Public Property Style() As SymbolStyle
            Get
                Return _style
            End Get
            Set(ByVal value As SymbolStyle)
                _style = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the index of selected item.
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return _selectedIndex
            End Get
            Set(ByVal value As Integer)
                ' The valid range is -1 to Count - 1, so with three items 0 to 2 and -1 are
                ' accepted and 3 throws. ReadOnly is not consulted here.
                If value < -1 OrElse value >= _items.Count Then Throw New ArgumentOutOfRangeException("SelectedIndex", value, "The selected index is out of range.")
                ' Flags are changed through InternalChecked so that this setter is not re-entered
                ' from the item's Checked. Moving from 0 to 2 clears item 0's flag, then sets item
                ' 2's.
                If _selectedIndex <> -1 Then _items(_selectedIndex).InternalChecked = False
                _selectedIndex = value
                If _selectedIndex <> -1 Then _items(_selectedIndex).InternalChecked = True

                'Update XFA
                Me.SynchronizeXFAField()
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the selected item.
        ''' </summary>
        Public Property SelectedItem() As PDFRadioButtonItem
            Get
                If _selectedIndex <> -1 Then Return _items(_selectedIndex)
                Return Nothing
            End Get
            Set(ByVal value As PDFRadioButtonItem)
                ' IndexOf(Nothing) is -1, so assigning Nothing clears the selection instead of
                ' throwing.
                Dim newSelectedIndex As Integer = _items.IndexOf(value)
                ' An item from another group, or one never added, is rejected.
                If newSelectedIndex = -1 AndAlso Not value Is Nothing Then Throw New ArgumentOutOfRangeException("SelectedItem", "Field """ & name & """ does not contain the selected item.")

                SelectedIndex = newSelectedIndex
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the selected value.
        ''' </summary>
        Public Property SelectedValue() As String
            Get
                If _selectedIndex <> -1 Then
                    ' May be "" for an item whose Value was never set.
                    Return _items(_selectedIndex).Value
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As String)

                ' "Off" clears the selection rather than looking for an item with that value,
                ' matching the Off that GetCustomKeys writes when nothing is selected.
                If value Is Nothing OrElse value = "Off" Then
                    SelectedIndex = -1
                    Return
                End If
                Dim existingValue As Boolean = False
                Dim i As Integer
                ' The first item with a matching value wins, so a later item with the same value
                ' can never be selected by value.
                For i = 0 To _items.Count - 1
                    If _items(i).Value = value Then
                        SelectedIndex = i
                        existingValue = True
                        Exit For
                    End If
                Next
                If Not existingValue Then
                    ' An unmatched empty string clears the selection, and any other unmatched
                    ' value throws. An item never given a value has Value "", so "" selects the
                    ' first such item when one exists.
                    If value <> String.Empty Then
                        Throw New ArgumentOutOfRangeException("SelectedValue", "Field """ & name & """ does not contain the value """ & value & """")
                    Else
                        SelectedIndex = -1
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' A clone takes the original's items (the widgets it already holds), so the checked
        ''' item is selected again, and the export values.
        ''' </summary>
        Friend Overrides Sub TakeContentOf(ByVal original As PDFField)
            Dim radio As PDFRadioButtonListField = TryCast(original, PDFRadioButtonListField)
            If radio Is Nothing Then Return
            For i As Integer = 0 To radio._items.Count - 1
                ' Add goes through Insert, so each item is re-parented to this field and joins its
                ' Kids, and a checked item becomes this field's selection. The items also stay in
                ' the original's list.
                Me._items.Add(radio._items(i))
            Next
            ' The same StringCollection object is shared, so later edits show in both fields.
            Me.exportValuesList = radio.exportValuesList
        End Sub

        ''' <summary>
        ''' Returns a PDFRadioButtonListField object with same properties.
        ''' </summary>
        Friend Overrides Function Clone() As PDFField
            Dim result As New PDFRadioButtonListField(name)
            ' Empties the new field's Kids so it starts with no widgets. Items and export values
            ' are not copied here; TakeContentOf carries them over.
            result.Kids.Clear()
            result.Align = align
            result.MappingName = mappingName
            result.NoExport = noExport
            result.ReadOnly = [readOnly]
            result.Required = required
            result.Tooltip = tooltip
            result.Style = _style
            result.NoToggleToOff = noToggleToOffFlag
            result.Actions.Calculate = Me.Actions.Calculate
            result.Actions.Validate = Me.Actions.Validate
            result.Actions.Format = Me.Actions.Format
            result.Actions.KeyPress = Me.Actions.KeyPress
            Return result
        End Function

        ''' <summary>
        ''' Gets the field flags.
        ''' </summary>
        Protected Overrides Function GetFieldFlags() As Long
            Dim flags As Long = 0

            ' Each bit is added at most once, so addition acts as a bitwise OR. A read-only group
            ' with NoToggleToOff gives 1 + 0x4000 + 0x8000 = 49153.
            If [readOnly] Then flags += CLng(&H1)
            If required Then flags += CLng(&H2)
            If noExport Then flags += CLng(&H4)
            ' The radio bit is always set, and it is what marks a /Btn field as a radio group in
            ' the PDF field flags.
            flags += CLng(&H8000)
            If noToggleToOffFlag Then flags += CLng(&H4000)
            Return flags
        End Function

        ''' <summary>
        ''' Gets the widget information.
        ''' </summary>
        Protected Overrides Function GetFieldInfo() As PDFFieldInfo()
            Dim fieldInfo As PDFFieldInfo() = Nothing

            Dim left As Single = 0
            Dim top As Single = 0
            Dim width As Single = 0
            Dim height As Single = 0
            Dim fontSize As Single = 0
            Dim fontName As String = ""

            ' An upper bound of Count - 1 sizes the array to Count, so an empty group yields an
            ' empty array, not Nothing.
            fieldInfo = New PDFFieldInfo(_items.Count - 1) {}
            For i As Integer = 0 To _items.Count - 1
                ' Each entry describes the item's checked normal appearance (slot 0); the other
                ' slots are not consulted.
                left = _items(i).CheckedNormalAppearance.Left
                top = _items(i).CheckedNormalAppearance.Top
                width = _items(i).CheckedNormalAppearance.Width
                height = _items(i).CheckedNormalAppearance.Height
                fontName = _items(i).CheckedNormalAppearance.Font.pdfFont.BaseFont
                fontSize = _items(i).CheckedNormalAppearance.Font.Size
                fieldInfo(i) = New PDFFieldInfo(left, top, width, height, fontName, fontSize)
            Next i
            Return fieldInfo
        End Function

        ''' <summary>
        ''' Creates the normal appearance streams for widget.
        ''' </summary>
        Friend Overrides Sub PrepareAppearances(ByVal regenAppearance As Boolean)
            Dim symbol As String
            ' Walks Kids rather than _items. Each appearance slot of a widget kid must hold a
            ' radio appearance or Nothing, because every slot is cast to that type.
            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids(i) Is PDFWidgetAnnotation Then
                    ' The symbol depends only on the group's style, so each widget gets the same
                    ' glyph.
                    symbol = PDFCheckBoxField.GetSymbolValue(_style)
                    Dim annot As PDFWidgetAnnotation = CType(kids(i), PDFWidgetAnnotation)
                    For j As Integer = 0 To annot.AppearanceList.Count - 1
                        ' True for the even slots, which by the item's slot order are the checked
                        ' states. Odd, unchecked slots are drawn with an empty symbol, which gives
                        ' only background and border.
                        Dim isNormalAppearance As Boolean = j Mod 2 = 0
                        Dim radioButtonAppearance As PDFRadioButtonAppearance = CType(annot.AppearanceList(j), PDFRadioButtonAppearance)
                        If Not radioButtonAppearance Is Nothing Then
                            ' The document is taken from the widget's page before drawing.
                            ' DrawToRadioButtonAppearance prepares the canvas against it, and
                            ' GetCustomKeys reads the same field for encryption.
                            document = radioButtonAppearance.WidgetAnnotation.Page.Document
                            ' The form XObject is sized to the appearance before anything is drawn
                            ' into it.
                            radioButtonAppearance.FormXObject.Width = radioButtonAppearance.Width
                            radioButtonAppearance.FormXObject.Height = radioButtonAppearance.Height
                            DrawToRadioButtonAppearance(If(isNormalAppearance, symbol, ""), radioButtonAppearance)
                            radioButtonAppearance.FormXObject.Document = document
                            radioButtonAppearance.Canvas.CacheFont(radioButtonAppearance.Font)
                        End If
                    Next j
                End If
            Next i
        End Sub

        Private Sub DrawToRadioButtonAppearance(ByVal symbol As String, ByVal appearance As PDFRadioButtonAppearance)
            ' An appearance not flagged for override keeps whatever content it already has, and
            ' nothing is drawn.
            If appearance.OverrideExistingAppearance Then
                ' Remove all existing resources and content streams from the appearance stream dictionary.
                appearance.FormXObject.Canvas.Prepare(document)
                Dim pageRotation As Integer = 0
                ' Only imported pages supply a rotation here; other pages are treated as
                ' unrotated.
                If TypeOf appearance.WidgetAnnotation.Page Is PDFImportedPage Then pageRotation = CType(appearance.WidgetAnnotation.Page, PDFImportedPage).RotationDegree
                ' The size returned for that rotation is the one the background, border and text
                ' bracketing use.
                Dim newSize As SizeF = AdjustAppearanceCoordinateSystem(appearance, pageRotation)
                Dim borderLeft As Single = 0
                Dim borderBottom As Single = 0
                Dim borderRight As Single = 0
                Dim borderTop As Single = 0
                ' Circle style draws a round button with a filled dot. Each other style draws a
                ' rectangular background with the style's symbol as text.
                If _style = SymbolStyle.Circle Then
                    DrawRadioButtonCrossBackground(appearance, newSize, symbol, borderLeft, borderBottom, borderRight, borderTop)
                Else
                    DrawFieldBackground(appearance, newSize, borderLeft, borderBottom, borderRight, borderTop)

                    If symbol.Length > 0 Then
                        Dim alignment As TextAlign = TextAlign.TopLeft
                        ' An alignment not matched below stays at TopLeft.
                        If appearance.Align = FieldTextAlign.Left Then
                            alignment = TextAlign.TopLeft
                        End If
                        If appearance.Align = FieldTextAlign.Center Then
                            alignment = TextAlign.TopCenter
                        End If
                        If appearance.Align = FieldTextAlign.Right Then
                            alignment = TextAlign.TopRight
                        End If
                        ' Despite its name, this is the symbol's foreground colour; it falls back
                        ' to black when none is set.
                        Dim backColor As PDFColor = appearance.ForeColor
                        If backColor Is Nothing Then backColor = New PDFColor(0, 0, 0)
                        Dim brush As PDFBrush = New PDFBrush(backColor)
                        Dim font As PDFFont = appearance.Font
                        ' Size 0 means auto size. A copy of the font is sized to the appearance
                        ' height, so a box 14 high gets a 14-point symbol, and the appearance's
                        ' own font is left unchanged.
                        If font.Size = 0 Then
                            font = New PDFFont(appearance.Font)
                            font.Size = appearance.Height
                        End If

                        Dim appearanceCode As New StringBuilder()
                        ' Invariant culture keeps "." as the decimal separator that PDF operators
                        ' need on any locale. The format 0.### keeps up to three decimals.
                        appearanceCode.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/{0} {1:0.###} Tf", font.pdfFont.Name, font.Size)
                        ' Colour channels are scaled from 0–255 to 0–1, so (255, 128, 0) becomes
                        ' "1 0.502 0 rg".
                        appearanceCode.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.###} {1:0.###} {2:0.###} rg", backColor.R / 255.0F, backColor.G / 255.0F, backColor.B / 255.0F)

                        ' The symbol draw is bracketed by paired BeginFieldText and EndFieldText
                        ' calls that use the same height.
                        PDFField.BeginFieldText(appearance.Canvas, newSize.Height)
                        appearance.Canvas.DrawText(symbol, font, brush, alignment, appearance.Width, _
                                appearance.Height, 0.0F, borderLeft, borderBottom, borderRight, borderTop, appearance.Rotation, pageRotation, appearanceCode.ToString(), False)
                        PDFField.EndFieldText(appearance.Canvas, newSize.Height)
                    End If
                End If

            End If
        End Sub

        Private Sub DrawRadioButtonCrossBackground(ByVal appearance As PDFFieldAppearance, ByVal size As SizeF, ByVal symbol As String, ByRef borderLeft As Single, ByRef borderBottom As Single, ByRef borderRight As Single, ByRef borderTop As Single)
            Dim width As Single = size.Width
            Dim height As Single = size.Height

            Dim startX As Single = 0
            Dim startY As Single = 0
            ' The drawing area is cut to a centred square. A 30 by 20 area gives startX 5 and a 20
            ' by 20 square, and 20 by 30 gives startY 5.
            If width > height Then
                startX = (width - height) / 2
                width = height
            Else
                startY = (height - width) / 2
                height = width
            End If
            ' The insets start at zero and grow only when a border is actually drawn.
            borderLeft = 0
            borderBottom = 0
            borderRight = 0
            borderTop = 0
            ' With no back colour, the circle is not filled.
            If Not appearance.BackColor Is Nothing Then
                Dim brush As PDFBrush = New PDFBrush(appearance.BackColor)
                appearance.Canvas.DrawEllipse2(brush, startX, startY, width, height)
            End If
            Dim borderWidth As Single = 0
            Dim borderRadius As Single = 0
            If Not appearance.Border Is Nothing Then
                borderWidth = appearance.Border.Width
                If Not appearance.Border.Color Is Nothing Then
                    Dim borderPen As PDFPen = New PDFPen(appearance.Border.Color, borderWidth)
                    borderPen.LineCap = Graphics.LineCap.Flat
                    ' Only these four styles stroke the outer ring. For any other style the insets
                    ' stay zero.
                    If appearance.Border.Style = FieldBorderStyle.Solid OrElse appearance.Border.Style = FieldBorderStyle.Dashed OrElse appearance.Border.Style = FieldBorderStyle.Beveled OrElse appearance.Border.Style = FieldBorderStyle.Inset Then
                        If appearance.Border.Style = FieldBorderStyle.Dashed Then borderPen.DashStyle = Graphics.DashStyle.Dash
                        ' The ellipse is pulled in by half the pen width so the stroke lies inside
                        ' the square. A width of 2 on a 20 square strokes an 18-wide ellipse
                        ' starting at 1.
                        appearance.Canvas.DrawEllipse2(borderPen, startX + borderWidth / 2, startY + borderWidth / 2, width - borderWidth, height - borderWidth)
                        borderLeft = borderWidth
                        borderBottom = borderWidth
                        borderRight = borderWidth
                        borderTop = borderWidth
                        ' borderRadius becomes non-zero only when the ring is stroked. Without a
                        ' border colour, the bevel arcs below sit at just the half-pen offset.
                        borderRadius = borderWidth
                    End If
                End If
                ' Beveled draws a light arc from 45 to 225 degrees and a dark arc over the other
                ' half, inside the ring, and doubles the insets. A width of 1 on a 20 square gives
                ' arcs of diameter 17 and insets of 2.
                If appearance.Border.Style = FieldBorderStyle.Beveled Then
                    Dim shadowPen As PDFPen = New PDFPen(New PDFColor(192, 192, 192), borderWidth)
                    shadowPen.LineCap = Graphics.LineCap.Flat
                    Dim darkShadowPen As PDFPen = New PDFPen(New PDFColor(64, 64, 64), borderWidth)
                    darkShadowPen.LineCap = Graphics.LineCap.Flat
                    appearance.Canvas.DrawArc2(shadowPen, startX + borderWidth / 2 + borderRadius, startY + borderWidth / 2 + borderRadius, width - (borderWidth + 2 * borderRadius), 45, 180)
                    appearance.Canvas.DrawArc2(darkShadowPen, startX + borderWidth / 2 + borderRadius, startY + borderWidth / 2 + borderRadius, width - (borderWidth + 2 * borderRadius), 225, 180)
                    borderLeft += borderWidth
                    borderBottom += borderWidth
                    borderRight += borderWidth
                    borderTop += borderWidth
                End If
                ' Inset uses the same arcs with the two shades swapped.
                If appearance.Border.Style = FieldBorderStyle.Inset Then
                    Dim darkShadowPen As PDFPen = New PDFPen(New PDFColor(192, 192, 192), borderWidth)
                    darkShadowPen.LineCap = Graphics.LineCap.Flat
                    Dim shadowPen As PDFPen = New PDFPen(New PDFColor(64, 64, 64), borderWidth)
                    shadowPen.LineCap = Graphics.LineCap.Flat
                    appearance.Canvas.DrawArc2(shadowPen, startX + borderWidth / 2 + borderRadius, startY + borderWidth / 2 + borderRadius, width - (borderWidth + 2 * borderRadius), 45, 180)
                    appearance.Canvas.DrawArc2(darkShadowPen, startX + borderWidth / 2 + borderRadius, startY + borderWidth / 2 + borderRadius, width - (borderWidth + 2 * borderRadius), 225, 180)
                    borderLeft += borderWidth
                    borderBottom += borderWidth
                    borderRight += borderWidth
                    borderTop += borderWidth
                End If
            End If

            ' The dot is drawn only for checked slots, and only when a foreground colour is set;
            ' unlike the text path there is no black default.
            If symbol.Length > 0 AndAlso Not appearance.ForeColor Is Nothing Then
                ' draw the symbol, use a maximum radii of: 0.42 * the minimum of width and height.
                Dim radius As Single = width * 0.42F
                Dim symbolBrush As PDFBrush = New PDFBrush(appearance.ForeColor)
                appearance.Canvas.DrawEllipse2(symbolBrush, startX + (width - radius) / 2, startY + (height - radius) / 2, radius, radius)
            End If
        End Sub

        Protected Overrides Function GetCustomKeys() As String
            Dim keys As New StringBuilder()

            ' /V and /DV both get the current selection, so the default value follows whatever is
            ' selected when written; with no selection both are /Off.
            Dim selVal As String = SelectedValue
            Dim pdfValue As String = If(selVal IsNot Nothing, Util.PDFUtil.ToPDFString(selVal), "Off")
            keys.AppendFormat("/V /{0}" & vbLf & "/DV /{0}" & vbLf, pdfValue)

            If exportValuesList IsNot Nothing Then
                keys.Append("/Opt [")
                For i As Integer = 0 To exportValuesList.Count - 1
                    ' Each export value is text-encoded, then encrypted with this field's object
                    ' number and generation 0 before it is written into /Opt.
                    Dim value As Byte() = PdfCore.PdfUtils.EncodeText(exportValuesList(i))
                    keys.AppendFormat("{0} ", PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, value))
                Next i
                keys.Append("]")
            End If

            Return keys.ToString()
        End Function

        Friend Overrides Sub Import(ByVal fdfField As FDFField)
            ' ReadOnly is lifted while the imported value is applied and is restored to its
            ' earlier state afterwards.
            Dim isReadOnly As Boolean = [ReadOnly]
            [ReadOnly] = False
            ' An empty FDF value leaves the selection as it is. A leading slash from a PDF name is
            ' dropped, so "/Yes" selects the item valued Yes.
            If fdfField.Value.Length > 0 Then
                Dim start As Integer = If(fdfField.Value.StartsWith("/") = True, 1, 0)
                SelectedValue = fdfField.Value.Substring(start)
            End If
            [ReadOnly] = isReadOnly

            MyBase.Import(fdfField)

            ' Long.MaxValue marks a flag entry as absent. A full flags value replaces the
            ' NoToggleToOff setting; otherwise the set mask, then the clear mask, apply. Setting
            ' 16384 then clearing 16384 leaves it off.
            If fdfField.FieldFlags <> Long.MaxValue Then
                noToggleToOffFlag = (fdfField.FieldFlags And 16384) = 16384
            Else
                If fdfField.SetFieldFlags <> Long.MaxValue Then
                    noToggleToOffFlag = noToggleToOffFlag OrElse (fdfField.SetFieldFlags And 16384) = 16384
                End If
                If fdfField.ClearFieldFlags <> Long.MaxValue Then
                    noToggleToOffFlag = noToggleToOffFlag AndAlso (fdfField.ClearFieldFlags And 16384) <> 16384
                End If
            End If
        End Sub

        Friend Overrides Sub Import(ByVal xfdfField As XFDFField)
            Dim isReadOnly As Boolean = [ReadOnly]
            [ReadOnly] = False
            ' Unlike the FDF path, the value is used as is. Nothing or "Off" clears the selection,
            ' and "" clears it unless an item has an empty value. Other unknown values throw.
            SelectedValue = xfdfField.Value
            [ReadOnly] = isReadOnly
        End Sub

        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            ' Generic value access goes through SelectedValue, with the same Off and empty-string
            ' handling.
            Me.SelectedValue = fieldValue
        End Sub

        Protected Friend Overrides Function GetFieldValue() As String
            Return Me.SelectedValue
        End Function
    End Class

    ''' <summary>
    ''' Appearance to be used for drawing the signature field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSignatureAppearance
        Inherits PDFFieldAppearance

        ''' <summary>
        ''' A separate form XObject that Canvas draws into, instead of the base appearance's own.
        ''' </summary>
        Protected n2Appearance As PDFFormXObject

        ''' <summary>
        ''' Leaves N2 as Nothing, so N2 must be assigned before Canvas is used.
        ''' </summary>
        Friend Sub New()
        End Sub

        Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
            MyBase.New(widgetAnnotation)

            n2Appearance = New PDFFormXObject()
        End Sub

        Friend Property N2() As PDFFormXObject
            Get
                Return n2Appearance
            End Get
            Set(ByVal value As PDFFormXObject)
                n2Appearance = value
            End Set
        End Property

        Public Overrides ReadOnly Property Canvas() As PDFBasicCanvas
            Get
                ' Every drawing made through this appearance's Canvas lands in N2.
                Return n2Appearance.Canvas
            End Get
        End Property
    End Class


End Namespace
