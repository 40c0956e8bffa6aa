Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Text
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    ''' <summary>
    ''' Represents a rectangle object.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRect

#Region "Internal fields."

        ''' <summary>
        ''' Corner coordinates are stored as given. Nothing keeps LLX below URX or LLY below URY.
        ''' </summary>
        Private llxValue As Single = 0
        Private llyValue As Single = 0
        Private urxValue As Single = 0
        Private uryValue As Single = 0

#End Region

#Region "Instance constructors"

        ''' <summary>
        ''' Creates a new PDFRect object.
        ''' </summary>
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Creates a new PDFRect object.
        ''' </summary>
        ''' <param name="llx">The x coordinate of the left-most point.</param>
        ''' <param name="lly">The y coordinate of the lowest point.</param>
        ''' <param name="urx">The x coordinate of the right-most point.</param>
        ''' <param name="ury">The y coordinate of the upper-most point.</param>
        Friend Sub New(ByVal llx As Single, ByVal lly As Single, ByVal urx As Single, ByVal ury As Single)
            ' Only code inside this assembly can construct a PDFRect with coordinates.
            Me.llxValue = llx
            Me.llyValue = lly
            Me.urxValue = urx
            Me.uryValue = ury
        End Sub

#End Region

#Region "Public properties"
        Public Property LLX() As Single
            Get
                Return llxValue
            End Get
            Set(ByVal Value As Single)
                llxValue = Value
            End Set
        End Property

        Public Property LLY() As Single
            Get
                Return Me.llyValue
            End Get
            Set(ByVal Value As Single)
                Me.llyValue = Value
            End Set
        End Property

        Public Property URX() As Single
            Get
                Return Me.urxValue
            End Get
            Set(ByVal Value As Single)
                Me.urxValue = Value
            End Set
        End Property

        Public Property URY() As Single
            Get
                Return Me.uryValue
            End Get
            Set(ByVal Value As Single)
                Me.uryValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Math.Abs keeps the size positive when corners are swapped. For example, LLX 10 and URX 4
        ''' give Width 6, and Height works the same way.
        ''' </summary>
        Public ReadOnly Property Width() As Single
            Get
                Return Math.Abs(urxValue - llxValue)
            End Get
        End Property

        Public ReadOnly Property Height() As Single
            Get
                Return Math.Abs(uryValue - llyValue)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Represents an ordinary rectangle.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRectangle : Inherits PDFRectangularObject

#Region "Internal fields."

        ''' <summary>The rotation angle of the rectangle in degrees.</summary>
        Protected orientationValue As Single

#End Region

#Region "Instance constructors"

        ''' <summary>
        ''' Creates new instance of <c>PDFRectangle</c> object with the specified top, left, width and height.
        ''' </summary>
        ''' <param name="pen">The pen to draw the rectangle. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the rectangle. Pass Nothing for no fill.</param>
        ''' <param name="top">The top-left point y coordinate of this rectangle.</param>
        ''' <param name="left">The top-left point x coordinate of this rectangle.</param>
        ''' <param name="width">The width of this rectangle.</param>
        ''' <param name="height">The height of this rectangle.</param>
        ''' <param name="orientation">The orientation of this rectangle in degrees.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, _
         ByVal height As Single, ByVal orientation As Single)
            ' This constructor takes top before left, but the base expects left before top, so the
            ' two are swapped here. PDFRoundRectangle depends on this order when it forwards its
            ' own arguments.
            MyBase.New(pen, brush, left, top, width, height)
            Me.orientationValue = orientation
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFRectangle</c> object.
        ''' </summary>
        Public Sub New()
            ' An orientation of 0 means no q, cm and Q wrapper is written.
            orientationValue = 0
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFRectangle</c> object with the specified rectangle.
        ''' </summary>
        ''' <param name="pen">The pen to draw the rectangle. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the rectangle. Pass Nothing for no fill.</param>
        ''' <param name="rect">The PDFRect that represents the rectangle.</param>
        ''' <param name="orientation">The orientation of this rectangle in degrees.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal orientation As Single)
            ' RectangleF.Left and Top go straight through in the base's left-then-top order.
            MyBase.New(pen, brush, rect.Left, rect.Top, rect.Width, rect.Height)
            Me.orientationValue = orientation
        End Sub

#End Region

#Region "Public properties"

        ''' <summary>
        ''' Gets or sets the Orientation of the rectangle, in degrees.
        ''' </summary>
        ''' <remarks>Positive angles represent counter-clockwise orientation and negative angles represent clockwise orientation.</remarks>
        Public Property Orientation() As Single
            Get
                Return orientationValue
            End Get
            Set(ByVal Value As Single)
                Me.orientationValue = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The start number of each rectangle is the distance from the start of the root object to where it begins.
        ''' The end offset is the exact location of the end of the root object. 
        ''' </summary>
        ''' <param name="stream">The stream, where the operations will be written.</param>
        ''' <remarks>The start and end offset are known only when the canvas is reeady to insert it 
        ''' to the stream.</remarks>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            ' The base always receives 0. The caller's value is only read: -1 means stop once the
            ' base has written its part. PDFRoundRectangle uses this to reuse this override
            ' without also getting a square-cornered rectangle.
            Dim baseOffset As Integer = 0
            ' The canvas should not write an extra state.
            ' A contentsEndOffset of -1 is reserved for this case.
            MyBase.pdf4net_symbol00003(stream, baseOffset)
            ' Returning here skips the pen and brush check and all rectangle output, so only the
            ' base call above has run.
            If contentsEndOffset = -1 Then Exit Sub

            ' Unlike PDFPolygon, the base output above has already been written even when neither
            ' pen nor brush is set.
            If Me.Pen Is Nothing AndAlso Me.Brush Is Nothing Then Exit Sub

            ' Normally when you stroke or fill a path, the result is to remove the path from the drawing surface. 
            ' You can prevent this action by painting the path instead with the n operator.

            ' Determine the paint operation.
            Dim paintOperation As String
            ' This class has no FillMode, so fills always use the nonzero f and B operators.
            If Me.Pen Is Nothing Then
                ' Nonstroking drawing operation, using the nonzero winding rule to determine which points lie inside
                ' the path.
                paintOperation = "f"
            Else
                If Me.Brush Is Nothing Then
                    ' Only stroke the path.
                    paintOperation = "S"
                Else
                    ' Fill and stroke the path
                    paintOperation = "B"
                End If
            End If

            ' Avoid negative Width and Heigth values.
            Me.Width = Math.Abs(Me.Width)
            ' The absolute values are stored back on the object, so a negative size set by the
            ' caller is gone after the first draw.
            Me.Height = Math.Abs(Me.Height)

            Dim sb As New StringBuilder(64)
            Dim newLeft As Single = Me.Left
            ' The re operator takes one corner plus width and height, so the y origin is moved
            ' from Top by Height times the same canvas factor used for y. For example, Top 100,
            ' Height 20 and a factor of 1 give 80.
            Dim newTop As Single = Me.Top - ownerCanvas.CurrentYAxisDirection * Me.Height


            ' For a rotated rectangle, the corner coordinates stay fixed at the local origin and
            ' cm moves and turns that origin instead.
            If Me.Orientation <> 0 Then
                ' Degrees are converted to radians for Math.Sin and Math.Cos, so 30 degrees gives
                ' sin 0.5 and cos about 0.866. The matrix cos sin -sin cos turns positive angles
                ' counter-clockwise, which matches the Orientation remarks.
                Dim sin As Single = CType(Math.Sin(Me.Orientation * Math.PI / 180), Single)
                Dim cos As Single = CType(Math.Cos(Me.Orientation * Math.PI / 180), Single)

                ' The cm translation is where the corner (Left, Top - Height) lands after turning
                ' about (Left, Top), so the rectangle pivots on its Left/Top point. At 0 degrees
                ' this is the unrotated newLeft/newTop. With factors of 1, 90 degrees gives sin 1
                ' and cos 0, so the origin becomes (Left + Height, Top).
                newLeft = 0
                newTop = 0

                ' When we write this line, the current graphic state is preserved.
                ' Its value is pushed on a stack and can be restored later by using the Q operator. 
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "q" + vbLf + "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" _
                  + vbLf, _
                   cos, sin, -sin, cos, _
                   ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left + ownerCanvas.CurrentXAxisDirection * Me.Height * sin), _
                   ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top - ownerCanvas.CurrentYAxisDirection * Me.Height * cos))
            End If

            ' Width and height are only unit-converted. The canvas factors apply to the corner
            ' alone.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} re" + vbLf + _
              "{4}" + vbLf, _
               ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(newLeft), _
               ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(newTop), _
             ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width), ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height), _
             paintOperation)

            ' This must use the same test as the q above, so that every q is matched by exactly
            ' one Q.
            If Me.Orientation <> 0 Then sb.Append("Q" + vbLf)

            Me.WriteStringToStream(stream, sb.ToString())
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents a rrectangle with its corners rounded.
    ''' </summary>
    ''' <remarks>Each corner's curvature is specified by a quarter of an ellipse with dimensions given by the respective parameters.</remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRoundRectangle : Inherits PDFRectangle

        ''' <summary>
        ''' These are full corner sizes. The path cuts half of each from both ends of every side.
        ''' </summary>
        Protected ellipseWidthValue As Single
        Protected ellipseHeightValue As Single

#Region "Instance constructors"

        ''' <summary>
        ''' Creates new instance of <c>PDFRoundRectangle</c> object with the specified top, left, width, height, ellipse width & height and orientation.
        ''' </summary>
        ''' <param name="pen">The pen to draw the rounded rectangle. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the rounded rectangle. Pass Nothing for no fill.</param>
        ''' <param name="left">The top-left point x coordinate of this rounded rectangle.</param>
        ''' <param name="top">The top-left point y coordinate of this rounded rectangle.</param>
        ''' <param name="width">The width of this rounded rectangle.</param>
        ''' <param name="height">The height of this rounded rectangle.</param>
        ''' <param name="ellipseWidth">The 2*ellipseWidth is the width used to crop the points of the corners that need to be rounded. </param>
        ''' <param name="ellipseHeight">The 2*ellipseHeight is the height used to crop the points of the corners that need to be rounded. </param>
        ''' <param name="orientation">The orientation of this rounded rectangle in degrees.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, _
        ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, _
        ByVal ellipseHeight As Single, ByVal orientation As Single)
            ' This constructor receives left before top, but PDFRectangle's takes top before left.
            ' They are passed in that order here so each value reaches the right parameter.
            MyBase.New(pen, brush, top, left, width, height, orientation)
            Me.ellipseWidthValue = ellipseWidth
            Me.ellipseHeightValue = ellipseHeight
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFRoundRectangle</c> object.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFRoundRectangle</c> object with the specified rectangle.
        ''' </summary>
        ''' <param name="pen">The pen to draw the rounded rectangle. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the rounded rectangle. Pass Nothing for no fill.</param>
        ''' <param name="rect">The PDFRect that represents the rectangle.</param>
        ''' <param name="ellipseWidth">The doulbe*ellipseWidth is the width used to crop the points of the corners that need to be rounded.</param>
        ''' <param name="ellipseHeight">The doulbe*ellipseHeight is the height used to crop the points of the corners that need to be rounded.</param>
        ''' <param name="orientation">The orientation of this rounded rectangle in degrees.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, _
        ByVal ellipseWidth As Single, ByVal ellipseHeight As Single, ByVal orientation As Single)
            ' Same forwarding order as above: rect.Top fills PDFRectangle's top parameter.
            MyBase.New(pen, brush, rect.Top, rect.Left, rect.Width, rect.Height, orientation)
            Me.ellipseWidthValue = ellipseWidth
            Me.ellipseHeightValue = ellipseHeight
        End Sub

#End Region

#Region "Public properties"

        ''' <summary>
        ''' Gets or sets the Ellipse Width of the rounded rectangle.
        ''' </summary>
        ''' <remarks>
        ''' Each corner's curvature is specified by a quarter of an ellipse with dimensions given by the respective parameters.
        ''' </remarks>
        Public Property EllipseWidth() As Single
            Get
                Return ellipseWidthValue
            End Get
            Set(ByVal Value As Single)
                Me.ellipseWidthValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Ellipse Height of the rounded rectangle.
        ''' Each corner's curvature is specified by a quarter of an ellipse with dimensions given by the respective parameters.
        ''' </summary>
        Public Property EllipseHeight() As Single
            Get
                Return ellipseHeightValue
            End Get
            Set(ByVal Value As Single)
                Me.ellipseHeightValue = Value
            End Set
        End Property

#End Region

#Region "Methods"

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            ' Returning before the base call means a rounded rectangle with neither pen nor brush
            ' writes nothing, unlike PDFRectangle.
            If Me.Pen Is Nothing AndAlso Me.Brush Is Nothing Then Exit Sub

            ' Normally when you stroke or fill a path, the result is to remove the path from the drawing surface. 
            ' You can prevent this action by painting the path instead with the n operator.

            ' Determine the paint operation.
            Dim paintOperation As String
            If Me.Pen Is Nothing Then
                ' Nonstroking drawing operation, using the nonzero winding rule to determine which points lie inside
                ' the path.
                paintOperation = "f"
            Else
                If Me.Brush Is Nothing Then
                    ' Only stroke the path.
                    paintOperation = "S"
                Else
                    ' Fill and stroke the path
                    paintOperation = "B"
                End If
            End If

            ' -1 makes PDFRectangle's override run only its own base call and return before
            ' drawing a plain rectangle. The caller's contentsEndOffset is not forwarded.
            Dim baseOffset As Integer = -1
            MyBase.pdf4net_symbol00003(stream, baseOffset)

            ' Avoid negative Width and Heigth values.
            Me.Width = Math.Abs(Me.Width)
            ' As in PDFRectangle, the absolute values are written back to Width and Height.
            Me.Height = Math.Abs(Me.Height)


            ' Rotate the rectangle points.
            ' g points form the rectnagle without rotation
            Dim gX As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Left)
            Dim gY As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Top)
            ' Sizes are also multiplied by the canvas factors here, unlike the re sizes in
            ' PDFRectangle, so all arithmetic below is in the same space as the corner.
            Dim gWidth As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Width)
            Dim gHeight As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Height)
            Dim gEllipseWidth As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.ellipseWidthValue)
            Dim gEllipseHeight As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.ellipseHeightValue)

            Dim sb As New StringBuilder(64)

            ' Here the cm translation is Left, Top itself, so the shape turns about that point and
            ' the path below starts from local 0,0.
            If orientationValue <> 0 Then
                Dim sin As Single = CType(Math.Sin(Me.orientationValue * Math.PI / 180), Single)
                Dim cos As Single = CType(Math.Cos(Me.orientationValue * Math.PI / 180), Single)

                gX = 0
                gY = 0

                ' When we write this line, the current graphic state is preserved.
                ' Its value is pushed on a stack and can be restored later by using the Q operator. 
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "q" + vbLf + "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" + vbLf, _
                                cos, sin, -sin, cos, ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left), ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top))
            End If

            ' When we write this line, the current point becomes the first point of the rectangle.
            ' Note that the current point is not part of the path until the next path construction operator is used to add 
            ' to the path.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l" + vbLf, gX + gEllipseWidth / 2, gY, gX + gWidth - gEllipseWidth / 2, gY)
            ' Each corner is a y curve. Its control point is the sharp corner, and it ends half
            ' the ellipse size along the next side. For example, width 100 and EllipseWidth 20
            ' give a straight edge from 10 to 90, then a curve controlled by the corner at 100.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" + vbLf, gX + gWidth, gY, gX + gWidth, gY + gEllipseHeight / 2)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, gX + gWidth, gY + gHeight - gEllipseHeight / 2)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" + vbLf, gX + gWidth, gY + gHeight, gX + gWidth - gEllipseWidth / 2, gY + gHeight)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, gX + gEllipseWidth / 2, gY + gHeight)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" + vbLf, gX, gY + gHeight, gX, gY + gHeight - gEllipseHeight / 2)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, gX, gY + gEllipseHeight / 2)
            ' The last curve ends at gX + gEllipseWidth / 2, gY, which is the m point, so the
            ' outline closes geometrically without h.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" + vbLf, gX, gY, gX + gEllipseWidth / 2, gY)
            ' A single paint operator is written, and fills always use the nonzero rule.
            sb.Append(paintOperation + vbLf)

            ' This matches the q written when orientationValue is nonzero, because Orientation
            ' returns that same field.
            If Orientation <> 0 Then sb.Append("Q" + vbLf)

            Me.WriteStringToStream(stream, sb.ToString())
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents a text that can be set as a link to a document.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFTextDocLink : Inherits PDFAreaDocLink

        ''' <summary>
        ''' These bits are tested against the integer value of TextAlign: 1, 2 and 4 choose the
        ''' vertical offset, and 8, 16 and 32 the horizontal one. A group with no bit set leaves its
        ''' offset at 0, the same as top or left.
        ''' </summary>
        Private Const AlignTopFlag As Integer = 1
        Private Const AlignMiddleFlag As Integer = 2
        Private Const AlignBottomFlag As Integer = 4
        Private Const AlignLeftFlag As Integer = 8
        Private Const AlignCenterFlag As Integer = 16
        Private Const AlignRightFlag As Integer = 32

        Private pdfT As PDFText

        Public Sub New(ByVal destinationPage As PDFPage, ByVal topDestination As Single, ByVal text As String, ByVal font As PDFFont, _
        ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, _
        ByVal borderPen As PDFPen)
            ' The link area starts with zero width and height. pdf4net_symbol00007 sets the real
            ' size from the measured text before writing.
            MyBase.New(destinationPage, topDestination, x, y, 0, 0, borderPen)
            ' x and y go to both the area and the text. Later changes through X and Y reach only
            ' the text until pdf4net_symbol00007 runs.
            pdfT = New PDFText(text, font, pen, brush, x, y, 0, align)
        End Sub

        Public Sub New()
            pdfT = New PDFText()
        End Sub

#Region "Implementation"
        ''' <summary>
        ''' Gives code in this assembly the inner PDFText.
        ''' </summary>
        Friend ReadOnly Property Line() As PDFText
            Get
                Return pdfT
            End Get
        End Property
#End Region

#Region "Public properties"

        ''' <summary>
        ''' These properties forward to pdfT, so the link area does not follow them until the next
        ''' write.
        ''' </summary>
        Public Property Font() As PDFFont
            Get
                Return pdfT.Font
            End Get
            Set(ByVal Value As PDFFont)
                pdfT.Font = Value
            End Set
        End Property

        Public Property TextAlign() As TextAlign
            Get
                Return pdfT.Align
            End Get
            Set(ByVal Value As TextAlign)
                pdfT.Align = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return pdfT.Text
            End Get
            Set(ByVal Value As String)
                pdfT.Text = Value
            End Set
        End Property

        Public Property X() As Single
            Get
                Return pdfT.X
            End Get
            Set(ByVal Value As Single)
                pdfT.X = Value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return pdfT.Y
            End Get
            Set(ByVal Value As Single)
                pdfT.Y = Value
            End Set
        End Property

        Public Property Pen() As PDFPen
            Get
                Return pdfT.Pen
            End Get
            Set(ByVal Value As PDFPen)
                pdfT.Pen = Value
            End Set
        End Property

        Public Property Brush() As PDFBrush
            Get
                Return pdfT.Brush
            End Get
            Set(ByVal Value As PDFBrush)
                pdfT.Brush = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The area is recomputed first, so changes to Text, Font, X, Y or TextAlign since
        ''' construction are reflected in what the base writes.
        ''' </summary>
        Friend Overrides Sub RenderLinkObject(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            Me.pdf4net_symbol00007()
            MyBase.RenderLinkObject(stream, contentsEndOffset)
        End Sub

        Friend Overrides Sub pdf4net_symbol00007()
            ' Sets Left, Top, Width and Height of the link area from X, Y, the measured text and
            ' TextAlign.
            Dim leftOffset As Single = 0
            Dim topOffset As Single = 0
            Dim point As PDFPoint = New PDFPoint(X, Y)
            Dim textHeight As Single
            ' Height depends on the font only, while width depends on both font and text.
            textHeight = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00002(Me.Font)

            If (CInt(Me.TextAlign) And AlignTopFlag) = AlignTopFlag Then
                topOffset = 0
            End If
            ' The checks run top, middle, then bottom, so when several vertical bits are set the
            ' last one wins: bottom over middle over top.
            If (CInt(Me.TextAlign) And AlignMiddleFlag) = AlignMiddleFlag Then
                topOffset = textHeight / 2
            End If
            If (CInt(Me.TextAlign) And AlignBottomFlag) = AlignBottomFlag Then
                topOffset = textHeight
            End If

            Dim textWidth As Single
            textWidth = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00001(Me.pdfT.Font, Me.pdfT.Text)

            If (CInt(Me.TextAlign) And AlignLeftFlag) = AlignLeftFlag Then
                leftOffset = 0
            End If
            ' The same precedence applies horizontally: right over center over left. For example,
            ' centered text 40 wide gives leftOffset 20.
            If (CInt(Me.TextAlign) And AlignCenterFlag) = AlignCenterFlag Then
                leftOffset = textWidth / 2
            End If
            If (CInt(Me.TextAlign) And AlignRightFlag) = AlignRightFlag Then
                leftOffset = textWidth
            End If
            ' Convert to PDF units.
            Me.Left = X - leftOffset / ownerCanvas.LogicalUnit.ToPDFUnitX(1)
            Me.Top = Y - topOffset / ownerCanvas.LogicalUnit.ToPDFUnitY(1)
            Me.Width = textWidth / ownerCanvas.LogicalUnit.ToPDFUnitX(1)
            Me.Height = textHeight / ownerCanvas.LogicalUnit.ToPDFUnitY(1)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents a text that can be set as a link to a file.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFTextFileLink : Inherits PDFAreaFileLink

#Region "Internal fields."

        ''' <summary>
        ''' Same bit layout as PDFTextDocLink: 1, 2 and 4 are vertical, and 8, 16 and 32 are
        ''' horizontal.
        ''' </summary>
        Private Const AlignTopFlag As Integer = 1
        Private Const AlignMiddleFlag As Integer = 2
        Private Const AlignBottomFlag As Integer = 4
        Private Const AlignLeftFlag As Integer = 8
        Private Const AlignCenterFlag As Integer = 16
        Private Const AlignRightFlag As Integer = 32

        Private pdfTf As PDFText

#End Region

#Region "Instance constructors"

        ''' <summary>
        ''' Creates a new PDFTextFileLink object.
        ''' </summary>
        Public Sub New()
            pdfTf = New PDFText()
        End Sub

        ''' <summary>
        ''' Creates a new PDFTextFileLink object.
        ''' </summary>
        ''' <param name="filePath">A string the contains the path to a file.</param>
        ''' <param name="text">The text to be drawn.</param>
        ''' <param name="font">The font used to determine the text's appearance.</param>
        ''' <param name="pen">The pen to be used for drawing text. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to be used for filling text. Pass Nothing for no fill.</param>
        ''' <param name="x">X coordinate of the text.</param>
        ''' <param name="y">Y coordinate of the text.</param>
        ''' <param name="align">The alignment of the text.</param>
        ''' <param name="borderPen">The pen used to outline the pdfTextFileLink.</param>
        Public Sub New(ByVal filePath As String, ByVal text As String, ByVal font As PDFFont, _
         ByVal pen As PDFPen, ByVal brush As PDFBrush, _
         ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
            ' The area has zero size until pdf4net_symbol00007 measures the text.
            MyBase.New(filePath, x, y, 0, 0, borderPen)
            pdfTf = New PDFText(text, font, pen, brush, x, y, 0, align)
        End Sub

#End Region

#Region "Implementation"
        Friend ReadOnly Property Line() As PDFText
            Get
                Return pdfTf
            End Get
        End Property
#End Region

#Region "Public properties"

        ''' <summary>
        ''' These properties forward to pdfTf, and the link area follows them only when
        ''' pdf4net_symbol00007 runs.
        ''' </summary>
        Public Property Font() As PDFFont
            Get
                Return pdfTf.Font
            End Get
            Set(ByVal Value As PDFFont)
                pdfTf.Font = Value
            End Set
        End Property

        Public Property TextAlign() As TextAlign
            Get
                Return pdfTf.Align
            End Get
            Set(ByVal Value As TextAlign)
                pdfTf.Align = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return pdfTf.Text
            End Get
            Set(ByVal Value As String)
                pdfTf.Text = Value
            End Set
        End Property

        Public Property X() As Single
            Get
                Return pdfTf.X
            End Get
            Set(ByVal Value As Single)
                pdfTf.X = Value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return pdfTf.Y
            End Get
            Set(ByVal Value As Single)
                pdfTf.Y = Value
            End Set
        End Property

        Public Property Pen() As PDFPen
            Get
                Return pdfTf.Pen
            End Get
            Set(ByVal Value As PDFPen)
                pdfTf.Pen = Value
            End Set
        End Property

        Public Property Brush() As PDFBrush
            Get
                Return pdfTf.Brush
            End Get
            Set(ByVal Value As PDFBrush)
                pdfTf.Brush = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The start number of each rectangle is the distance from the start of the root object to where it begins.
        ''' The end offset is the exact location of the end of the root object. 
        ''' </summary>
        ''' <param name="stream">The stream, where the operations will be written.</param>
        ''' <remarks>The start and end offset are known only when the canvas is reeady to insert it 
        ''' to the stream.</remarks>
        Friend Overrides Sub RenderLinkObject(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            ' The area is recomputed from the current text before the base writes.
            Me.pdf4net_symbol00007()
            MyBase.RenderLinkObject(stream, contentsEndOffset)
        End Sub

#End Region

        Friend Overrides Sub pdf4net_symbol00007()
            ' Same computation as in PDFTextDocLink: the area is placed from X, Y, the measured
            ' text and TextAlign, and rescaled by ToPDFUnitX(1) and ToPDFUnitY(1).
            Dim leftOffset As Single = 0
            Dim topOffset As Single = 0
            Dim point As PDFPoint = New PDFPoint(X, Y)
            Dim textHeight As Single
            textHeight = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00002(Me.Font)

            If (CInt(Me.TextAlign) And AlignTopFlag) = AlignTopFlag Then
                topOffset = 0
            End If
            ' Later checks override earlier ones: bottom over middle over top.
            If (CInt(Me.TextAlign) And AlignMiddleFlag) = AlignMiddleFlag Then
                topOffset = textHeight / 2
            End If
            If (CInt(Me.TextAlign) And AlignBottomFlag) = AlignBottomFlag Then
                topOffset = textHeight
            End If

            Dim textWidth As Single
            textWidth = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00001(Me.pdfTf.Font, Me.pdfTf.Text)

            If (CInt(Me.TextAlign) And AlignLeftFlag) = AlignLeftFlag Then
                leftOffset = 0
            End If
            ' Right over center over left.
            If (CInt(Me.TextAlign) And AlignCenterFlag) = AlignCenterFlag Then
                leftOffset = textWidth / 2
            End If
            If (CInt(Me.TextAlign) And AlignRightFlag) = AlignRightFlag Then
                leftOffset = textWidth
            End If
            ' Convert to PDF units.
            Me.Left = X - leftOffset / ownerCanvas.LogicalUnit.ToPDFUnitX(1)
            Me.Top = Y - topOffset / ownerCanvas.LogicalUnit.ToPDFUnitY(1)
            Me.Width = textWidth / ownerCanvas.LogicalUnit.ToPDFUnitX(1)
            Me.Height = textHeight / ownerCanvas.LogicalUnit.ToPDFUnitY(1)
        End Sub

    End Class

End Namespace
