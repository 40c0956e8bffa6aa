Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' Specifies the PDF Versions
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDFVersion
        ''' <summary>
        ''' Specifies the PDF version 1.3 
        ''' </summary>
        Version13 = 13
        ''' <summary>
        ''' Specifies the PDF version 1.4
        ''' </summary>
        Version14 = 14
        ''' <summary>
        ''' Specifies the PDF version 1.5 
        ''' </summary>
        Version15 = 15
        ''' <summary>
        ''' Specifies the PDF version 1.6 
        ''' </summary>
        Version16 = 16
    End Enum

    ''' <summary>
    ''' Specifies the Document Page Sizes
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PageSize
        ''' <summary>
        ''' Members without explicit values are numbered from 0 in declaration order, so A0 is 0 and
        ''' Size10x14 is 16. The enum is COM-visible and COM clients see only the numbers, so
        ''' inserting or reordering members changes what they receive.
        ''' </summary>
        A0
        A1
        A2
        A3
        A4
        A5
        B4
        B5
        Letter
        Legal
        Tabloid
        Ledger
        Statement
        Executive
        Folio
        Quarto
        ''' <summary>
        ''' This is the last member (16). Adding new sizes after it keeps the existing values.
        ''' </summary>
        Size10x14
    End Enum

    ''' <summary>
    ''' Which objects a save pass numbers and writes: all of them, only those shared between pages, or
    ''' only the others.
    ''' </summary>
    Friend Enum PDFSaveMode
        AllObjects = 0
        SharedObjects = 1
        NonSharedObjects = 2
    End Enum

    ''' <summary>
    ''' Specifies the Document Page Orientation
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PageOrientation
        ''' <summary>
        ''' Portrait is 0 and so is the value of an unset field.
        ''' </summary>
        Portrait
        Landscape
    End Enum

    ''' <summary>
    ''' Specifies what color space is defined
    ''' </summary>
    <ComVisible(True)> _
    Public Enum ColorSpace
        ''' <summary>
        ''' RGB 0, CMYK 1 and Grayscale 2 follow the same numeric order as PDFDeviceColorSpaceType
        ''' (Rgb 0, Cmyk 1, Gray 2).
        ''' </summary>
        RGB
        CMYK
        ''' <summary>
        ''' The brackets only escape the identifier; the member is still named Grayscale.
        ''' </summary>
        [Grayscale]
    End Enum

    ''' <summary>
    ''' Specifies the document viewing page layout
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PageLayout
        ''' <summary>
        ''' Display one page at a time
        ''' </summary>
        SinglePage = 0
        ''' <summary>
        ''' Display the pages in one column
        ''' </summary>
        OneColumn
        ''' <summary>
        ''' Display the pages in two columns, with odd-numbered pages on the left
        ''' </summary>
        ''' <remarks>Page Layout</remarks>
        TwoColumnLeft
        ''' <summary>
        ''' Display the pages in two columns, with odd-numbered pages on the right
        ''' </summary>
        ''' <remarks>Page Layout</remarks>
        TwoColumnRight
        ''' <summary>
        ''' Display the pages two at a time, with odd-numbered pages on the left
        ''' </summary>
        ''' <remarks>Page Layout</remarks>
        TwoPageLeft
        ''' <summary>
        ''' Display the pages two at a time, with odd-numbered pages on the right
        ''' </summary>
        ''' <remarks>Page Layout</remarks>
        TwoPageRight
    End Enum

    ''' <summary>
    ''' Specifies the page mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum DisplayMode
        ''' <summary>
        ''' Neither the document outline nor the thumbnail images are visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayNone = 0
        ''' <summary>
        ''' Document outline is visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayOutlines
        ''' <summary>
        ''' Thumbnail images are visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayThumbs
        ''' <summary>
        ''' Full-screen mode, with no menu bar, window controls, or any other window visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayFullScreen
        ''' <summary>
        ''' Optional content group panel is visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayOC
        ''' <summary>
        ''' File attachments panel is visible
        ''' </summary>
        ''' <remarks>Page Mode</remarks>
        DisplayAttachments
    End Enum

    ''' <summary>
    ''' Specifies the page numbering style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum NumberingStyle
        ''' <summary>
        ''' The values are explicit, so reordering the members leaves their numbers unchanged.
        ''' </summary>
        UpperCaseRoman = 0
        LowerCaseRoman = 1
        UpperCaseLetter = 2
        LowerCaseLetter = 3
        Arabic = 4
    End Enum

    ''' <summary>
    ''' Specifies how an outline item is displayed
    ''' </summary>
    <ComVisible(True)> _
    <Flags()> _
    Public Enum OutlineDisplay
        ''' <summary>
        ''' This is a Flags enum, so Bold Or Italic is 3. Regular is 0, meaning no bit is set.
        ''' Enum.HasFlag(Regular) is true for every value, so test for Regular with equality.
        ''' </summary>
        Regular = 0
        Italic = 1
        Bold = 2
    End Enum

    ''' <summary>
    ''' Specifies the page transition effect
    ''' </summary>
    ''' <remarks>Page Transitions</remarks>
    <ComVisible(True)> _
    Public Enum PageTransitionEffect
        ''' <summary>
        ''' Two lines sweep across the screen, revealing the new page
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Split
        ''' <summary>
        ''' Multiple lines sweep across the screen
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Blinds
        ''' <summary>
        ''' A box expands or contracts to reveal the new page
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Box
        ''' <summary>
        ''' A single line sweeps across the screen
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Wipe
        ''' <summary>
        ''' The old page goes away revealing the new one
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Dissolve
        ''' <summary>
        ''' The old page dissolves and a line sweeps across the screen
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        Glitter
        ''' <summary>
        ''' No transitional effect is displayed
        ''' </summary>
        ''' <remarks>Page Transitions</remarks>
        NoEffect
    End Enum

    ''' <summary>
    ''' Specifies if the document is to be displayed using right or left to left coordinates
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XAxisDirection
        ''' <summary>
        ''' LeftToRight is 0 and is the default.
        ''' </summary>
        LeftToRight
        RightToLeft
    End Enum

    ''' <summary>
    ''' Specifies if the document is to be displayed using top or bottom to bottom coordinates
    ''' </summary>
    <ComVisible(True)> _
    Public Enum YAxisDirection
        ''' <summary>
        ''' TopToBottom is 0 and is the default.
        ''' </summary>
        TopToBottom
        BottomToTop
    End Enum

    ''' <summary>
    ''' Specifies the angle in which the transition effect will be drawn
    ''' </summary>
    <ComVisible(True)> _
    Public Enum TransitionAngleDirection
        ''' <remarks>Page Transitions</remarks>
        A0
        ''' <remarks>Page Transitions</remarks>
        A90
        ''' <remarks>Page Transitions</remarks>
        A180
        ''' <remarks>Page Transitions</remarks>
        A270
        ''' <remarks>Page Transitions</remarks>
        A315
    End Enum

    ''' <summary>
    ''' Specifies the transition direction to use in the page transition
    ''' </summary>
    ''' <remarks>Page Transitions</remarks>
    <ComVisible(True)> _
    Public Enum TransitionMotionDirection
        ''' <remarks>Page Transitions</remarks>
        Inward
        ''' <remarks>Page Transitions</remarks>
        Outward
    End Enum

    ''' <summary>
    ''' Transition dimension
    ''' </summary>
    <ComVisible(True)> _
    Public Enum TransitionDimension
        ''' <remarks>Page Transitions</remarks>
        Horizontal
        ''' <remarks>Page Transitions</remarks>
        Vertical
    End Enum

End Namespace


Namespace GARSALIX.Components.PDF4NET.Actions
    ''' <summary>
    ''' Specifies the way you want to link to the content
    ''' </summary>
    <ComVisible(True)> _
    Public Enum MagnificationMode
        ''' <summary>
        ''' Specifies the window position and magnification
        ''' </summary>
        XYZ = 0
        ''' <summary>
        ''' Specifies to fit the whole page
        ''' </summary>
        Fit
        ''' <summary>
        ''' Specifies to fit the width of the page
        ''' </summary>
        FitH
        ''' <summary>
        ''' Specifies to fit the height of the page
        ''' </summary>
        FitV
        ''' <summary>
        ''' Specifies to fit the bounding rectangle
        ''' </summary>
        FitR
        ''' <summary>
        ''' Specifies to fit the bounding box
        ''' </summary>
        FitB
        ''' <summary>
        ''' Specifies to fit the width of the bounding box
        ''' </summary>
        FitBH
        ''' <summary>
        ''' Specifies to fit the height of the bounding box
        ''' </summary>
        FitBV
    End Enum

    ''' <summary>
    ''' Specifies a named action.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum NamedAction
        ''' <summary>
        ''' Go to a next page.
        ''' </summary>
        NextPage = 0
        ''' <summary>
        ''' Go to a previous page.
        ''' </summary>
        PrevPage
        ''' <summary>
        ''' Go to a first page of a document.
        ''' </summary>
        FirstPage
        ''' <summary>
        ''' Go to a last page of a document.
        ''' </summary>
        LastPage
        ''' <summary>
        ''' Print a document.
        ''' </summary>
        Print
    End Enum

    ''' <summary>
    ''' Specifies data format used for a submit form action
    ''' </summary>
    <ComVisible(True)> _
    Public Enum SubmitDataFormat
        ''' <summary>
        ''' Field names and values separated by ampersands are encoded and transmitted as an
        '''ASCII string in URL encoding     
        ''' </summary>
        HTML = 0
        URL = HTML
        ''' <summary>
        ''' Forms Data Format. Do not use this option on form fields whose normal values are
        '''constant (such as push buttons). For those fields, form submission is equivalent
        '''to hitting a hot-link.
        ''' </summary>
        FDF
        ''' <summary>
        ''' Forms Data Format encoded as XML. Semantically, this is identical to FDF, but XFDF
        '''obeys the structural rules of XML and is readable by XML-aware tools. Like FDF,
        '''do not use this option on form fields whose normal values are constant
        ''' </summary>
        XFDF
        ''' <summary>
        ''' Submit as a complete PDF document. This option is best used with a form design
        '''that contains only hidden fields, with all user input coming via XFDF as the result
        '''of JavaScript execution triggered on the Validate or Calculate events.
        ''' </summary>
        PDF
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Annotations
    ''' <summary>
    ''' Specifies the flags that define annotation view properties
    ''' </summary>
    <ComVisible(True)> _
    <Flags()> _
    Public Enum AnnotationFlags
        ''' <summary>
        ''' Don't show the annotation
        ''' </summary>
        Hidden = &H2
        ''' <summary>
        ''' Show the annotation on a physical medium when printing the document 
        ''' </summary>
        Print = &H4
        ''' <summary>
        ''' Annotation should not change its appearance to reflect changes in the level of magnification
        ''' </summary>
        NoZoom = &H8
        ''' <summary>
        ''' Annotation should not change its appearance to reflect changes in the page rotation
        ''' </summary>
        NoRotate = &H10
        ''' <summary>
        ''' Don't show the annotation in an interactive viewer 
        ''' </summary>
        NoView = &H20
        ''' <summary>
        ''' Don't allow interaction with the annotation 
        ''' </summary>
        [ReadOnly] = &H40
    End Enum

    ''' <summary>
    ''' Specifies the appearance of the annotation border.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum BorderStyle
        ''' <summary>
        ''' These are the same names as FieldBorderStyle in a different order: Dashed is 1 here and
        ''' 4 there. Convert between the two by name, not by number.
        ''' </summary>
        Solid = 0
        Dashed
        Beveled
        Inset
        Underline
    End Enum

    ''' <summary>
    ''' Specifies icons used to represent annotations. 
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FileAttachmentAnnotationIcon
        ''' <summary>
        ''' None is 0, the value of an unset field.
        ''' </summary>
        None = 0
        Graph
        Paperclip
        PushPin
        Tag
    End Enum

    ''' <summary>
    ''' Specifies icons used to represent text annotations. 
    ''' </summary>
    <ComVisible(True)> _
    Public Enum TextAnnotationIcon
        ''' <summary>
        ''' Implicit values run 0 to 14 in declaration order, and Check is the default.
        ''' </summary>
        Check = 0
        Circle
        Comment
        Cross
        Help
        Insert
        Key
        NewParagraph
        Note
        Paragraph
        RightArrow
        RightPointer
        Star
        UpArrow
        UpLeftArrow
    End Enum

    ''' <summary>
    ''' Specifies the style of the line ending. 
    ''' </summary>
    <ComVisible(True)> _
    Public Enum LineEndingStyle
        ''' <summary>
        ''' None is the last member (5), so a zero-initialized value means Square, not None.
        ''' </summary>
        Square = 0
        Circle
        Diamond
        OpenArrow
        ClosedArrow
        None
    End Enum

    ''' <summary>
    ''' Specifies how highlighting was made.    
    ''' </summary>
    <ComVisible(True)> _
    Public Enum LinkHighlightMode
        ''' <summary>
        ''' No highlighting.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Invert the colors of the annotation rectangle.
        ''' </summary>
        Invert
        ''' <summary>
        ''' Stroke the annotation border.
        ''' </summary>
        Outline
        ''' <summary>
        ''' Push in or out the annotation's appearance.
        ''' </summary>
        Push
    End Enum

    ''' <summary>
    ''' Specifies the markup style of annotation.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum MarkupStyle
        ''' <summary>
        ''' Text is highlighted.
        ''' </summary>
        Highlight = 0
        ''' <summary>
        ''' Text is underlined.
        ''' </summary>
        Underline
        ''' <summary>
        ''' Text is squiggly underlined.
        ''' </summary>
        Squiggly
        ''' <summary>
        ''' Text is crossed out.
        ''' </summary>
        StrikeOut
    End Enum

    ''' <summary>
    ''' Specifies the type of movie to be played in Video Annotation.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum MovieType
        ''' <summary>
        ''' Implicit values run 0 to 18 in declaration order, and Video_Avi is the default.
        ''' </summary>
        Video_Avi = 0
        Video_Flc
        Video_Mp4
        Video_Mpg
        Video_Mpeg
        Video_MsVideo
        Video_QuickTime
        Video_X_Dv
        Video_X_Ivf
        Video_X_Mpeg
        Video_X_Mpg
        Video_X_Ms_Asf
        Video_X_Ms_Asx
        Video_X_Ms_Wm
        Video_X_Ms_Wmp
        Video_X_Ms_Wmv
        Video_X_Ms_Wmx
        Video_X_Ms_Wvx
        Video_X_MsVideo
    End Enum

    ''' <summary>
    ''' Specifies 3D Annotation activation mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DActivationMode
        ''' <summary>
        '''  page open specifies that the annotation is activated when the page is opened, and deactivated when it is closed.
        ''' </summary>
        PageOpen = 0
        ''' <summary>
        ''' page visible specifies that the annotation is activated when the appearance stream is drawn, and deactivated when it is not. 
        ''' </summary>
        PageVisible
        ''' <summary>
        ''' explicit activation specifies that the annotation does not activate on any state change, but only by another annotation.
        ''' </summary>
        ExplicitActivation
    End Enum

    ''' <summary>
    ''' Specifies 3D annotation activation state
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DActivationState
        ''' <summary>
        ''' The annotation is instantiated.
        ''' </summary>
        Instantiated = 0
        ''' <summary>
        ''' The annotation is live.
        ''' </summary>
        Live
    End Enum

    ''' <summary>
    ''' Specifies how the scene must be animated in Annotation 3D.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DAnimationType
        ''' <summary>
        ''' No animation.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' The animation proceeds from its initial state to its final state and then ends.
        ''' </summary>
        Linear = 1
        ''' <summary>
        '''  The animation proceeds from its initial state to its final state, then in the opposite
        ''' direction from its final state to its initial state, and so on.
        ''' </summary>
        Oscillating = 2
    End Enum

    ''' <summary>
    ''' Specifies 3D annotation deactivation mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DDeactivationMode
        ''' <summary>
        ''' page close specifies that the annotation is deactivated when the page is closed.
        ''' </summary>
        PageClose = 0
        ''' <summary>
        ''' The annotation is activated when the appearance stream is drawn, and deactivated when it is not. 
        ''' </summary>
        PageInvisible
        ''' <summary>
        ''' explicit deactivation specifies that the annotation does not activate on any state change, but only by another annotation.
        ''' </summary>
        ExplicitDeactivation
        PageClosed = PageClose
    End Enum

    ''' <summary>
    ''' Specifies 3D annotation deactivation state
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DDeactivationState
        ''' <summary>
        ''' The annotation is not instantiated.
        ''' </summary>
        Uninstantiated = 0
        ''' <summary>
        ''' The annotation is instantiated.
        ''' </summary>
        Instantiated
        ''' <summary>
        '''  The annotation is live.
        ''' </summary>
        Live
    End Enum

    ''' <summary>
    ''' Specifies 3D Annotation render style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DRenderStyle
        ''' <summary>
        ''' Solid fill.
        ''' </summary>
        Solid = 0
        ''' <summary>
        ''' Solid fill with visible line edges. 
        ''' All vertices are drawn.
        ''' Hidden lines are not removed.
        ''' </summary>
        SolidWireframe
        ''' <summary>
        ''' Semi-transparent solid fill with visible line edges.
        ''' All vertices are drawn.
        ''' Hidden features are not removed.
        ''' </summary>
        Transparent
        ''' <summary>
        ''' Semi-transparent solid fill with visible line edges.
        ''' All vertices are drawn.
        ''' Hidden features are not removed.
        ''' </summary>
        TransparentWireframe
        ''' <summary>
        '''  Solid fill with visible line edges for the bounding box of the 3D artwork,
        ''' but not for the 3D artwork itself. 
        ''' All corners of the bounding box are drawn.
        ''' </summary>
        BoundingBox
        ''' <summary>
        '''  Semi-transparent solid fill with visible edges for the bounding box of
        ''' the 3D artwork, but not for the 3D artwork itself.
        ''' All corners of the bounding box are drawn.
        ''' </summary>
        TransparentBoundingBox
        ''' <summary>
        ''' Semi-transparent solid fill with visible line edges for the bounding box of the
        ''' 3D artwork, but not for the 3D artwork itself.
        ''' Only silhouette lines are drawn.
        ''' </summary>
        TransparentBoundingBoxOutline
        ''' <summary>
        ''' No fill, only visible line edges.
        ''' All vertices are drawn.
        ''' Hidden lines are drawn, but visually distinguished from nonhidden lines.
        ''' </summary>
        Wireframe
        ''' <summary>
        ''' Solid fill with visible edges.
        ''' All vertices are drawn.
        ''' Hidden lines are removed,but hidden faces are not.
        ''' </summary>
        ShadedWireframe
        ''' <summary>
        ''' No fill, display only visible line edges.
        ''' All vertices are drawn.
        ''' Hidden lines are not drawn. 
        ''' </summary>
        HiddenWireframe
        ''' <summary>
        ''' No fill, display only visible vertices.
        ''' Hidden vertices are not drawn. 
        ''' </summary>
        Vertices
        ''' <summary>
        ''' Solid fill with visible edges.
        ''' All vertices are drawn.
        ''' Hidden faces are not removed.
        ''' </summary>
        ShadedVertices
        ''' <summary>
        ''' Solid fill with visible edges.
        ''' Saharp edges are drawn.
        ''' Hidden faces are not removed.
        ''' </summary>
        Illustration
        ''' <summary>
        ''' Solid fill with prominent silhouette ines.
        ''' Hidden faces are not removed.
        ''' </summary>
        SolidOutline
        ''' <summary>
        ''' Solid fill with visible edges.
        ''' Sharp lines are drawn, but visually distinguished from nonsharp lines.
        ''' Hidden faces are not removed.
        ''' </summary>
        ShadedIllustration
    End Enum

    ''' <summary>
    ''' Specifies Rubber stamp annotation icon.
    ''' </summary>
    ''' <remarks>Rubber Stamp Annotation</remarks>
    <ComVisible(True)> _
    Public Enum RubberStampAnnotationIcon
        ''' <summary>
        ''' Implicit values run 0 to 18 in declaration order, and Approved is the default.
        ''' </summary>
        Approved
        AsIs
        Confidential
        Departmental
        Draft
        Experimental
        Expired
        Final
        ForComment
        ForPublicRelease
        NotApproved
        NotForPublicRelease
        Sold
        SBRejected
        SHAccepted
        SHInitialHere
        SHSignHere
        SHWitness
        TopSecret
    End Enum

    ''' <summary>
    ''' Specifies  projection clipping style.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DProjectionClipStyle
        ''' <summary>
        ''' Explicit near and far planes specifies that the near and far planes are axis-aligned
        ''' planes perpendicular to the z-axis of the camera coordinate system.
        ''' </summary>
        ExplicitNearFar = 0
        ''' <summary>
        '''  Automatic near and far planes specifies that the near and far planes depends on the view.
        ''' </summary>
        AutomaticNearFar
    End Enum

    ''' <summary>
    ''' Projection scale mode.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DProjectionOrthoScaleMode
        ''' <summary>
        ''' The values are explicit, 0 to 4, and Width is the default.
        ''' </summary>
        Width = 0
        Height = 1
        Min = 2
        Max = 3
        Absolute = 4
    End Enum

    ''' <summary>
    ''' Specifies projection type
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DProjectionType
        ''' <summary>
        '''  Orthographic projection specifies that the camera coordinate system has an
        ''' orthographic perspective.
        ''' </summary>
        Orthographic = 0
        ''' <summary>
        '''  Perspective projection specifies that the camera coordinate system has a
        ''' perspective of projection.
        ''' </summary>
        Perspective
    End Enum

    ''' <summary>
    ''' Specifies 3D Annotation lightning style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF3DLightingStyle
        ''' <summary>
        '''  artwork: specifies that the renderer should create and define a light object for 
        ''' each light defined in the urtwork on the authoring application, rather than for one
        ''' default light.
        ''' </summary>
        Artwork = 0
        ''' <summary>
        ''' No light.
        ''' </summary>
        None
        ''' <summary>
        ''' One light: for all light direction.
        ''' </summary>
        White
        ''' <summary>
        ''' Two lights: left and right directions.
        ''' </summary>
        Day
        ''' <summary>
        ''' Two lights:left and right directions with less intensive colors.
        ''' </summary>
        Night
        ''' <summary>
        ''' Four lights.
        ''' </summary>
        Hard
        ''' <summary>
        ''' Reserved
        ''' </summary>
        Primary
        ''' <summary>
        ''' Reserved
        ''' </summary>
        Blue
        ''' <summary>
        ''' Reserved
        ''' </summary>
        Red
        ''' <summary>
        ''' Reserved
        ''' </summary>
        Cube
        ''' <summary>
        ''' Reserved
        ''' </summary>
        CAD
        ''' <summary>
        ''' One light for all directions.
        ''' </summary>
        Headlamp
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Specifies the type of barcode to be used in barcode fields
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFABarcodeType
        ''' <summary>
        ''' Implicit values start at 0 in declaration order, so Codabar is 0 and the default.
        ''' </summary>
        Codabar
        Code2Of5Industrial
        Code2Of5Interleaved
        Code2Of5Matrix
        Code2Of5Standard
        Code3Of9
        Code3Of9Extended
        Code11
        Code49
        Code93
        Code128
        Code128A
        Code128B
        Code128C
        Code128SSCC
        Ean8
        Ean8Add2
        Ean8Add5
        Ean13
        Ean13Pwcd
        Ean13Add2
        Ean13Add5
        Fim
        Logmars
        Maxicode
        Msi
        Pdf417
        Pdf417Macro
        Plessey
        PostAUSCust2
        PostAUSCust3
        PostAUSReplyPaid
        PostAUSStandard
        PostUKRM4SCC
        PostUSDPBC
        PostUSStandard
        PostUSZip
        QR
        Telepen
        Ucc128
        Ucc128Random
        Ucc128SSCC
        UpcA
        UpcAAdd2
        UpcAAdd5
        UpcAPwcd
        UpcE
        UpcEAdd2
        UpcEAdd5
        UpcEan2
        UpcEan5
        ''' <summary>
        ''' Unknown is last (51), so a zero-initialized field holds Codabar rather than Unknown.
        ''' </summary>
        Unknown
    End Enum

    ''' <summary>
    ''' Specifies form data format
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFADataFormat
        ''' <summary>
        ''' This is the only member (0), so every default value is XML.
        ''' </summary>
        XML
        XMLData = XML
    End Enum

    ''' <summary>
    ''' Specifies image aspect ratio
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFAImageAspect
        ''' <summary>
        ''' Fit is 0 and is the default.
        ''' </summary>
        Fit
        None
        Actual
        Width
        Height
    End Enum

    ''' <summary>
    ''' Specifies image storage mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFAImageStorageMode
        ''' <summary>
        ''' Embed is 0 and is the default.
        ''' </summary>
        Embed
        Link
        Export = Link
    End Enum

    ''' <summary>
    ''' Specifies content's visibility
    ''' </summary>
    ''' <remarks>XFA Specific</remarks>
    <ComVisible(True)> _
    Public Enum XFAContentVisibility
        ''' <summary>
        ''' Visible content displayed. This option is selected by default.
        ''' </summary>
        Visible
        ''' <summary>
        ''' Invisible content displayed. The default appearance for invisible content is to display
        ''' the object contents with a gray background along with the interior width. When selected
        ''' for each field, the content is displayed without a background or border. The visibility
        ''' property for a field may be changed using a PresenceDescriptor by choosing one of
        ''' the visibility options.
        ''' </summary>
        Invisible
        ''' <summary>
        ''' Hidden form field, barcode or graphic
        ''' </summary>
        Hidden
    End Enum

    ''' <summary>
    ''' Specifies radio button state
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFACheckButtonState
        ''' <summary>
        ''' Checked is 0, so an unset state reads as Checked, not Unchecked.
        ''' </summary>
        Checked
        Unchecked
        Neutral
    End Enum

    ''' <summary>
    ''' Specifies list box selection mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFAChoiceListDisplayMode
        ''' <summary>
        ''' Allows a single selection with the list always open (displayed). This option is selected by default.
        ''' </summary>
        UserControl
        ''' <summary>
        ''' Allows a single selection with the drop-down list closed by default. 
        ''' </summary>
        OnEntry
        ''' <summary>
        ''' Allows a single selection with the drop-down list always open.
        ''' </summary>
        Always
        ''' <summary>
        ''' Allows multiple selections using a field with the list always open.
        ''' </summary>
        Multiselect
    End Enum

    ''' <summary>
    ''' Specifies content access
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFAContentAccess
        ''' <summary>
        ''' Specifies whether the field is NonInteractive. Non-interactive fields can’t be navigated to
        ''' </summary>
        NonInteractive
        ''' <summary>
        ''' Specifies whether the content within the field can be modified or not
        ''' </summary>
        Open
        ''' <summary>
        ''' Access is the same as the open option, except that read focus is disabled
        '''</summary>
        [Protected]
        ''' <summary>
        ''' Specifies whether the content within the field can be modified or not
        '''</summary>
        [ReadOnly]
    End Enum

    ''' <summary>
    ''' Specifies content type (text, image, etc)
    ''' </summary>
    <ComVisible(True)> _
    Public Enum XFAContentType
        ''' <summary>
        ''' The brackets escape names that are VB keywords, such as Boolean, Date, Decimal and
        ''' Integer; they do not change the member names. Arc is 0 and is the default.
        ''' </summary>
        Arc
        [Boolean]
        [Date]
        DateTime
        [Decimal]
        [Float]
        Image
        [Integer]
        Line
        [Null]
        Rectangle
        Text
        Time
    End Enum
End Namespace

Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Specifies data format
    ''' </summary>
    <ComVisible(True)> _
    Public Enum DataFormat
        ''' <summary>
        ''' The values are explicit. FDF is 0 here but 1 in SubmitDataFormat, so the two enums
        ''' cannot be swapped by number.
        ''' </summary>
        FDF = 0
        XFDF = 1
        XML = 2
    End Enum

    ''' <summary>
    ''' Specifies export data options
    ''' </summary>
    <ComVisible(True)> _
    <Flags()> _
    Public Enum ExportDataOptions
        ''' <summary>
        ''' This Flags enum has no zero member, so the default value 0 has no name and means no
        ''' option is set.
        ''' </summary>
        FormData = 1
    End Enum

    ''' <summary>
    ''' Specifies field border style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FieldBorderStyle
        ''' <summary>
        ''' A solid rectangle surrounding the annotation. 
        ''' </summary>
        Solid
        ''' <summary>
        ''' A simulated embossed rectangle that appears to be raised from the page surface. 
        ''' </summary>
        Beveled
        ''' <summary>
        ''' A simulated engraved rectangle that appears to be recessed below the page surface.
        ''' </summary>
        Inset
        ''' <summary>
        ''' A single line along the bottom of the annotation rectangle. 
        ''' </summary>
        Underlined
        ''' <summary>
        ''' A dashed rectangle surrounding the annotation.
        ''' </summary>
        Dashed
    End Enum

    ''' <summary>
    ''' Specifies the flags to define annotation's view properties
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FieldVisibilityStatus
        ''' <summary>
        ''' These values are AnnotationFlags bit sums, not a sequence. Visible 4 is Print. Hidden 6
        ''' is Hidden 2 plus Print 4. HiddenPrintable 36 is NoView 32 plus Print 4.
        ''' </summary>
        Visible = 4
        Hidden = 6
        ''' <summary>
        ''' VisibleNonPrintable is 0, so it is the value of an unset field.
        ''' </summary>
        VisibleNonPrintable = 0
        HiddenPrintable = 36
    End Enum

    ''' <summary>
    ''' Specifies highlight mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum HighlightMode
        ''' <summary>
        ''' No highlighting.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Invert the colors of the annotation rectangle. 
        ''' </summary>
        Invert
        ''' <summary>
        ''' Stroke the annotation border.
        ''' </summary>
        Outline
        ''' <summary>
        ''' Push in or out the annotation's appearance.
        ''' </summary>
        [Push]
    End Enum

    ''' <summary>
    ''' Specifies icon layout mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum IconLayoutMode
        ''' <summary>
        ''' No icon; caption only
        ''' </summary>
        NoIcon = 0
        ''' <summary>
        ''' No caption; icon only
        ''' </summary>
        IconOnly
        ''' <summary>
        ''' Caption below the icon
        ''' </summary>
        IconTop
        ''' <summary>
        ''' Caption above the icon
        ''' </summary>
        IconBottom
        ''' <summary>
        ''' Caption to the right of the icon
        ''' </summary>
        IconLeft
        ''' <summary>
        ''' Caption to the left of the icon
        ''' </summary>
        IconRight
        ''' <summary>
        ''' Caption overlaid directly on top of the icon
        ''' </summary>
        IconOverlay
    End Enum

    ''' <summary>
    ''' Specifies symbol style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum SymbolStyle
        ''' <summary>
        ''' Custom is 0 and is the default.
        ''' </summary>
        Custom = 0
        Check
        Circle
        Cross
        Cross2
        Cross3
        Diamond
        Square
        Star
    End Enum

    ''' <summary>
    ''' Specifies field removing mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FieldRemoveOptions
        ''' <summary>
        ''' The default, 0, removes only the active widget; removing every widget needs an explicit
        ''' RemoveAllWidgets.
        ''' </summary>
        RemoveActiveWidget = 0
        RemoveAllWidgets
        RemoveSingleWidget = RemoveActiveWidget
    End Enum

    ''' <summary>
    ''' Specifies field renaming mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FieldRenameOptions
        ''' <summary>
        ''' The default, 0, renames only the active widget.
        ''' </summary>
        RenameActiveWidget = 0
        RenameAllWidgets
        OnlySingleField = RenameActiveWidget
    End Enum

    ''' <summary>
    ''' Specifies field text alignment
    ''' </summary>
    ''' <remarks>
    ''' <note type="caution">
    ''' Aligned texts inside form fields are always 2pt indented from left or right side of the form field box.
    ''' At the same time, vertical alignment is performed by a set of rules based on the box hight and font size:
    ''' - less than 10 - use font's ascender value
    ''' - less than 20 but more than 10 - use font's cap height
    ''' - more than 20 - formula is used (Height - font.ascender * fontSize + 3) / 2
    ''' </note>
    ''' </remarks>
    <ComVisible(True)> _
    Public Enum FieldTextAlign
        ''' <summary>
        ''' Left is 0 and is the default.
        ''' </summary>
        Left
        Center
        Right
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Functions
    ''' <summary>
    ''' Specifies the function interpolation mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum InterpolationMode
        ''' <summary>
        ''' Specifies the linear interpolation mode
        ''' </summary>
        Linear = 1
        ''' <summary>
        ''' Specifies cubic spline interpolation mode
        ''' </summary>
        CubicSpline = 3
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics

    ''' <summary>
    ''' Specifies the dash style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum DashStyle
        ''' <summary>
        ''' Uses custom style set by SetExtendDashPattern and SetExtendDashOffset methods
        ''' </summary>
        Custom = 7
        ''' <summary>
        ''' Specifies a dashed line
        ''' </summary>
        Dash = 1
        ''' <summary>
        ''' Specifies an alternating dash-dot line
        ''' </summary>
        DashDot = 3
        ''' <summary>
        ''' Specifies an alternating dash-dot-dot line
        ''' </summary>
        DashDotDot = 4
        ''' <summary>
        ''' Specifies a dotted line
        ''' </summary>
        [Dot] = 2
        ''' <summary>
        ''' Specifies a solid line
        ''' </summary>
        Solid = 0
    End Enum

    ''' <summary>
    ''' Specifies font face (font family)
    ''' </summary>
    ''' <remarks>Includes all Base14 fonts</remarks>
    <ComVisible(True)> _
    Public Enum FontFace
        ''' <summary>
        ''' Helvetica is 0 and is the default.
        ''' </summary>
        Helvetica
        TimesRoman
        Courier
        Symbol
        ZapfDingbats
    End Enum

    ''' <summary>
    ''' Specifies fill hatch style
    ''' </summary>
    <ComVisible(True)> _
    Public Enum HatchType
        ''' <summary>
        ''' A pattern of lines on a diagonal
        ''' </summary>
        BackwardDiagonal = 3
        ''' <summary>
        ''' A pattern of lines on a diagonal
        ''' </summary>
        ForwardDiagonal = 2
        ''' <summary>
        ''' A pattern of horizontal and vertical lines that cross
        ''' </summary>
        Cross = 4
        ''' <summary>
        ''' A pattern of crisscross lines
        ''' </summary>
        DiagonalCross = 5
        ''' <summary>
        ''' A pattern of horizontal lines
        ''' </summary>
        Horizontal = 0
        ''' <summary>
        ''' A pattern of vertical lines
        ''' </summary>
        Vertical = 1
    End Enum

    ''' <summary>
    ''' Specifies how the ends of the dash are drawn
    ''' </summary>
    <ComVisible(True)> _
    Public Enum LineCap
        ''' <summary>
        ''' The ends of the dash are drawn perpendicular to the line
        ''' </summary>
        Flat = 0
        ''' <summary>
        ''' The ends of the dash are rounded
        ''' </summary>
        Round
        ''' <summary>
        ''' The ends of the dash are drawn extending half the dash width beyond the end of the line
        ''' </summary>
        Square
    End Enum

    ''' <summary>
    ''' Specifies how the join between two line segments is drawn
    ''' </summary>
    <ComVisible(True)> _
    Public Enum LineJoin
        ''' <summary>
        ''' Creates a sharp corner between two line segments
        ''' </summary>
        Miter = 0
        ''' <summary>
        ''' Creates a circular arc between two line segments
        ''' </summary>
        Round
        ''' <summary>
        ''' Creates a beveled corner between two line segments
        '''</summary>
        Bevel
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Specifies the barcode error correction level.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF417ErrorCorrectionLevel
        ''' <summary>
        ''' Error Correction Level 0
        ''' </summary>
        Level0
        ''' <summary>
        ''' Error Correction Level 1
        ''' </summary>
        Level1
        ''' <summary>
        ''' Error Correction Level 2
        ''' </summary>
        Level2
        ''' <summary>
        ''' Error Correction Level 3
        ''' </summary>
        Level3
        ''' <summary>
        ''' Error Correction Level 4
        ''' </summary>
        Level4
        ''' <summary>
        ''' Error Correction Level 5
        ''' </summary>
        Level5
        ''' <summary>
        ''' Error Correction Level 6
        ''' </summary>
        Level6
        ''' <summary>
        ''' Error Correction Level 7
        ''' </summary>
        Level7
        ''' <summary>
        ''' Error Correction Level 8
        ''' </summary>
        Level8
    End Enum

    ''' <summary>
    ''' Specifies input data compaction mode in Pdf417 barcode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDF417DataCompactionMode
        ''' <summary>
        ''' Text data input 
        ''' </summary>
        Text
        ''' <summary>
        ''' Numeric data input
        ''' </summary>
        Numeric
        ''' <summary>
        ''' Unicode data input
        ''' </summary>
        [Byte]
    End Enum

    ''' <summary>
    ''' Barcode symbol size
    ''' </summary>
    <ComVisible(True)> _
    Public Enum MicroPDF417SymbolSize
        ''' <summary>
        ''' Auto is -1, so a zero-initialized value is Size11x1, not Auto; Auto must be set
        ''' explicitly.
        ''' </summary>
        Auto = -1
        ''' <summary>
        ''' Values continue from 0 in declaration order up to Size44x4 at 33.
        ''' </summary>
        Size11x1 = 0
        Size14x1
        Size17x1
        Size20x1
        Size24x1
        Size28x1
        Size8x2
        Size11x2
        Size14x2
        Size17x2
        Size20x2
        Size23x2
        Size26x2
        Size6x3
        Size8x3
        Size10x3
        Size12x3
        Size15x3
        Size20x3
        Size26x3
        Size32x3
        Size38x3
        Size44x3
        Size4x4
        Size6x4
        Size8x4
        Size10x4
        Size12x4
        Size15x4
        Size20x4
        Size26x4
        Size32x4
        Size38x4
        Size44x4
    End Enum

    ''' <summary>
    ''' Barcode symbol size
    ''' </summary>
    <ComVisible(True)> _
    Public Enum DataMatrixSymbolSize
        ''' <summary>
        ''' Auto is -1, so a zero-initialized value is Size10x10, not Auto.
        ''' </summary>
        Auto = -1
        ''' <summary>
        ''' The square sizes take 0 to 23 (Size144x144). The others follow, from 24 (Size8x18) to 29
        ''' (Size16x48).
        ''' </summary>
        Size10x10 = 0
        Size12x12
        Size14x14
        Size16x16
        Size18x18
        Size20x20
        Size22x22
        Size24x24
        Size26x26
        Size32x32
        Size36x36
        Size40x40
        Size44x44
        Size48x48
        Size52x52
        Size64x64
        Size72x72
        Size80x80
        Size88x88
        Size96x96
        Size104x104
        Size120x120
        Size132x132
        Size144x144
        Size8x18
        Size8x32
        Size12x26
        Size12x36
        Size16x36
        Size16x48
    End Enum

    ''' <summary>
    ''' Specifies the barcode text display location.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum BarcodeTextLocation
        ''' <summary>
        ''' The values are explicit, and None is 0 and the default.
        ''' </summary>
        None = 0
        Above = 1
        AboveEmbedded = 2
        Below = 3
        BelowEmbedded = 4
    End Enum

    ''' <summary>
    ''' Specifies the DataMatrix barcode encoding scheme
    ''' </summary>
    <ComVisible(True)> _
    Public Enum DataMatrixEncoding

        ''' <summary>
        ''' Specifies the Auto encoding scheme.
        ''' </summary>
        Auto = 0

        ''' <summary>
        ''' Specifies the ASCII encoding scheme.
        ''' </summary>
        [ASCII]

        ''' <summary>
        ''' Specifies the Base256 encoding scheme.
        ''' </summary>
        Base256

        ''' <summary>
        ''' Specifies the numeric encoding scheme.
        ''' </summary>
        [Numeric]

    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    ''' Specifies device-dependent color space
    ''' </summary>
    <ComVisible(True)> _
    Public Enum PDFDeviceColorSpaceType
        ''' <summary>
        ''' Red-Green-Blue
        ''' </summary>
        Rgb = 0
        ''' <summary>
        ''' Cyan-Magenta-Yellow-Black
        ''' </summary>
        Cmyk = 1
        ''' <summary>
        ''' black and white
        ''' </summary>
        Gray = 2
    End Enum

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts
    ''' <summary>
    ''' Defines CJK font face
    ''' </summary>
    <ComVisible(True)> _
    Public Enum CJKFontFace
        ''' <summary>
        ''' Japanese Gothic font
        ''' </summary>
        HeiseiKakuGothicW5 = 0
        ''' <summary>
        ''' Japanese Mincho font
        ''' </summary>
        HeiseiMinchoW3 = 1
        ''' <summary>
        ''' Korean Gothic font
        ''' </summary>
        HanyangSystemsGothicMedium = 2
        ''' <summary>
        ''' Korean ShinMyeongJo font
        ''' </summary>
        HanyangSystemsShinMyeongJoMedium = 3
        ''' <summary>
        ''' Chinese TrueType font
        ''' </summary>
        MonotypeHeiMedium = 4
        ''' <summary>
        ''' Chinese TrueType font
        ''' </summary>
        MonotypeSungLight = 5
        ''' <summary>
        ''' Chinese TrueType font
        ''' </summary>
        SinoTypeSongLight = 6
        ''' <summary>
        ''' Japanese OpenType font
        ''' </summary>
        KozMinProVIRegular = 7
    End Enum
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    ''' <summary>
    ''' Specifies fill mode
    ''' </summary>
    <ComVisible(True)> _
    Public Enum FillMode
        ''' <summary>
        ''' Specifies winding fill mode
        ''' </summary>
        NonZeroWinding = 2
        ''' <summary>
        ''' Specifies alternate fill mode
        ''' </summary>
        EvenOdd = 1
    End Enum

    ''' <summary>
    ''' Specifies text align
    ''' </summary>
    <ComVisible(True)> _
    Public Enum TextAlign
        ''' <summary>
        ''' Specifies top left alignment
        ''' </summary>
        TopLeft = 9
        ''' <summary>
        ''' Specifies top center alignment
        ''' </summary>
        TopCenter = 17
        ''' <summary>
        ''' Specifies top right alignment
        ''' </summary>
        TopRight = 33
        ''' <summary>
        ''' Specifies middle left alignment
        ''' </summary>
        MiddleLeft = 10
        ''' <summary>
        ''' Specifies middle center alignment
        ''' </summary>
        MiddleCenter = 18
        ''' <summary>
        ''' Specifies middle right alignment
        ''' </summary>
        MiddleRight = 34
        ''' <summary>
        ''' Specifies bottom left alignment
        ''' </summary>
        BottomLeft = 12
        ''' <summary>
        ''' Specifies bottom center alignment
        ''' </summary>
        BottomCenter = 20
        ''' <summary>
        ''' Specifies bottom right alignment
        ''' </summary>
        BottomRight = 36
        ''' <summary>
        ''' Specifies top justified alignment
        ''' </summary>
        TopJustified = 73
        ''' <summary>
        ''' Specifies middle center alignment
        ''' </summary>
        MiddleJustified = 74
        ''' <summary>
        ''' Specifies bottom justified alignment
        ''' </summary>
        BottomJustified = 76
        ''' <summary>
        ''' The single flags the values above are made of, for combining with Or: Top Or Left is
        ''' TopLeft. The Align names and the others after Justified name the same flags.
        ''' </summary>
        Top = 1
        Middle = 2
        Bottom = 4
        Left = 8
        Center = 16
        Right = 32
        Justified = 64
        AlignTop = 1
        AlignMiddle = 2
        AlignBottom = 4
        AlignLeft = 8
        AlignCenter = 16
        AlignRight = 32
        AlignJustify = 64
        TopAlign = 1
        MiddleAlign = 2
        MiddleVAlign = 2
        BottomAlign = 4
        LeftAlign = 8
        CenterAlign = 16
        CenterHAlign = 16
        RightAlign = 32
        HorizontalJustified = 64
        Justify = 64
    End Enum

    ''' <summary>
    ''' Specifies supported blend modes
    ''' </summary>
    <ComVisible(True)> _
    Public Enum BlendMode
        ''' <summary>
        ''' Specifies no blend mode
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Specifies normal blend mode
        ''' </summary>
        Normal = 1
        ''' <summary>
        ''' Specifies multiply blend mode
        ''' </summary>
        Multiply = 2
        ''' <summary>
        ''' Specifies screen blend mode
        ''' </summary>
        Screen = 3
        ''' <summary>
        ''' Specifies overlay blend mode
        ''' </summary>
        Overlay = 4
        ''' <summary>
        ''' Specifies darken blend mode
        ''' </summary>
        Darken = 5
        ''' <summary>
        ''' Specifies lighten blend mode
        ''' </summary>
        Lighten = 6
        ''' <summary>
        ''' Specifies color dodge blend mode
        ''' </summary>
        ColorDodge = 7
        ''' <summary>
        ''' Specifies color burn blend mode
        ''' </summary>
        ColorBurn = 8
        ''' <summary>
        ''' Specifies hard light blend mode
        ''' </summary>
        HardLight = 9
        ''' <summary>
        ''' Specifies soft light blend mode
        ''' </summary>
        SoftLight = 10
        ''' <summary>
        ''' Specifies difference blend mode
        ''' </summary>
        Difference = 11
        ''' <summary>
        ''' Specifies exclusion blend mode
        ''' </summary>
        Exclusion = 12
        ''' <summary>
        ''' Specifies hue blend mode
        ''' </summary>
        Hue = 13
        ''' <summary>
        ''' Specifies saturation blend mode
        ''' </summary>
        Saturation = 14
        ''' <summary>
        ''' Specifies color blend mode
        ''' </summary>
        Color = 15
        ''' <summary>
        ''' Specifies luminosity blend mode
        ''' </summary>
        Luminosity = 16
    End Enum

    ''' <summary>
    ''' Specifies text clipping options
    ''' </summary>
    ''' <remarks>
    ''' <b>ClipNone</b> do not clip. 
    ''' <b>ClipGlyphs</b> clip each separate glyph of the text.
    ''' <b>ClipWords</b> clip every word of the text.
    ''' </remarks>
    <ComVisible(True)> _
    Public Enum ClipText
        ''' <summary>
        ''' ClipNone is 0 and is the default.
        ''' </summary>
        ClipNone
        ClipGlyphs
        ClipWords
    End Enum

    ''' <summary>
    ''' Specifies whether and how image is compressed.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum ImageCompression
        ''' <summary>
        ''' Specifies flate compression filter
        ''' </summary>
        Deflate = 0
        ''' <summary>
        ''' Specifies DCT compression filter
        ''' </summary>
        JPEG
        FlateCompression = Deflate
        JpegCompression = JPEG
    End Enum

    ''' <summary>
    ''' Specifies keep aspect ratio type.
    ''' </summary>
    ''' <permission cref="System.Security.PermissionSet"></permission>
    ''' <remarks>If this setting is not set to KeepBoth, we can loss the image aspect ratio</remarks>
    <ComVisible(True)> _
    Public Enum KeepAspectRatio
        ''' <summary>
        ''' Specifies that we don’t need to keep the aspect ratio
        ''' </summary>
        ''' <permission cref="System.Security.PermissionSet"></permission>
        KeepNone = 0
        ''' <summary>
        ''' Specifies that we need to keep width
        ''' </summary>
        ''' <permission cref="System.Security.PermissionSet"></permission>
        KeepWidth
        ''' <summary>
        ''' Specifies that we need to keep height
        ''' </summary>
        ''' <permission cref="System.Security.PermissionSet"></permission>
        KeepHeight
        ''' <summary>
        ''' Specifies to keep both 
        ''' </summary>
        ''' <permission cref="System.Security.PermissionSet"></permission>
        KeepBoth
    End Enum
End Namespace

Namespace GARSALIX.Components.PDF4NET.PDFFile
    ''' <summary>
    ''' Specifies contents mirroring mode
    ''' </summary>
    <ComVisible(True)> _
    <Flags()> _
    Public Enum ContentMirroring
        ''' <summary>
        ''' In this Flags enum, NoMirroring is 0 and the next two implicit values are 1 and 2, which
        ''' are distinct bits. XAxisMirroring Or YAxisMirroring is therefore 3. A further implicit
        ''' member would also get 3 and clash with that combination, so new members need an explicit
        ''' power of two.
        ''' </summary>
        NoMirroring = 0
        XAxisMirroring
        YAxisMirroring
    End Enum
End Namespace
