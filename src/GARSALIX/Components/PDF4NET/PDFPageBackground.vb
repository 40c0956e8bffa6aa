Imports System.Drawing
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports PdfObjects
Imports PdfContentMarking
Imports PdfResources
Imports PdfGraphicStates

Namespace GARSALIX.Components.PDF4NET
''' <summary>
''' The background is an object that is drawn on all pages in the document.
'''  The background object is rendered before the page objects so,
'''  it will appear behind the page content.
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFPageBackground
    Inherits PDFObject
    ''' <summary>
    ''' The background is stored as a form XObject; every drawing, size and orientation setting
    ''' below is forwarded to it.
    ''' </summary>
    Private formX As PDFFormXObject
    Private backgroundLocation As RectangleF
    Private displayObject As Boolean
    Private printObject As Boolean
    Private extGState As PDFGraphicState


#Region "public fields"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="PDFPageBackground"/> class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The form must exist before Init, because Init writes into its content properties.
        formX = New PDFFormXObject
        Init()
    End Sub

    ''' <summary>
    ''' Creates the object from an imported content.
    ''' </summary>
    ''' <param name="importedContent">Content of the imported.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal importedContent As PDFFile.PDFImportedContent)
        formX = New PDFFormXObject(importedContent)
        Init()
    End Sub

    Friend ReadOnly Property FormXObject() As PDFFormXObject
        Get
            Return formX
        End Get
    End Property

    ''' <summary>
    ''' Gets the canvas, where the user will draw the background.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend ReadOnly Property pdfXObject() As PDFFormXObject
        Get
            Return formX
        End Get
    End Property

    Public ReadOnly Property Canvas() As PDFBasicCanvas
        Get
            Return formX.Canvas
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the rectangle where the background will be drawn;
    '''  by default, it is the whole page
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Location() As RectangleF
        Get
            Return backgroundLocation
        End Get
        Set(ByVal Value As RectangleF)
            backgroundLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the orientation of the background
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Orientation() As Single
        Get
            Return formX.Orientation
        End Get
        Set(ByVal Value As Single)
            formX.Orientation = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the background object is displayed in the document
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Display() As Boolean
        Get
            Return Me.displayObject
        End Get
        Set(ByVal Value As Boolean)
            Me.displayObject = Value

            ' Item(0) is the "Background" resource item that Init adds, so this setter depends on
            ' Init having run. Both constructors call it.
            Me.formX.ContentProperties.PropertyResources.Items.Item(0).ViewState = Me.displayObject
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether this backgound object is printed or not
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Print() As Boolean
        Get
            Return Me.printObject
        End Get
        Set(ByVal Value As Boolean)
            Me.printObject = Value

            ' One flag drives both print and export, so a background that is not printed is not
            ' exported either.
            Me.formX.ContentProperties.PropertyResources.Items.Item(0).PrintState = Me.printObject
            Me.formX.ContentProperties.PropertyResources.Items.Item(0).ExportState = Me.printObject
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the background opacity, measured in percentages(between 0 and 100)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Opacity() As Single
        Get
            Return Me.extGState.Transparency.FillOpacity * 100
        End Get
        Set(ByVal Value As Single)
            ' Values are clamped to 0..100 and stored as a 0..1 fraction. For example, 150 is
            ' stored as 1.0 and 40 as 0.4.
            Dim percent As Single = Value
            If percent < 0 Then percent = 0
            If percent > 100 Then percent = 100

            Me.extGState.Transparency.FillOpacity = percent / 100

            ' Fill and stroke opacity always get the same value, so the getter can read fill
            ' opacity alone.
            Me.extGState.Transparency.StrokeOpacity = percent / 100
        End Set
    End Property
#End Region


    Friend Property GraphicsState() As PDFGraphicState
        Get
            Return Me.extGState
        End Get
        Set(ByVal Value As PDFGraphicState)
            Me.extGState = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the background
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Width() As Single
        Get
            Return formX.Width
        End Get
        Set(ByVal Value As Single)
            formX.Width = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of the background
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Height() As Single
        Get
            Return formX.Height
        End Get
        Set(ByVal Value As Single)
            formX.Height = Value
        End Set
    End Property

#Region "Init()"
    ''' <summary>
    ''' By default the background is visible, printed and fully opaque. Marked content is enabled so
    ''' the form's content is tagged with the "Background" property resource.
    ''' </summary>
    Private Sub Init()
        Me.displayObject = True
        Me.printObject = True

        Dim mc As New PDFMarkedContent
        mc.Enabled = True
        Me.formX.ContentProperties.MarkedContent = mc

        Dim rs As New PDFResourceItem
        rs.ID = PDFResourceTypes.BG
        rs.Name = "Background"

        Dim rc As New PDFResourceContainer
        rc.Items.Add(rs)

        Me.formX.ContentProperties.PropertyResources = rc

        extGState = New PDFGraphicState
        extGState.Transparency = New PDFTransparency
        extGState.Transparency.FillOpacity = 1.0F
        extGState.Transparency.StrokeOpacity = 1.0F
    End Sub
#End Region

    ''' <summary>
    ''' The first-page assignment is forwarded to the form and the graphic state. The graphic state
    ''' is checked first because the GraphicsState setter can leave it as Nothing.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        Me.formX.AssignObjectToFirstPage(firstPageID)
        If Not Me.extGState Is Nothing Then
            Me.extGState.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub
End Class

End Namespace
