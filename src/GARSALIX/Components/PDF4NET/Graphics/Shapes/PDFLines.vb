Imports System.IO
Imports System.Text
Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Represents a straight line between two points.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFLine
        Inherits PDFLines

        ''' <summary>
        ''' Passes both ends as a two-point array, so the line is a PDFLines path with a single
        ''' segment and uses the same writer and the same copying.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            MyBase.New(pen, New PDFPoint() {New PDFPoint(x1, y1), New PDFPoint(x2, y2)})
        End Sub

        ''' <summary>
        ''' Delegates to the coordinate overload, so every PDFLine is built through one constructor.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal pt1 As PointF, ByVal pt2 As PointF)
            Me.New(pen, pt1.X, pt1.Y, pt2.X, pt2.Y)
        End Sub

        Public Sub New(ByVal pen As PDFPen, ByVal pt1 As PDFPoint, ByVal pt2 As PDFPoint)
            Me.New(pen, pt1.X, pt1.Y, pt2.X, pt2.Y)
        End Sub

    End Class

    ''' <summary>
    ''' Represents connected straight lines through a list of points.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFLines
        Inherits PDFGraphic

        ''' <summary>
        ''' A null array is passed on as Nothing instead of going into Array.ConvertAll, so the
        ''' other constructor throws with the parameter name "points". Each PointF becomes a new
        ''' PDFPoint.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal points As PointF())
            Me.New(pen, If(points Is Nothing, Nothing, Array.ConvertAll(points, Function(pt) New PDFPoint(pt))))
        End Sub

        ''' <summary>
        ''' Needs at least two points, because the writer always emits a moveto for point 0. The
        ''' caller's points are copied into new PDFPoint objects, so later changes to that array do
        ''' not reach the shape.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal points As PDFPoint())
            If points Is Nothing Then Throw New System.ArgumentNullException("points", "Points array can not be null.")
            If points.Length < 2 Then Throw New System.ArgumentException("Points array must have at least 2 values.", "points")
            Me.Pen = pen
            Me.Brush = Nothing
            ' The writer loops up to mPointsCount - 1, so this count must match the length of
            ' pointsList.
            Me.mPointsCount = points.Length
            Me.pointsList = New PDFPoint(points.Length - 1) {}
            For i As Integer = 0 To points.Length - 1
                Me.pointsList(i) = New PDFPoint(points(i).X, points(i).Y)
            Next
        End Sub

        ''' <summary>
        ''' Writes nothing without a pen, since the path is only stroked and the brush is Nothing.
        ''' The base call gets its own index, so the caller's index is not changed here. For three
        ''' points it writes one m line, two l lines and then S. The path is stroked open, so the
        ''' last point does not join the first.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            If Me.Pen Is Nothing Then Exit Sub
            Dim baseIndex As Integer = 0
            MyBase.pdf4net_symbol00003(stream, baseIndex)
            Dim sb As New StringBuilder(64)
            sb.Append(MoveTo(ownerCanvas, pointsList(0)))
            For i As Integer = 1 To mPointsCount - 1
                sb.Append(LineTo(ownerCanvas, pointsList(i)))
            Next
            sb.Append("S" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

        ''' <summary>
        ''' The point in PDF user space: converted to points and multiplied by the axis directions.
        ''' </summary>
        Friend Shared Function ToPDF(ByVal canvas As PDFBasicCanvas, ByVal pt As PDFPoint) As PointF
            ' With CurrentYAxisDirection -1, a y that converts to 100 points is written as -100.
            ' PageScaleFactor describes this case for a canvas whose y grows downwards.
            Return New PointF(canvas.CurrentXAxisDirection * canvas.LogicalUnit.ToPDFUnitX(pt.X), _
                              canvas.CurrentYAxisDirection * canvas.LogicalUnit.ToPDFUnitY(pt.Y))
        End Function

        Friend Shared Function MoveTo(ByVal canvas As PDFBasicCanvas, ByVal pt As PDFPoint) As String
            Dim p As PointF = ToPDF(canvas, pt)
            ' The invariant culture keeps the decimal point a dot. "0.####" keeps at most four
            ' decimals and drops trailing zeros: 12.5 gives "12.5", 3 gives "3", 1.23456 gives
            ' "1.2346".
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbLf, p.X, p.Y)
        End Function

        Friend Shared Function LineTo(ByVal canvas As PDFBasicCanvas, ByVal pt As PDFPoint) As String
            Dim p As PointF = ToPDF(canvas, pt)
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & vbLf, p.X, p.Y)
        End Function

        Friend Shared Function CurveTo(ByVal canvas As PDFBasicCanvas, ByVal pt1 As PDFPoint, ByVal pt2 As PDFPoint, ByVal pt3 As PDFPoint) As String
            Dim p1 As PointF = ToPDF(canvas, pt1)
            Dim p2 As PointF = ToPDF(canvas, pt2)
            Dim p3 As PointF = ToPDF(canvas, pt3)
            ' The c operator takes both control points and then the end point. It starts from the
            ' current point, so a MoveTo or another segment must come before it.
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} c" & vbLf, p1.X, p1.Y, p2.X, p2.Y, p3.X, p3.Y)
        End Function

    End Class

    ''' <summary>
    ''' Represents a cubic Bezier curve from the first to the fourth point, the second and third
    ''' being its control points.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFBezier
        Inherits PDFGraphic

        ''' <summary>
        ''' The four points are always set here, so the writer can index 0 to 3 without checking.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single, ByVal x4 As Single, ByVal y4 As Single)
            Me.Pen = pen
            Me.Brush = Nothing
            Me.mPointsCount = 4
            Me.pointsList = New PDFPoint() {New PDFPoint(x1, y1), New PDFPoint(x2, y2), New PDFPoint(x3, y3), New PDFPoint(x4, y4)}
        End Sub

        Public Sub New(ByVal pen As PDFPen, ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal pt3 As PointF, ByVal pt4 As PointF)
            Me.New(pen, pt1.X, pt1.Y, pt2.X, pt2.Y, pt3.X, pt3.Y, pt4.X, pt4.Y)
        End Sub

        Public Sub New(ByVal pen As PDFPen, ByVal pt1 As PDFPoint, ByVal pt2 As PDFPoint, ByVal pt3 As PDFPoint, ByVal pt4 As PDFPoint)
            Me.New(pen, pt1.X, pt1.Y, pt2.X, pt2.Y, pt3.X, pt3.Y, pt4.X, pt4.Y)
        End Sub

        ''' <summary>
        ''' Like the PDFLines writer, it writes nothing without a pen. It moves to the first point,
        ''' draws one cubic segment through the control points 1 and 2 to point 3, and strokes the
        ''' path open.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            If Me.Pen Is Nothing Then Exit Sub
            Dim baseIndex As Integer = 0
            MyBase.pdf4net_symbol00003(stream, baseIndex)
            Dim sb As New StringBuilder(96)
            sb.Append(PDFLines.MoveTo(ownerCanvas, pointsList(0)))
            sb.Append(PDFLines.CurveTo(ownerCanvas, pointsList(1), pointsList(2), pointsList(3)))
            sb.Append("S" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

    End Class

End Namespace
