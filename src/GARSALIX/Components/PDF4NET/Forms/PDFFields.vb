Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Actions

Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents the collection of form fields in a PDF document or page.
    ''' </summary>
    ''' <remarks>
    ''' <p>
    ''' The PDFFields class represents collection of interactive form fields in a PDF document or page.
    ''' </p>
    ''' <p>
    ''' The Fields collection of a PDFDocument instance gets the interactive form fields.<br/>
    ''' Example:
    ''' <code>document.Fields("name1").Value = "new value"</code>
    ''' </p>
    ''' <p>
    ''' The Fields collection of a PDFPage instance gets the interactive form fields that apply to the page.<br/>
    ''' Example:
    ''' <code>document.GetPage(1).Fields("field_name").Value = "value"</code>
    ''' </p>
    ''' </remarks>
    ''' <seealso cref="PDFField">PDFField Class</seealso>
    ''' <example>
    ''' <code>
    ''' Dim document As New PDFDocument("form_v1.pdf")
    ''' 
    ''' ' Access fields collection of the document and set values for desired fields
    ''' If document.Fields("name1") IsNot Nothing Then
    '''     document.Fields("name1").Value = "PDF4NET"
    ''' End If
    ''' 
    ''' ' Access fields collection of certain page and get appearance of desired fields
    ''' Dim page As PDFPage = document.GetPage(0)
    ''' If page.Fields("name1") IsNot Nothing Then
    '''     Dim appForm As PDFPageForm = page.Fields("name1").AppearanceForm
    ''' End If
    ''' </code>
    ''' </example>
    <ComVisible(True)> _
    Public NotInheritable Class PDFFields
        Inherits PDFObject
        Implements IEnumerator
        Implements IEnumerable


        '// Private fields
        Private document As PDFDocument
        Private page As PDFPage

        ''' <summary>
        ''' The collection is its own enumerator, since GetEnumerator returns Me. currentIndex is
        ''' therefore shared by every For Each over this instance, and a nested loop over the same
        ''' collection advances the outer one. -1 means before the first item.
        ''' </summary>
        Private currentIndex As Integer = -1
        ''' <summary>
        ''' Lazily loaded list of fields. Nothing or an empty list means reload on the next access,
        ''' so an empty result is queried again on every call. Add and Reset drop it.
        ''' </summary>
        Private fields As ArrayList
        ''' <summary>
        ''' Top-level fields of this collection. It is the merge target for a page without a
        ''' document, and for a document's own collection.
        ''' </summary>
        Private rootFieldList As New ArrayList


        '// Constructors / Destructors
        Friend Sub New(ByVal document As PDFDocument)
            Me.document = document
        End Sub

        ''' <summary>
        ''' A page collection has both values set, while page Nothing means the document-wide
        ''' collection. When document is Nothing, page must be set.
        ''' </summary>
        Friend Sub New(ByVal document As PDFDocument, ByVal page As PDFPage)
            Me.New(document)
            Me.page = page
        End Sub


        '// Friend properties
        Friend Property OwnerDocument() As PDFDocument
            Get
                Return Me.document
            End Get
            Set(ByVal value As PDFDocument)
                Me.document = value
            End Set
        End Property

        Friend Property OwnerPage() As PDFPage
            Get
                Return Me.page
            End Get
            Set(ByVal value As PDFPage)
                Me.page = value
            End Set
        End Property

        Friend ReadOnly Property RootFields() As ArrayList
            Get
                Return Me.rootFieldList
            End Get
        End Property

        ''' <summary>
        ''' Sets the document of a page's collection when the page joins a document. The fields
        ''' added to the page before are then merged into the document's fields.
        ''' </summary>
        Friend WriteOnly Property ParentDocument() As PDFDocument
            Set(ByVal value As PDFDocument)
                Me.document = value
                If value Is Nothing OrElse Me.page Is Nothing OrElse value.Fields Is Me Then Return
                For i As Integer = 0 To Me.rootFieldList.Count - 1
                    Dim field As PDFField = TryCast(Me.rootFieldList(i), PDFField)
                    If Not field Is Nothing Then
                        field.Document = value
                        MergeFields(value.Fields.RootFields, Nothing, field)
                    End If
                Next
                Me.rootFieldList.Clear()
                Me.Reset()
            End Set
        End Property

        ''' <summary>
        ''' The top-level fields the collection's fields hang from: the document's when the
        ''' collection belongs to a document or to a page of one, else the page's own.
        ''' </summary>
        Friend ReadOnly Property Items() As ArrayList
            Get
                If Not Me.document Is Nothing Then Return Me.document.Fields.RootFields
                Return Me.rootFieldList
            End Get
        End Property

        ''' <summary>
        ''' Drops the cached field list and the references to the page and the document.
        ''' </summary>
        Friend Sub ReleaseResources()
            Me.Reset()
            Me.rootFieldList.Clear()
            Me.page = Nothing
            Me.document = Nothing
        End Sub


        '// Public properties
        ''' <summary>
        ''' The total number of fields.
        ''' </summary>
        ''' <value>The number of fields.</value>
        Public ReadOnly Property Count() As Integer
            Get
                ' When document is Nothing and page is Nothing too, this throws
                ' NullReferenceException.
                If (fields Is Nothing OrElse fields.Count = 0) Then
                    If (Me.document IsNot Nothing) Then
                        fields = Me.document.GetFields(Me.page)
                    Else
                        fields = Me.page.GetFields()
                    End If
                End If

                Return fields.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the field at the specified index.
        ''' </summary>
        ''' <value>The field at the given index.</value>
        Default Public ReadOnly Property Item(ByVal index As Integer) As PDFField
            Get
                If (fields Is Nothing OrElse fields.Count = 0) Then
                    If (Me.document IsNot Nothing) Then
                        fields = Me.document.GetFields(Me.page)
                    Else
                        fields = Me.page.GetFields()
                    End If
                End If

                If (index < 0 OrElse index >= fields.Count) Then
                    Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
                End If

                '// Before returning the field check if its page assignment has changed
                Dim field As PDFField = CType(fields(index), PDFField)
                ' The same field object is rebound to this collection's page (Nothing for the
                ' document collection), so its active widget is chosen from that page.
                If (field.OwnerPage IsNot Me.page) Then
                    field.OwnerPage = Me.page
                    field.ActivateFirstWidget()
                End If

                Return field
            End Get
        End Property

        ''' <summary>
        ''' Gets the field with the specified name.
        ''' </summary>
        ''' <param name="name">The name of the field to get.</param>
        ''' <returns>The field with the given name or null if a field with the given name does not exists.</returns>
        Default Public ReadOnly Property Item(ByVal name As String) As PDFField
            Get
                Dim field As PDFField = Nothing
                If Not (Me.document Is Nothing) Then
                    field = Me.document.GetField(name)
                Else
                    field = Me.page.GetField(name)
                End If

                If Not (field Is Nothing) Then
                    ' The document collection unbinds the field from any page so
                    ' ActivateFirstWidget can pick a widget on any page.
                    If (Me.page Is Nothing) Then
                        If Not (field.OwnerPage Is Nothing) Then
                            field.OwnerPage = Nothing
                            field.ActivateFirstWidget()
                        End If
                    ElseIf Not (field.OwnerPage Is Me.page) Then
                        '// Before returning the field check if its page assignment has changed
                        Dim previousPage As PDFPage = field.OwnerPage
                        Dim previousIndex As Integer = field.ActiveAnnotationIndex
                        field.OwnerPage = Me.page
                        field.ActivateFirstWidget()

                        ' -1 after rebinding means the field has no widget on this page. The
                        ' previous binding and active widget are restored and Nothing is
                        ' returned, so a page collection only yields fields that appear on it.
                        If (field.ActiveAnnotationIndex = -1) Then
                            field.OwnerPage = previousPage
                            field.ActiveAnnotationIndex = previousIndex
                            field = Nothing
                        End If
                    End If
                End If

                Return field
            End Get
        End Property

        ''' <summary>
        ''' Gets the current field of the enumeration.
        ''' </summary>
        ''' <value>The current field.</value>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Returns the list entry as it is, without the page rebinding that Item(index)
                ' does. It throws if called before MoveNext or after MoveNext returned False,
                ' because Reset nulls the list.
                Return fields(currentIndex)
            End Get
        End Property


        '// Public methods
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If (fields Is Nothing OrElse fields.Count = 0) Then
                If (Me.document IsNot Nothing) Then
                    fields = Me.document.GetFields(Me.page)
                Else
                    fields = Me.page.GetFields()
                End If
            End If

            currentIndex += 1
            ' Reaching the end resets the cursor and drops the list, so the next For Each reloads
            ' it and starts over.
            If (currentIndex >= fields.Count) Then
                Reset()
                Return False
            End If

            Return True
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            If Not (fields Is Nothing) Then
                ' Clearing before nulling empties the list object itself, so any other holder of
                ' that same list sees it empty.
                fields.Clear()
                fields = Nothing
            End If

            currentIndex = -1
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me
        End Function

        '// Friend methods
        Friend Sub ClearAll()
            rootFieldList.Clear()
            If Not (fields Is Nothing) Then fields.Clear()
        End Sub

        ''' <summary>
        ''' Adds newField under parent in fieldList, or merges it into a field of the same name
        ''' already in the list. Names are matched with String.Equals, which is ordinal and
        ''' case-sensitive. Entries that are not PDFField, such as widgets in a Kids list, are
        ''' skipped.
        ''' </summary>
        Friend Shared Sub MergeFields(ByVal fieldList As ArrayList, ByVal parent As PDFField, ByVal newField As PDFField)
            Dim existingField As PDFField = Nothing
            Dim i As Integer
            For i = 0 To fieldList.Count - 1
                If TypeOf fieldList(i) Is PDFField Then
                    Dim candidate As PDFField = CType(fieldList(i), PDFField)
                    If String.Equals(candidate.Name, newField.Name) Then
                        existingField = candidate
                        Exit For
                    End If
                End If
            Next i

            ' With no match, newField itself becomes the entry and takes parent as its Parent,
            ' which is Nothing for a root list.
            If (existingField Is Nothing) Then
                newField.Parent = parent
                fieldList.Add(newField)
                Return
            End If

            ' When both are radio lists, each new item is inserted at index 0 in turn, so the new
            ' items come first and in reverse order. Example: existing X,Y plus new A,B,C gives
            ' C,B,A,X,Y. newField is then emptied of items and is not added anywhere. A radio list
            ' meeting a same-named field of another kind falls through to the kid merge below.
            If TypeOf existingField Is PDFRadioButtonListField AndAlso TypeOf newField Is PDFRadioButtonListField Then
                Dim existingList As PDFRadioButtonListField = CType(existingField, PDFRadioButtonListField)
                Dim newList As PDFRadioButtonListField = CType(newField, PDFRadioButtonListField)
                Dim itemIndex As Integer
                For itemIndex = 0 To newList.Items.Count - 1
                    existingList.Items.Insert(0, newList.Items(itemIndex))
                Next itemIndex
                newList.Items.Clear()
                Return
            End If

            Dim kidIndex As Integer
            ' Widgets move to the existing field and are repointed at it. Subfields merge
            ' recursively into the existing field's Kids, so same-named branches combine at every
            ' level. A kid that is neither a widget nor a PDFField makes the CType throw.
            ' newField's own Kids list is not emptied.
            For kidIndex = 0 To newField.Kids.Count - 1
                If TypeOf newField.Kids(kidIndex) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = CType(newField.Kids(kidIndex), PDFWidgetAnnotation)
                    existingField.Kids.Add(widget)
                    widget.Field = existingField
                Else
                    Dim subfield As PDFField = CType(newField.Kids(kidIndex), PDFField)
                    MergeFields(existingField.Kids, existingField, subfield)
                End If
            Next kidIndex
        End Sub

        ''' <summary>
        ''' Adds a new form field.
        ''' </summary>
        ''' <param name="field">The field to add.</param>
        ''' <remarks>
        ''' The field can be added only to the Fields collection of a page. Its widgets are assigned to that page.<br/>
        ''' If a field with the same name already exists, the widgets and subfields of the added field are merged into it.
        ''' If both fields are PDFRadioButtonListField instances, the items of the added field are moved to the existing one.
        ''' </remarks>
        Public Sub [Add](ByVal field As PDFField)
            ' The cache is dropped before the page check, so it is cleared even when this call
            ' throws.
            If Not (fields Is Nothing) Then
                fields.Clear()
                fields = Nothing
            End If

            If (page Is Nothing) Then
                Throw New PDFException("A new field can be added only to the Fields collection of a page. Use page.Fields.Add(field) to add a field to a page.")
            End If

            Dim i As Integer
            Dim widget As PDFWidgetAnnotation
            ' Every kid of the added field must be a PDFWidgetAnnotation, so a field carrying
            ' subfields makes this cast throw InvalidCastException. The widgets are placed on this
            ' page.
            For i = 0 To field.Kids.Count - 1
                widget = CType(field.Kids(i), PDFWidgetAnnotation)
                widget.Page = page
            Next i

            ' -1 marks an unassigned creation order. A new field takes the page counter, and the
            ' counter advances by 100: a counter of 200 gives the field 200 and leaves 300. A
            ' preset index above the counter raises the counter to that value without the 100
            ' step.
            If (field.CreationOrderIndex = -1) Then
                field.CreationOrderIndex = page.NextCreationOrderIndex
                page.NextCreationOrderIndex = page.NextCreationOrderIndex + 100
            ElseIf (field.CreationOrderIndex > page.NextCreationOrderIndex) Then
                page.NextCreationOrderIndex = field.CreationOrderIndex
            End If
            field.Document = page.Document
            Dim clonedField As PDFField = field.CloneWithoutChildren()

            ' The clone is merged into the document's top-level list when the page belongs to a
            ' document, otherwise into the page collection's own list.
            If Not (page.Document Is Nothing) Then
                MergeFields(page.Document.Fields.RootFields, Nothing, clonedField)
                Return
            End If
            MergeFields(page.Fields.RootFields, Nothing, clonedField)
        End Sub

        ''' <summary>
        ''' Removes the field with the given name.
        ''' </summary>
        ''' <param name="fieldName">The name of the field to remove.</param>
        ''' <remarks>
        ''' The same as calling Remove with FieldRemoveOptions.RemoveAllWidgets.
        ''' </remarks>
        Public Sub Remove(ByVal fieldName As String)
            Me.Remove(fieldName, FieldRemoveOptions.RemoveAllWidgets)
        End Sub

        ''' <summary>
        ''' Removes the field with the given name.
        ''' </summary>
        ''' <param name="fieldName">The name of the field to remove.</param>
        ''' <param name="removeOptions">Specifies how the field should be removed.</param>
        ''' <remarks>
        ''' If the collection belongs to a page, only the widget annotations of the field located on that page are removed,
        ''' or only the active widget when removeOptions is RemoveSingleWidget. Otherwise all widgets of the field are removed.<br/>
        ''' When the field has no widget left, or it is a PDFRadioButtonListField, the field is removed from the document.
        ''' </remarks>
        ''' <example>
        ''' <code>document.Fields.Remove("My field name")  ' The field and all of its widgets will be removed</code>
        ''' <code>document.GetPage(0).Fields.Remove("My field name")  ' All widgets of the field on the 1-st page will be removed</code>
        ''' <code>document.GetPage(1).Fields.Remove("My field name", FieldRemoveOptions.RemoveAllWidgets)  ' All widgets of the field on the 2-nd page will be removed</code>
        ''' <code>document.GetPage(1).Fields.Remove("My field name", FieldRemoveOptions.RemoveSingleWidget)  ' Only one widget will be removed. If the field has more widgets the field will remain in the document</code>
        ''' </example>
        Public Sub Remove(ByVal fieldName As String, ByVal removeOptions As FieldRemoveOptions)
            '// Gets the field
            Dim field As PDFField = Me.Item(fieldName)

            ' The lookup goes through Item(name). For a page collection, a field with no widget on
            ' this page counts as missing and throws ArgumentException below. When the field is
            ' found, it is bound to this page with its first widget here active.
            If Not (field Is Nothing) Then
                If (Not Me.page Is Nothing) AndAlso (removeOptions = FieldRemoveOptions.RemoveActiveWidget) Then
                    ' RemoveSingleWidget removes only the active widget, which Item has just set
                    ' to the field's first widget on this page. On the document collection the
                    ' option is ignored and every widget goes.
                    field.Kids.RemoveAt(field.ActiveAnnotationIndex)
                Else
                    Dim i As Integer
                    ' The loop runs backwards so RemoveAt does not shift the kids still to be
                    ' visited. Subfield kids are kept.
                    For i = field.Kids.Count - 1 To 0 Step -1
                        Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                        If Not widget Is Nothing Then
                            If Me.page Is Nothing OrElse widget.Page Is Me.page Then
                                field.Kids.RemoveAt(i)
                            End If
                        End If
                    Next i
                End If

                '// After the widgets removal set the ActiveWidget to the next left widget
                field.OwnerPage = Nothing
                ' With the page binding cleared, -1 after activation means no widget of the field
                ' is left on any page.
                field.ActivateFirstWidget()

                ' Radio button lists are removed whole even when widgets remain on other pages.
                If (field.ActiveAnnotationIndex = -1 OrElse TypeOf (field) Is PDFRadioButtonListField) Then
                    '// The field itself has no widgets or it was a PDFRadioButtonListField
                    '// In this case remove the field with it's subfields

                    '// Detach subfields
                    field.DetachSubfields()

                    '// Detach the field itself
                    Dim childField As PDFField
                    ' Each level is unlinked from its parent's Kids and the walk goes on upward
                    ' while the parent is left with no kids, so emptied ancestors are unlinked as
                    ' well. A parent that keeps other kids stays. Otherwise the walk ends holding
                    ' the top-level ancestor, which is then dropped from the root list.
                    Do While Not field.Parent Is Nothing
                        field.Parent.Kids.Remove(field)
                        childField = field
                        field = field.Parent
                        childField.Parent = Nothing
                        childField = Nothing
                        If field.Kids.Count > 0 Then Return
                    Loop

                    Dim rootList As ArrayList = Nothing
                    ' A page with no document keeps its fields in this collection's own root list.
                    ' Every other case uses the document's list.
                    If (Not Me.page Is Nothing) AndAlso (Me.page.Document Is Nothing) Then
                        rootList = Me.rootFieldList
                    Else
                        rootList = Me.document.Fields.RootFields
                    End If
                    rootList.Remove(field)
                    rootList = Nothing
                Else
                    '// The field still contains widgets that are located on other pages
                    field.OwnerPage = Me.page
                    ' Some widgets remain elsewhere. Rebinding to this page checks whether one is
                    ' still here, which can happen after RemoveSingleWidget on a page holding
                    ' several widgets of the field. If one is found, the field stays bound to this
                    ' page.
                    field.ActivateFirstWidget()

                    If Not (field.ActiveAnnotationIndex = -1) Then
                        '// A widget has been found on this page
                        Return
                    End If

                    '// There are widgets of the field but none of them is located on this page
                    field.OwnerPage = Nothing
                    ' No widget is left on this page, so the field is unbound and its active
                    ' widget comes from another page.
                    field.ActivateFirstWidget()
                End If
            Else
                ' Only the exception message needs a non-null name.
                If (fieldName Is Nothing) Then
                    fieldName = ""
                End If
                Throw New ArgumentException("The field """ & fieldName & """ does not exist.", "fieldName")
            End If
        End Sub

        ''' <summary>
        ''' Change the name of a field within the document.
        ''' </summary>
        ''' <param name="oldName">Name of the existing field to rename.</param>
        ''' <param name="newName">New name of the field.</param>
        ''' <param name="renameOptions">Defines if a single field or an inherited field should be renamed.</param>
        ''' <example>
        ''' <code>
        ''' ' Create the PDFDocument
        ''' Dim doc As PDFDocument = New PDFDocument()
        ''' 
        ''' ' Get the field to be renamed
        ''' Dim field As PDFField = doc.Fields("firstName")
        ''' 
        ''' If (field Is Nothing) then
        '''     Return
        ''' End If
        ''' 
        ''' ' New name of the field
        ''' Dim newName As String = txtNewName.Text
        ''' 
        ''' ' Rename the field
        ''' doc.Fields.RenameField(field.Name, newName, FieldRenameOptions.OnlySingleField)
        ''' </code>
        ''' </example>
        ''' <remarks>
        ''' When the field has only one widget in total, the field itself is renamed.<br/>
        ''' Calling the RenameField method with renameOptions set to OnlySingleField moves the active widget of the field
        ''' to a field with the new name.<br/>
        ''' Otherwise the widgets of the field are moved to fields with the new name.
        ''' </remarks>
        Public Sub RenameField(ByVal oldName As String, ByVal newName As String, ByVal renameOptions As FieldRenameOptions)
            '// Validate parameters
            Dim field As PDFField = Me.Item(oldName)
            ' The lookup is page-scoped for a page collection, as in Remove. Both names are
            ' checked before anything is changed.
            If (field Is Nothing) Then
                If (oldName Is Nothing) Then
                    oldName = ""
                End If
                Throw New ArgumentException("The field """ & oldName & """ does not exist.", "oldName")
            ElseIf (String.IsNullOrEmpty(newName)) Then
                Throw New ArgumentException("Parameter newName can not be null or empty.", "newName")
            End If

            ' With one widget in total, the field itself is renamed. Otherwise OnlySingleField
            ' moves just the active widget, and any other option moves all widgets.
            If (field.WidgetCount_Nocheck = 1) Then
                '// The field has a single widget, rename the field itself
                RenameSingleField(field, newName)
            ElseIf (renameOptions = FieldRenameOptions.OnlySingleField) Then
                '// Move the active widget to a field with the new name
                RenameInheritedField(field, newName)
            Else
                RenameFullAuto(field, newName)
            End If
        End Sub

        '// Non-public methods
        Private Sub RenameSingleField(ByVal field As PDFField, ByVal newName As String)
            '// Rename only single field 

            '// The temporary field that will keep the original name and its subfields (if any)
            Dim holderField As PDFField = Nothing
            Dim parentList As ArrayList = Nothing
            ' Subfields do not go with the renamed field. They are moved to a holder field with the
            ' original name, and parentList is set only in this case.
            If (field.FieldCount_Nocheck > 0) Then
                '// Detach the subfields and add them to the temporary field with the original name
                holderField = New PDFField(field.Name)
                Dim i As Integer
                ' Runs backwards so RemoveAt does not shift unvisited kids. Since Add appends, the
                ' holder receives the subfields in reverse order: A,B,C becomes C,B,A.
                For i = field.Kids.Count - 1 To 0 Step -1
                    Dim subfield As PDFField = TryCast(field.Kids(i), PDFField)
                    If Not subfield Is Nothing Then
                        '// Add the subfield to the temporary field
                        holderField.Kids.Add(subfield)
                        subfield.Parent = holderField

                        '// Remove the subfield from the current field
                        field.Kids.RemoveAt(i)
                    End If
                Next i

                '// Get the parent fields collection
                If (Not field.Parent Is Nothing) Then
                    parentList = field.Parent.Kids
                ElseIf (Not Me.document Is Nothing) Then
                    parentList = Me.document.Fields.RootFields
                Else
                    parentList = Me.page.Fields.RootFields
                End If
            End If

            '// Detach the field from the parent field
            Dim topField As PDFField = field
            Dim hasOtherFields As Boolean = False 'Shows if there is another field with the same partial name that could be unnamed
            Dim detachedField As PDFField
            ' Each step unlinks the current node from its parent and moves up. The walk stops at
            ' the first ancestor that still has subfields, and that ancestor stays in the tree. If
            ' none has subfields, the top-level ancestor reached is removed from the root list
            ' below. The holder is added only after this walk, because adding it first would give
            ' the parent a subfield and stop the walk there.
            Do While Not topField.Parent Is Nothing
                topField.Parent.Kids.Remove(topField)
                detachedField = topField
                topField = topField.Parent
                detachedField.Parent = Nothing
                detachedField = Nothing

                '// If the parent field has subfields then some other field with the same name exists.
                '// This other field could be unnamed thus if it is renamed the original field will be treated as inherited
                If (topField.FieldCount_Nocheck > 0) Then
                    hasOtherFields = True
                    Exit Do
                End If
            Loop

            If Not hasOtherFields Then
                '// The field is the parent field but it has no subfields
                Dim rootList As ArrayList = Nothing
                If (Me.document Is Nothing) Then
                    rootList = Me.rootFieldList
                Else
                    rootList = Me.document.Fields.RootFields
                End If

                rootList.Remove(topField)
                rootList = Nothing
            End If

            '// Add the temporary field
            If Not (holderField Is Nothing) Then parentList.Add(holderField)

            '// Change the field name
            field.SetName(newName)

            '// Add the original field with new name
            Dim renamedField As PDFField = field.CloneWithoutChildren()
            ' The field is renamed in place, then a clone without children is merged at top level,
            ' joining any existing field named newName as MergeFields does.
            If Not (Me.document Is Nothing) Then
                MergeFields(Me.document.Fields.RootFields, Nothing, renamedField)
            Else
                MergeFields(Me.page.Fields.RootFields, Nothing, renamedField)
            End If
        End Sub

        Private Sub RenameInheritedField(ByVal field As PDFField, ByVal newName As String)
            '// Detach the active widget from the field and attach it to the parent field

            '// Check the parent field
            '// The parent is always a PDFField not PDFRadioButtonListField
            Dim parentField As PDFField = field.GetOrCreateParentField()
            ' ActiveWidgetIndex must point at a widget, since -1 makes Item throw. The widget is
            ' added to the parent before it is removed here, and its Field is repointed to the
            ' parent.
            Dim widget As PDFWidgetAnnotation = CType(field.Kids.Item(field.ActiveAnnotationIndex), PDFWidgetAnnotation)

            '// Detach the annotation from this field and attach it to the parent field
            parentField.Kids.Add(widget)
            widget.Field = parentField
            field.Kids.Remove(widget)

            '// Rename the parent field
            parentField.SetName(newName)

            '// Add the renamed field
            Dim renamedField As PDFField = parentField.CloneWithoutChildren()
            ' The renamed parent is merged at top level by name, the same way as a newly added
            ' field.
            If Not (Me.document Is Nothing) Then
                MergeFields(Me.document.Fields.RootFields, Nothing, renamedField)
            Else
                MergeFields(Me.page.Fields.RootFields, Nothing, renamedField)
            End If

            ' Reactivation leaves ActiveWidgetIndex on a remaining widget, preferring this page
            ' and otherwise any page. RenameFullAuto relies on this to keep calling here.
            field.ActivateFirstWidget()
            If (field.ActiveAnnotationIndex = -1) Then
                '// If there is no any widget left to this page
                field.OwnerPage = Nothing
                field.ActivateFirstWidget()
            End If
        End Sub

        Private Sub RenameFullAuto(ByVal field As PDFField, ByVal newName As String)
            '// Move the widgets one by one to fields with the new name while the field has more than one widget
            '// Then rename the field itself if it holds all the remaining widgets

            field.ActivateFirstWidget()
            ' The activation above gives RenameInheritedField a valid ActiveWidgetIndex. Each pass
            ' moves one widget out, so WidgetCount drops by one per pass and the loop stops at
            ' one.
            While (field.WidgetCount > 1)
                RenameInheritedField(field, newName)
            End While

            ' When TotalWidgetCount and WidgetCount differ, the last widget is moved like the
            ' others instead of the field being renamed.
            If (field.WidgetCount_Nocheck <> field.WidgetCount) Then
                RenameInheritedField(field, newName)
            Else
                RenameSingleField(field, newName)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Represents the actions that are taken based on trigger events for form fields.
    ''' </summary>
    ''' <remarks>
    ''' <p>
    ''' Addition actions such as MouseEnter, KeyPress, Format, and so on, can associate with both page and
    ''' annotation objects within a PDF document.
    ''' </p>
    ''' <p>
    ''' Actions are performed by the reader when the user does things such as click with a mouse on specific area or
    ''' press a hot key to trigger certain action. These actions are similar to how JavaScripts are run.
    ''' No matter if Javascripts are used or not, these types of mouse or keyboard triggered events are always called
    ''' Additional Actions by Adobe.
    ''' </p>
    ''' </remarks>
    ''' <example>
    ''' <code>
    ''' ' Enable visibility field based on check box
    ''' Dim mgr As New PDFDocument("ApplicationForm.pdf")
    ''' 
    ''' ' Get the fields
    ''' Dim deliverByMail As PDFTextBoxField = mgr.Fields.Item("DeliverByMailAddress")
    ''' Dim deliverByHand As PDFTextBoxField = mgr.Fields.Item("DeliverByHandAddress")
    ''' Dim btnDeliverByMail As PDFCheckBoxField = mgr.Fields.Item("DeliverByMail")
    ''' Dim btnDeliverByHand As PDFCheckBoxField = mgr.Fields.Item("DeliverByHand")
    ''' 
    ''' ' Add "Mouse Up" actions
    ''' btnDeliverByMail.Actions.MouseUp = New PDFJavaScriptAction("this.getField(""DeliverByMailAddress"").display = 0;this.getField(""DeliverByHandAddress"").display = 1;")
    ''' btnDeliverByHand.Actions.MouseUp = New PDFJavaScriptAction("this.getField(""DeliverByMailAddress"").display = 1;this.getField(""DeliverByHandAddress"").display = 0;")
    ''' </code>
    ''' </example>
    <ComVisible(True)> _
    Public Class PDFFieldActions
        Inherits PDFObject

        '// Private fields
        Private field As PDFField

        Private doc As PDFDocument
        ''' <summary>
        ''' These six widget-level actions are kept here only for the getters. Their setters copy
        ''' them to the widgets, and this object never writes them.
        ''' </summary>
        Private mouseEnterAction As PDFAction
        Private mouseExitAction As PDFAction
        Private mouseDownAction As PDFAction
        Private mouseUpAction As PDFAction
        Private focusAction As PDFAction
        Private blurAction As PDFAction

        ''' <summary>
        ''' These four are written by this object as the /K, /F, /V and /C entries.
        ''' </summary>
        Private keyPressed As PDFJavaScriptAction
        Private formatAction As PDFJavaScriptAction
        Private validateAction As PDFJavaScriptAction
        Private calculateAction As PDFJavaScriptAction


        '// Constructors / Destructors
        Friend Sub New(ByVal [field] As PDFField)
            Me.field = [field]
        End Sub


        '// Public properties
        ''' <summary>
        ''' Gets or sets the Document.
        ''' </summary>
        Public Property Document() As PDFDocument
            Get
                Return doc
            End Get
            Set(ByVal value As PDFDocument)
                doc = value
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the cursor enters the widget annotation's active area.
        ''' </summary>
        ''' <remarks>
        ''' The mouse enter action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property MouseEnter() As PDFAction
            Get
                Return mouseEnterAction
            End Get
            Set(ByVal value As PDFAction)
                mouseEnterAction = value
                Dim i As Integer
                ' Only widgets among the kids at the time of the set receive the action, and
                ' setting Nothing clears it on them. Subfields are skipped, and widgets attached
                ' later get nothing. The other mouse and focus setters behave the same way.
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.MouseEnter = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the cursor exits the widget annotation's active area.
        ''' </summary>
        ''' <remarks>
        ''' The mouse exit action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property MouseExit() As PDFAction
            Get
                Return mouseExitAction
            End Get
            Set(ByVal value As PDFAction)
                mouseExitAction = value
                Dim i As Integer
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.MouseExit = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the mouse button is pressed inside the widget annotation's active area.
        ''' </summary>
        ''' <remarks>
        ''' The mouse down action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property MouseDown() As PDFAction
            Get
                Return mouseDownAction
            End Get
            Set(ByVal value As PDFAction)
                mouseDownAction = value
                Dim i As Integer
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.MouseDown = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the mouse button is released inside the widget annotation's active area.
        ''' </summary>
        ''' <remarks>
        ''' The mouse up action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property MouseUp() As PDFAction
            Get
                Return mouseUpAction
            End Get
            Set(ByVal value As PDFAction)
                mouseUpAction = value
                Dim i As Integer
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.MouseUp = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the widget annotation receives the input focus.
        ''' </summary>
        ''' <remarks>
        ''' The focus action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property Focus() As PDFAction
            Get
                Return focusAction
            End Get
            Set(ByVal value As PDFAction)
                focusAction = value
                Dim i As Integer
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.Focus = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' An action to be performed when the widget annotation loses the input focus.
        ''' </summary>
        ''' <remarks>
        ''' The blur action will be applied to all widget annotations of the field.
        ''' </remarks>
        Public Property Blur() As PDFAction
            Get
                Return blurAction
            End Get
            Set(ByVal value As PDFAction)
                blurAction = value
                Dim i As Integer
                For i = 0 To field.Kids.Count - 1
                    Dim widget As PDFWidgetAnnotation = TryCast(field.Kids.Item(i), PDFWidgetAnnotation)
                    If Not (widget Is Nothing) Then
                        widget.Actions.Blur = value
                    End If
                Next i
            End Set
        End Property

        ''' <summary>
        ''' A JavaScript action to be performed when the user types a keystroke into a text field.
        ''' </summary>
        ''' <example>
        ''' <code>
        ''' ' The following keystroke action allows to enter only digits in textfield
        ''' Dim keystrokeAction As String = "event.value = event.value.replace(/[^0-9]/,'');"
        ''' document.Fields.Item("Zip").Actions.KeyPress = New PDFJavaScriptAction(keystrokeAction)
        ''' </code>
        ''' </example>
        Public Property KeyPress() As PDFJavaScriptAction
            Get
                Return keyPressed
            End Get
            Set(ByVal value As PDFJavaScriptAction)
                keyPressed = value
            End Set
        End Property

        ''' <summary>
        ''' A JavaScript action to be performed before the field is formatted to display its current value.
        ''' </summary>
        ''' <example>
        ''' <code>
        ''' Dim formatScript As String = "AFDate_FormatEx('mm/dd/yyyy');"
        ''' document.Fields.Item("myDate").Actions.Format = New PDFJavaScriptAction(formatScript)
        ''' </code>
        ''' </example>
        Public Property Format() As PDFJavaScriptAction
            Get
                Return formatAction
            End Get
            Set(ByVal value As PDFJavaScriptAction)
                formatAction = value
            End Set
        End Property

        ''' <summary>
        ''' A JavaScript action to be performed when the field's value is changed.
        ''' </summary>
        Public Property Validate() As PDFJavaScriptAction
            Get
                Return validateAction
            End Get
            Set(ByVal value As PDFJavaScriptAction)
                validateAction = value
            End Set
        End Property

        ''' <summary>
        ''' A JavaScript action to be performed to recalculate the value of this field when that of another field changes.
        ''' </summary>
        ''' <example>
        ''' <code>
        ''' document.Fields.Item("TotalDue").Actions.Calculate = _
        '''     New PDFJavaScriptAction("var f1 = this.getField(""text1"");" _
        '''     &amp; "var f2 = this.getField(""text2"");" _
        '''     &amp; "var fresult = this.getField(""text3"");" _
        '''     &amp; "fresult.value = f1.value + f2.value;")
        ''' </code>
        ''' </example>
        ''' <remarks>
        ''' When a Calculate action is set and the CalcOrderIndex of the field is not bigger than 0, the CalcOrderIndex is set to 1.
        ''' </remarks>
        Public Property Calculate() As PDFJavaScriptAction
            Get
                Return calculateAction
            End Get
            Set(ByVal value As PDFJavaScriptAction)
                calculateAction = value
                ' A calculated field gets a calc order of at least 1, while an index already above
                ' 0 is kept, for example 4 stays 4. Clearing the action leaves the index as it is.
                If Not (calculateAction Is Nothing) AndAlso (field.CalcOrderIndex <= 0) Then
                    field.CalcOrderIndex = 1
                End If
            End Set
        End Property


        '// Friend properties
        Friend ReadOnly Property IsEmpty() As Boolean
            Get
                ' Only the four JavaScript actions count, since the mouse and focus actions are
                ' held by the widgets.
                Return (keyPressed Is Nothing AndAlso formatAction Is Nothing AndAlso validateAction Is Nothing AndAlso calculateAction Is Nothing)
            End Get
        End Property

        '// Friend methods
        Friend Overrides Sub WriteToStream(ByVal pdfStream As System.IO.Stream, ByRef lengthOfBytesWritten As Integer)
            ' The actions are written before the dictionary that refers to them, each with this
            ' object's document set first.
            If Not (keyPressed Is Nothing) Then
                keyPressed.Document = doc
                keyPressed.Save(pdfStream, lengthOfBytesWritten)
            End If

            If Not (formatAction Is Nothing) Then
                formatAction.Document = doc
                formatAction.Save(pdfStream, lengthOfBytesWritten)
            End If

            If Not (validateAction Is Nothing) Then
                validateAction.Document = doc
                validateAction.Save(pdfStream, lengthOfBytesWritten)
            End If

            If Not (calculateAction Is Nothing) Then
                calculateAction.Document = doc
                calculateAction.Save(pdfStream, lengthOfBytesWritten)
            End If

            Dim builder As New System.Text.StringBuilder()
            MyBase.WriteToStream(pdfStream, lengthOfBytesWritten)
            ' Entries are indirect references of the form "n 0 R", so every action's ObjectID must
            ' already be assigned through AssignObjectID. K, F, V and C are the PDF
            ' additional-actions keys for keystroke, format, validate and calculate.
            builder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<", Me.objectID)
            If Not (keyPressed Is Nothing) Then builder.AppendFormat("/K {0} 0 R ", keyPressed.ObjectID)
            If Not (formatAction Is Nothing) Then builder.AppendFormat("/F {0} 0 R ", formatAction.ObjectID)
            If Not (validateAction Is Nothing) Then builder.AppendFormat("/V {0} 0 R ", validateAction.ObjectID)
            If Not (calculateAction Is Nothing) Then builder.AppendFormat("/C {0} 0 R ", calculateAction.ObjectID)
            builder.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            WriteStringToStream(pdfStream, builder.ToString())
        End Sub

        Friend Overrides Sub WriteToStream(ByVal pdfStream As System.IO.Stream)
            If Not (keyPressed Is Nothing) Then keyPressed.SetPositionInFile(pdfStream)
            If Not (formatAction Is Nothing) Then formatAction.SetPositionInFile(pdfStream)
            If Not (validateAction Is Nothing) Then validateAction.SetPositionInFile(pdfStream)
            If Not (calculateAction Is Nothing) Then calculateAction.SetPositionInFile(pdfStream)
            MyBase.WriteToStream(pdfStream)
        End Sub

        ''' <summary>
        ''' The actions are numbered first, in the same K, F, V, C order, and then this object.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not (keyPressed Is Nothing) Then keyPressed.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not (formatAction Is Nothing) Then formatAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not (validateAction Is Nothing) Then validateAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not (calculateAction Is Nothing) Then calculateAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Keeps this dictionary from being written twice in one save session when it is
            ' reached more than once.
            If IsSaved(doc.GetSaveSessionID()) Then Return
            If Not (keyPressed Is Nothing) Then keyPressed.SaveObject(doc, pdfStream)
            If Not (formatAction Is Nothing) Then formatAction.SaveObject(doc, pdfStream)
            If Not (validateAction Is Nothing) Then validateAction.SaveObject(doc, pdfStream)
            If Not (calculateAction Is Nothing) Then calculateAction.SaveObject(doc, pdfStream)
            MyBase.SaveObject(doc, pdfStream)

            Dim builder As New System.Text.StringBuilder()
            builder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<", Me.objectID)
            If Not (keyPressed Is Nothing) Then builder.AppendFormat("/K {0} 0 R ", keyPressed.ObjectID)
            If Not (formatAction Is Nothing) Then builder.AppendFormat("/F {0} 0 R ", formatAction.ObjectID)
            If Not (validateAction Is Nothing) Then builder.AppendFormat("/V {0} 0 R ", validateAction.ObjectID)
            If Not (calculateAction Is Nothing) Then builder.AppendFormat("/C {0} 0 R ", calculateAction.ObjectID)
            builder.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            ' The byte length of the dictionary is measured from the stream position around the
            ' write and recorded for this object ID.
            Dim startOffset As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, builder)
            Dim endOffset As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.objectID, endOffset - startOffset)
        End Sub

    End Class


    ''' <summary>
    ''' Represents the border of the form field.
    ''' </summary>
    ''' <example>
    ''' <code>
    ''' Dim color As New PDFColor(New PDFRGBAColor(255, 255, 255))
    ''' document.Fields.Item("firstname").Style.Border = New PDFFieldBorder(FieldBorderStyle.Solid, 1.4, color)
    ''' </code>
    ''' </example>
    <ComVisible(True)> _
    Public Class PDFFieldBorder

        '// Private fields
        Private borderStyle As FieldBorderStyle = FieldBorderStyle.Solid
        ''' <summary>
        ''' Defaults are solid style, width 1 and no color.
        ''' </summary>
        Private borderWidth As Single = 1.0F

        Private borderColor As PDFColor = Nothing


        '// Constructors / Destructors
        Public Sub New()
            '// Use default values
        End Sub

        ''' <summary>
        ''' The constructor stores the width unchecked, so a negative value passed here is kept.
        ''' Only the Width setter clamps it.
        ''' </summary>
        Public Sub New(ByVal borderStyle As FieldBorderStyle, ByVal width As Single, ByVal color As PDFColor)
            Me.borderStyle = borderStyle
            Me.borderWidth = width
            Me.borderColor = color
        End Sub


        '// Public properties
        ''' <summary>
        ''' Gets or sets the border style.
        ''' </summary>
        Public Property Style() As FieldBorderStyle
            Get
                Return Me.borderStyle
            End Get
            Set(ByVal value As FieldBorderStyle)
                Me.borderStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the width of the border.
        ''' </summary>
        Public Property Width() As Single
            Get
                Return Me.borderWidth
            End Get
            Set(ByVal value As Single)
                ' Negative widths become 0, so -2 gives 0 and 1.5 stays 1.5.
                If (value < 0) Then
                    Me.borderWidth = 0
                Else
                    Me.borderWidth = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the value of the PDFColor instance that is used as color for the border.
        ''' </summary>
        Public Property Color() As PDFColor
            Get
                Return Me.borderColor
            End Get
            Set(ByVal value As PDFColor)
                Me.borderColor = value
            End Set
        End Property
    End Class
End Namespace
