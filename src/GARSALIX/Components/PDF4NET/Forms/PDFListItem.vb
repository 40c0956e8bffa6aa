Imports System
Imports System.Drawing
Imports GARSALIX.Components.PDF4NET.Forms
Imports System.Collections
Imports GARSALIX.Components.PDF4NET.Forms.XFA

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET.Forms
	''' <summary>
	''' Specifies a list item for a <see cref="PDFListField" /> or <see cref="PDFComboField" /> .
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFListItem
		''' <summary>
		''' Create a new list item with the specified name and value.
		''' </summary>
		''' <param name="itemName">The name of the item.</param>
		''' <param name="itemValue">The value of the item.</param>
		Public Sub New(ByVal itemName As String, ByVal itemValue As String)
			' A null export value is rejected here, but a null name is accepted and stored as an
			' empty string, so Name never returns Nothing.
			If itemValue Is Nothing Then
				Throw New ArgumentNullException("Item value can not be null.")
			End If

			Me.m_itemName = If(itemName Is Nothing, "", itemName)
			Me.m_itemValue = itemValue
		End Sub

		''' <summary>
		''' Create a new list item with the specified name and value.
		''' </summary>
		''' <param name="itemName">The name of the item.</param>
		''' <param name="itemValue">The value of the item.</param>
		''' <returns>Return a new list item with the specified name and value.</returns>
		Public Shared Function Create(ByVal itemName As String, ByVal itemValue As String) As PDFListItem
			Return New PDFListItem(itemName, itemValue)
		End Function

		Private m_itemName As String
		''' <summary>
		''' Gets or sets a value representing the name of the item.
		''' </summary>
		Public Property Name() As String
			Get
				Return Me.m_itemName
			End Get
			Set(ByVal value As String)
				Me.m_itemName = If(value Is Nothing, "", value)
			End Set
		End Property


		Private m_itemValue As String
		''' <summary>
		''' Gets or sets a value representing the export value of the item.
		''' </summary>
		Public Property Value() As String
			Get
				Return Me.m_itemValue
			End Get
			Set(ByVal value As String)
				' The setter throws PDFException, while the constructor throws
				' ArgumentNullException for the same null value, so callers must catch both types.
				If value Is Nothing Then
					Throw New PDFException("Item value can not be null.")
				End If

				Me.m_itemValue = value
			End Set
		End Property

	End Class

	''' <summary>
	''' Represents a read-only list of list items.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public NotInheritable Class PDFListItemCollection
		Inherits PDFObject
		Implements IEnumerator, IEnumerable

		''' <summary>
		''' The owning field is kept so that Insert and RemoveAt can find the matching XFA field
		''' through its Name.
		''' </summary>
		Friend Sub New(ByVal listField As PDFListField)
			Me.m_listField = listField
		End Sub

		' Public Properties 

		''' <summary>
		''' Gets the number of elements contained in the <see cref="PDFListItemCollection" />.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.m_items.Count
			End Get
		End Property

		''' <summary>
		''' Gets the element with the specified index in the collection.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As PDFListItem
			Get
				If index < 0 OrElse index >= Me.m_items.Count Then
					Throw New ArgumentOutOfRangeException("Index", index, "The index is out of range.")
				End If
				Return DirectCast(Me.m_items(index), PDFListItem)
			End Get
		End Property

		' Public Methods 

		''' <summary>
		''' Gets the current element of the collection.
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				' Valid only after MoveNext has returned True. At -1, ArrayList throws
				' ArgumentOutOfRangeException.
				Return Me.m_items(indexCount)
			End Get
		End Property

		''' <summary>
		''' Advances the enumerator to the next element of the collection.
		''' </summary>
		''' <returns><b>True</b> if the enumerator was successfully advanced to the next element; <b>false</b> if the enumerator has passed the end of the collection.</returns>
		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			' On reaching the end, the cursor is reset to -1, so the next For Each starts from the
			' first item without calling Reset.
			indexCount += 1
			If indexCount >= Me.m_items.Count Then
				Reset()
				Return False
			Else
				Return True
			End If
		End Function

		''' <summary>
		''' Sets the enumerator to its initial position, which is before the first element in the collection.
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			indexCount = -1
		End Sub

		''' <summary>
		''' Gets the current list item collection.
		''' </summary>
		''' <returns>Return the current list item collection.</returns>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Me.m_items.ToArray().GetEnumerator()
		End Function

		''' <summary>
		''' Add a new list item to the list.
		''' </summary>
		''' <param name="item">The item to be added.</param>
		Public Sub Add(ByVal item As PDFListItem)
			Insert(Me.m_items.Count, item)
		End Sub

		''' <summary>
		''' Inserts a new list item to the list at the specified index.
		''' </summary>
		''' <param name="index">The index at which to be inserted the item.</param>
		''' <param name="item">The item to be inserted.</param>
		Public Sub Insert(ByVal index As Integer, ByVal item As PDFListItem)
			' The local list is updated first. An index below 0 or above Count makes ArrayList
			' throw before the XFA data is touched. An index equal to Count appends, which is how
			' Add works.
			Me.m_items.Insert(index, item)

			' The XFA list is mirrored only when the field has a document, that document's XFA
			' form returns data, and the field's own flag is False. Otherwise only the local list
			' changes.
			If DirectCast(m_listField, PDFField).Document IsNot Nothing AndAlso DirectCast(m_listField, PDFField).Document.XFAForm.Dataset IsNot Nothing AndAlso Not DirectCast(m_listField, PDFField).UpdateInProgress Then
				Dim field As XFAField = DirectCast(m_listField, PDFField).Document.XFAForm.GetIndexedField(m_listField.Name)
				If TypeOf field Is XFAChoiceListField Then
					Dim choiceField As XFAChoiceListField = DirectCast(field, XFAChoiceListField)
					Dim newItem As XFAListItem = New XFAListItem(item.Name, item.Value)
					' The insert is bracketed by this call with True and then False. Keep any
					' further XFA list edits inside that pair.
					DirectCast(choiceField, XFAField).IsUpdateInProgress = True
					choiceField.Items.Insert(index, newItem)
					DirectCast(choiceField, XFAField).IsUpdateInProgress = False
				End If
			End If
		End Sub

		''' <summary>
		''' Gets the index of the specified item in the collection.
		''' </summary>
		''' <param name="item">An item in the collection.</param>
		''' <returns>Return the index of the item specified if the item is contained in the collection, otherwise return -1.</returns>
		Public Function IndexOf(ByVal item As PDFListItem) As Integer
			Return Me.m_items.IndexOf(item)
		End Function

		''' <summary>
		''' Removes the specified item from the collection.
		''' </summary>
		''' <param name="item">An item in the collection.</param>
		Public Sub Remove(ByVal item As PDFListItem)
			Dim index As Integer = IndexOf(item)
			If index <> -1 Then
				RemoveAt(index)
			End If
		End Sub

		''' <summary>
		''' Removes the item at the specified index from the collection.
		''' </summary>
		''' <param name="index">The zero-based index of the item to remove.</param>
		Public Sub RemoveAt(ByVal index As Integer)
			' The item is removed locally first, so an out-of-range index throws before the XFA
			' list is changed.
			Me.m_items.RemoveAt(index)
			' The selection moves down when an earlier item goes, and none is left when the
			' selected item goes, so it never points past the end.
			If index < m_listField._selectedIndex Then
				m_listField._selectedIndex -= 1
			ElseIf index = m_listField._selectedIndex Then
				m_listField._selectedIndex = -1
			End If

			If DirectCast(m_listField, PDFField).Document IsNot Nothing AndAlso DirectCast(m_listField, PDFField).Document.XFAForm.Dataset IsNot Nothing AndAlso Not DirectCast(m_listField, PDFField).UpdateInProgress Then
				Dim field As XFAField = DirectCast(m_listField, PDFField).Document.XFAForm.GetIndexedField(m_listField.Name)
				If TypeOf field Is XFAChoiceListField Then
					Dim choiceField As XFAChoiceListField = DirectCast(field, XFAChoiceListField)
					' Same True/False bracket as in Insert, around the removal at the same index.
					DirectCast(choiceField, XFAField).IsUpdateInProgress = True
					choiceField.Items.RemoveAt(index)
					DirectCast(choiceField, XFAField).IsUpdateInProgress = False
				End If
			End If
		End Sub

		' Fields 

		Private m_listField As PDFListField

		Private indexCount As Integer = -1

		''' <summary>
		''' Positions in this list are expected to match the positions in the XFA choice list,
		''' because Insert and RemoveAt pass the same index to both lists.
		''' </summary>
		Private m_items As New ArrayList()
	End Class

	'''<summary>
	'''Represents an appearance for a pushbutton field.
	'''</summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFPushbuttonAppearance
		Inherits PDFFieldAppearance

		' Constructors 

		Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
			' The parameterless constructor runs first, so the caption, layout and size defaults
			' are in place before the widget is bound and its alignment is set to center.
			Me.New()
			Me._widgetAnnotation = widgetAnnotation
			' set default text alignment to center
			widgetAnnotation.Field.Align = FieldTextAlign.Center
			widgetAnnotation.TextAlign = FieldTextAlign.Center
		End Sub

		Public Sub New()
			m_caption = ""
			' A new appearance draws only its caption until IconLayout is changed.
			m_layoutMode = IconLayoutMode.NoIcon
			m_iconSize = New SizeF(0.0F, 0.0F)
			m_regenerateCanvas = True
		End Sub

		' Public Properties 

		Private m_caption As String
		''' <summary>
		''' Gets or sets the text displayed on the pushbutton.
		''' </summary>
		Public Property Caption() As String
			Get
				Return Me.m_caption
			End Get
			Set(ByVal value As String)
				Me.m_caption = If(value Is Nothing, "", value)
			End Set
		End Property

		Private m_regenerateCanvas As Boolean
		Friend Property RegenerateCanvas() As Boolean
			Get
				Return Me.m_regenerateCanvas
			End Get
			Set(ByVal value As Boolean)
				Me.m_regenerateCanvas = value
			End Set
		End Property

		Private m_iconImage As Shapes.PDFFormXObject
		''' <summary>
		''' Gets or sets the icon displayed on the pushbutton.
		''' </summary>
		Public Property Icon() As Shapes.PDFFormXObject
			Get
				Return Me.m_iconImage
			End Get
			Set(ByVal value As Shapes.PDFFormXObject)
				' Each assignment resets IconSize to the XObject's own width and height, so set
				' IconSize after Icon. Nothing resets the size to 0 by 0, which the layout treats
				' as "fill the padded area".
				Me.m_iconImage = value
				If Me.m_iconImage IsNot Nothing Then
					Dim formSize As SizeF = New SizeF(Me.m_iconImage.Width, Me.m_iconImage.Height)
					Me.m_iconSize = formSize


				Else
					Me.m_iconSize = New SizeF(0.0F, 0.0F)
				End If
			End Set
		End Property

		''' <summary>
		''' True when the appearance shows something, a caption or an icon; the widget writes /AP
		''' only then.
		''' </summary>
		Friend ReadOnly Property HasAppearanceDictionary() As Boolean
			Get
				Return Me.m_caption.Length > 0 OrElse Me.m_iconImage IsNot Nothing
			End Get
		End Property

		Private m_iconSize As SizeF
		''' <summary>
		''' Gets or sets the size of the icon. The value must be less or equal to the bounding box of the pushbutton.
		''' </summary>
		Public Property IconSize() As SizeF
			Get
				Return Me.m_iconSize
			End Get
			Set(ByVal value As SizeF)
				Me.m_iconSize = value
			End Set
		End Property

		Private m_layoutMode As IconLayoutMode
		''' <summary>
		''' Gets or sets how text and the icon should be displayed on the pushbutton. 
		''' If only one of the icon and caption is present, the icon fills the pushbutton, and the $value is ignored.
		''' </summary>
		Public Property IconLayout() As IconLayoutMode
			Get
				Return Me.m_layoutMode
			End Get
			Set(ByVal value As IconLayoutMode)
				Me.m_layoutMode = value
			End Set
		End Property


		' Friend Methods 

		Friend Overrides Sub _SaveObjectInStream(ByVal contentsOffset As System.IO.Stream, ByRef num As Integer)
			' An icon without an imported object is written with the widget's document set as its
			' owner just for this call. The owner is restored to Nothing afterwards, so the next
			' save starts from the same state.
			If Me.m_iconImage IsNot Nothing AndAlso Me.m_iconImage.XObject.ImportedContent Is Nothing Then
				' Set owner document of form XObject
				Me.m_iconImage.XObject.Document = Me._widgetAnnotation.Page.Document
				Me.m_iconImage.XObject._SaveObjectInStream(contentsOffset, num)
				Me.m_iconImage.XObject.Document = Nothing
			End If
			' These four overrides use the same icon condition. Keep them identical, so that an
			' icon which receives an object ID is also written and saved. The icon is always
			' handled before the base appearance.
			MyBase._SaveObjectInStream(contentsOffset, num)
		End Sub

		Friend Overrides Sub _SaveXReference(ByVal e As System.IO.Stream)
			If Me.m_iconImage IsNot Nothing AndAlso Me.m_iconImage.XObject.ImportedContent Is Nothing Then
				Me.m_iconImage.XObject._SaveXReference(e)
			End If
			MyBase._SaveXReference(e)
		End Sub

		' Protected Methods 

		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If Me.m_iconImage IsNot Nothing AndAlso Me.m_iconImage.XObject.ImportedContent Is Nothing Then
				Me.m_iconImage.XObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)

			If Me.m_iconImage IsNot Nothing AndAlso Me.m_iconImage.XObject.ImportedContent Is Nothing Then
				Me.m_iconImage.XObject.SaveObject(doc, pdfStream)
			End If
			MyBase.SaveObject(doc, pdfStream)
		End Sub
	End Class

	''' <summary>
	''' Represents a pushbutton field.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFPushbuttonField
		Inherits PDFField

		' Public Constructors 

		Public Sub New(ByVal name As String)
			MyBase.New(name)
			Me.[readOnly] = False
			Me.required = False
			Me._value = Nothing
			Me.activeAnnotationIndex = 0
			Me.fieldType = "/Btn"
			Me.m_highlightMode = GARSALIX.Components.PDF4NET.Forms.HighlightMode.Invert

			' A pushbutton starts with exactly one widget. Its appearance list holds normal at 0,
			' rollover at 1 and down at 2.
			Dim annot As New PDFWidgetAnnotation(Me)
			Me.kids.Add(annot)

			' Add appearance
			Dim pdfAppearance As New PDFPushbuttonAppearance(annot)
			annot.Appearances.Add(pdfAppearance)
			' The two Nothing placeholders make indices 1 and 2 exist, so the Rollover and Down
			' setters can assign by index instead of failing on a list of Count 1.
			annot.Appearances.Add(Nothing)
			annot.Appearances.Add(Nothing)
		End Sub

		' Public Properties 

		''' <summary>
		''' Gets the appearance of the field when it is in normal state.
		''' </summary>
		Public ReadOnly Property NormalAppearance() As PDFPushbuttonAppearance
			Get
				' All three appearance properties read the widget at activeAnnotationIndex, not
				' necessarily the first kid.
				Dim annotation As PDFWidgetAnnotation = DirectCast(Me.kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
				Return DirectCast(annotation.Appearances(0), PDFPushbuttonAppearance)
			End Get
		End Property

		''' <summary>
		''' Gets or sets the appearance of the field when the mouse is rolled over it. The default value is <b>null</b>.
		''' </summary>
		Public Property RolloverAppearance() As PDFPushbuttonAppearance
			Get
				Dim annotation As PDFWidgetAnnotation = DirectCast(Me.kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
				Return DirectCast(annotation.Appearances(1), PDFPushbuttonAppearance)
			End Get

			Set(ByVal value As PDFPushbuttonAppearance)
				Dim annotation As PDFWidgetAnnotation = DirectCast(Me.kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
				' The value must not be Nothing, because a method is called on it before it is
				' stored.
				value.WidgetAnnotation = annotation
				annotation.Appearances(1) = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the appearance of the field when it is in the down state (being clicked). The default value is <b>null</b>.
		''' </summary>
		Public Property DownAppearance() As PDFPushbuttonAppearance
			Get
				Dim annotation As PDFWidgetAnnotation = DirectCast(Me.kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
				Return DirectCast(annotation.Appearances(2), PDFPushbuttonAppearance)
			End Get

			Set(ByVal value As PDFPushbuttonAppearance)
				Dim annotation As PDFWidgetAnnotation = DirectCast(Me.kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
				value.WidgetAnnotation = annotation
				annotation.Appearances(2) = value
			End Set
		End Property

		Protected m_highlightMode As HighlightMode
		''' <summary>
		''' Gets or sets the highlighting mode to be used when the mouse button is pressed or held down on the field. The default value is <see cref="Forms.HighlightMode.Invert">HighlightMode.Invert</see>.
		''' </summary>
		Public Property HighlightMode() As HighlightMode
			Get
				Return Me.m_highlightMode
			End Get
			Set(ByVal value As HighlightMode)
				Me.m_highlightMode = value
			End Set
		End Property

		' Private Properties 

		Private Property ButtonValue() As String
			Get
				Return Me._value
			End Get
			Set(ByVal value As String)
				Me._value = value
			End Set
		End Property


		' Friend Methods 

		Friend Overrides Function Clone() As PDFField
			' Only the listed field-level properties and four actions are copied. The clone keeps
			' the default appearances from its own constructor, not this field's captions or
			' icons.
			Dim pbField As New PDFPushbuttonField(Me.name)

			' Set properties
			DirectCast(pbField, PDFField).Kids.Clear()

			pbField.Align = Me.align
			pbField.HighlightMode = Me.m_highlightMode
			pbField.MappingName = Me.mappingName
			pbField.NoExport = Me.noExport
			pbField.[ReadOnly] = Me.[readOnly]
			pbField.Required = Me.required
			pbField.Tooltip = Me.tooltip

			pbField.Actions.Calculate = Me.Actions.Calculate
			pbField.Actions.Validate = Me.Actions.Validate
			pbField.Actions.Format = Me.Actions.Format
			pbField.Actions.KeyPress = Me.Actions.KeyPress

			Return pbField
		End Function

		''' <summary>
		''' The bits are distinct, so adding them equals OR-ing them: ReadOnly 1, Required 2,
		''' NoExport 4, Pushbutton 65536. For example, read-only plus required gives 1 + 2 + 65536 =
		''' 65539.
		''' </summary>
		Protected Overrides Function GetFieldFlags() As Long
			Dim num As Long = 0
			If Me.[readOnly] Then
				num += 1L
			End If
			If Me.required Then
				num += 2L
			End If
			If Me.noExport Then
				num += 4L
			End If

			' Set pushbutton flag
			num += 65536L
			Return num
		End Function

		Friend Overrides Sub PrepareAppearances(ByVal fromXFA As Boolean)
			For i As Integer = 0 To Me.kids.Count - 1
				' Update normal appearance 
				If TypeOf Me.kids(i) Is PDFWidgetAnnotation Then
					Dim defaultState As PDFWidgetAnnotation = DirectCast(Me.kids(i), PDFWidgetAnnotation)
					Dim buttonApp As PDFPushbuttonAppearance = DirectCast(defaultState.Appearances(0), PDFPushbuttonAppearance)
					' The document is refreshed from each appearance's page, because
					' UpdatePushbuttonAppearance reads it for the XFA check.
					Me.document = buttonApp.WidgetAnnotation.Page.Document


					' The canvas size is copied from the appearance before drawing, so the layout
					' uses the current widget size.
					buttonApp.FormXObject.Width = buttonApp.Width
					buttonApp.FormXObject.Height = buttonApp.Height

					UpdatePushbuttonAppearance(buttonApp, fromXFA)
					buttonApp.FormXObject.Document = Me.document
					buttonApp.Canvas.CacheFont(buttonApp.Font)

					' Rollover and down appearances are regenerated only in Push mode. In other
					' modes they keep whatever they already contain.
					If Me.m_highlightMode = GARSALIX.Components.PDF4NET.Forms.HighlightMode.Push Then
						' Update rollover and down appearance
						For j As Integer = 1 To defaultState.Appearances.Count - 1
							buttonApp = DirectCast(defaultState.Appearances(j), PDFPushbuttonAppearance)
							' Unset rollover or down slots remain Nothing from the constructor and
							' are skipped.
							If buttonApp Is Nothing Then
								Continue For
							End If

							Me.document = buttonApp.WidgetAnnotation.Page.Document

							buttonApp.FormXObject.Width = buttonApp.Width
							buttonApp.FormXObject.Height = buttonApp.Height

							UpdatePushbuttonAppearance(buttonApp, fromXFA)
							buttonApp.FormXObject.Document = Me.document
							buttonApp.Canvas.CacheFont(buttonApp.Font)
						Next
					End If
				End If
			Next
		End Sub

		' Private Methods 

		Private Sub UpdatePushbuttonAppearance(ByVal pbAppearance As PDFPushbuttonAppearance, ByVal fromXFA As Boolean)
			' Check XFA data
			If fromXFA AndAlso Me.document IsNot Nothing AndAlso Me.document.XFAForm.Dataset IsNot Nothing Then
				' When an XFA image field matches by name, the image replaces all drawing below.
				' This also ignores OverrideExistingAppearance.
				Dim field As XFAField = Me.document.XFAForm.GetIndexedField(Me.name)
				Dim xfaImageField As XFAImageEditField = TryCast(field, XFAImageEditField)
				If xfaImageField IsNot Nothing Then
					UpdatePushbuttonAppearance(pbAppearance, xfaImageField)
					Return
				End If
			End If

			' With OverrideExistingAppearance False, the existing appearance stream is kept
			' untouched.
			If Not pbAppearance.OverrideExistingAppearance Then
				Return
			End If

			' Clear existing canvas and fonts
			pbAppearance.FormXObject.Canvas.Prepare(Me.document)
			' The content and fonts are cleared first, so that repeated updates do not stack
			' drawings on the canvas.

			' Adjust coordinate system
			Dim pageRotation As Integer = 0

			' Page rotation is taken only from imported pages. Pages created in code use 0.
			If TypeOf pbAppearance.WidgetAnnotation.Page Is PDFFile.PDFImportedPage Then
				pageRotation = DirectCast(pbAppearance.WidgetAnnotation.Page, PDFFile.PDFImportedPage).RotationDegree
			End If

			Dim bounds As SizeF = Me.AdjustAppearanceCoordinateSystem(pbAppearance, pageRotation)

			' Calculate caption bounds
			Dim paddingLeft As Single = 0.0F
			Dim paddingRight As Single = 0.0F
			Dim paddingTop As Single = 0.0F
			Dim paddingBottom As Single = 0.0F

			Me.DrawFieldBackground(pbAppearance, bounds, paddingLeft, paddingRight, paddingTop, paddingBottom)

			' Create default appearance string
			Dim brush As PDFBrush = Nothing
			Dim alignX As Shapes.TextAlign = Shapes.TextAlign.TopLeft

			Dim appearanceString As String = Me.CreateDefaultAppearanceString(pbAppearance, brush, alignX)
			FitAutoFontSize(pbAppearance, pbAppearance.Caption, bounds.Width, bounds.Height, False)
			appearanceString = GetContentAppearanceString(pbAppearance, appearanceString)

			' Check icon state
			If pbAppearance.IconLayout = IconLayoutMode.NoIcon Then

				' Draw text 
				BeginFieldText(pbAppearance.Canvas, bounds.Height)
				pbAppearance.Canvas.DrawText(pbAppearance.Caption, pbAppearance.Font, brush, alignX, pbAppearance.Width, pbAppearance.Height, 0.0F, paddingLeft, paddingRight, paddingTop, paddingBottom, pbAppearance.Rotation, _
				 pageRotation, appearanceString, False)
				EndFieldText(pbAppearance.Canvas, bounds.Height)
			Else
				' Check if icon is present
				If pbAppearance.Icon IsNot Nothing Then
					' This branch is reached only with an icon. With an icon layout set and no
					' icon, neither the icon nor the caption is drawn.
					Dim textExists As Boolean = True
					Dim imageX As Single = 0.0F
					Dim imageY As Single = 0.0F
					' The icon defaults to the padded area, and each IconSize component above 0
					' overrides it separately. A 100 by 40 button with padding 2 on every side and
					' IconSize 0 by 0 gives a 96 by 36 icon.
					Dim imageWidth As Single = pbAppearance.Width - paddingLeft - paddingRight
					Dim imageHeight As Single = pbAppearance.Height - paddingTop - paddingBottom
					If pbAppearance.IconSize.Width > 0.0F Then
						imageWidth = pbAppearance.IconSize.Width
					End If
					If pbAppearance.IconSize.Height > 0.0F Then
						imageHeight = pbAppearance.IconSize.Height
					End If

					Dim textWidth As Single = pbAppearance.Width
					Dim textHeight As Single = pbAppearance.Height
					Dim offsetX As Single = 0.0F

					If pbAppearance.IconLayout = IconLayoutMode.IconOnly OrElse pbAppearance.IconLayout = IconLayoutMode.IconOverlay Then
						If pbAppearance.IconLayout = IconLayoutMode.IconOnly Then
							textExists = False
						End If
						' center icon
						imageX = (pbAppearance.Width - paddingLeft - paddingRight - imageWidth) / 2.0F + paddingLeft
						imageY = (pbAppearance.Height - paddingTop - paddingBottom - imageHeight) / 2.0F + paddingTop
					End If

					If pbAppearance.IconLayout = IconLayoutMode.IconTop Then
						' The caption band is 1.1 times the font size, for example 11 for a
						' size-10 font.
						textHeight = pbAppearance.Font.Size * 1.1F
						' place image at the center between the top of the annotation rectangle and top of the caption text
						' i.e. the midpoint between these.
						imageX = (pbAppearance.Width - paddingLeft - paddingRight - imageWidth) / 2.0F + paddingLeft
						' The icon is centered in the height that remains after the caption band.
						' With a height of 40, a band of 11, paddings of 2 and an icon height of
						' 20, imageY = (40 - 11 - 2 - 2 - 20) / 2 + 2 = 4.5.
						imageY = (pbAppearance.Height - textHeight - paddingTop - paddingBottom - imageHeight) / 2.0F + paddingTop
						'The text caption is then placed below this image
						paddingTop = 0.0F
					End If

					If pbAppearance.IconLayout = IconLayoutMode.IconBottom Then
						textHeight = pbAppearance.Font.Size * 1.1F
						imageX = (pbAppearance.Width - paddingLeft - paddingRight - imageWidth) / 2.0F + paddingLeft
						' image is placed at the center between the bottom of the annotation rectangle and the baseline of the caption text
						imageY = (pbAppearance.Height - textHeight - paddingTop - paddingBottom - imageHeight) / 2.0F + pbAppearance.Font.Size + paddingTop
						' caption text is placed below the annotation rectangle
						paddingTop = 0.0F
						' With a height of 40 and a font size of 10, paddingBottom becomes 30,
						' which leaves a 10-unit band on the padding-top side for the caption.
						paddingBottom = pbAppearance.Height - pbAppearance.Font.Size
					End If

					If pbAppearance.IconLayout = IconLayoutMode.IconLeft Then
						' The icon and the caption, plus a gap of 2, are centered as one group,
						' and padding is not applied horizontally. With a width of 100, an icon
						' width of 20 and a caption width of 38, strWidth is 40, imageX is 20,
						' offsetX is 42 and textWidth is 58.
						Dim strWidth As Single = pbAppearance.Font.MeasureString(pbAppearance.Caption) + 2.0F
						imageX = (pbAppearance.Width - imageWidth - strWidth) / 2.0F
						imageY = (pbAppearance.Height - paddingTop - paddingBottom - imageHeight) / 2.0F + paddingTop
						offsetX = imageX + imageWidth + 2.0F
						textWidth = pbAppearance.Width - offsetX
					End If

					If pbAppearance.IconLayout = IconLayoutMode.IconRight Then
						Dim strWidth As Single = pbAppearance.Font.MeasureString(pbAppearance.Caption) + 2.0F
						' Mirror of IconLeft with the same numbers: imageX = 20 + 40 + 2 = 62 and
						' textWidth = 60, so the caption ends before the icon.
						imageX = (pbAppearance.Width - imageWidth - strWidth) / 2.0F + strWidth + 2.0F
						imageY = (pbAppearance.Height - paddingTop - paddingBottom - imageHeight) / 2.0F + paddingTop
						textWidth = imageX - 2.0F
					End If

					' The icon is drawn before the caption, so in IconOverlay the caption lies on
					' top of the icon.
					pbAppearance.Canvas.DrawFormXObject(pbAppearance.Icon, imageX, imageY, imageWidth, imageHeight)

					' Draw text 
					If textExists Then
						BeginFieldText(pbAppearance.Canvas, bounds.Height)
						pbAppearance.Canvas.DrawText(pbAppearance.Caption, pbAppearance.Font, brush, alignX, textWidth, textHeight, offsetX, paddingLeft, paddingRight, paddingTop, paddingBottom, pbAppearance.Rotation, _
						 pageRotation, appearanceString, False)
						EndFieldText(pbAppearance.Canvas, bounds.Height)
					End If

				End If
			End If
		End Sub

		Private Sub UpdatePushbuttonAppearance(ByVal pbAppearance As PDFPushbuttonAppearance, ByVal xfaImageField As XFAImageEditField)
			Dim imageData As Byte() = xfaImageField.ImageData
			' With no image data, nothing is drawn and the previous canvas content is kept.
			If imageData IsNot Nothing Then
				' Get image from stream
				Dim stream As New System.IO.MemoryStream(imageData)
				' Any format that Bitmap.FromStream can decode is accepted, and it is re-encoded
				' as JPEG, which drops transparency. Data that is not an image makes FromStream
				' throw.
				Dim bmp As Bitmap = DirectCast(Bitmap.FromStream(stream), Bitmap)
				Dim bmpStream As New System.IO.MemoryStream()
				bmp.Save(bmpStream, System.Drawing.Imaging.ImageFormat.Jpeg)

				' Every aspect mode except Actual is clipped to the button rectangle. Actual may
				' exceed it. The clip is reset under the same condition after drawing, so keep the
				' two checks matching.
				If xfaImageField.ImageAspect <> XFAImageAspect.Actual Then
					Dim clip As New Shapes.PDFRectangle( _
					 CType(Nothing, PDFPen), _
					 CType(Nothing, PDFBrush), _
					 0.0F, _
					 0.0F, _
					 pbAppearance.Width, _
					 pbAppearance.Height, _
					 0.0F _
					 )
					pbAppearance.Canvas.SetClipRegion(clip)
				End If

				' draw image on canvas
				Dim img As Shapes.PDFImage = New Shapes.PDFImage( _
				 bmpStream.ToArray(), _
				 0, _
				 bmp.Width, _
				 bmp.Height, _
				 24, _
				 0.0F, _
				 0.0F, _
				 pbAppearance.Width, _
				 pbAppearance.Height, _
				 0.0F _
				 )
				' KeepBoth is the fallback for every aspect value not tested below.
				img.KeepAspectRatio = GARSALIX.Components.PDF4NET.Graphics.Shapes.KeepAspectRatio.KeepBoth
				If xfaImageField.ImageAspect = XFAImageAspect.None Then
					img.KeepAspectRatio = GARSALIX.Components.PDF4NET.Graphics.Shapes.KeepAspectRatio.KeepNone
				End If
				If xfaImageField.ImageAspect = XFAImageAspect.Actual Then
					Dim h As Single = bmp.HorizontalResolution
					Dim v As Single = bmp.VerticalResolution
					' A resolution of 0 falls back to 96 DPI, which avoids dividing by zero.
					If h = 0 Then
						h = 96
					End If
					If v = 0 Then
						v = 96
					End If
					' Pixels are converted to points at 72 per inch. For example, 192 pixels at 96
					' DPI gives 144 points.
					img.Width = (((72.0F * bmp.Width) / h))
					img.Height = (((72.0F * bmp.Height) / v))
					img.KeepAspectRatio = GARSALIX.Components.PDF4NET.Graphics.Shapes.KeepAspectRatio.KeepNone
				End If
				If xfaImageField.ImageAspect = XFAImageAspect.Width Then
					img.KeepAspectRatio = GARSALIX.Components.PDF4NET.Graphics.Shapes.KeepAspectRatio.KeepWidth
				End If
				If xfaImageField.ImageAspect = XFAImageAspect.Height Then
					img.KeepAspectRatio = GARSALIX.Components.PDF4NET.Graphics.Shapes.KeepAspectRatio.KeepHeight
				End If
				pbAppearance.FormXObject.Canvas.Add(img)
				' The ratio is width over height. For example, a 200 by 100 bitmap gives 2.


				bmpStream.Close()
				bmpStream = Nothing

				bmp.Dispose()

				' The source stream is closed only after the bitmap has been disposed, because
				' GDI+ may read from that stream for as long as the bitmap exists.
				stream.Close()
				stream = Nothing

				imageData = Nothing

				If xfaImageField.ImageAspect <> XFAImageAspect.Actual Then
					pbAppearance.Canvas.ResetClipRegion()
				End If
			End If
		End Sub
	End Class

	''' <summary>
	''' Represents an appearance for a radio button.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFRadioButtonAppearance
		Inherits PDFFieldAppearance

		' Constructors 
		Public Sub New()
			Me.font = New PDFFont(FontFace.ZapfDingbats, 0.0F)
		End Sub

		Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
			' The parameterless constructor runs first, so the ZapfDingbats font is set before the
			' widget is bound and its alignment is set to center.
			Me.New()
			Me._widgetAnnotation = widgetAnnotation
			widgetAnnotation.TextAlign = FieldTextAlign.Center
		End Sub

	End Class

End Namespace
