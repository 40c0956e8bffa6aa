' Models one page of a PDF document (its size, orientation, canvas, fields, annotations, actions,
' template and custom entries) and writes it to a PDF stream. There are two save paths. The
' stream-order path (SavePDFObject, SavePageAndResources) computes references from objID and
' writes the page dictionary and its resource dictionary back to back. The numbered path first
' runs AssignPageObjectIDs and then SavePage, which writes the page, annotations, widgets, links,
' actions, resource dictionary, resources and content streams in a sequence that follows that
' numbering. AssignObjectsToFirstPage walks the same groups of objects again, and ReleaseResources
' ends the page's life by dropping every owned part.
#Region " Imports "

Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Layers
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports PDFImportedShading = pdf4net_symbol00009.PDFImportedShading

#End Region 'Imports

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Represents a PDF page.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDFPage
        Inherits PDFObject

#Region " Constructor "

        ''' <summary>
        ''' Builds a page that has no owner document yet: the canvas, field collection and
        ''' annotation collection are created bound to this page, the logical unit starts as a
        ''' PDFPointLogicalUnit, and ApplyTemplate starts True although no template is set. The size
        ''' stays at the field defaults in portrait. ParentDocument must be set before any save or
        ''' annotation-reference call, because those read ownerDocument directly.
        ''' </summary>
        Public Sub New()
            m_Transition = Nothing
            m_ApplyTemplate = True
            m_Template = Nothing
            m_Number = Nothing
            m_LogicalUnit = New PDFPointLogicalUnit
            m_Canvas = New PDFCanvas(Me)
            m_Fields = New PDFFields(Nothing, Me)
            m_Annotations = New PDFAnnotations(Me)
            rawAnnotations = New ArrayList
            blocksData = New ArrayList
            imagesData = New ArrayList
            m_Background = Nothing
            maxTabOrderIndex = 0
            ' A fresh GUID string per page gives PageGuid a value that does not depend on page
            ' index or object number.
            id = Guid.NewGuid().ToString()
        End Sub

#End Region 'Constructor

#Region " Fields "

        ''' <summary>
        ''' Identity string set once in the constructor and exposed through PageGuid; nothing in
        ''' this class changes it afterwards.
        ''' </summary>
        Protected id As String
        ''' <summary>
        ''' Read and written through LastTabOrderIndex; it starts at zero and this class never
        ''' changes it on its own.
        ''' </summary>
        Protected maxTabOrderIndex As Integer
        ''' <summary>
        ''' Optional extra object tied to the page: when it is not Nothing it is numbered, given the
        ''' first-page ID and written after the content streams; when Nothing it is skipped in all
        ''' three passes.
        ''' </summary>
        Friend converter As PDFBaseObject
        ''' <summary>
        ''' Referenced from the page dictionary only when its SeparationID is non-empty, but
        ''' numbered and saved whenever it is not Nothing; RegisterSeparation replaces it with any
        ''' non-null value.
        ''' </summary>
        Protected separationInfo As PDFFile.PDFSeparationInfo
        Protected m_Background As PDFPageBackground
        ''' <summary>
        ''' PDFBlockData entries listed in the /XObject dictionary under their own names, and
        ''' numbered and written along with the page's other resources.
        ''' </summary>
        Protected blocksData As ArrayList
        ''' <summary>
        ''' PDFImageData entries listed in /XObject with Image_ put before each name; only
        ''' getXObject reads them in this class.
        ''' </summary>
        Protected imagesData As ArrayList
        ''' <summary>
        ''' Imported annotation objects kept in raw form, each referenced by object number in
        ''' /Annots and saved as is. ImportAnnotations moves the ones it can convert into
        ''' m_Annotations. RawAnnotationsList can set it to Nothing, so every reader tests it first.
        ''' </summary>
        Protected rawAnnotations As ArrayList
        Protected m_Annotations As PDFAnnotations
        Dim m_Fields As PDFFields
        Protected resourceDictionaryID As Integer ' ID of Resource Dictionary for this page
        Protected contentStreamObjectID As Integer ' ID of ContentStream object for this page
        Protected m_CloseAction As PDFAction
        Protected m_OpenAction As PDFAction
        Dim m_LogicalUnit As PDFLogicalUnitBase
        Dim m_PageIndex As Integer
        Dim m_Number As PageNumber
        Protected m_ApplyTemplate As Boolean
        Protected m_Template As PDFPageTemplate
        Dim m_Transition As PDFPageTransition
        Protected contentStreamOffset As Long = 0 ' Offset of the page content stream in PDF stream.
        Protected resourcesDictionaryOffset As Long = 0 ' Offset of the page resource dictionary in PDF stream
        Protected ownerDocument As PDFDocument = Nothing ' Owner document
        Protected m_Canvas As PDFCanvas
        ''' <summary>
        ''' Extra page-dictionary entries; only pairs whose key and value are both strings are
        ''' written, each value as an encoded string.
        ''' </summary>
        Protected m_CustomProperties As New Hashtable

#End Region 'Fields

#Region " Properties "

        ''' <summary>
        ''' Stored in portrait terms: Width and Height read the other field when Orientation is not
        ''' Portrait. The defaults 612 by 792 equal the Letter entry of the Size table.
        ''' </summary>
        Protected pageWidth As Single = 612
        Protected pageHeight As Single = 792
        Protected m_Orientation As PageOrientation = PageOrientation.Portrait
        ''' <summary>
        ''' Holds only the last value given to Size. The constructor never sets it, and later
        ''' changes to Width or Height do not update it.
        ''' </summary>
        Protected pageSize As PageSize

        Friend ReadOnly Property PageGuid() As String
            Get
                Return id
            End Get
        End Property

        Friend Property LastTabOrderIndex() As Integer
            Get
                Return maxTabOrderIndex
            End Get
            Set(ByVal Value As Integer)
                maxTabOrderIndex = Value
            End Set
        End Property

        Friend Property ObjectsConverter() As PDFBaseObject
            Get
                Return converter
            End Get
            Set(ByVal Value As PDFBaseObject)
                converter = Value
            End Set
        End Property

        Friend Property PageSeparationInfo() As PDFFile.PDFSeparationInfo
            Get
                Return separationInfo
            End Get
            Set(ByVal Value As PDFFile.PDFSeparationInfo)
                separationInfo = Value
            End Set
        End Property

        Public Property Background() As PDFPageBackground
            Get
                Return m_Background
            End Get
            Set(ByVal Value As PDFPageBackground)
                m_Background = Value
            End Set
        End Property

        Friend ReadOnly Property BlocksDataList() As ArrayList
            Get
                Return blocksData
            End Get
        End Property

        Friend ReadOnly Property ImagesDataList() As ArrayList
            Get
                Return imagesData
            End Get
        End Property

        Public ReadOnly Property CustomProperties() As System.Collections.Hashtable
            Get
                Return m_CustomProperties
            End Get
        End Property

        ''' <summary>
        ''' Replacing the list changes what /Annots lists and what is numbered and saved for the
        ''' page; Nothing is accepted and means no raw annotations.
        ''' </summary>
        Friend Property RawAnnotationsList() As ArrayList
            Get
                Return rawAnnotations
            End Get
            Set(ByVal Value As ArrayList)
                rawAnnotations = Value
            End Set
        End Property

        Public ReadOnly Property Annotations() As PDFAnnotations
            Get
                Return m_Annotations
            End Get
        End Property

        Public ReadOnly Property Fields() As PDFFields
            Get
                Return m_Fields
            End Get
        End Property

        ''' <summary>
        ''' Counts the field collection directly, so it reports False once all fields are removed
        ''' and throws after ReleaseResources has dropped the collection.
        ''' </summary>
        Friend ReadOnly Property HasFields() As Boolean
            Get
                Return m_Fields.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' The action is registered with the owner document only when both the action and the owner
        ''' exist at the moment of setting. An action set before ParentDocument is assigned is
        ''' stored but never registered by this setter, and setting Nothing only clears the field.
        ''' </summary>
        Public Property [CloseAction]() As PDFAction
            Get
                Return m_CloseAction
            End Get
            Set(ByVal Value As PDFAction)
                m_CloseAction = Value
                If Not m_CloseAction Is Nothing AndAlso Not ownerDocument Is Nothing Then
                    ownerDocument.AddAction(m_CloseAction)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same registration rule as CloseAction; this action is written as /O in the page's /AA
        ''' dictionary.
        ''' </summary>
        Public Property [OpenAction]() As PDFAction
            Get
                Return m_OpenAction
            End Get
            Set(ByVal Value As PDFAction)
                m_OpenAction = Value
                If Not m_OpenAction Is Nothing AndAlso Not ownerDocument Is Nothing Then
                    ownerDocument.AddAction(m_OpenAction)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Keeps the physical page size while changing the unit. Current Width and Height are
        ''' converted to PDF units with the old unit, then divided by the PDF size of one new unit.
        ''' For example, a width of 612 under a unit where ToPDFUnitX(1) is 1, switched to a unit
        ''' where ToPDFUnitX(1) is 2, becomes 306. The canvas gets the same unit so drawing
        ''' coordinates match the page. Setting Nothing throws at the division, after the field has
        ''' already been replaced.
        ''' </summary>
        Public Property [LogicalUnit]() As PDFLogicalUnitBase
            Get
                Return m_LogicalUnit
            End Get
            Set(ByVal Value As PDFLogicalUnitBase)
                Dim oldWidth As Single = m_LogicalUnit.ToPDFUnitX(Width)
                Dim oldHeight As Single = m_LogicalUnit.ToPDFUnitY(Height)
                m_LogicalUnit = Value
                Width = oldWidth / m_LogicalUnit.ToPDFUnitX(1)
                Height = oldHeight / m_LogicalUnit.ToPDFUnitY(1)
                m_Canvas.LogicalUnit = m_LogicalUnit
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the index of the page, used for the page number text.
        ''' </summary>
        Friend Property PageIndex() As Integer
            Get
                Return m_PageIndex
            End Get
            Set(ByVal Value As Integer)
                m_PageIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the number drawn on the page.
        ''' </summary>
        Public Property Number() As PageNumber
            Get
                Return m_Number
            End Get
            Set(ByVal Value As PageNumber)
                m_Number = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a value, deterimining if the template content must be applied on the page.
        ''' </summary>
        Public Property ApplyTemplate() As Boolean
            Get
                Return m_ApplyTemplate
            End Get
            Set(ByVal Value As Boolean)
                m_ApplyTemplate = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a page template.
        ''' </summary>
        Public Property Template() As PDFPageTemplate
            Get
                Return m_Template
            End Get
            Set(ByVal Value As PDFPageTemplate)
                ' The template's ParentDocument is taken from this page's owner at assignment
                ' time. A template set before the page joins a document gets Nothing, and the
                ' ParentDocument setter of the page does not update it later.
                m_Template = Value
                If Not m_Template Is Nothing Then
                    m_Template.ParentDocument = Document
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a page transition to be used when moving to this page from another during a presentation.
        ''' </summary>
        Public Property Transition() As PDFPageTransition
            Get
                Return m_Transition
            End Get
            Set(ByVal Value As PDFPageTransition)
                m_Transition = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets owner document.
        ''' </summary>
        Public ReadOnly Property Document() As PDFDocument
            Get
                Return ownerDocument
            End Get
        End Property

        ''' <summary>
        ''' Attaching a document also hands it to the field collection only. It does not reach the
        ''' template, canvas or annotations, and actions that are already set are not registered
        ''' with the new owner.
        ''' </summary>
        Friend WriteOnly Property ParentDocument() As PDFDocument
            Set(ByVal Value As PDFDocument)
                ownerDocument = Value
                m_Fields.ParentDocument = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets canvas
        ''' </summary>
        ''' <remarks>
        ''' Use Canvas to draw on page
        ''' </remarks>
        Public ReadOnly Property Canvas() As PDFCanvas
            Get
                Return m_Canvas
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a page width.
        ''' </summary>
        Public Property Width() As Single
            Get
                ' In Portrait the stored width is returned; any other orientation returns the
                ' stored height. For the default page, switching to Landscape makes Width 792 and
                ' Height 612 without changing either field.
                If m_Orientation = PageOrientation.Portrait Then
                    Return pageWidth
                End If
                Return pageHeight
            End Get
            Set(ByVal Value As Single)
                ' Writes the field the getter reads in the current orientation, so a value reads
                ' back unchanged as long as Orientation is not changed in between.
                If m_Orientation = PageOrientation.Portrait Then
                    pageWidth = Value
                Else
                    pageHeight = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a page height.
        ''' </summary>
        Public Property Height() As Single
            Get
                ' Mirror of Width: Portrait reads pageHeight, any other orientation reads
                ' pageWidth.
                If m_Orientation = PageOrientation.Portrait Then
                    Return pageHeight
                End If
                Return pageWidth
            End Get
            Set(ByVal Value As Single)
                If m_Orientation = PageOrientation.Portrait Then
                    pageHeight = Value
                Else
                    pageWidth = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets oreintation
        ''' </summary>
        Public Property Orientation() As PageOrientation
            Get
                Return m_Orientation
            End Get
            Set(ByVal Value As PageOrientation)
                ' Nothing else is stored on an orientation change. Width and Height swap because
                ' their accessors pick the other field, and that swap also reaches the /MediaBox
                ' and /CropBox the save methods write.
                m_Orientation = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets size
        ''' </summary>
        Public Property Size() As PageSize
            Get
                Return pageSize
            End Get
            Set(ByVal Value As PageSize)
                ' Each known size is a pair in PDF units divided by one logical unit, so the
                ' dimensions are kept in the page's current unit; with ToPDFUnitX(1) equal to 1,
                ' A4 gives 595 by 842. Values go through the Width and Height setters, so setting
                ' Size after Orientation Landscape still reads back as 595 wide and 842 high,
                ' while setting Orientation afterwards swaps them. A size missing from the table
                ' only records the value and leaves the dimensions as they were.
                pageSize = Value

                'Auto resize Page
                If pageSize = PageSize.A0 Then
                    Width = 2380 / LogicalUnit.ToPDFUnitX(1)
                    Height = 3368 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.A1 Then
                    Width = 1684 / LogicalUnit.ToPDFUnitX(1)
                    Height = 2380 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.A2 Then
                    Width = 1190 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1684 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.A3 Then
                    Width = 842 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1190 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.A4 Then
                    Width = 595 / LogicalUnit.ToPDFUnitX(1)
                    Height = 842 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.A5 Then
                    Width = 420 / LogicalUnit.ToPDFUnitX(1)
                    Height = 595 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.B4 Then
                    Width = 729 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1032 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.B5 Then
                    Width = 516 / LogicalUnit.ToPDFUnitX(1)
                    Height = 729 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Letter Then
                    Width = 612 / LogicalUnit.ToPDFUnitX(1)
                    Height = 792 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Legal Then
                    Width = 612 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1008 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Tabloid Then
                    Width = 792 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1224 / LogicalUnit.ToPDFUnitY(1)
                End If
                ' Ledger is the only entry wider than tall: 1224 by 792, the Tabloid pair swapped.
                If pageSize = PageSize.Ledger Then
                    Width = 1224 / LogicalUnit.ToPDFUnitX(1)
                    Height = 792 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Statement Then
                    Width = 396 / LogicalUnit.ToPDFUnitX(1)
                    Height = 612 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Executive Then
                    Width = 540 / LogicalUnit.ToPDFUnitX(1)
                    Height = 720 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Folio Then
                    Width = 612 / LogicalUnit.ToPDFUnitX(1)
                    Height = 936 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Quarto Then
                    Width = 610 / LogicalUnit.ToPDFUnitX(1)
                    Height = 780 / LogicalUnit.ToPDFUnitY(1)
                End If
                If pageSize = PageSize.Size10x14 Then
                    Width = 720 / LogicalUnit.ToPDFUnitX(1)
                    Height = 1008 / LogicalUnit.ToPDFUnitY(1)
                End If
            End Set
        End Property
#End Region 'Properties

#Region " Methods "

        ''' <summary>
        ''' Breaks every link the page holds. The template is detached from both its document and
        ''' its page before being dropped, the canvas and field collection run their own release
        ''' first, and each list is emptied before being set to Nothing. Afterwards nearly every
        ''' member is Nothing, so any later property, drawing or save call that touches the canvas,
        ''' fields, annotations or unit throws; the page must not be used again.
        ''' </summary>
        Friend Overridable Sub ReleaseResources()
            ownerDocument = Nothing
            If Not m_Template Is Nothing Then
                m_Template.ParentDocument = Nothing
                m_Template.ParentPage = Nothing
                m_Template = Nothing
            End If
            m_Number = Nothing
            m_Canvas.ReleaseResources()
            m_Canvas = Nothing
            m_Annotations.Clear()
            m_Annotations.ParentPage = Nothing
            m_Annotations = Nothing
            m_Fields.OwnerPage = Nothing
            m_Fields.ReleaseResources()
            m_Fields = Nothing
            blocksData.Clear()
            blocksData = Nothing
            imagesData.Clear()
            imagesData = Nothing
            m_CustomProperties.Clear()
            m_CustomProperties = Nothing
            m_LogicalUnit = Nothing
            m_Transition = Nothing
            m_OpenAction = Nothing
            m_CloseAction = Nothing
            ' Only rawAnnotations is tested here, because RawAnnotationsList is the one setter
            ' that can already have left it as Nothing.
            If Not rawAnnotations Is Nothing Then
                rawAnnotations.Clear()
                rawAnnotations = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Returns the first field, in the collection's index order, for which
        ''' HasSimilarWidgetAnnotation accepts the given bounds, or Nothing when none does or the
        ''' page has no fields. What counts as similar is decided by the field.
        ''' </summary>
        Friend Function GetFieldAt(ByVal bounds As RectangleF) As PDFField

            Dim pageFields As PDFFields = Me.Fields
            Dim i As Integer
            For i = 0 To pageFields.Count - 1
                If pageFields(i).HasSimilarWidgetAnnotation(bounds) Then
                    Return pageFields(i)
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Turns the tab-ordered widget list into the list of their fields, each field once, in the
        ''' order its first widget appears. For widgets A1 and A2 of field F and B1 of field G
        ''' sorted as A1, B1, A2, the result is F, G. The IndexOf test is linear, so the cost grows
        ''' with the square of the field count; the temporary widget list is emptied once the fields
        ''' are taken.
        ''' </summary>
        Friend Function GetWidgetParents() As ArrayList

            Dim widgets As ArrayList = Me.GetSortedWidgets()
            Dim annotationsParents As New ArrayList
            Dim i As Integer
            For i = 0 To widgets.Count - 1
                Dim widget As PDFWidgetAnnotation = CType(widgets(i), PDFWidgetAnnotation)
                If annotationsParents.IndexOf(widget.Field) = -1 Then
                    annotationsParents.Add(widget.Field)
                End If
            Next
            widgets.Clear()
            widgets = Nothing
            Return annotationsParents

        End Function


        ''' <summary>
        ''' Collects every widget on this page from the whole field tree, then orders them with
        ''' WidgetTabOrderComparer. The collection step also sets OwnerPage on each field it walks.
        ''' A new list is returned on each call, empty when the page has no widgets.
        ''' </summary>
        Friend Function GetSortedWidgets() As ArrayList

            Dim widgets As New ArrayList
            Me.CollectWidgets(Me.Fields.Items, widgets)
            Dim widgetComparer As New WidgetTabOrderComparer
            widgets.Sort(widgetComparer)
            Return widgets

        End Function

        ''' <summary>
        ''' Depth-first walk over a list of fields and widgets: a field is claimed for this page and
        ''' its Kids are walked, a widget is kept only if its Page is this page, and an item of
        ''' neither type is skipped. Widgets of a field spread over several pages are filtered out,
        ''' but that field still gets OwnerPage set to this page. The two type tests are separate,
        ''' so an item of both types would be both walked and kept.
        ''' </summary>
        Private Sub CollectWidgets(ByVal objects As ArrayList, ByVal widgets As ArrayList)

            Dim i As Integer
            For i = 0 To objects.Count - 1
                If TypeOf (objects(i)) Is PDFField Then
                    Dim field As PDFField = CType(objects(i), PDFField)
                    field.OwnerPage = Me
                    Me.CollectWidgets(field.Kids, widgets)
                End If
                If TypeOf (objects(i)) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = CType(objects(i), PDFWidgetAnnotation)
                    If widget.Page Is Me Then
                        widgets.Add(widget)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Resolves a dotted full name one part at a time: each part must equal the PartialName of
        ''' a field among the current children, whose Kids become the next level searched. For a.b.c
        ''' the walk finds a at the top level, b among a's kids, then c among b's kids. The search
        ''' stops at the first part with no match and returns Nothing, and a null name throws at
        ''' Split.
        ''' </summary>
        Friend Function FindFieldByFullName(ByVal fieldFullName As String) As PDFField

            Dim parts() As String = fieldFullName.Split(New Char() {"."c})
            Dim targetField As PDFField = Nothing
            Dim children As ArrayList = m_Fields.Items
            Dim i As Integer
            For i = 0 To parts.Length - 1
                ' Reset for every part so a miss at any level ends with Nothing instead of the
                ' previous level's field.
                targetField = Nothing
                Dim j As Integer
                For j = 0 To children.Count - 1
                    If TypeOf (children(j)) Is PDFField Then
                        Dim field As PDFField = CType(children(j), PDFField)
                        ' The first matching child wins if two children share a partial name.
                        If field.PartialName = parts(i) Then
                            children = field.Kids
                            targetField = field
                            Exit For
                        End If
                    End If
                Next

                If targetField Is Nothing Then
                    Exit For
                End If
            Next
            ' GetType compares exact types, so a match whose type is exactly PDFField is treated
            ' as not found and only derived field types are returned.
            If Not targetField Is Nothing AndAlso Not targetField.GetType() Is GetType(PDFField) Then
                Return targetField
            End If
            Return Nothing

        End Function

        ''' <summary>
        ''' Converts imported annotations into editable ones, then links replies. Only
        ''' PDFImportedAnnotation entries with no Subtype or a Subtype of /Text are offered to
        ''' PDFAnnotation.FromImported; the others, and those it returns Nothing for, stay in
        ''' rawAnnotations and are written back as raw references. A converted entry leaves the raw
        ''' list together with its popup, so neither is written twice.
        ''' </summary>
        Friend Sub ImportAnnotations()

            If Not rawAnnotations Is Nothing Then
                Dim index As Integer
                ' Walks backwards so that removing the current entry leaves every lower index,
                ' still to be visited, in place.
                For index = rawAnnotations.Count - 1 To 0 Step -1
                    If TypeOf (rawAnnotations(index)) Is PDFImportedAnnotation Then
                        Dim importedAnnotation As PDFImportedAnnotation = CType(rawAnnotations(index), PDFImportedAnnotation)
                        ' Not (Subtype <> "/Text") is the same test as Subtype = "/Text"; a
                        ' Nothing subtype is accepted by the first test without reaching the
                        ' comparison.
                        If (importedAnnotation.Subtype Is Nothing) OrElse _
                           Not (importedAnnotation.Subtype <> "/Text") Then
                            Dim annot As PDFAnnotation = PDFAnnotation.FromImported(importedAnnotation, Me)
                            If Not annot Is Nothing Then
                                rawAnnotations.Remove(importedAnnotation)
                                ' The popup is removed as well and the index moved one further
                                ' down to account for the second entry taken out of the list.
                                If Not importedAnnotation.Popup Is Nothing Then
                                    rawAnnotations.Remove(importedAnnotation.Popup)
                                    index -= 1
                                End If
                                m_Annotations.Add(annot)
                            End If
                        End If
                    End If
                Next
            End If

            Dim i As Integer
            ' Reply linking over every annotation of the page, not only the newly converted ones:
            ' for each markup annotation whose ReplyToSourceObjectID is not -1, the first markup
            ' annotation whose SourceObjectID equals it becomes InReplyToAnnotation. An annotation
            ' with ReplyToSourceObjectID 12 is linked to the one with SourceObjectID 12; if none
            ' exists its link is left unchanged. The nested scan costs the square of the
            ' annotation count.
            For i = 0 To m_Annotations.Count - 1
                Dim markupAnnot As PDFBaseMarkupAnnotation = TryCast(m_Annotations(i), PDFBaseMarkupAnnotation)
                If Not markupAnnot Is Nothing AndAlso markupAnnot.ReplyToSourceObjectID <> -1 Then
                    Dim j As Integer
                    For j = 0 To m_Annotations.Count - 1
                        Dim markupAnnot2 As PDFBaseMarkupAnnotation = TryCast(m_Annotations(j), PDFBaseMarkupAnnotation)
                        If Not markupAnnot2 Is Nothing AndAlso markupAnnot2.SourceObjectID = markupAnnot.ReplyToSourceObjectID Then
                            markupAnnot.InReplyToAnnotation = markupAnnot2
                            Exit For
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' Stream-order save: the base object is written first, then this page's dictionary with
        ''' references computed from objID, then its resource dictionary as object objID, after
        ''' which objID is advanced by one for the caller. Links, template content, layers and
        ''' actions appear only as references; this method does not write those objects. The page
        ''' must have an owner document, whose security manager, structure tree and page list feed
        ''' the numbering.
        ''' </summary>
        Protected Friend Overrides Sub SavePDFObject(ByVal doc As PDFDocument, ByVal outputStream As System.IO.Stream, ByRef objID As Integer)

            MyBase.SavePDFObject(doc, outputStream, objID)

            Dim content As New StringBuilder(128)
            Dim transitionString As String
            If Transition Is Nothing Then
                transitionString = ""
            Else
                transitionString = m_Transition.ToString
            End If
            ' Holds the document's next object ID, not a byte offset. SaveLinkAnnotations receives
            ' it, and whatever it holds after that call is stored back as NextObjectID.
            Dim fileOffset As Long = Document.NextObjectID
            Dim templateString As String = ""
            If m_ApplyTemplate AndAlso Not m_Template Is Nothing Then
                templateString = m_Template.Canvas.GetContentReferences()
            End If
            ' Counts one extra object for the encryption dictionary when a security manager
            ' exists, none otherwise.
            Dim encryptionDictID As Integer
            If ownerDocument.SecurityManager Is Nothing Then
                encryptionDictID = 0
            Else
                encryptionDictID = 1
            End If
            ' With a non-empty structure tree the tree's objects plus one are counted;
            ' GetObjectCount is given a new GUID on every save.
            Dim structureTreeRootID As Integer
            If ownerDocument.StructureTree.IsEmpty Then
                structureTreeRootID = 0
            Else
                structureTreeRootID = 1 + ownerDocument.StructureTree.GetObjectCount(Guid.NewGuid)
            End If
            ' Reference used for /Parent: skips two objects for each page after this one, two
            ' more, then the encryption and structure-tree counts. With objID 10, three pages,
            ' this page at index 0, no security manager and an empty structure tree: 10 +
            ' 2*(3-0-1) + 1 + 1 + 0 + 0 = 16. The value depends on this page's position in
            ' ownerDocument.Pages.
            Dim rootOutlineID As Integer = objID + 2 * (ownerDocument.Pages.Count - ownerDocument.Pages.IndexOf(Me) - 1) + 1 + 1 + encryptionDictID + structureTreeRootID
            ' MediaBox and CropBox both cover the full page in PDF units with three decimals under
            ' the invariant culture, so 595 prints as 595.000 on any locale. /Resources points at
            ' objID, the resource dictionary written below. /Contents lists template references
            ' first, then canvas, then layers, so the template is painted beneath the page's own
            ' drawing. The transition text is appended raw after the /Contents line.
            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Page" & vbLf & "/Parent {1} 0 R" & _
                vbLf & "/Resources {2} 0 R" & vbLf & "/MediaBox [0 0 {3:0.000} {4:0.000}]" & vbLf & "/CropBox [0 0 {3:0.000} {4:0.000}]" & vbLf & _
                "/Contents [{5}]" & vbLf & "{6}", Me.ObjectNumber, rootOutlineID, objID, m_LogicalUnit.ToPDFUnitX(Width), m_LogicalUnit.ToPDFUnitY(Height), templateString & m_Canvas.GetContentReferences() & m_Canvas.Layers.GetContentReferences(), transitionString)


            ' Link annotations come first in /Annots, then GetAnnotationReferences with
            ' ignoreAnnots False, so a signature field is referenced by the field's own object
            ' number rather than its widget's.
            Dim annotationsString As String = Canvas.SaveLinkAnnotations(fileOffset).ToString & Me.GetAnnotationReferences(False)
            Document.NextObjectID = fileOffset
            ' /Annots is written only when something is there to list. Raw entries follow by
            ' object number, and a line feed is added after index 10, 20 and so on, that is after
            ' the 11th and 21st raw reference, to keep lines short.
            If ((Not rawAnnotations Is Nothing) AndAlso (rawAnnotations.Count > 0)) OrElse annotationsString.Length > 0 Then
                content.AppendFormat("/Annots [{0} ", annotationsString)
                If Not rawAnnotations Is Nothing Then
                    Dim i As Integer
                    For i = 0 To rawAnnotations.Count - 1
                        Dim annot As PDFImportedObject = CType(rawAnnotations(i), PDFImportedObject)
                        content.AppendFormat("{0} 0 R ", annot.ObjectNumber)
                        If i Mod 10 = 0 AndAlso i > 0 Then
                            content.Append(vbLf)
                        End If
                    Next
                End If
                content.Append("]" & vbLf)
            End If


            ' /AA holds /O for the open action and /C for the close action; each key is written
            ' only when its action is set, and the dictionary only when at least one is.
            If Not m_OpenAction Is Nothing OrElse Not m_CloseAction Is Nothing Then

                content.Append("/AA <<" & vbLf)

                If Not m_OpenAction Is Nothing Then
                    content.AppendFormat("/O {0} 0 R" & vbLf, m_OpenAction.ObjectNumber)
                End If

                If Not m_CloseAction Is Nothing Then
                    content.AppendFormat("/C {0} 0 R" & vbLf, m_CloseAction.ObjectNumber)
                End If

                content.Append(">>" & vbLf)

            End If

            ' A separation with an empty SeparationID is not referenced from the page dictionary.
            If Not Me.separationInfo Is Nothing AndAlso Me.separationInfo.SeparationID.Length > 0 Then
                content.AppendFormat("/SeparationInfo {0} 0 R" & vbLf, Me.separationInfo.ObjectNumber)
            End If

            ' Custom entries go last. Pairs with a non-string key or value are skipped silently,
            ' as are keys that Util.PDFUtil.IsPageKey accepts once a slash is put in front. The
            ' value is encoded, passed through EncryptString with this page's object number and
            ' generation 0, and the key is written through ConvertName.
            For Each keyValue As DictionaryEntry In m_CustomProperties
                If Not TypeOf (keyValue.Key) Is String OrElse _
                   Not TypeOf (keyValue.Value) Is String Then
                    Continue For
                End If
                Dim key As String = CStr(keyValue.Key)
                Dim value As String = CStr(keyValue.Value)
                If Util.PDFUtil.IsPageKey("/" & key) Then
                    Continue For
                End If
                Dim buf() As Byte = PdfCore.PdfUtils.EncodeText(value)
                Dim textValue As String = PdfUtils.EncryptString(ownerDocument.SecurityManager, CInt(Me.ObjectNumber), 0, buf)

                content.AppendFormat("/{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(key), textValue)
            Next

            content.Append(">>" & vbLf & "endobj" & vbLf)

            writeStringToStream(outputStream, content.ToString)

            ' Each helper returns a complete /Key << ... >> entry ending in a line feed, or an
            ' empty string; getXObject returns an entry even when nothing is inside it.
            Dim subPartContent As New StringBuilder(128)
            Dim xObjects As String = getXObject()
            Dim fontReferences As String = getFontsReferences()
            Dim patternReferences As String = getPatternsReferences()
            Dim graphicStatesReferences As String = getGraphicStatesReferences()
            Dim colorSpacesReferences As String = getColorSpacesReferences()
            Dim gsObjectsReferences As String = ""
            Dim propertiesReferences As String = getPropertiesReferences()

            Me.resourceDictionaryID = objID

            ' When forms are drawn on the canvas or its layers, the matching part of the canvas's
            ' own resource string is merged into each category. /Shading starts empty, so it
            ' appears only when the canvas resources contain it.
            If Canvas.FormContents.Count > 0 OrElse Canvas.Layers.FormContentsCount > 0 Then

                xObjects = Me.MergeResources(xObjects, "/XObject")
                fontReferences = Me.MergeResources(fontReferences, "/Font")
                graphicStatesReferences = Me.MergeResources(graphicStatesReferences, "/ExtGState")
                colorSpacesReferences = Me.MergeResources(colorSpacesReferences, "/ColorSpace")
                patternReferences = Me.MergeResources(patternReferences, "/Pattern")
                gsObjectsReferences = Me.MergeResources(gsObjectsReferences, "/Shading")
                propertiesReferences = Me.MergeResources(propertiesReferences, "/Properties")

            End If

            ' Template resources are merged after the page's own, and only when the template
            ' applies and its canvas has form contents.
            If m_ApplyTemplate AndAlso Not m_Template Is Nothing Then
                If m_Template.Canvas.FormContents.Count > 0 Then

                    xObjects = m_Template.MergeResources(xObjects, "/XObject")
                    fontReferences = m_Template.MergeResources(fontReferences, "/Font")
                    graphicStatesReferences = m_Template.MergeResources(graphicStatesReferences, "/ExtGState")
                    colorSpacesReferences = m_Template.MergeResources(colorSpacesReferences, "/ColorSpace")
                    patternReferences = m_Template.MergeResources(patternReferences, "/Pattern")
                    gsObjectsReferences = m_Template.MergeResources(gsObjectsReferences, "/Shading")
                    propertiesReferences = m_Template.MergeResources(propertiesReferences, "/Properties")

                End If
            End If

            ' The resource dictionary always carries the same /ProcSet list, followed by the
            ' categories in this fixed order; empty categories contribute nothing.
            subPartContent.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & "{1}{2}{3}{4}{5}{6}{7}>>" & vbLf & "endobj" & vbLf, Me.resourceDictionaryID, xObjects, fontReferences, graphicStatesReferences, colorSpacesReferences, patternReferences, gsObjectsReferences, propertiesReferences)

            ' Taken just before the write, so it points at the first byte of the resource
            ' dictionary object; SaveXRef writes it as that object's cross-reference entry.
            resourcesDictionaryOffset = outputStream.Position
            writeStringToStream(outputStream, subPartContent.ToString)
            ' Advances the caller's counter past the resource dictionary only; the page's own
            ' number comes from ObjectNumber.
            objID = objID + 1

        End Sub

        ''' <summary>
        ''' Builds the space-separated /Annots list from the page's annotations and the document's
        ''' widgets for this page. A markup annotation's popup is listed just before its parent, so
        ''' annotation 30 with popup 31, followed by annotation 32, gives 31 0 R 30 0 R 32 0 R. With
        ''' ignoreAnnots False a PDFSignatureField widget is replaced by its field; with True the
        ''' widget itself is listed. A line feed follows the entries at index 10, 20 and so on,
        ''' counted separately in each loop. An owner document is required.
        ''' </summary>
        Friend Function GetAnnotationReferences(ByVal ignoreAnnots As Boolean) As String
            Dim builder As New System.Text.StringBuilder
            Dim index As Integer
            For index = 0 To m_Annotations.Count - 1
                Dim annot As PDFAnnotation = m_Annotations(index)
                If TypeOf (annot) Is PDFBaseMarkupAnnotation Then
                    Dim markupAnnot As PDFBaseMarkupAnnotation = DirectCast(annot, PDFBaseMarkupAnnotation)
                    If Not markupAnnot.Popup Is Nothing Then
                        builder.AppendFormat("{0} 0 R ", markupAnnot.Popup.ObjectNumber)
                    End If
                End If
                builder.AppendFormat("{0} 0 R ", annot.ObjectNumber)
                If index > 0 AndAlso index Mod 10 = 0 Then
                    builder.Append(vbLf)
                End If
            Next

            Dim relatedWidgets As ArrayList = ownerDocument.GetPageWidgets(Me)
            For index = 0 To relatedWidgets.Count - 1
                Dim m_widget As PDFWidgetAnnotation = CType(relatedWidgets(index), PDFWidgetAnnotation)
                If TypeOf (m_widget.Field) Is PDFSignatureField AndAlso Not ignoreAnnots Then
                    builder.AppendFormat("{0} 0 R ", m_widget.Field.ObjectNumber)
                Else
                    builder.AppendFormat("{0} 0 R ", m_widget.ObjectNumber)
                End If
                If index > 0 AndAlso index Mod 10 = 0 Then
                    builder.Append(vbLf)
                End If
            Next

            Return builder.ToString()
        End Function

        ''' <summary>
        ''' Copies one category of the canvas resource string into an existing entry. The first
        ''' occurrence of token is found, and the text between the next &lt;&lt; and the first
        ''' &gt;&gt; after it is inserted three characters before the end of subResources, just
        ''' before its closing &gt;&gt; and line feed. An empty subResources first becomes an empty
        ''' entry for the token. Canvas resources holding /Font &lt;&lt; /F1 5 0 R &gt;&gt; merged
        ''' into /Font &lt;&lt; /F0 4 0 R &gt;&gt; give /Font &lt;&lt; /F0 4 0 R  /F1 5 0 R
        ''' &gt;&gt;. When the token is absent, subResources is returned unchanged.
        ''' </summary>
        Friend Overridable Function MergeResources(ByVal subResources As String, ByVal token As String) As String
            Dim resources As String = Canvas.GetResources()
            Dim dictStartIdx As Integer = resources.IndexOf(token)

            If dictStartIdx = -1 Then
                Return subResources
            End If

            If subResources = "" Then
                subResources = token & " <<>>" & vbLf
            End If
            dictStartIdx = resources.IndexOf("<<", dictStartIdx)
            Dim dictionaryPart As String = resources.Substring(dictStartIdx + 2, resources.IndexOf(">>", dictStartIdx) - dictStartIdx - 2)
            subResources = subResources.Insert(subResources.Length - 3, dictionaryPart)

            Return subResources

        End Function

        ''' <summary>
        ''' Draws the document's page-number text for PageIndex onto this page's canvas when Number
        ''' is set; an owner document is required. Each axis is set from the Align flags, tested in
        ''' order so a later flag overrides an earlier one, and stays 0 when no flag of that axis is
        ''' set. For a 612 by 792 page with Align Bottom and Right, VerticalOffset 30 and
        ''' HorizontalOffset 20, y becomes 762 and x becomes 592. The whole Align value is also
        ''' passed on to DrawText.
        ''' </summary>
        Friend Sub DrawPageNumber()
            If Not Number Is Nothing Then
                Dim numberString As String = Document.GetPageNumberText(Me.PageIndex)
                Dim x As Single = 0, y As Single = 0
                If (Number.Align And TextAlign.Top) = TextAlign.Top Then
                    y = Number.VerticalOffset
                End If
                If (Number.Align And TextAlign.Middle) = TextAlign.Middle Then
                    y = Height / 2
                End If
                If (Number.Align And TextAlign.Bottom) = TextAlign.Bottom Then
                    y = Height - Number.VerticalOffset
                End If

                If (Number.Align And TextAlign.Left) = TextAlign.Left Then
                    x = Number.HorizontalOffset
                End If
                If (Number.Align And TextAlign.Center) = TextAlign.Center Then
                    x = Width / 2
                End If
                If (Number.Align And TextAlign.Right) = TextAlign.Right Then
                    x = Width - Number.HorizontalOffset
                End If

                m_Canvas.DrawingStartIndex = m_Canvas.Operations.Count
                Canvas.DrawText(numberString, Number.Font, Number.Pen, Number.Brush, x, y, 0, Number.Align)
            End If
        End Sub

        ''' <summary>
        ''' Template content is saved before the page's own, the same order the references take in
        ''' /Contents, and objID is handed to each canvas in turn.
        ''' </summary>
        Private Sub SaveCanvasContent(ByVal pdfStream As System.IO.Stream, ByRef objID As Integer)

            If ApplyTemplate AndAlso Not Template Is Nothing Then
                Template.Canvas.SaveContent(pdfStream, objID)
            End If
            Canvas.SaveContent(pdfStream, objID)

        End Sub


        ''' <summary>
        ''' Keeps the same template-then-canvas order as SaveCanvasContent so the cross-reference
        ''' entries line up with the content objects written.
        ''' </summary>
        Private Sub SaveCanvasXRef(ByVal pdfStream As System.IO.Stream)

            If ApplyTemplate AndAlso Not Template Is Nothing Then
                Template.Canvas.SaveContentXRef(pdfStream)
            End If
            Canvas.SaveContentXRef(pdfStream)

        End Sub

        ''' <summary>
        ''' Unlike the other helpers it always returns an /XObject entry, empty when nothing
        ''' applies, so MergeResources never has to create one for this category. Image and form
        ''' references are each added when the page canvas, its layers or the applied template's
        ''' canvas has any. Block data and image data follow, one name and reference per line.
        ''' </summary>
        Protected Overridable Function getXObject() As String
            Dim builder As StringBuilder = New StringBuilder("")

            builder.Append("/XObject << ")
            If m_Canvas.ImagesCount <> 0 OrElse m_Canvas.Layers.ImagesCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.ImagesCount <> 0) Then
                builder.Append(m_Canvas.GetImageReferences())
                builder.Append(m_Canvas.Layers.GetImageReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetImageReferences())
                    builder.Append(Template.Canvas.Layers.GetImageReferences())
                End If
            End If

            If m_Canvas.FormsCount <> 0 OrElse m_Canvas.Layers.FormsCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.FormsCount <> 0) Then
                builder.Append(m_Canvas.GetFormReferences())
                builder.Append(m_Canvas.Layers.GetFormReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetFormReferences())
                    builder.Append(Template.Canvas.Layers.GetFormReferences())
                End If
            End If


            If blocksData.Count > 0 Then

                For i As Integer = 0 To blocksData.Count - 1

                    Dim blockData As PDFBlockData = CType(blocksData(i), PDFBlockData)
                    builder.AppendFormat("/{0} {1} 0 R" & vbLf, blockData.Name, blockData.ObjectNumber)

                Next

            End If

            If imagesData.Count > 0 Then

                Dim j As Integer
                For j = 0 To imagesData.Count - 1

                    Dim imageData As PDFImageData = CType(imagesData(j), PDFImageData)
                    ' An image data named 3 with object number 40 becomes /Image_3 40 0 R followed
                    ' by a line feed.
                    builder.AppendFormat("/Image_{0} {1} 0 R" & vbLf, imageData.Name, imageData.ObjectNumber)

                Next

            End If

            builder.Append(">>" & vbLf)

            Return builder.ToString()

        End Function


        ''' <summary>
        ''' Returns an empty string when neither the canvas, its layers nor the applied template's
        ''' canvas has fonts. Otherwise one /Font dictionary joins the references of the canvas, its
        ''' layers and, when the template applies, the template canvas and its layers. The pattern,
        ''' graphic-state and color-space helpers below follow the same shape for their own
        ''' category.
        ''' </summary>
        Protected Overridable Function getFontsReferences() As String
            Dim builder As StringBuilder = New StringBuilder("")

            If m_Canvas.Fonts.Count <> 0 OrElse m_Canvas.Layers.FontsCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.Fonts.Count <> 0) Then

                builder.Append("/Font << ")
                builder.Append(m_Canvas.GetFontReferences())
                builder.Append(m_Canvas.Layers.GetFontReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetFontReferences())
                    builder.Append(Template.Canvas.Layers.GetFontReferences())
                End If

                builder.Append(">>" & vbLf)

            End If

            Return builder.ToString()
        End Function

        Protected Overridable Function getPatternsReferences() As String

            Dim builder As StringBuilder = New StringBuilder("")

            If m_Canvas.Patterns.Count <> 0 OrElse m_Canvas.Layers.PatternsCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.Patterns.Count <> 0) Then

                builder.Append("/Pattern << ")
                builder.Append(m_Canvas.GetPatternReferences())
                builder.Append(m_Canvas.Layers.GetPatternReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetPatternReferences())
                    builder.Append(Template.Canvas.Layers.GetPatternReferences())
                End If

                builder.Append(">>" & vbLf)

            End If

            Return builder.ToString()

        End Function

        Protected Overridable Function getGraphicStatesReferences() As String

            Dim builder As StringBuilder = New StringBuilder("")

            If m_Canvas.GraphicStates.Count <> 0 OrElse m_Canvas.Layers.GraphicStatesCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.GraphicStates.Count <> 0) Then

                builder.Append("/ExtGState << ")
                builder.Append(m_Canvas.GetGraphicStateReferences())
                builder.Append(m_Canvas.Layers.GetGraphicStateReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetGraphicStateReferences())
                    builder.Append(Template.Canvas.Layers.GetGraphicStateReferences())
                End If

                builder.Append(">>" & vbLf)

            End If

            Return builder.ToString()

        End Function

        Protected Overridable Function getColorSpacesReferences() As String

            Dim builder As StringBuilder = New StringBuilder("")

            If m_Canvas.ColorSpaces.Count <> 0 OrElse m_Canvas.Layers.ColorSpacesCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.ColorSpaces.Count <> 0) Then

                builder.Append("/ColorSpace << ")
                builder.Append(m_Canvas.GetColorSpaceReferences())
                builder.Append(m_Canvas.Layers.GetColorSpaceReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetColorSpaceReferences())
                    builder.Append(Template.Canvas.Layers.GetColorSpaceReferences())
                End If

                builder.Append(">>" & vbLf)

            End If

            Return builder.ToString()

        End Function

        ''' <summary>
        ''' The test counts the layers themselves as well as layer properties, so a page with any
        ''' layer always gets a /Properties entry.
        ''' </summary>
        Protected Overridable Function getPropertiesReferences() As String

            Dim builder As StringBuilder = New StringBuilder("")

            If m_Canvas.Layers.Count <> 0 OrElse m_Canvas.Layers.PropertiesCount <> 0 OrElse (ApplyTemplate AndAlso Not Template Is Nothing AndAlso Template.Canvas.Layers.Count <> 0) Then

                builder.Append("/Properties << ")
                builder.Append(m_Canvas.GetPropertiesReferences())
                builder.Append(m_Canvas.Layers.GetPropertiesReferences())

                If ApplyTemplate AndAlso Not Template Is Nothing Then
                    builder.Append(Template.Canvas.GetPropertiesReferences())
                    builder.Append(Template.Canvas.Layers.GetPropertiesReferences())
                End If

                builder.Append(">>" & vbLf)

            End If

            Return builder.ToString()

        End Function

        ''' <summary>
        ''' The base writes its entry, then one line for the resource dictionary: a ten-digit
        ''' offset, generation 00000 and n, the fixed twenty-byte layout of a cross-reference entry.
        ''' An offset of 1234 is written as 0000001234 00000 n. resourcesDictionaryOffset is set
        ''' only by SavePDFObject, so it stays 0 if that has not run.
        ''' </summary>
        Protected Friend Overrides Sub SaveXRef(ByVal outputStream As System.IO.Stream)

            Dim fileString As String = resourcesDictionaryOffset.ToString("0000000000", System.Globalization.CultureInfo.InvariantCulture) & " 00000 n " & vbLf

            MyBase.SaveXRef(outputStream)
            writeStringToStream(outputStream, fileString)

        End Sub

        ''' <summary>
        ''' Passes firstPageID to every object the page owns or references, walking the same groups
        ''' as AssignPageObjectIDs: annotations, raw annotations, the document's widgets for this
        ''' page, under-canvas links of an imported page, canvas links, actions, resources, content
        ''' streams, converter and separation. What each object does with the ID is up to that
        ''' object. An owner document is required for the widget list.
        ''' </summary>
        Protected Friend Sub AssignObjectsToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)

            Dim i As Integer
            For i = 0 To m_Annotations.Count - 1
                m_Annotations(i).AssignObjectToFirstPage(firstPageID)
            Next

            If Not rawAnnotations Is Nothing AndAlso rawAnnotations.Count > 0 Then
                Dim j As Integer
                For j = 0 To rawAnnotations.Count - 1
                    Dim importedObj As PDFImportedObject = CType(rawAnnotations(j), PDFImportedObject)
                    importedObj.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            Dim relatedFields As ArrayList = ownerDocument.GetPageWidgets(Me)
            Dim k As Integer
            For k = 0 To relatedFields.Count - 1
                Dim produceField As PDFWidgetAnnotation = CType(relatedFields(k), PDFWidgetAnnotation)
                produceField.AssignObjectToFirstPage(firstPageID)
            Next

            Dim importedPage As PDFImportedPage = TryCast(Me, PDFImportedPage)
            If Not importedPage Is Nothing Then
                ' An imported page also carries links on its UnderCanvas; they are handled before
                ' the main canvas links, as in the numbering pass.
                For i = 0 To importedPage.UnderCanvas.Links.Count - 1
                    Dim link As PDFLink = TryCast(importedPage.UnderCanvas.Links(i), PDFLink)
                    link.AssignObjectToFirstPage(firstPageID)
                Next
            End If
            For i = 0 To m_Canvas.Links.Count - 1
                Dim link As PDFLink = TryCast(m_Canvas.Links(i), PDFLink)
                link.AssignObjectToFirstPage(firstPageID)
            Next

            If Not m_OpenAction Is Nothing Then
                m_OpenAction.AssignObjectToFirstPage(firstPageID)
            End If

            If Not m_CloseAction Is Nothing Then
                m_CloseAction.AssignObjectToFirstPage(firstPageID)
            End If

            AssignResourcesToFirstPage(firstPageID)
            AssignContentStreamsToFirstPage(firstPageID)

            If Not converter Is Nothing Then
                converter.AssignObjectToFirstPage(firstPageID)
            End If

            If Not separationInfo Is Nothing Then
                separationInfo.AssignObjectToFirstPage(firstPageID)
            End If

        End Sub

        ''' <summary>
        ''' Canvas streams first, then layer streams, the same order used when numbering and writing
        ''' them.
        ''' </summary>
        Friend Overridable Sub AssignContentStreamsToFirstPage(ByVal firstPageID As Integer)
            m_Canvas.AssignContentStreamsToFirstPage(firstPageID)
            m_Canvas.Layers.AssignContentStreamsToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' Same resource walk as AssignIDToResources but with no save-mode filter: fonts, canvas
        ''' images, block data, the pattern objects of custom brushes, graphic states, color spaces,
        ''' each layer, the shared resources of imported form contents, and last each layer's
        ''' imported resources. For an imported separation color space, its imported object receives
        ''' the ID instead of the color space.
        ''' </summary>
        Friend Overridable Sub AssignResourcesToFirstPage(ByVal firstPageID As Integer)

            For Each keyValue As System.Collections.DictionaryEntry In m_Canvas.Fonts
                Dim fontResource As PDFFontResource = TryCast(keyValue.Value, PDFFontResource)
                fontResource.AssignObjectToFirstPage(firstPageID)
            Next

            Dim j As Integer
            For j = 0 To m_Canvas.Images.Count - 1
                Dim image As PDFImageData = TryCast(m_Canvas.Images(j), PDFImageData)
                image.AssignObjectToFirstPage(firstPageID)
            Next

            Dim k As Integer
            For k = 0 To blocksData.Count - 1
                Dim blockData As PDFBlockData = TryCast(blocksData(k), PDFBlockData)
                blockData.AssignObjectToFirstPage(firstPageID)
            Next

            Dim i As Integer
            For i = 0 To m_Canvas.Patterns.Count - 1

                Dim customPattern As PDFCustomBrush = CType(m_Canvas.Patterns(i), PDFCustomBrush)
                customPattern.Pattern.AssignObjectToFirstPage(firstPageID)

            Next

            For i = 0 To m_Canvas.GraphicStates.Count - 1

                Dim graphicState As PDFGraphicState = CType(m_Canvas.GraphicStates(i), PDFGraphicState)
                graphicState.AssignObjectToFirstPage(firstPageID)

            Next

            For i = 0 To m_Canvas.ColorSpaces.Count - 1

                Dim colorSpace As Graphics.ColorSpaces.PDFColorSpace = CType(m_Canvas.ColorSpaces(i), Graphics.ColorSpaces.PDFColorSpace)
                Dim separationColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)
                If Not separationColorSpace Is Nothing Then
                    separationColorSpace.ImportedObject.AssignObjectToFirstPage(firstPageID)
                Else
                    colorSpace.AssignObjectToFirstPage(firstPageID)
                End If

            Next

            For i = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).AssignObjectToFirstPage(firstPageID)
            Next

            ' Form contents without shared resources are skipped, and within one, each shared
            ' category that is Nothing is skipped on its own.
            For i = 0 To m_Canvas.FormContents.Count - 1
                Dim formContent As PDFFormContent = CType(m_Canvas.FormContents(i), PDFFormContent)
                Dim importedContent As PDFImportedContent = formContent.ImportedContent
                If importedContent.SharedResources Is Nothing Then Continue For
                If Not importedContent.SharedResources.Images Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.Images.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Images(c), PDFReferencedContent)
                        Dim imageStream As PDFImageStream = CType(refContent.Content, PDFImageStream)
                        imageStream.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.Patterns Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.Patterns.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Patterns(c), PDFReferencedContent)
                        Dim pattern As PDFImportedObject = CType(refContent.Content, PDFImportedObject)
                        pattern.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.Shadings Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.Shadings.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Shadings(c), PDFReferencedContent)
                        Dim importedShading As PDFImportedShading = CType(refContent.Content, PDFImportedShading)
                        importedShading.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.Annotations Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.Annotations.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Annotations(c), PDFReferencedContent)
                        Dim sharedAnnotation As PDFSharedAnnotation = CType(refContent.Content, PDFSharedAnnotation)
                        sharedAnnotation.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.XObjects Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.XObjects.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.XObjects(c), PDFReferencedContent)
                        Dim sharedXObject As PDFSharedXObject = CType(refContent.Content, PDFSharedXObject)
                        sharedXObject.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.FormObjects Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.FormObjects.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.FormObjects(c), PDFReferencedContent)
                        Dim form_object As PDFSharedFormObject = CType(refContent.Content, PDFSharedFormObject)
                        form_object.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
                If Not importedContent.SharedResources.Objects Is Nothing Then
                    Dim c As Integer
                    For c = 0 To importedContent.SharedResources.Objects.Count - 1
                        Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Objects(c), PDFReferencedContent)
                        Dim importedObject As PDFImportedObject = refContent.Content
                        importedObject.AssignObjectToFirstPage(firstPageID)
                    Next
                End If
            Next

            For i = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).AssignImportedResourceObjectsToFirstPage(firstPageID)
            Next

        End Sub

        ''' <summary>
        ''' Hands out object numbers from the shared pdfObjectID counter, which each AssignObjectID
        ''' call may advance. The order is the page itself, its annotations, raw annotations,
        ''' widgets from the document, under-canvas links of an imported page, canvas links and
        ''' actions, then one number taken directly for the resource dictionary, then resources,
        ''' content streams, converter and separation. SavePage writes in a matching sequence, so
        ''' changing this order changes which numbers the written objects carry.
        ''' </summary>
        Friend Sub AssignPageObjectIDs(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal saveMode As PDFSaveMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

            Dim i As Integer
            For i = 0 To m_Annotations.Count - 1
                m_Annotations(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next

            If Not rawAnnotations Is Nothing AndAlso rawAnnotations.Count > 0 Then
                Dim j As Integer
                For j = 0 To rawAnnotations.Count - 1
                    Dim importedObj As PDFImportedObject = CType(rawAnnotations(j), PDFImportedObject)
                    importedObj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If

            Dim relatedFields As ArrayList = ownerDocument.GetPageWidgets(Me)
            Dim k As Integer
            For k = 0 To relatedFields.Count - 1
                Dim produceField As PDFWidgetAnnotation = CType(relatedFields(k), PDFWidgetAnnotation)
                produceField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next

            Dim importedPage As PDFImportedPage = TryCast(Me, PDFImportedPage)
            If Not importedPage Is Nothing Then
                For i = 0 To importedPage.UnderCanvas.Links.Count - 1
                    Dim link As PDFLink = TryCast(importedPage.UnderCanvas.Links(i), PDFLink)
                    link.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If
            For i = 0 To m_Canvas.Links.Count - 1
                Dim link As PDFLink = TryCast(m_Canvas.Links(i), PDFLink)
                link.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next

            If Not m_OpenAction Is Nothing Then
                m_OpenAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If Not m_CloseAction Is Nothing Then
                m_CloseAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            ' The resource dictionary is stored as a plain number on the page, so it takes the
            ' current counter value and one number is consumed here. CInt throws OverflowException
            ' if the counter has passed Integer.MaxValue.
            resourceDictionaryID = CInt(pdfObjectID)
            pdfObjectID = pdfObjectID + 1

            Me.AssignIDToResourceObjects(saveSessionID, pdfObjectID, assignMode, saveMode)
            Me.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)

            If Not converter Is Nothing Then
                converter.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If Not separationInfo Is Nothing Then
                separationInfo.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        End Sub

        ''' <summary>
        ''' Numbers only the canvas resources whose MatchesSaveMode accepts saveMode; rejected ones
        ''' are not given a number in this pass. SaveResources applies the same tests to the same
        ''' groups in the same order, so the resources numbered here are the ones it writes.
        ''' </summary>
        Friend Overridable Sub AssignIDToResources(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal saveMode As PDFSaveMode)

            For Each keyValue As System.Collections.DictionaryEntry In m_Canvas.Fonts
                Dim fontResource As PDFFontResource = TryCast(keyValue.Value, PDFFontResource)
                If fontResource.MatchesSaveMode(saveMode) Then
                    fontResource.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            Next

            Dim j As Integer
            For j = 0 To m_Canvas.Images.Count - 1
                Dim image As PDFImageData = TryCast(m_Canvas.Images(j), PDFImageData)
                If image.MatchesSaveMode(saveMode) Then
                    image.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            Next

            Dim k As Integer
            For k = 0 To blocksData.Count - 1
                Dim blockData As PDFBlockData = TryCast(blocksData(k), PDFBlockData)
                If blockData.MatchesSaveMode(saveMode) Then
                    blockData.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            Next

            Dim i As Integer
            For i = 0 To m_Canvas.Patterns.Count - 1

                Dim customPattern As PDFCustomBrush = CType(m_Canvas.Patterns(i), PDFCustomBrush)
                If customPattern.Pattern.MatchesSaveMode(saveMode) Then
                    customPattern.Pattern.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

            Next

            For i = 0 To m_Canvas.GraphicStates.Count - 1

                Dim graphicState As PDFGraphicState = CType(m_Canvas.GraphicStates(i), PDFGraphicState)
                If graphicState.MatchesSaveMode(saveMode) Then
                    graphicState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

            Next

            For i = 0 To m_Canvas.ColorSpaces.Count - 1

                Dim colorSpace As Graphics.ColorSpaces.PDFColorSpace = CType(m_Canvas.ColorSpaces(i), Graphics.ColorSpaces.PDFColorSpace)
                Dim separationColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)
                ' For an imported separation the save-mode test is asked of the color space, but
                ' the number goes to its imported object.
                If Not separationColorSpace Is Nothing Then
                    If separationColorSpace.MatchesSaveMode(saveMode) Then
                        separationColorSpace.ImportedObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                ElseIf colorSpace.MatchesSaveMode(saveMode) Then
                    colorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

            Next

            For i = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).AssignIDToResources(saveSessionID, pdfObjectID, assignMode, saveMode)
            Next

            For i = 0 To m_Canvas.FormContents.Count - 1
                Dim formContent As PDFFormContent = CType(m_Canvas.FormContents(i), PDFFormContent)
                Dim importedContent As PDFImportedContent = formContent.ImportedContent
                If Not importedContent.SharedResources Is Nothing Then
                    If Not importedContent.SharedResources.Images Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.Images.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Images(c), PDFReferencedContent)
                            Dim imageStream As PDFImageStream = CType(refContent.Content, PDFImageStream)
                            If imageStream.MatchesSaveMode(saveMode) Then
                                imageStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Patterns Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.Patterns.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Patterns(c), PDFReferencedContent)
                            Dim pattern As PDFImportedObject = CType(refContent.Content, PDFImportedObject)
                            If pattern.MatchesSaveMode(saveMode) Then
                                pattern.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Shadings Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.Shadings.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Shadings(c), PDFReferencedContent)
                            Dim importedShading As PDFImportedShading = CType(refContent.Content, PDFImportedShading)
                            If importedShading.MatchesSaveMode(saveMode) Then
                                importedShading.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Annotations Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.Annotations.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Annotations(c), PDFReferencedContent)
                            Dim sharedAnnotation As PDFSharedAnnotation = CType(refContent.Content, PDFSharedAnnotation)
                            If sharedAnnotation.MatchesSaveMode(saveMode) Then
                                sharedAnnotation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.XObjects Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.XObjects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.XObjects(c), PDFReferencedContent)
                            Dim sharedXObject As PDFSharedXObject = CType(refContent.Content, PDFSharedXObject)
                            If sharedXObject.MatchesSaveMode(saveMode) Then
                                sharedXObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.FormObjects Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.FormObjects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.FormObjects(c), PDFReferencedContent)
                            Dim form_object As PDFSharedFormObject = CType(refContent.Content, PDFSharedFormObject)
                            If form_object.MatchesSaveMode(saveMode) Then
                                form_object.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Objects Is Nothing Then
                        Dim c As Integer
                        For c = 0 To importedContent.SharedResources.Objects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Objects(c), PDFReferencedContent)
                            Dim importedObject As PDFImportedObject = refContent.Content
                            If importedObject.MatchesSaveMode(saveMode) Then
                                importedObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                            End If
                        Next
                    End If
                End If
            Next

            For i = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).AssignIDToImportedResources(saveSessionID, pdfObjectID, assignMode, saveMode)
            Next

        End Sub

        ''' <summary>
        ''' Canvas streams are numbered before layer streams; SaveContentStreams writes them in that
        ''' same order.
        ''' </summary>
        Protected Friend Overridable Sub AssignIDToContentStreams(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            m_Canvas.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
            m_Canvas.Layers.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Writes the page and everything AssignPageObjectIDs numbered, and exits at once when
        ''' IsSaved reports the page done for this save session. The base SaveObject runs first,
        ''' then the page dictionary, annotations, raw annotations, widgets, canvas links, actions,
        ''' resource dictionary, resources, content streams, converter and separation. Every object
        ''' must already carry its number, because the page dictionary refers to them by number. An
        ''' owner document is required for the widget list.
        ''' </summary>
        Friend Sub SavePage(ByVal doc As PDFDocument, ByVal pdfStream As Stream, ByVal saveMode As PDFSaveMode)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub
            MyBase.SaveObject(doc, pdfStream)

            Me.SavePageObject(doc, pdfStream)

            Dim i As Integer
            For i = 0 To m_Annotations.Count - 1
                m_Annotations(i).SaveObject(doc, pdfStream)
            Next

            If Not rawAnnotations Is Nothing AndAlso rawAnnotations.Count > 0 Then
                Dim j As Integer
                For j = 0 To rawAnnotations.Count - 1
                    Dim importedObj As PDFImportedObject = CType(rawAnnotations(j), PDFImportedObject)
                    importedObj.SaveObject(doc, pdfStream)
                Next
            End If

            Dim relatedFields As ArrayList = ownerDocument.GetPageWidgets(Me)
            For i = 0 To relatedFields.Count - 1
                Dim produceField As PDFWidgetAnnotation = CType(relatedFields(i), PDFWidgetAnnotation)
                produceField.SaveObject(doc, pdfStream)
            Next

            Me.SaveLinkObjects(doc, pdfStream)

            If Not m_OpenAction Is Nothing Then
                m_OpenAction.SaveObject(doc, pdfStream)
            End If

            If Not m_CloseAction Is Nothing Then
                m_CloseAction.SaveObject(doc, pdfStream)
            End If

            SaveResourceDictionaryObject(doc, pdfStream)
            Me.SaveObjects(doc, pdfStream, saveMode)
            Me.SaveContentStreams(doc, pdfStream)

            If Not converter Is Nothing Then
                converter.SaveObject(doc, pdfStream)
            End If

            If Not Me.separationInfo Is Nothing Then
                separationInfo.SaveObject(doc, pdfStream)
            End If

        End Sub

        ''' <summary>
        ''' Writes the page dictionary for the numbered path. Unlike SavePDFObject, /Parent is the
        ''' document's page tree, /Resources is the number reserved by AssignPageObjectIDs, sizes
        ''' use up to four decimals (595.28 prints as 595.28, 612 as 612), and /Contents comes from
        ''' GetContentStreamReferences. /Annots lists link references, then GetAnnotationReferences
        ''' with ignoreAnnots True, so signature widgets are listed as widgets.
        ''' </summary>
        Protected Friend Overridable Sub SavePageObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            Dim content As New StringBuilder(128)
            Dim transitionString As String
            If m_Transition Is Nothing Then
                transitionString = ""
            Else
                transitionString = m_Transition.ToString
            End If
            Dim templateString As String = Me.GetContentStreamReferences()
            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Page" & vbLf & "/Parent {1} 0 R" & _
                vbLf & "/Resources {2} 0 R" & vbLf & "/MediaBox [0 0 {3:0.####} {4:0.####}]" & vbLf & "/CropBox [0 0 {3:0.####} {4:0.####}]" & vbLf & _
                "/Contents [{5}]" & vbLf & "{6}", MyBase.objectID, doc.PageTree.ObjectNumber, Me.resourceDictionaryID, m_LogicalUnit.ToPDFUnitX(Width), m_LogicalUnit.ToPDFUnitY(Height), templateString, transitionString)

            Dim annotationsString As String = m_Canvas.GetLinkReferences() & Me.GetAnnotationReferences(True)

            If ((Not rawAnnotations Is Nothing) AndAlso (rawAnnotations.Count > 0)) OrElse annotationsString.Length > 0 Then
                content.AppendFormat("/Annots [{0} ", annotationsString)
                If Not rawAnnotations Is Nothing Then
                    Dim i As Integer
                    For i = 0 To rawAnnotations.Count - 1
                        Dim annot As PDFImportedObject = CType(rawAnnotations(i), PDFImportedObject)
                        content.AppendFormat("{0} 0 R ", annot.ObjectNumber)
                        If i Mod 10 = 0 AndAlso i > 0 Then
                            content.Append(ControlChars.Lf)
                        End If
                    Next
                End If
                content.Append("]" & vbLf)
            End If

            If Not Me.m_OpenAction Is Nothing OrElse Not Me.m_CloseAction Is Nothing Then

                content.Append("/AA <<" & vbLf)

                If Not Me.m_OpenAction Is Nothing Then
                    content.AppendFormat("/O {0} 0 R" & vbLf, Me.m_OpenAction.ObjectNumber)
                End If

                If Not Me.m_CloseAction Is Nothing Then
                    content.AppendFormat("/C {0} 0 R" & vbLf, Me.m_CloseAction.ObjectNumber)
                End If

                content.Append(">>" & vbLf)

            End If

            If Not separationInfo Is Nothing AndAlso separationInfo.SeparationID.Length > 0 Then
                content.AppendFormat("/SeparationInfo {0} 0 R" & vbLf, separationInfo.ObjectNumber)
            End If

            For Each keyValue As DictionaryEntry In m_CustomProperties
                If Not TypeOf (keyValue.Key) Is String OrElse _
                   Not TypeOf (keyValue.Value) Is String Then
                    Continue For
                End If
                Dim key As String = CStr(keyValue.Key)
                Dim value As String = CStr(keyValue.Value)
                If Util.PDFUtil.IsPageKey("/" & key) Then
                    Continue For
                End If
                Dim buf() As Byte = PdfCore.PdfUtils.EncodeText(value)
                Dim textValue As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, buf)

                content.AppendFormat("/{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(key), textValue)
            Next

            content.Append(">>" & vbLf & "endobj" & vbLf)
            ' The length is the difference of stream positions, so it covers every byte
            ' WriteObjectToStream emits for the dictionary; it is recorded under the page's object
            ' ID.
            Dim fileStart As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, content)
            Dim fileEnd As Long = pdfStream.Position
            doc.UpdateCrossRefList(MyBase.objectID, fileEnd - fileStart)
        End Sub

        ''' <summary>
        ''' Writes the resource dictionary under the number AssignPageObjectIDs reserved. It merges
        ''' canvas resources when forms are drawn, as SavePDFObject does, but does not merge the
        ''' template's resources; template references still arrive through the get...References
        ''' helpers. Its byte length is recorded in the cross-reference list like the page's.
        ''' </summary>
        Protected Friend Overridable Sub SaveResourceDictionaryObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            Dim content As New StringBuilder(128)
            Dim xObjects As String = Me.getXObject()
            Dim fontReferences As String = Me.getFontsReferences()
            Dim patternReferences As String = Me.getPatternsReferences()
            Dim graphicStatesReferences As String = Me.getGraphicStatesReferences()
            Dim colorSpacesReferences As String = Me.getColorSpacesReferences()
            Dim gsObjectsReferences As String = ""
            Dim propertiesReferences As String = getPropertiesReferences()

            If m_Canvas.FormContents.Count > 0 OrElse m_Canvas.Layers.FormContentsCount > 0 Then

                xObjects = Me.MergeResources(xObjects, "/XObject")
                fontReferences = Me.MergeResources(fontReferences, "/Font")
                graphicStatesReferences = Me.MergeResources(graphicStatesReferences, "/ExtGState")
                colorSpacesReferences = Me.MergeResources(colorSpacesReferences, "/ColorSpace")
                patternReferences = Me.MergeResources(patternReferences, "/Pattern")
                gsObjectsReferences = Me.MergeResources(gsObjectsReferences, "/Shading")
                propertiesReferences = Me.MergeResources(propertiesReferences, "/Properties")

            End If

            content.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & "{1}{2}{3}{4}{5}{6}{7}>>" & vbLf & "endobj" & vbLf, Me.resourceDictionaryID, xObjects, fontReferences, graphicStatesReferences, colorSpacesReferences, patternReferences, gsObjectsReferences, propertiesReferences)
            Dim fileStart As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, content)
            Dim fileEnd As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.resourceDictionaryID, fileEnd - fileStart)
        End Sub

        ''' <summary>
        ''' Mirror of AssignIDToResources: the same groups in the same order with the same
        ''' MatchesSaveMode tests, calling SaveObject instead of AssignObjectID.
        ''' </summary>
        Friend Overridable Sub SaveResources(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream, ByVal saveMode As PDFSaveMode)

            For Each keyValue As System.Collections.DictionaryEntry In m_Canvas.Fonts
                Dim fontResource As PDFFontResource = TryCast(keyValue.Value, PDFFontResource)
                If fontResource.MatchesSaveMode(saveMode) Then
                    fontResource.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To m_Canvas.Images.Count - 1
                Dim image As PDFImageData = TryCast(m_Canvas.Images(i), PDFImageData)
                If image.MatchesSaveMode(saveMode) Then
                    image.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To Me.blocksData.Count - 1
                Dim blockData As PDFBlockData = TryCast(Me.blocksData(i), PDFBlockData)
                If blockData.MatchesSaveMode(saveMode) Then
                    blockData.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To m_Canvas.Patterns.Count - 1
                Dim customPattern As PDFCustomBrush = CType(m_Canvas.Patterns(i), PDFCustomBrush)
                If customPattern.Pattern.MatchesSaveMode(saveMode) Then
                    customPattern.Pattern.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To m_Canvas.GraphicStates.Count - 1
                Dim graphicState As PDFGraphicState = CType(m_Canvas.GraphicStates(i), PDFGraphicState)
                If graphicState.MatchesSaveMode(saveMode) Then
                    graphicState.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To m_Canvas.ColorSpaces.Count - 1
                Dim colorSpace As Graphics.ColorSpaces.PDFColorSpace = CType(m_Canvas.ColorSpaces(i), Graphics.ColorSpaces.PDFColorSpace)
                Dim separationColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)

                If Not separationColorSpace Is Nothing Then
                    If separationColorSpace.MatchesSaveMode(saveMode) Then
                        separationColorSpace.ImportedObject.SaveObject(doc, pdfStream)
                    End If
                ElseIf colorSpace.MatchesSaveMode(saveMode) Then
                    colorSpace.SaveObject(doc, pdfStream)
                End If
            Next

            For i As Integer = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).SaveResources(doc, pdfStream, saveMode)
            Next

            For i As Integer = 0 To m_Canvas.FormContents.Count - 1
                Dim formContent As PDFFormContent = CType(m_Canvas.FormContents(i), PDFFormContent)
                Dim importedContent As PDFImportedContent = formContent.ImportedContent
                If Not importedContent.SharedResources Is Nothing Then
                    If Not importedContent.SharedResources.Images Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.Images.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Images(j), PDFReferencedContent)
                            Dim imageStream As PDFImageStream = CType(refContent.Content, PDFImageStream)
                            If imageStream.MatchesSaveMode(saveMode) Then
                                imageStream.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Patterns Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.Patterns.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Patterns(j), PDFReferencedContent)
                            Dim pattern As PDFImportedObject = CType(refContent.Content, PDFImportedObject)
                            If pattern.MatchesSaveMode(saveMode) Then
                                pattern.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Shadings Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.Shadings.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Shadings(j), PDFReferencedContent)
                            Dim importedShading As PDFImportedShading = CType(refContent.Content, PDFImportedShading)
                            If importedShading.MatchesSaveMode(saveMode) Then
                                importedShading.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Annotations Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.Annotations.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Annotations(j), PDFReferencedContent)
                            Dim sharedAnnotation As PDFSharedAnnotation = CType(refContent.Content, PDFSharedAnnotation)
                            If sharedAnnotation.MatchesSaveMode(saveMode) Then
                                sharedAnnotation.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.XObjects Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.XObjects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.XObjects(j), PDFReferencedContent)
                            Dim sharedXObject As PDFSharedXObject = CType(refContent.Content, PDFSharedXObject)
                            If sharedXObject.MatchesSaveMode(saveMode) Then
                                sharedXObject.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.FormObjects Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.FormObjects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.FormObjects(j), PDFReferencedContent)
                            Dim form_object As PDFSharedFormObject = CType(refContent.Content, PDFSharedFormObject)
                            If form_object.MatchesSaveMode(saveMode) Then
                                form_object.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                    If Not importedContent.SharedResources.Objects Is Nothing Then
                        For j As Integer = 0 To importedContent.SharedResources.Objects.Count - 1
                            Dim refContent As PDFReferencedContent = CType(importedContent.SharedResources.Objects(j), PDFReferencedContent)
                            Dim importedObject As PDFImportedObject = refContent.Content
                            If importedObject.MatchesSaveMode(saveMode) Then
                                importedObject.SaveObject(doc, pdfStream)
                            End If
                        Next
                    End If
                End If
            Next

            For i As Integer = 0 To m_Canvas.Layers.Count - 1
                m_Canvas.Layers(i).SaveImportedResources(doc, pdfStream, saveMode)
            Next
        End Sub

        ''' <summary>
        ''' Writes the canvas links in list order, the order in which AssignPageObjectIDs numbered
        ''' them.
        ''' </summary>
        Protected Friend Overridable Sub SaveLinkObjects(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            For j As Integer = 0 To m_Canvas.Links.Count - 1
                Dim link As PDFLink = TryCast(m_Canvas.Links(j), PDFLink)
                link.SaveObject(doc, pdfStream)
            Next
        End Sub

        Protected Friend Overridable Sub SaveContentStreams(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            m_Canvas.SaveContentStreams(doc, pdfStream)
            m_Canvas.Layers.SaveContentStreams(doc, pdfStream)
        End Sub

        ''' <summary>
        ''' Builds the content streams of the canvas and its layers, then adds an empty stream when
        ''' the canvas itself has none, so the canvas always contributes at least one content stream
        ''' even when nothing was drawn on it.
        ''' </summary>
        Protected Friend Overridable Sub CreateContentStreams()
            m_Canvas.CreateContentStreams()
            m_Canvas.Layers.CreateContentStreams()

            If m_Canvas.ContentStreams.Count = 0 Then
                Dim contentStream As New PDFContentStream
                contentStream.SetContentStream(New Byte() {})
                m_Canvas.ContentStreams.Add(contentStream)
            End If
        End Sub

        ''' <summary>
        ''' Canvas streams first, then layers, the same order in which they are numbered and
        ''' written.
        ''' </summary>
        Protected Friend Overridable Function GetContentStreamReferences() As String
            Return m_Canvas.GetContentStreamReferences() & m_Canvas.Layers.GetContentStreamReferences()
        End Function

#End Region 'Methods

#Region " Members under the names their callers use "

        ''' <summary>
        ''' Only stored here and read or set through NextCreationOrderIndex; this class never
        ''' advances it.
        ''' </summary>
        Protected m_NextCreationOrderIndex As Integer = 0
        ''' <summary>
        ''' Created empty for each page and handed out through pdfXObjects; this class never adds to
        ''' it.
        ''' </summary>
        Protected m_XObjects As New ArrayList

        ''' <summary>
        ''' The creation order the next field added to the page takes.
        ''' </summary>
        Friend Property NextCreationOrderIndex() As Integer
            Get
                Return m_NextCreationOrderIndex
            End Get
            Set(ByVal Value As Integer)
                m_NextCreationOrderIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' The form XObjects drawn on the page.
        ''' </summary>
        Friend ReadOnly Property pdfXObjects() As ArrayList
            Get
                Return m_XObjects
            End Get
        End Property

        ''' <summary>
        ''' A vertical length in the page's logical unit, in PDF points.
        ''' </summary>
        Friend Function ToPDFUnitY(ByVal value As Single) As Single
            ' Delegates to the page's current logical unit, so a LogicalUnit change alters the
            ' result for the same value.
            Return m_LogicalUnit.ToPDFUnitY(value)
        End Function

        ''' <summary>
        ''' The terminal fields of a page that belongs to no document yet.
        ''' </summary>
        Friend Function GetFields() As ArrayList
            ' Builds a new list on every call from the field collection's RootFields, with Nothing
            ' passed as the second argument of PDFDocument.CollectFields.
            Dim result As New ArrayList
            PDFDocument.CollectFields(m_Fields.RootFields, Nothing, result)
            Return result
        End Function

        ''' <summary>
        ''' Linear search by Name over a freshly built GetFields list; the first match wins and
        ''' Nothing comes back when no field has that name. Each call rebuilds the list, so repeated
        ''' lookups repeat the whole walk.
        ''' </summary>
        Friend Function GetField(ByVal name As String) As PDFField
            For Each field As PDFField In GetFields()
                If field.Name = name Then Return field
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Takes the separation a layer or imported content brings as the page's own.
        ''' </summary>
        Friend Sub RegisterSeparation(ByVal separation As PDFFile.PDFSeparationInfo)
            ' A Nothing argument leaves the current separation in place; otherwise the last one
            ' registered wins.
            If separation IsNot Nothing Then separationInfo = separation
        End Sub

        ''' <summary>
        ''' Releases the page; classes built on the page release their own parts and then call this.
        ''' </summary>
        Friend Overridable Sub Clear()
            ' Only forwards to ReleaseResources, so the page is unusable afterwards.
            ReleaseResources()
        End Sub

        ''' <summary>
        ''' Commits the content of the forms drawn on the canvas, in the stream-order writer.
        ''' </summary>
        Friend Overridable Sub CommitFormContentToFile(ByVal pdfStream As Stream)
            m_Canvas.CommitFormContentToFile(pdfStream)
        End Sub

        ''' <summary>
        ''' Same result as MergeResources under another name; an override of MergeResources changes
        ''' this as well.
        ''' </summary>
        Friend Overridable Function CombinePDFDictionaryEntries(ByVal entries As String, ByVal resourceKey As String) As String
            Return MergeResources(entries, resourceKey)
        End Function

        ''' <summary>
        ''' Numbers the page's resources; classes built on the page number their own first.
        ''' </summary>
        Friend Overridable Sub AssignIDToResourceObjects(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal objectMode As PDFSaveMode)
            ' Forwards to AssignIDToResources. AssignPageObjectIDs calls this, so an override can
            ' number extra objects in the same slot, between the resource dictionary and the
            ' content streams.
            AssignIDToResources(saveSessionID, pdfObjectID, assignMode, objectMode)
        End Sub

        ''' <summary>
        ''' Writes the page's resources; classes built on the page write their own first.
        ''' </summary>
        Friend Overridable Sub SaveObjects(ByVal doc As PDFDocument, ByVal pdfStream As Stream, ByVal saveMode As PDFSaveMode)
            ' Forwards to SaveResources; SavePage calls it right after the resource dictionary,
            ' the same slot the numbering pass uses.
            SaveResources(doc, pdfStream, saveMode)
        End Sub

        ''' <summary>
        ''' Numbers the fonts and images of the page's canvas and layers in the stream-order writer.
        ''' </summary>
        Friend Overridable Sub AssignIDToFontsAndImagesObjects(ByVal objID As Integer)
            ' Canvas first, then layers, each given the same objID.
            m_Canvas.AssignIDToImagesAndFontsObjects(objID)
            m_Canvas.Layers.AssignIDToImagesAndFontsObjects(objID)
        End Sub

        ''' <summary>
        ''' The stream-order writer's save of the page and its resource dictionary.
        ''' </summary>
        Friend Overridable Sub SavePageAndResources(ByVal outputStream As Stream, ByRef objID As Integer)
            ' Uses the page's own owner document as the document, so the page must belong to one;
            ' objID comes back advanced past the resource dictionary by SavePDFObject.
            SavePDFObject(ownerDocument, outputStream, objID)
        End Sub

#End Region

    End Class

End Namespace
