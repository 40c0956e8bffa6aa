Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents an appearance state for a <see cref="PDFWidgetAnnotation">Widget Annotation</see>
    ''' </summary>
    <ComVisible(True)> _
    Public Class PDFFieldAppearance
        Inherits PDFObject


#Region "Private widget fields"
        Friend _widgetAnnotation As PDFWidgetAnnotation
        ''' <summary>
        ''' True only after Font is given a font of size 0, and False otherwise.
        ''' </summary>
        Friend _sizeUpdated As Boolean
#End Region

#Region "Protected fields"
        ''' <summary>
        ''' Starts True. The setters below can only turn it on; only the OverrideExistingAppearance
        ''' property turns it off.
        ''' </summary>
        Protected _overrideExistingAppearance As Boolean
        Protected Friend appearance As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject

        Protected _font As GARSALIX.Components.PDF4NET.Graphics.PDFFont
#End Region

#Region "Contructors"

        ''' <summary>
        ''' Leaves the widget annotation Nothing. Rotation, TabOrderIndex, Align, the position and
        ''' size properties, Border, the colours, VisibilityStatus, Page and the Font setter all
        ''' dereference it and throw until WidgetAnnotation is set.
        ''' </summary>
        Public Sub New()
            ' A fixed size of 10 keeps _sizeUpdated False.
            Me._font = New GARSALIX.Components.PDF4NET.Graphics.PDFFont(GARSALIX.Components.PDF4NET.Graphics.FontFace.Helvetica, 10)
            Me.appearance = New GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject()
            _overrideExistingAppearance = True
            _sizeUpdated = False
        End Sub

        ''' <summary>
        ''' Me.New() runs first so the defaults are in place before the widget is linked.
        ''' </summary>
        Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
            Me.New()
            Me._widgetAnnotation = widgetAnnotation
        End Sub
#End Region

#Region "Private Properties"
        Friend Property WidgetAnnotation() As PDFWidgetAnnotation
            Get
                Return _widgetAnnotation
            End Get
            Set(ByVal value As PDFWidgetAnnotation)
                _widgetAnnotation = value
            End Set
        End Property

        Friend Property SizeUpdated() As Boolean
            Get
                Return _sizeUpdated
            End Get
            Set(ByVal value As Boolean)
                _sizeUpdated = value
            End Set
        End Property
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Gets an GARSALIX.Components.PDF4NET.Forms.PDFWidgetActions object that represents the actions, related to the PDFFieldAppearance object.
        ''' </summary>
        Public ReadOnly Property Actions() As PDFWidgetActions
            Get
                If Not Me._widgetAnnotation Is Nothing Then
                    Return Me._widgetAnnotation.Actions
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the amount that the appearance object is rotated when it is displayed on the screen or printed.
        ''' </summary>
        Public Property Rotation() As Integer
            Get
                Return Me._widgetAnnotation.Rotation
            End Get
            Set(ByVal value As Integer)

                ' Only text box fields mark the appearance for redraw, and only when the value
                ' really changes. PDFBarcodeField derives from PDFField directly, so this never
                ' fires for it and its flag keeps its starting value of True.
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Rotation <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Rotation = value

            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the tab order index of the field appearance 
        ''' </summary>
        Public Property TabOrderIndex() As Integer
            Get
                Return Me._widgetAnnotation.TabOrderIndex
            End Get
            Set(ByVal value As Integer)
                Me._widgetAnnotation.TabOrderIndex = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets whether or not to override any existing appearance state of the field appearance 
        ''' </summary>
        Public Property OverrideExistingAppearance() As Boolean
            Get
                Return _overrideExistingAppearance
            End Get
            Set(ByVal value As Boolean)
                _overrideExistingAppearance = value
            End Set
        End Property

        Friend Property FormXObject() As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject
            Get
                Return appearance
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject)
                appearance = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the coresponding appearance's canvas member (the appearandce is essentially a XFormObject)
        ''' </summary>
        Public Overridable ReadOnly Property Canvas() As PDFBasicCanvas
            Get
                Return appearance.Canvas
            End Get
        End Property


        ''' <summary>
        ''' Gets or sets the PDFFont used for displaying the text from the corresponding form field
        ''' </summary>
        Public Property Font() As GARSALIX.Components.PDF4NET.Graphics.PDFFont
            Get
                Return _font
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFFont)

                ' The fonts are compared by reference, so assigning a new font with identical
                ' settings still forces a redraw. A constructor sets the font before the widget
                ' is bound.
                If Me._widgetAnnotation IsNot Nothing AndAlso TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso Not (_font Is value) Then
                    _overrideExistingAppearance = True
                End If

                _font = value

                ' Assigning Nothing leaves _sizeUpdated as it was.
                If Not _font Is Nothing Then
                    _sizeUpdated = _font.Size = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the horizontal alignment for the text
        ''' </summary>
        Public Property Align() As FieldTextAlign
            Get
                Return Me._widgetAnnotation.Align
            End Get
            Set(ByVal value As FieldTextAlign)
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Align <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Align = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the distance from the left page edge to the left edge of the field appearance
        ''' </summary>
        Public Property Left() As Single
            Get
                Return Me._widgetAnnotation.Left
            End Get
            Set(ByVal value As Single)
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Left <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Left = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the distance from the top edge of the page to the top edge of the field appearance
        ''' </summary>
        Public Property Top() As Single
            Get
                Return Me._widgetAnnotation.Top
            End Get
            Set(ByVal value As Single)
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Top <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Top = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the field appearance's width in units of points (1/72 of an inch)
        ''' </summary>
        Public Property Width() As Single
            Get
                Return Me._widgetAnnotation.Width
            End Get
            Set(ByVal value As Single)
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Width <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Width = value
            End Set
        End Property

        ''' <summary>
        '''  Gets or sets the field appearance's height in units of points (1/72 of an inch)
        ''' </summary>
        Public Property Height() As Single
            Get
                Return Me._widgetAnnotation.Height
            End Get
            Set(ByVal value As Single)
                If TypeOf Me._widgetAnnotation.Field Is PDFTextBoxField AndAlso _
                    Me._widgetAnnotation.Height <> value Then
                    _overrideExistingAppearance = True
                End If

                Me._widgetAnnotation.Height = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the appearance's horizontal and vertical position (in points, or 1/72 of an inch) 
        ''' </summary>
        Public Property Position() As GARSALIX.Components.PDF4NET.Graphics.PDFPoint
            Get
                ' A new point is built on each call, so changing the returned point does not move
                ' the appearance.
                Return New GARSALIX.Components.PDF4NET.Graphics.PDFPoint(Left, Top)
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFPoint)
                ' Goes through Left and Top, so each coordinate gets its own change check.
                Left = value.X
                Top = value.Y
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the size of the appearance
        ''' </summary>
        Public Property Size() As SizeF
            Get
                Return New SizeF(Width, Height)
            End Get
            Set(ByVal value As SizeF)
                Width = value.Width
                Height = value.Height
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the appearance's bounding rectangle
        ''' </summary>
        Public Property Rectangle() As RectangleF
            Get
                ' Top is measured from the top edge of the page, as the Top property describes.
                Return New RectangleF(Left, Top, Width, Height)
            End Get
            Set(ByVal value As RectangleF)
                ' Sets the four parts one by one. On a text box field, a change in any one of them
                ' is enough to force a redraw.
                Left = value.Left
                Top = value.Top
                Width = value.Width
                Height = value.Height
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the border visual properties
        ''' </summary>
        Public Property Border() As PDFFieldBorder
            Get
                ' Border, BackColor, ForeColor and VisibilityStatus do not touch the override
                ' flag, unlike the position, size, font, alignment and rotation setters.
                Return Me._widgetAnnotation.Border
            End Get
            Set(ByVal value As PDFFieldBorder)
                Me._widgetAnnotation.Border = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the annotation's background color  
        ''' </summary>
        Public Property BackColor() As GARSALIX.Components.PDF4NET.Graphics.PDFColor
            Get
                Return Me._widgetAnnotation.BackColor
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFColor)
                Me._widgetAnnotation.BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the annotation's foreground color  
        ''' </summary>
        Public Property ForeColor() As GARSALIX.Components.PDF4NET.Graphics.PDFColor
            Get
                Return Me._widgetAnnotation.ForeColor
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFColor)
                Me._widgetAnnotation.ForeColor = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets whether the appearance is visible or not
        ''' </summary>
        Public Property VisibilityStatus() As FieldVisibilityStatus
            Get
                Return Me._widgetAnnotation.VisibilityStatus
            End Get
            Set(ByVal value As FieldVisibilityStatus)
                Me._widgetAnnotation.VisibilityStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the parent page
        ''' </summary>
        Public ReadOnly Property Page() As PDFPage
            Get
                ' Throws when no widget is linked.
                Return _widgetAnnotation.Page
            End Get
        End Property
#End Region

#Region "Private Methods"
        Friend Overrides Sub _SaveObjectInStream(ByVal body As System.IO.Stream, ByRef fileOffset As Integer)
            ' The document is attached only for the write and detached afterwards, so the widget
            ' must be on a page of a document at this point.
            appearance.XObject.Document = _widgetAnnotation.Page.Document

            appearance.XObject._SaveObjectInStream(body, fileOffset)

            appearance.XObject.Document = Nothing
        End Sub

        ''' <summary>
        ''' The cross-reference entry is written by the form XObject.
        ''' </summary>
        Friend Overrides Sub _SaveXReference(ByVal body As System.IO.Stream)
            appearance.XObject._SaveXReference(body)
        End Sub

        ''' <summary>
        ''' The font is assigned to the same first page as the XObject. A Nothing font is skipped.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            If Not _font Is Nothing Then
                _font.AssignObjectToFirstPage(firstPageID)
            End If

            appearance.XObject.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' The XObject gets its number before the font, and SaveObject writes them in the same
        ''' order.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            appearance.XObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

            If Not _font Is Nothing Then
                _font.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            appearance.XObject.SaveObject(doc, pdfStream)
            If Not _font Is Nothing Then
                _font.SaveObject(doc, pdfStream)
            End If
        End Sub

#End Region


    End Class

    ''' <summary>
    ''' Check box appearance drawn with a ZapfDingbats glyph.
    ''' </summary>
    <ComVisible(True)> _
    Public Class PDFCheckBoxAppearance
        Inherits PDFFieldAppearance

        Private _buttonLabel As String
        Private _exportValue As String = "Yes"


#Region "Constructors"

        Public Sub New()
            ' The base constructor has already set Helvetica 10. This replaces it directly,
            ' bypassing the Font setter, so _sizeUpdated stays False even though the size is 0.
            Me._font = New GARSALIX.Components.PDF4NET.Graphics.PDFFont(GARSALIX.Components.PDF4NET.Graphics.FontFace.ZapfDingbats, 0)
            ' In ZapfDingbats, "4" is the check mark glyph.
            _buttonLabel = "4"
        End Sub


        Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
            Me.New()

            ' Both the field and this widget are centred, which overwrites any alignment the field
            ' already had.
            Me._widgetAnnotation = widgetAnnotation
            widgetAnnotation.Field.Align = GARSALIX.Components.PDF4NET.Forms.FieldTextAlign.Center
            widgetAnnotation.Align = GARSALIX.Components.PDF4NET.Forms.FieldTextAlign.Center
        End Sub

#End Region

#Region "Private Properties"
        Friend Property ButtonLabel() As String
            Get
                Return _buttonLabel
            End Get
            Set(ByVal value As String)
                _buttonLabel = value
            End Set
        End Property

        ''' <summary>
        ''' The name of the on state this appearance draws, written in /AP and as the field value
        ''' when the box is checked. "Yes" until set.
        ''' </summary>
        Friend Property ExportValue() As String
            Get
                Return _exportValue
            End Get
            Set(ByVal value As String)
                _exportValue = value
            End Set
        End Property

        ''' <summary>
        ''' Makes the font one that draws the check symbols: a built-in Symbol font is replaced by
        ''' ZapfDingbats at the same size, as the appearances are drawn with ZapfDingbats glyphs.
        ''' </summary>
        Friend Sub CheckFont()
            If Not _font Is Nothing AndAlso _font.GetType() Is GetType(GARSALIX.Components.PDF4NET.Graphics.PDFFont) AndAlso _font.FontFace = GARSALIX.Components.PDF4NET.Graphics.FontFace.Symbol Then
                _font = New GARSALIX.Components.PDF4NET.Graphics.PDFFont(GARSALIX.Components.PDF4NET.Graphics.FontFace.ZapfDingbats, _font.Size)
            End If
        End Sub


#End Region


    End Class

End Namespace
