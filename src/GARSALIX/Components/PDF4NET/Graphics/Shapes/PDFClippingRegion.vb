' Turns a clipping request into PDF content-stream operators. A region built around a graphic
' opens a saved graphics state with q (unless WriteQ is False), traces that graphic's outline and
' ends it with W n, which makes the outline the clip path without painting anything. A region
' built with Nothing ends clipping instead: it writes Shift Q operators and sets the owner
' canvas's default pen, brush and colorspace names back to fixed values. Each Q pops one state
' pushed by a q, so Shift decides how many earlier clips are undone. All coordinates pass through
' the canvas's logical-unit conversion and its axis-direction factors.
Imports System
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
'''
'''     PDFClippingRegion is used to define the region that shows/hides graphics.
'''
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFClippingRegion
    Inherits PDFGraphic
#Region "Private fields"
    Private _clipGraphic As PDFGraphic  ' The client specified graph for clipping
    Private _shift As Integer = 1       ' How many Q operators the object write
    Private _write As Boolean = True    ' Can object write q operator
#End Region
    '''
    '''     Creates new PDFClippingRegion.
    '''
    '''     <param name="clipGraphic">Graphic object to be used for clipping.</param>
    Public Sub New(ByVal clipGraphic As PDFGraphic)
        ' The graphic is held by reference and the writer changes it: ellipse and pie widths and
        ' heights are made absolute, and a path is given a new brush.
        _clipGraphic = clipGraphic
    End Sub
    '''
    '''     Gets instance of given graphic specified in object constructor.
    '''
    Public ReadOnly Property ClipGraphic() As PDFGraphic
        Get
            Return Me._clipGraphic
        End Get
    End Property
#Region "Private properties"
    ''' <summary>
    ''' Used in this class only when the clip graphic is Nothing, as the number of Q operators
    ''' written; the default 1 restores one saved state, and 0 or less writes none, leaving only a
    ''' line feed.
    ''' </summary>
    Friend Property Shift() As Integer
        Get
            Return Me._shift
        End Get
        Set(ByVal Value As Integer)
            Me._shift = Value
        End Set
    End Property
    ''' <summary>
    ''' When False, a non-null clip writes its path and W n with no q before it, so the clip narrows
    ''' the current graphics state rather than a freshly saved one that a later Q would discard.
    ''' </summary>
    Friend Property WriteQ() As Boolean
        Get
            Return Me._write
        End Get
        Set(ByVal Value As Boolean)
            Me._write = Value
        End Set
    End Property
#End Region
    '''
    '''     Writes the clipping operations of this graphic to the stream.
    '''
    Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef streamOffset As Integer)
        Dim _Sb As New StringBuilder(64)

        ' A Nothing graphic marks the end of clipping; this branch writes no path, only Q
        ' operators, and resets the canvas defaults.
        If _clipGraphic Is Nothing Then
            ' If specified graph is not a reference to valid PDF object,
            ' remove currently applied clipping regions from the PDF file
            ' stream.

            For i As Integer = 0 To Shift - 1
                ' Q restores the graphics state saved by its matching q, which drops the clip path
                ' set after that q along with any colour or line settings made since.
                _Sb.Append("Q ") ' Restore graphics states affected by clipping
            Next

            _Sb.Append(vbLf)

            ' Reset the graphics state of the canvas

            If OwnerCanvas.DefaultBrush IsNot Nothing Then OwnerCanvas.DefaultBrush.Color = New PDFColor(41, 254, 111)
            If OwnerCanvas.DefaultPen IsNot Nothing Then
                OwnerCanvas.DefaultPen.Color = New PDFColor(41, 254, 111)
                OwnerCanvas.DefaultPen.DashStyle = DashStyle.Solid
                OwnerCanvas.DefaultPen.LineCap = LineCap.Flat
                OwnerCanvas.DefaultPen.LineJoin = LineJoin.Miter
            End If

            OwnerCanvas.StrokeColorspaceName = ""
            OwnerCanvas.FillColorspaceName = ""
        Else
            ' If a clipping is specified, set clipping region by defined graphic,
            ' then define boundaries of the clipping region if it's necessary.

            If _write Then
                ' q saves the current graphics state so that a later Q can remove this clip.
                _Sb.Append("q" + vbLf)
            End If

            ' Each type test below stands alone rather than being chained, so a graphic of none of
            ' these types writes only the optional q and sets no clip.
            If TypeOf _clipGraphic Is PDFEllipse Then
                ' 0.5523 is the usual factor for approximating a quarter of an ellipse with one
                ' cubic Bezier: each control point sits this fraction of the radius from the
                ' curve's end along its tangent.
                Dim c As Single = 0.5523F
                Dim ellipse As PDFEllipse = DirectCast(_clipGraphic, PDFEllipse)

                ' Negative sizes are made positive on the caller's ellipse itself, so the centre
                ' and radii below come from a non-negative box.
                ellipse.Width = Math.Abs(ellipse.Width)
                ellipse.Height = Math.Abs(ellipse.Height)

                Dim _xCenter As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(ellipse.Left + ellipse.Width / 2)
                Dim _yCenter As Single = OwnerCanvas.LogicalUnit.ToPDFUnitY(ellipse.Top - OwnerCanvas.CurrentYAxisDirection * ellipse.Height / 2)
                Dim _w As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(ellipse.Width / 2)
                Dim _h As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(ellipse.Height / 2)

                ' The outline starts at the rightmost point and four c curves pass through the
                ' top, left and bottom points back to the start; with centre (100, 200), _w 50 and
                ' _h 30, the curve ends are (100, 230), (50, 200), (100, 170) and (150, 200)
                ' before the y direction factor is applied.
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} m" + vbLf, (_xCenter + _w), (OwnerCanvas.CurrentYAxisDirection * _yCenter))
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" + vbLf, _
                    (_xCenter + _w), (OwnerCanvas.CurrentYAxisDirection * (_yCenter + _h * c)), _
                    (_xCenter + _w * c), (OwnerCanvas.CurrentYAxisDirection * (_yCenter + _h)), _xCenter, (OwnerCanvas.CurrentYAxisDirection * (_yCenter + _h)))

                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" + vbLf, _
                    (_xCenter - _w * c), (OwnerCanvas.CurrentYAxisDirection * (_yCenter + _h)), _
                    (_xCenter - _w), (OwnerCanvas.CurrentYAxisDirection * (_yCenter + _h * c)), (_xCenter - _w), (OwnerCanvas.CurrentYAxisDirection * _yCenter))

                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" + vbLf, _
                    (_xCenter - _w), (OwnerCanvas.CurrentYAxisDirection * (_yCenter - _h * c)), _
                    (_xCenter - _w * c), (OwnerCanvas.CurrentYAxisDirection * (_yCenter - _h)), _xCenter, (OwnerCanvas.CurrentYAxisDirection * (_yCenter - _h)))

                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" + vbLf, _
                    (_xCenter + _w * c), (OwnerCanvas.CurrentYAxisDirection * (_yCenter - _h)), _
                    (_xCenter + _w), (OwnerCanvas.CurrentYAxisDirection * (_yCenter - _h * c)), (_xCenter + _w), (OwnerCanvas.CurrentYAxisDirection * _yCenter))

                ' W sets the closed outline as the clip path using the nonzero winding rule, and n
                ' ends the path without stroking or filling it.
                _Sb.Append("W n" + vbLf)
            End If

            ' A pie clip is a closed wedge: a move to the centre, a line out to the arc start, the
            ' arc, then h draws the line back to the centre.
            If TypeOf _clipGraphic Is PDFPie Then
                Dim pie As PDFPie = DirectCast(_clipGraphic, PDFPie)

                pie.Width = Math.Abs(pie.Width)
                pie.Height = Math.Abs(pie.Height)

                Dim _center As New PDFPoint(pie.Left + OwnerCanvas.CurrentXAxisDirection * pie.Width / 2, pie.Top - OwnerCanvas.CurrentYAxisDirection * pie.Height / 2)
                Dim r As Single = pie.Width / 2
                Dim startAngle As Single = pie.StartAngle
                Dim sweepAngle As Single = pie.SweepAngle
                Dim sin_startAngle As Single = CSng(Math.Sin(startAngle * Math.PI / 180))
                Dim cos_startAngle As Single = CSng(Math.Cos(startAngle * Math.PI / 180))
                Dim _startPoint As New PDFPoint(r * cos_startAngle, r * sin_startAngle)

                ' The move goes to the centre and the line to the point on the radius at
                ' StartAngle, both mapped through the axis-direction factors.
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} m" + vbLf, OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(_center.X), OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_center.Y))
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} l" + vbLf, OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(_center.X + OwnerCanvas.CurrentXAxisDirection * _startPoint.X), _
                    OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_center.Y + OwnerCanvas.CurrentYAxisDirection * _startPoint.Y))

                Dim _controlPoint As New PDFPoint(0, 0)
                Dim _endPoint As New PDFPoint(0, 0)

                ' The first arc ends at the next multiple of 90 degrees
                Dim wholeAngle As Single = If(CInt(Fix(startAngle)) Mod 90 = 0, startAngle, CSng((CInt(Fix(startAngle)) \ 90 + 1) * 90))
                ' The first arc runs only to the next multiple of 90 degrees, or less if the sweep
                ' is shorter; for StartAngle 30 and SweepAngle 100, wholeAngle is 90 and arcAngle
                ' 60, so the loop draws 30 to 90 and then 90 to 130. When the start is already a
                ' multiple of 90, arcAngle is 0 and the first pass emits a zero-length piece at
                ' the start point.
                Dim arcAngle As Single = If(wholeAngle - startAngle > pie.SweepAngle, pie.SweepAngle, wholeAngle - startAngle)

                ' A SweepAngle of zero or less skips the loop, leaving only the centre-to-start
                ' line before h.
                While sweepAngle > 0
                    Dim sin_endAngle As Single = CSng(Math.Sin((startAngle + arcAngle) * Math.PI / 180))
                    Dim cos_endAngle As Single = CSng(Math.Cos((startAngle + arcAngle) * Math.PI / 180))
                    Dim sin_midAngle As Single = CSng(Math.Sin((startAngle + arcAngle / 2) * Math.PI / 180))
                    Dim cos_midAngle As Single = CSng(Math.Cos((startAngle + arcAngle / 2) * Math.PI / 180))
                    Dim cos_halfArc As Single = CSng(Math.Cos(arcAngle / 2 * Math.PI / 180))

                    _endPoint.X = r * cos_endAngle
                    _endPoint.Y = r * sin_endAngle
                    ' The control point lies on the mid-angle ray at r divided by cos(half the
                    ' arc), where the tangents at both arc ends meet; for a 90-degree piece that
                    ' is about 1.414 times r, the square corner of the circle's bounding box.
                    _controlPoint.X = r / cos_halfArc * cos_midAngle
                    _controlPoint.Y = r / cos_halfArc * sin_midAngle

                    ' The y operator takes the first control point and the end point, and reuses
                    ' the end point as the second control point.
                    _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} {2:0.0000} {3:0.0000} y" + vbLf, _
                        OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(_center.X + OwnerCanvas.CurrentXAxisDirection * _controlPoint.X), _
                        OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_center.Y + OwnerCanvas.CurrentYAxisDirection * _controlPoint.Y), _
                        OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(_center.X + OwnerCanvas.CurrentXAxisDirection * _endPoint.X), _
                        OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_center.Y + OwnerCanvas.CurrentYAxisDirection * _endPoint.Y))
                    sweepAngle -= arcAngle
                    startAngle += arcAngle

                    ' Every later piece is at most 90 degrees, and the last piece takes whatever
                    ' sweep remains.
                    arcAngle = If(sweepAngle > 90.0F, 90.0F, sweepAngle)
                End While

                _Sb.Append("h W n" + vbLf)
            End If

            If TypeOf _clipGraphic Is PDFPolygon Then
                Dim polygon As PDFPolygon = DirectCast(_clipGraphic, PDFPolygon)

                ' Point 0 is read without a count check, so the polygon needs at least one point;
                ' the rest are joined with straight lines and h closes back to point 0.
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} m" + vbLf, OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(polygon(0).X), OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(polygon(0).Y))

                For i As Integer = 1 To polygon.PointsCount - 1
                    _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} l" + vbLf, _
                        (OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(polygon(i).X)), (OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(polygon(i).Y)))
                Next

                _Sb.Append("h W n" + vbLf)
            End If

            If TypeOf _clipGraphic Is PDFRectangle Then
                Dim clipRectangle As PDFRectangle = DirectCast(_clipGraphic, PDFRectangle)

                ' Orientation is in degrees and rotates the rectangle about its left-top corner;
                ' with Orientation 0, sin is 0 and cos is 1, so the corners are (_x0, _y0), (_x0 +
                ' width, _y0), (_x0 + width, _y0 - height) and (_x0, _y0 - height).
                Dim _sin As Single = CSng(Math.Sin(clipRectangle.Orientation * Math.PI / 180))
                Dim _cos As Single = CSng(Math.Cos(clipRectangle.Orientation * Math.PI / 180))
                Dim _width As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(Math.Abs(clipRectangle.Width))
                Dim _height As Single = OwnerCanvas.LogicalUnit.ToPDFUnitY(Math.Abs(clipRectangle.Height))
                Dim _x0 As Single = OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(clipRectangle.Left)
                Dim _y0 As Single = OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(clipRectangle.Top)
                Dim _x1 As Single = _x0 + _width * _cos
                Dim _y1 As Single = _y0 + _width * _sin
                Dim _x2 As Single = _x1 + _height * _sin
                Dim _y2 As Single = _y1 - _height * _cos
                Dim _x3 As Single = _x0 + _height * _sin
                Dim _y3 As Single = _y0 - _height * _cos

                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} m" + vbLf + "{2:0.0000} {3:0.0000} l" + vbLf + "{4:0.0000} {5:0.0000} l" + vbLf + "{6:0.0000} {7:0.0000} l" + vbLf + "h W n" + vbLf, _x0, _y0, _x1, _y1, _
                    _x2, _y2, _x3, _y3)
            End If

            If TypeOf _clipGraphic Is PDFRoundRectangle Then
                Dim clipRectangle As PDFRoundRectangle = DirectCast(_clipGraphic, PDFRoundRectangle)
                ' The same rotation is used as for the plain rectangle, but each side is shortened
                ' at both ends by half the ellipse size; with Orientation 0 the top edge runs from
                ' _x00 + EllipseWidth/2 to _x00 + width - EllipseWidth/2 at height _y00.
                Dim _sin As Single = CSng(Math.Sin(clipRectangle.Orientation * Math.PI / 180))
                Dim _cos As Single = CSng(Math.Cos(clipRectangle.Orientation * Math.PI / 180))
                Dim _width As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(Math.Abs(clipRectangle.Width))
                Dim _height As Single = OwnerCanvas.LogicalUnit.ToPDFUnitY(Math.Abs(clipRectangle.Height))
                Dim _ellipseWidth As Single = OwnerCanvas.LogicalUnit.ToPDFUnitX(Math.Abs(clipRectangle.EllipseWidth))
                Dim _ellipseHeight As Single = OwnerCanvas.LogicalUnit.ToPDFUnitY(Math.Abs(clipRectangle.EllipseHeight))
                Dim _x00 As Single = OwnerCanvas.CurrentXAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(clipRectangle.Left)
                Dim _x0 As Single = _x00 + _ellipseWidth / 2 * _cos
                Dim _x1 As Single = _x00 + (_width - _ellipseWidth / 2) * _cos
                Dim _y00 As Single = OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(clipRectangle.Top)
                Dim _y0 As Single = _y00 + _ellipseWidth / 2 * _sin
                Dim _y1 As Single = _y00 + (_width - _ellipseWidth / 2) * _sin
                Dim _x02 As Single = _x00 + _width * _cos
                Dim _x2 As Single = _x02 + _ellipseHeight / 2 * _sin
                Dim _x3 As Single = _x02 + (_height - _ellipseHeight / 2) * _sin
                Dim _y02 As Single = _y00 + _width * _sin
                Dim _y2 As Single = _y02 - _ellipseHeight / 2 * _cos
                Dim _y3 As Single = _y02 - (_height - _ellipseHeight / 2) * _cos
                Dim _x001 As Single = _x00 + _height * _sin
                Dim _x001d5 As Single = _x00 + _ellipseHeight / 2 * _sin
                Dim _x0012d5 As Single = _x00 + (_height - _ellipseHeight / 2) * _sin
                Dim _y001 As Single = _y00 - _height * _cos
                Dim _y001d5 As Single = _y00 - (_height - _ellipseHeight / 2) * _cos
                Dim _y0012d5 As Single = _y00 - _ellipseHeight / 2 * _cos
                Dim _x002 As Single = _x001 + _width * _cos
                Dim _x002d5 As Single = _x001 + _ellipseWidth / 2 * _cos
                Dim _x0022d5 As Single = _x001 + (_width - _ellipseWidth / 2) * _cos
                Dim _y002 As Single = _y001 + _width * _sin
                Dim _y002d5 As Single = _y001 + _ellipseWidth / 2 * _sin
                Dim _y0022d5 As Single = _y001 + (_width - _ellipseWidth / 2) * _sin

                ' The 0.#### format keeps up to four decimals but drops trailing zeros, unlike the
                ' fixed formats of the other branches.
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l" & vbLf, _x0, _y0, _x1, _y1)
                ' Each y curve rounds one corner by using the square corner point, here (_x02,
                ' _y02), as its control point and ending on the next side.
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & vbLf, _x02, _y02, _x2, _y2)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & vbLf, _x3, _y3)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & vbLf, _x002, _y002, _x0022d5, _y0022d5)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & vbLf, _x002d5, _y002d5)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & vbLf, _x001, _y001, _x0012d5, _y001d5)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & vbLf, _x001d5, _y0012d5)
                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & vbLf, _x00, _y00, _x0, _y0)
                _Sb.Append("h W n" & vbLf)
            End If

            ' The path's own ToString text supplies the outline, and W n is appended directly
            ' after it.
            If TypeOf _clipGraphic Is PDFPath Then

                ' A new PDFBrush replaces the brush on the caller's path object before its text is
                ' produced.
                _clipGraphic.Brush = New PDFBrush

                _Sb.AppendFormat("{0}W n" + vbLf, DirectCast(_clipGraphic, PDFPath).ToString())
            End If
        End If

        ' The whole operator text is built first and written with one call; for a Nothing clip
        ' with Shift 1 this is "Q " followed by a line feed.
        WriteStringToStream(stream, _Sb.ToString())
    End Sub
End Class
End Namespace
