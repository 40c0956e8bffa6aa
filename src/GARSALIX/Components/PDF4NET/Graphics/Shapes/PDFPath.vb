Option Strict On
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.Text.StringBuilder
Imports PathHelpers
Imports ShapeTypes

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Represents a path, composed of a series of lines, rectangles, ellipses, arcs and Bézier curves, that can be outlined, filled, or used as a clipping region.
    ''' Inherits from <see cref="PDFGraphic"/> .
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPath
        Inherits PDFGraphic


        ''' <summary>
        ''' Every emitted path starts with a move to this point, even when the first recorded
        ''' operation is itself a MoveTo. GetCorners always includes it in the bounding box.
        ''' </summary>
        Private m_startPoint As PDFPoint
        ''' <summary>
        ''' Each entry is one recorded operation. Element 0 is a tag that ToString and GetCorners
        ''' cast to Global.pdf4net_symbol00005.PathCommand and dispatch on, and the rest are coordinates in user units. A new
        ''' tag must match a Global.pdf4net_symbol00005.PathCommand member that both readers handle.
        ''' </summary>
        Private path As ArrayList ' of float()
        Private m_fillMode As FillMode


        ''' <summary>
        ''' Default constructor for class PDFPath
        ''' </summary>
        Public Sub New()
            m_startPoint = New PDFPoint()
            path = New ArrayList()
            ' With NonZeroWinding, Draw paints with plain f or B. Any other mode appends "*" to
            ' select the even-odd rule.
            m_fillMode = FillMode.NonZeroWinding
        End Sub

        ''' <summary>
        ''' Creates a PDFPath starting by the point (x, y)
        ''' </summary>
        ''' <param name="x">The x position of start point</param>
        ''' <param name="y">The y position of start point</param>
        Public Sub New(ByVal x As Single, ByVal y As Single)
            Me.New()
            m_startPoint.X = x
            m_startPoint.Y = y
        End Sub

        ''' <summary>
        ''' Specifies how areas that intersect with themselves or each other are filled.
        ''' </summary>
        Public Overloads Property FillMode() As FillMode
            Get
                Return m_fillMode
            End Get
            Set(ByVal value As FillMode)
                m_fillMode = value
            End Set
        End Property

        ''' <summary>
        ''' Specifies a start point for a new subpath
        ''' </summary>
        ''' <param name="x">The x position of start point</param>
        ''' <param name="y">The y position of start point</param>
        Public Overloads Sub MoveTo(ByVal x As Single, ByVal y As Single)
            ' Record layout is {tag, x, y}. ToString decides whether the previous subpath gets
            ' closed before this move.
            Dim record As Single() = New Single(2) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.MoveTo
            record(1) = x
            record(2) = y
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Specifies a start point for a line
        ''' </summary>
        ''' <param name="x">The x position of start point</param>
        ''' <param name="y">The y position of start point</param>
        Public Overloads Sub LineTo(ByVal x As Single, ByVal y As Single)
            Dim record As Single() = New Single(2) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.LineTo
            record(1) = x
            record(2) = y
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Specifies a continuous sequence of lines
        ''' </summary>
        ''' <param name="points">The points that define the lines</param>
        ''' <exception cref="System.ArgumentNullException"> If points is null</exception>
        Public Overloads Sub PolyLineTo(ByVal points As PDFPoint())
            If points Is Nothing Then
                Throw New ArgumentNullException("points", """points"" can not be null.")
            End If

            ' One tag, then an x,y pair per point. For example, 3 points give 7 elements: tag, x0,
            ' y0, x1, y1, x2, y2. An empty array records the tag alone, which draws nothing.
            Dim record As Single() = New Single(1 + points.Length * 2 - 1) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.PolyLineTo
            Dim i As Integer = 1

            ' i is always odd, so point (i - 1) \ 2 lands in slots i and i + 1. For example, i = 5
            ' reads point 2.
            While i < record.Length

                record(i) = points((i - 1) \ 2).X
                record(i + 1) = points((i - 1) \ 2).Y

                i += 2
            End While
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Specifies a closed polygon
        ''' </summary>
        ''' <param name="points">The points that define the polygon</param>
        Public Overloads Sub Polygon(ByVal points As PDFPoint())
            If points Is Nothing Then
                Throw New ArgumentNullException("points", """points"" can not be null.")
            End If

            ' Same layout as PolyLineTo. ToString turns the first point into a move and closes the
            ' polygon itself.
            Dim record As Single() = New Single(1 + points.Length * 2 - 1) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.Polygon
            Dim i As Integer = 1

            While i < record.Length

                record(i) = points((i - 1) \ 2).X
                record(i + 1) = points((i - 1) \ 2).Y

                i += 2
            End While
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Defines a rectangle
        ''' </summary>
        ''' <param name="left">The x position of top-left corner of the rectangle.</param>
        ''' <param name="top">The y position of top-left corner of the rectangle.</param>
        ''' <param name="width">The width of the rectangle.</param>
        ''' <param name="height">The height of the rectangle.</param>
        Public Overloads Sub Rectangle(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            ' Width and height are stored rather than the opposite corner. ToString and GetCorners
            ' each add them to left and top.
            Dim record As Single() = New Single(4) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.Rectangle
            record(1) = left
            record(2) = top
            record(3) = width
            record(4) = height
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Defines a rounded rectangle
        ''' </summary>
        ''' <param name="left">The x position of top-left corner of the rectangle.</param>
        ''' <param name="top">The y position of top-left corner of the rectangle.</param>
        ''' <param name="width">The width of the rectangle.</param>
        ''' <param name="height">The height of the rectangle.</param>
        ''' <param name="ellipseWidth">The width of the ellipse used to draw the corner of the rounded rectangle. Default value is zero.</param>
        ''' <param name="ellipseHeight">The height of rounded rectangle. Default value is zero.</param>
        Public Overloads Sub RoundRectangle(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal ellipseWidth As Single, ByVal ellipseHeight As Single)
            ' Seven values: tag, the four box values, then the two corner ellipse sizes.
            Dim record As Single() = New Single(6) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.RoundRectangle
            record(1) = left
            record(2) = top
            record(3) = width
            record(4) = height
            record(5) = ellipseWidth
            record(6) = ellipseHeight
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Defines a cubic Bézier curve that starts at the last point in the path and ends at the point specified.
        ''' </summary>
        ''' <param name="x1">The x coordinate of the first control point of the Bézier spline. </param>
        ''' <param name="y1">The y coordinate of the first control point of the Bézier spline.</param>
        ''' <param name="x2">The x coordinate of the second control point of the Bézier spline. </param>
        ''' <param name="y2">The y coordinate of the second control point of the Bézier spline.</param>
        ''' <param name="x3">The x coordinate of the ending point of the Bézier spline. </param>
        ''' <param name="y3">The y coordinate of the ending point of the Bézier spline.</param>
        Public Overloads Sub BezierTo(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single)
            Dim record As Single() = New Single(6) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.BezierTo
            record(1) = x1
            record(2) = y1
            record(3) = x2
            record(4) = y2
            record(5) = x3
            record(6) = y3
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Specifies a cubic Bézier curve and draws one or more Bézier curves
        ''' </summary>
        ''' <param name="points">The polyline to draw. The array must contain the ending point of the previous curve or the starting point of the curve (hence the number of points must be 1, 4, 7, ...)</param>
        ''' <remarks>The default color of the line is black</remarks>
        ''' <exception cref="System.ArgumentNullException"> If points is null</exception>
        Public Overloads Sub PolyBezierTo(ByVal points As PDFPoint())
            If points Is Nothing Then
                Throw New ArgumentNullException("points", """points"" can not be null.")
            End If

            ' All points are stored. ToString draws only whole groups of three points, and any
            ' leftover points are ignored.
            Dim record As Single() = New Single(1 + points.Length * 2 - 1) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.PolyBezierTo
            Dim i As Integer = 1

            While i < record.Length
                record(i) = points((i - 1) \ 2).X
                record(i + 1) = points((i - 1) \ 2).Y

                i += 2
            End While
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Defines an ellipse
        ''' </summary>
        ''' <param name="left">The x position of top-left corner of the bounding rectangle.</param>
        ''' <param name="top">The y position of top-left corner of the bounding rectangle.</param>
        ''' <param name="width">The width  of the bounding rectangle.</param>
        ''' <param name="height">The height of the bounding rectangle.</param>
        Public Overloads Sub Ellipse(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Dim record As Single() = New Single(4) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.Ellipse
            record(1) = left
            record(2) = top
            record(3) = width
            record(4) = height
            path.Add(record)
        End Sub


        ''' <summary>
        ''' Closes the current subpath and draws a straight line from the last point to the initial point of this subpath.
        ''' </summary>
        Public Overloads Sub CloseSubpath()
            ' Tag only, no coordinates. GetCorners skips it.
            Dim record As Single() = New Single(0) {}
            record(0) = Global.pdf4net_symbol00005.PathCommand.CloseSubpath
            path.Add(record)
        End Sub

        ''' <summary>
        ''' Picks the PDF painting operator: no pen fills, no brush strokes, both fill and stroke.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As System.IO.Stream, ByRef objectId As Integer)
            Dim oper As String
            ' Stroking ignores the fill rule, so S never gets the "*" suffix.
            Dim fillRuleSuffix As String = If(m_fillMode = FillMode.NonZeroWinding, "", "*")
            ' With neither pen nor brush nothing is written, not even the base output.
            If Pen Is Nothing AndAlso Brush Is Nothing Then
                Return
            End If
            If Pen Is Nothing Then
                oper = "f" & fillRuleSuffix
            Else
                If Brush Is Nothing Then
                    oper = "S"
                Else
                    oper = "B" & fillRuleSuffix
                End If
            End If
            ' The base output goes before the path construction, and the painting operator comes
            ' last so it applies to the whole path.
            MyBase.pdf4net_symbol00003(outputStream, 0)

            Dim sb As New System.Text.StringBuilder(128)
            sb.Append(Me.ToString())
            sb.Append(oper & vbLf)
            WriteStringToStream(outputStream, sb.ToString())

        End Sub

        ''' <summary>
        ''' Returns a String that represents the current Object.
        ''' </summary>
        ''' <returns>A String that represents the current Object. </returns>
        Public Overrides Function ToString() As String

            ' Implicit closing with "h" between subpaths happens only when a brush is set.
            ' Outline-only paths keep their subpaths open.
            Dim alsoFilled As Boolean = False
            ' True when the last emitted operation already closed its subpath, so no extra "h" is
            ' needed. It starts True for the start point.
            Dim lastOper As Boolean = True
            Dim closePath As Boolean = True
            Dim lastPath As Single() = Nothing

            If Brush IsNot Nothing Then
                alsoFilled = True
            End If
            ' Every converted coordinate is multiplied by these origin factors. Rectangle and
            ' ellipse sizes are not multiplied.
            Dim xDirection As Integer = Me.ownerCanvas.CurrentXAxisDirection
            Dim yDirection As Integer = Me.ownerCanvas.CurrentYAxisDirection
            Dim lu As PDFLogicalUnitBase = Me.ownerCanvas.LogicalUnit

            Dim sb As New System.Text.StringBuilder(128)

            sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(m_startPoint.X), yDirection * lu.ToPDFUnitY(m_startPoint.Y)).ToString() & vbLf)

            For i As Integer = 0 To path.Count - 1
                Dim oper As Single() = DirectCast(path(i), Single())
                Select Case CType(CInt(Fix(oper(0))), Global.pdf4net_symbol00005.PathCommand)

                    Case Global.pdf4net_symbol00005.PathCommand.Pie
                        'Impossible case
                    Case Global.pdf4net_symbol00005.PathCommand.MoveTo
                        ' No "h" when this is the first record or directly follows a MoveTo,
                        ' because there is no drawn subpath to close.
                        closePath = True
                        If i > 0 Then
                            lastPath = DirectCast(Me.path(i - 1), Single())
                            Dim p As Global.pdf4net_symbol00005.PathCommand = CType(CInt(Fix(lastPath(0))), Global.pdf4net_symbol00005.PathCommand)
                            If p = Global.pdf4net_symbol00005.PathCommand.MoveTo Then
                                closePath = False
                            End If
                        Else
                            closePath = False
                        End If
                        If alsoFilled AndAlso Not lastOper Then
                            If closePath Then
                                sb.Append("h" & vbLf)
                            End If
                        End If
                        ' lastOper becomes False because the new subpath is open until a line,
                        ' shape or CloseSubpath ends it.
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                        lastOper = False
                    Case Global.pdf4net_symbol00005.PathCommand.LineTo
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator1(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                        lastOper = False
                    Case Global.pdf4net_symbol00005.PathCommand.PolyLineTo
                        For j As Integer = 1 To oper.Length - 1 Step 2
                            sb.Append(PdfContentOperators.PDFOperators.LineToOperator1(xDirection * lu.ToPDFUnitX(oper(j)), yDirection * lu.ToPDFUnitY(oper(j + 1))).ToString() & vbLf)
                        Next
                        lastOper = False
                    Case Global.pdf4net_symbol00005.PathCommand.Polygon
                        closePath = True
                        If i > 0 Then
                            lastPath = DirectCast(Me.path(i - 1), Single())
                            Dim p As Global.pdf4net_symbol00005.PathCommand = CType(CInt(Fix(lastPath(0))), Global.pdf4net_symbol00005.PathCommand)
                            If p = Global.pdf4net_symbol00005.PathCommand.MoveTo Then
                                closePath = False
                            End If
                        Else
                            closePath = False
                        End If
                        If alsoFilled AndAlso Not lastOper Then
                            If closePath Then
                                sb.Append("h" & vbLf)
                            End If
                        End If
                        For j As Integer = 1 To oper.Length - 1 Step 2
                            If j = 1 Then
                                sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(j)), yDirection * lu.ToPDFUnitY(oper(j + 1))).ToString() & vbLf)
                            Else
                                sb.Append(PdfContentOperators.PDFOperators.LineToOperator1(xDirection * lu.ToPDFUnitX(oper(j)), yDirection * lu.ToPDFUnitY(oper(j + 1))).ToString() & vbLf)
                            End If
                        Next
                        ' The polygon closes itself, so a later shape must not close it again.
                        sb.Append("h" & vbLf)
                        lastOper = True
                        ' Moves back to the first vertex so a following LineTo continues from
                        ' there rather than from the last vertex.
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                    Case Global.pdf4net_symbol00005.PathCommand.Rectangle
                        closePath = True
                        If i > 0 Then
                            lastPath = DirectCast(Me.path(i - 1), Single())
                            Dim p As Global.pdf4net_symbol00005.PathCommand = CType(CInt(Fix(lastPath(0))), Global.pdf4net_symbol00005.PathCommand)
                            If p = Global.pdf4net_symbol00005.PathCommand.MoveTo Then
                                closePath = False
                            End If
                        Else
                            closePath = False
                        End If
                        If alsoFilled AndAlso Not lastOper Then
                            If closePath Then
                                sb.Append("h" & vbLf)
                            End If
                        End If
                        ' The y passed is top + height, the opposite edge from top. For example,
                        ' top 20 and height 30 pass 50 before conversion.
                        sb.Append(PdfContentOperators.PDFOperators.RectangleOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2) + oper(4)), lu.ToPDFUnitX(oper(3)), lu.ToPDFUnitY(oper(4))).ToString() & vbLf)
                        lastOper = True
                        ' After the closed rectangle, the current point is reset to its left,top
                        ' corner for any following line.
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                    Case Global.pdf4net_symbol00005.PathCommand.RoundRectangle
                        closePath = True
                        If i > 0 Then
                            lastPath = DirectCast(Me.path(i - 1), Single())
                            Dim p As Global.pdf4net_symbol00005.PathCommand = CType(CInt(Fix(lastPath(0))), Global.pdf4net_symbol00005.PathCommand)
                            If p = Global.pdf4net_symbol00005.PathCommand.MoveTo Then
                                closePath = False
                            End If
                        Else
                            closePath = False
                        End If
                        If alsoFilled AndAlso Not lastOper Then
                            If closePath Then
                                sb.Append("h" & vbLf)
                            End If
                        End If
                        sb.Append(PdfContentOperators.PDFOperators.AddRoundRectOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2)), xDirection * lu.ToPDFUnitX(oper(3)), yDirection * lu.ToPDFUnitY(oper(4)), xDirection * lu.ToPDFUnitX(oper(5)), yDirection * lu.ToPDFUnitY(oper(6))).ToString() & vbLf)
                        lastOper = True
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                    Case Global.pdf4net_symbol00005.PathCommand.BezierTo
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator3(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2)), xDirection * lu.ToPDFUnitX(oper(3)), yDirection * lu.ToPDFUnitY(oper(4)), xDirection * lu.ToPDFUnitX(oper(5)), yDirection * lu.ToPDFUnitY(oper(6))).ToString() & vbLf)
                        lastOper = False
                    Case Global.pdf4net_symbol00005.PathCommand.PolyBezierTo
                        ' Only whole curves of three points (six values) are drawn. For example, 4
                        ' points give 8 values, truncated to 6: one curve from the first three
                        ' points, with the fourth dropped.
                        Dim length As Integer = oper.Length - 1
                        length = length - length Mod 6

                        For j As Integer = 1 To length Step 6
                            sb.Append(PdfContentOperators.PDFOperators.LineToOperator3(xDirection * lu.ToPDFUnitX(oper(j)), yDirection * lu.ToPDFUnitY(oper(j + 1)), xDirection * lu.ToPDFUnitX(oper(j + 2)), yDirection * lu.ToPDFUnitY(oper(j + 3)), xDirection * lu.ToPDFUnitX(oper(j + 4)), yDirection * lu.ToPDFUnitY(oper(j + 5))).ToString() & vbLf)
                        Next
                        lastOper = False
                    Case Global.pdf4net_symbol00005.PathCommand.Ellipse
                        closePath = True
                        If i > 0 Then
                            lastPath = DirectCast(Me.path(i - 1), Single())
                            Dim p As Global.pdf4net_symbol00005.PathCommand = CType(CInt(Fix(lastPath(0))), Global.pdf4net_symbol00005.PathCommand)
                            If p = Global.pdf4net_symbol00005.PathCommand.MoveTo Then
                                closePath = False
                            End If
                        Else
                            closePath = False
                        End If
                        If alsoFilled AndAlso Not lastOper Then
                            If closePath Then
                                sb.Append("h" & vbLf)
                            End If
                        End If
                        sb.Append(PdfContentOperators.PDFOperators.AddEllipseOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2)), lu.ToPDFUnitX(oper(3)), lu.ToPDFUnitY(oper(4))).ToString() & vbLf)
                        lastOper = True
                        sb.Append(PdfContentOperators.PDFOperators.LineToOperator(xDirection * lu.ToPDFUnitX(oper(1)), yDirection * lu.ToPDFUnitY(oper(2))).ToString() & vbLf)
                    Case Global.pdf4net_symbol00005.PathCommand.CloseSubpath
                        ' An explicit close sets lastOper, so a following shape or MoveTo does not
                        ' emit a second "h".
                        sb.Append("h" & vbLf)
                        lastOper = True
                End Select
            Next
            Return sb.ToString()
        End Function


        ''' <summary>
        ''' Returns {min, max} over the recorded coordinates in user units, before any unit
        ''' conversion. Bézier control points are included, so the box can be larger than the drawn
        ''' curve.
        ''' </summary>
        Friend Overrides Function coordsGet() As PDFPoint()
            Dim p As PDFPoint() = New PDFPoint(1) {}
            ' Sentinel min and max. The start point is added first, so they are always replaced by
            ' real coordinates.
            p(0) = New PDFPoint(999999, 999999)
            p(1) = New PDFPoint(-999999, -999999)

            p = AddCorner(p, m_startPoint.X, m_startPoint.Y)
            For i As Integer = 0 To path.Count - 1
                Dim oper As Single() = DirectCast(path(i), Single())
                Select Case CType(CInt(Fix(oper(0))), Global.pdf4net_symbol00005.PathCommand)
                    Case Global.pdf4net_symbol00005.PathCommand.MoveTo
                        p = AddCorner(p, oper(1), oper(2))
                    Case Global.pdf4net_symbol00005.PathCommand.LineTo
                        p = AddCorner(p, oper(1), oper(2))
                    Case Global.pdf4net_symbol00005.PathCommand.PolyLineTo
                        For j As Integer = 1 To oper.Length - 1 Step 2
                            p = AddCorner(p, oper(j), oper(j + 1))
                        Next
                    Case Global.pdf4net_symbol00005.PathCommand.Polygon
                        For j As Integer = 1 To oper.Length - 1 Step 2
                            p = AddCorner(p, oper(j), oper(j + 1))
                        Next
                    Case Global.pdf4net_symbol00005.PathCommand.Rectangle
                        p = AddCorner(p, oper(1), oper(2))
                        p = AddCorner(p, oper(1) + oper(3), oper(2) + oper(4))
                    Case Global.pdf4net_symbol00005.PathCommand.RoundRectangle
                        p = AddCorner(p, oper(1), oper(2))
                        p = AddCorner(p, oper(1) + oper(3), oper(2) + oper(4))
                    Case Global.pdf4net_symbol00005.PathCommand.BezierTo
                        p = AddCorner(p, oper(1), oper(2))
                        p = AddCorner(p, oper(3), oper(4))
                        p = AddCorner(p, oper(5), oper(6))
                    Case Global.pdf4net_symbol00005.PathCommand.PolyBezierTo
                        ' Same truncation as ToString, stepping by point. For example, 14 values
                        ' become 12, so j runs 1, 3, …, 11 over six points.
                        Dim length As Integer = oper.Length - 1
                        length = length - length Mod 6
                        For j As Integer = 1 To length Step 2
                            p = AddCorner(p, oper(j), oper(j + 1))
                        Next
                    Case Global.pdf4net_symbol00005.PathCommand.Ellipse
                        p = AddCorner(p, oper(1), oper(2))
                        p = AddCorner(p, oper(1) + oper(3), oper(2) + oper(4))
                End Select
            Next
            Return p
        End Function


        ''' <summary>
        ''' Widens P in place, with P(0) as the minimum and P(1) as the maximum, and returns the
        ''' same array. Each axis is checked independently, so negative widths or heights still give
        ''' a correct box.
        ''' </summary>
        Private Function AddCorner(ByVal P As PDFPoint(), ByVal x As Single, ByVal y As Single) As PDFPoint()
            If x <= P(0).X Then
                P(0).X = x
            End If
            If x >= P(1).X Then
                P(1).X = x
            End If
            If y <= P(0).Y Then
                P(0).Y = y
            End If
            If y >= P(1).Y Then
                P(1).Y = y
            End If
            Return P
        End Function

    End Class
End Namespace
