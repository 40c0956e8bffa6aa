Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices


Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' abstract implementation of a PDFGraphic shape
    ''' </summary>
    <ComVisible(True)> Public MustInherit Class PDFGraphic
        Inherits PDFObject

        ''' <summary>
        ''' the canvas where to draw the artifact
        ''' </summary>
        Protected ownerCanvas As PDFBasicCanvas

        ''' <summary>
        ''' the points count used to draw the shape
        ''' </summary>
        Protected mPointsCount As Int32

        ''' <summary>
        ''' the list of picked up points which define the shape
        ''' </summary>
        Protected pointsList As PDFPoint()

        ''' <summary>
        ''' the pen used to draw the path stroke
        ''' </summary>
        Protected strokePen As PDFPen

        ''' <summary>
        ''' the brush used to draw the path fill
        ''' </summary>
        Protected fillBrush As PDFBrush

        ''' <summary>
        ''' the logical unit used for draw
        ''' </summary>
        Protected logicalUnit As PDFLogicalUnitBase

        ''' <summary>
        ''' the direction of the X axis (default = 1)
        ''' </summary>
        Protected xAxisDirection As Int32

        ''' <summary>
        ''' the direction of the Y axis (default = -1)
        ''' </summary>
        Protected yAxisDirection As Int32

        ''' <summary>
        ''' PDFGraphic
        ''' </summary>
        Public Sub New()
            Me.mPointsCount = 0
            Me.pointsList = Nothing
            Me.ownerCanvas = Nothing
            ' The default pen is width 1 with a default PDFColor. The default brush is white (255,
            ' 255, 255).
            Me.strokePen = New PDFPen(New PDFColor(), 1.0F)
            Me.fillBrush = New PDFBrush(New PDFColor(CByte(255), CByte(255), CByte(255)))
            Me.logicalUnit = New PDFPointLogicalUnit()
            ' X grows to the right and Y defaults to -1. SetupCoordinateSystem replaces both, and
            ' the logical unit, when the owner is a PDFCanvas.
            Me.xAxisDirection = 1
            Me.yAxisDirection = -1
        End Sub

        ''' <summary>
        ''' Gets points count
        ''' </summary>
        Public Property PointsCount As Integer
            Get
                Return mPointsCount
            End Get
            Friend Set(ByVal value As Integer)
                mPointsCount = value
            End Set
        End Property

        ''' <summary>
        ''' The canvas the graphic is drawn on; setting it attaches the graphic.
        ''' </summary>
        Friend Property Canvas As PDFBasicCanvas
            Get
                Return ownerCanvas
            End Get
            Set(ByVal value As PDFBasicCanvas)
                Me.attachCanvas(value)
            End Set
        End Property

        ''' <summary>
        ''' Writes the graphic's content operators to the canvas content stream.
        ''' </summary>
        Friend Overrides Sub SaveObject(ByVal stream As Stream, ByRef index As Int32)
            Me.pdf4net_symbol00003(stream, index)
        End Sub

        ''' <summary>
        ''' returns the current pen
        ''' </summary>
        Public Property Pen As PDFPen
            Get
                Return strokePen
            End Get
            Set(ByVal value As PDFPen)
                strokePen = value
            End Set
        End Property

        ''' <summary>
        ''' returns the current brush
        ''' </summary>
        Public Property Brush As PDFBrush
            Get
                Return fillBrush
            End Get
            Set(ByVal value As PDFBrush)
                fillBrush = value
            End Set
        End Property

        ''' <summary>
        ''' Drawing logical unit.
        ''' </summary>
        Friend Property DrawLogicalUnit As PDFLogicalUnitBase
            Get
                Return logicalUnit
            End Get
            Set(ByVal value As PDFLogicalUnitBase)
                logicalUnit = value
            End Set
        End Property

        ''' <summary>
        ''' the direction of the X axis
        ''' </summary>
        Friend Property XDirection As Int32
            Get
                Return xAxisDirection
            End Get
            Set(ByVal value As Int32)
                xAxisDirection = value
            End Set
        End Property

        ''' <summary>
        ''' the direction of the Y axis
        ''' </summary>
        Friend Property YDirection As Int32
            Get
                Return yAxisDirection
            End Get
            Set(ByVal value As Int32)
                yAxisDirection = value
            End Set
        End Property

        ''' <summary>
        ''' if the owner canvas of this type is PDFCanvas, takes information 
        ''' about the coordinate system 
        ''' </summary>
        Protected Sub SetupCoordinateSystem()
            If TypeOf ownerCanvas Is PDFCanvas Then
                ' Only a PDFCanvas supplies axis directions and a logical unit. Any other
                ' PDFBasicCanvas owner keeps the constructor defaults.
                xAxisDirection = TryCast(ownerCanvas, PDFCanvas).CurrentXAxisDirection
                yAxisDirection = TryCast(ownerCanvas, PDFCanvas).CurrentYAxisDirection
                logicalUnit = TryCast(ownerCanvas, PDFCanvas).LogicalUnit
            End If
        End Sub

        ''' <summary>
        ''' associate the owner canvas
        ''' </summary>
        ''' <param name="canvas">the canvas that owns this graphic</param>
        Friend Overridable Sub attachCanvas(ByVal canvas As PDFBasicCanvas)
            ' A canvas must be attached before the graphic is written. writeGraphicSettings and
            ' coordsGetMirror dereference ownerCanvas without a check.
            Me.ownerCanvas = canvas
        End Sub

        ''' <summary>
        ''' write raw stream (before setting the current position) 
        ''' </summary>
        ''' <param name="stream">the output stream</param>
        ''' <param name="index">the running index</param>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef index As Int32)
            ' The base output goes first, then the pen and brush operators, then
            ' SetupCoordinateSystem. The settings written here therefore do not depend on the
            ' values that SetupCoordinateSystem loads.
            MyBase.pdf4net_symbol00003(stream, index)
            ' writes the pen and brush settings into the document
            Me.writeGraphicSettings(stream)
            Me.SetupCoordinateSystem()
        End Sub

        ''' <summary>
        ''' write the pen and brush settings of this graphic
        ''' </summary>
        ''' <param name="stream">the output stream</param>
        Friend Sub writeGraphicSettings(ByVal stream As Stream)
            ' Writes only the state operators that differ from what the canvas last recorded, then
            ' records the new values on the canvas. The canvas carries the current graphics state
            ' from one graphic to the next. Skipping any of the record calls would make later
            ' graphics repeat operators or omit them.
            Dim content As StringBuilder = New StringBuilder(64)

            ' Both operators start as the canvas's recorded stroke and fill colour spaces. If
            ' neither pen nor brush changes them, no CS or cs operator is written.
            Dim currentCS As String = ownerCanvas.StrokeColorspaceName
            Dim currentCE As String = ownerCanvas.FillColorspaceName
            Dim strokeColorChanged As Boolean = False
            Dim fillColorChanged As Boolean = False
            Dim scstroke As String = ""
            Dim scfill As String = ""

            If Me.Pen IsNot Nothing AndAlso Me.Pen.Color IsNot Nothing Then
                ' An extended colour supplies its own colour-space operator and colour operator. A
                ' regular colour follows the document colour space.
                Dim ec As ColorSpaces.PDFExtendedColor = TryCast(Me.Pen.Color, ColorSpaces.PDFExtendedColor)
                If ec IsNot Nothing Then
                    scstroke = ec.StrokeColorCommand()
                    currentCS = ec.ColorSpace.StrokingColorSpaceOperator()
                Else
                    ' use regular colors
                    If ownerCanvas.ColorSpace = ColorSpace.Grayscale Then
                        ' Grayscale is mapped by hand because its enum name is not the PDF name
                        ' DeviceGray. Every other value is written as "/Device" followed by its
                        ' enum name.
                        currentCS = "/DeviceGray CS"
                    Else
                        currentCS = "/Device" & ownerCanvas.ColorSpace.ToString() & " CS"
                    End If
                    ' The last argument is True for the stroke colour here and False for the fill
                    ' colour below.
                    scstroke = Global.pdf4net_symbol00004.pdf4net_symbol00002.pdf4net_symbol00001(TryCast(Me.Pen.Color, PDFColor), ownerCanvas.ColorSpace, True).ToString()
                End If
            End If

            ' Any custom brush switches the fill space to /Pattern, whatever its Color holds.
            If TypeOf Me.Brush Is PDFCustomBrush Then
                currentCE = "/Pattern cs"
            ElseIf Me.Brush IsNot Nothing AndAlso Me.Brush.Color IsNot Nothing Then
                Dim ec As ColorSpaces.PDFExtendedColor = TryCast(Me.Brush.Color, ColorSpaces.PDFExtendedColor)
                If ec IsNot Nothing Then
                    scfill = ec.FillColorCommand()
                    currentCE = ec.ColorSpace.NonStrokingColorSpaceOperator()
                Else
                    ' use regular colors
                    If ownerCanvas.ColorSpace = ColorSpace.Grayscale Then
                        currentCE = "/DeviceGray cs"
                    Else
                        currentCE = "/Device" & ownerCanvas.ColorSpace.ToString() & " cs"
                    End If
                    scfill = Global.pdf4net_symbol00004.pdf4net_symbol00002.pdf4net_symbol00001(TryCast(Me.Brush.Color, PDFColor), ownerCanvas.ColorSpace, False).ToString()
                End If
            End If

            ' In PDF, setting a colour space resets the current colour to that space's initial
            ' colour. The flag therefore forces the colour to be rewritten after CS or cs.
            If currentCS <> ownerCanvas.StrokeColorspaceName Then
                content.Append(currentCS & vbLf)
                ownerCanvas.StrokeColorspaceName = currentCS
                strokeColorChanged = True
            End If

            If currentCE <> ownerCanvas.FillColorspaceName Then
                content.Append(currentCE & vbLf)
                ownerCanvas.FillColorspaceName = currentCE
                fillColorChanged = True
            End If

            ' defines the stroke pen
            If Me.Pen IsNot Nothing Then
                ' The width is also rewritten whenever the stroke colour space changed.
                If Me.Pen.Width <> ownerCanvas.DefaultPen.Width OrElse strokeColorChanged Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} w" & vbLf, Me.Pen.Width)
                    ownerCanvas.DefaultPen.Width = Me.Pen.Width
                End If

                ' The colour comparison is by reference. A distinct colour object with equal
                ' values is written again.
                If Me.Pen.Color IsNot ownerCanvas.DefaultPen.Color OrElse strokeColorChanged Then
                    content.AppendFormat(scstroke & vbLf)
                    ownerCanvas.DefaultPen.Color = Me.Pen.Color
                End If

                If Me.Pen.LineJoin <> ownerCanvas.DefaultPen.LineJoin Then
                    content.AppendFormat("{0} j" & vbLf, CInt(Me.Pen.LineJoin))
                    ownerCanvas.DefaultPen.LineJoin = Me.Pen.LineJoin
                End If

                If Me.Pen.LineCap <> ownerCanvas.DefaultPen.LineCap Then
                    content.AppendFormat("{0} J" & vbLf, CInt(Me.Pen.LineCap))
                    ownerCanvas.DefaultPen.LineCap = Me.Pen.LineCap
                End If

                ' Custom dashes are always rewritten because two pens can both be Custom with
                ' different arrays. The offset is printed with three decimals, for example Dash
                ' gives "[3 1.5] 0.000 d".
                If Me.Pen.DashStyle <> ownerCanvas.DefaultPen.DashStyle OrElse Me.Pen.DashStyle = DashStyle.Custom Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "[{0}] {1:0.000} d" & vbLf, Me.getDashPattern(Me.Pen.DashStyle), Me.Pen.DashOffset)
                    ownerCanvas.DefaultPen.DashStyle = Me.Pen.DashStyle
                End If
            End If

            ' defines the fill brush
            If Me.Brush IsNot Nothing Then
                ' The pattern is selected by name with scn only when the brush the canvas recorded
                ' is a different object. The brush is then recorded.
                If currentCE.StartsWith("/Pattern") AndAlso ownerCanvas.DefaultBrush IsNot Me.Brush Then
                    Dim psb As PDFCustomBrush = CType(Me.Brush, PDFCustomBrush)
                    content.AppendFormat("/{0} scn" & vbLf, psb.Pattern.Name)
                    ownerCanvas.DefaultBrush = Me.Brush
                End If

                ' The fill colour is written when the fill space changed, or when the colour
                ' differs by Equals from the recorded brush's colour. c stays Nothing when no
                ' brush is recorded.
                If Not currentCE.StartsWith("/Pattern") Then
                    Dim c As PDFBaseColor = Nothing
                    If ownerCanvas.DefaultBrush IsNot Nothing Then
                        c = ownerCanvas.DefaultBrush.Color
                    End If


                    If fillColorChanged OrElse (Me.Brush.Color IsNot Nothing AndAlso Not Me.Brush.Color.Equals(c)) Then
                        content.AppendFormat(scfill & vbLf)
                    End If

                    ownerCanvas.DefaultBrush = Me.Brush
                End If
            Else
                ' A null brush is still recorded, so the next graphic compares against Nothing.
                ownerCanvas.DefaultBrush = Me.Brush
            End If

            ' write the settings
            writeStringToStream(stream, content.ToString())
        End Sub

        ''' <summary>
        ''' Computes DashPattern based on the DashStyle of the current pen. 
        ''' </summary>
        ''' <returns>the dash pattern</returns>
        Private Function getDashPattern(ByVal dstyle As DashStyle) As String
            ' Values are in user-space units. Dash "3 1.5" means 3 on and 1.5 off. The single
            ' entry "1" for Dot repeats as 1 on and 1 off. Solid gives "[]", a continuous line.
            ' Custom prints each entry with three decimals and a trailing space, so {2, 1} gives
            ' "2.000 1.000 ".
            Dim dashPattern As StringBuilder = New StringBuilder(32)
            If dstyle = DashStyle.Dash Then
                dashPattern.Append("3 1.5")
            End If

            If dstyle = DashStyle.DashDot Then
                dashPattern.Append("3 3 1 3")
            End If

            If dstyle = DashStyle.DashDotDot Then
                dashPattern.Append("3 3 1 3 1 3")
            End If

            If dstyle = DashStyle.Dot Then
                dashPattern.Append("1")
            End If

            If dstyle = DashStyle.Solid Then
                dashPattern.Append("")
            End If

            If dstyle = DashStyle.Custom Then
                For i As Integer = 0 To Me.Pen.DashPattern.Length - 1
                    dashPattern.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} ", Me.Pen.DashPattern(i))
                Next
            End If

            ' return
            Return dashPattern.ToString()
        End Function

        ''' <summary>
        ''' Computes the bounding rectangle of the points.
        ''' </summary>
        Friend Overridable Function coordsGet() As PDFPoint()
            ' The minimum corner starts at +999999 and the maximum at -999999, so the first point
            ' replaces both. For example, points (10,5) and (2,8) give (2,5) and (10,8).
            ' pointsList must not be Nothing. An empty list returns the starting corners
            ' unchanged.
            Dim rect(1) As PDFPoint

            rect(0) = New PDFPoint(999999.0F, 999999.0F)
            rect(1) = New PDFPoint(-999999.0F, -999999.0F)

            For i As Integer = 0 To Me.pointsList.Length - 1
                If Me.pointsList(i).X <= rect(0).X Then rect(0).X = Me.pointsList(i).X
                If Me.pointsList(i).X >= rect(1).X Then rect(1).X = Me.pointsList(i).X
                If Me.pointsList(i).Y <= rect(0).Y Then rect(0).Y = Me.pointsList(i).Y
                If Me.pointsList(i).Y >= rect(1).Y Then rect(1).Y = Me.pointsList(i).Y
            Next

            ' return
            Return rect
        End Function

        ''' <summary>
        ''' Computes the bounding rectangle in the coordinate system of the canvas.
        ''' </summary>
        Friend Function coordsGetMirror() As PDFPoint()
            ' When the canvas Y direction is -1, each Y becomes ownerCanvas.PageHeight
            ' minus Y. For example, 800 with Y 5 gives 795.
            Dim rect As PDFPoint() = Me.coordsGet()

            ' flips the graphic object based on the chosen coordinate system
            If Me.ownerCanvas.CurrentYAxisDirection = -1 Then
                'flips the y-axis 
                rect(0).Y = Me.ownerCanvas.PageHeight - rect(0).Y
                ' After the flip, rect(0).Y can be larger than rect(1).Y, so callers must not
                ' assume rect(0) is the lower corner.
                rect(1).Y = ownerCanvas.PageHeight - rect(1).Y
            End If
            Return rect
        End Function

    End Class
End Namespace
