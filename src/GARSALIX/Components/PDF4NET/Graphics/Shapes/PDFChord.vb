Imports System.Drawing
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes


    ''' <summary>
    ''' Represents chord objects in PDF file. A chord is the greater part of a circle that is left when the smaller area is 
    ''' separated from it. Filled region of the chord is bounded by a straight line and an arc. A chord is not a tangent, 
    ''' but rather a line segment that connects two points on a circle.
    ''' </summary>
    ''' <remarks>
    ''' This shape should be used in <see cref="pdf4net.Graphics.PDFCanvas" /> to add Chord to PDF document. 
    ''' <see cref="pdf4net.Graphics.OperationsLayout" />
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFChord
        Inherits PDFRectangularObject

        ''' <summary>
        ''' Angles are in degrees as given by the caller; they are negated before the arc points are
        ''' built.
        ''' </summary>
        Private _startAngle As Single
        Private _sweepAngle As Single

        '''
        '''     Constructs a chord object.
        '''
        ''' <param name="pen">Pen to be used for the outline.</param>
        ''' <param name="brush">Brush as fill color.</param>
        ''' <param name="left">Left position.</param>
        ''' <param name="top">Top position.</param>
        ''' <param name="width">Width of the circle.</param>
        ''' <param name="height">Height of the circle.</param>
        ''' <param name="startAngle">The angle between the x-axis and the starting point of the arc.</param>
        ''' <param name="sweepAngle">
        '''     The angle between <paramref name="startAngle" /> and the end of the arc. 
        '''     This angle determines the length of the arc.
        ''' </param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, _
            ByVal left As Single, ByVal top As Single, ByVal width As Single, _
            ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            MyBase.New(pen, brush, left, top, width, height)

            _startAngle = startAngle
            _sweepAngle = sweepAngle
        End Sub
        '''
        '''     Constructs a chord object.
        '''
        Public Sub New()
            MyBase.New()

            _startAngle = 0
            _sweepAngle = 0
        End Sub
        '''
        '''     Constructs a chord inside the specified rectangle.
        '''
        ''' <param name="pen">Pen to be used for the outline.</param>
        ''' <param name="brush">Brush as fill brush.</param>
        ''' <param name="rect">
        '''     <see cref="RectangleF" /> structure. Essentially defines left, top, width and height properties of circle.
        ''' </param>
        ''' <param name="startAngle">The angle between the x-axis and the starting point of the arc.</param>
        ''' <param name="sweepAngle">
        '''     The angle between <paramref name="startAngle" /> and the end of the arc. 
        '''     This angle determines the length of the arc.
        ''' </param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, _
            ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)

            MyBase.New(pen, brush, rect.Left, rect.Top, rect.Width, rect.Height)

            _startAngle = startAngle
            _sweepAngle = sweepAngle
        End Sub
        '''
        '''     The angle between the x-axis and the starting point of the arc.
        '''
        Public Property StartAngle() As Single
            Get
                Return _startAngle
            End Get
            Set(ByVal Value As Single)
                _startAngle = Value
            End Set
        End Property
        '''
        '''     The angle between <see cref="StartAngle" /> and the end of the arc. 
        '''     This angle determines the length of the arc.
        '''
        Public Property SweepAngle() As Single
            Get
                Return _sweepAngle
            End Get
            Set(ByVal Value As Single)
                _sweepAngle = Value
            End Set
        End Property
        '''
        '''     Writes the drawing operations of this graphic to the stream.
        '''
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef streamOffset As Integer)
            ' With neither pen nor brush there is nothing to paint, so nothing at all is written,
            ' not even the base state.
            If Pen Is Nothing AndAlso Brush Is Nothing Then Return

            Dim _strokeOperator As String

            ' f fills, S strokes and B fills and strokes; a brush alone gives a fill and a pen
            ' alone gives a stroke.
            If Pen Is Nothing Then
                _strokeOperator = "f"
            ElseIf Brush Is Nothing Then
                _strokeOperator = "S"
            Else
                _strokeOperator = "B"
            End If

            ' The base writes with this local offset, so the caller's streamOffset is left
            ' unchanged.
            Dim _Offset As Integer = 0

            MyBase.pdf4net_symbol00003(stream, _Offset)

            ' Width and Height are made positive on the object itself, so they stay positive after
            ' this call.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)

            Dim _Sb As New StringBuilder(128)
            Dim _Points As ArrayList = PDFArc.PDFArcToPolygonAsBezier(Left, Top, Left + Width, Top + Height, -_startAngle, -_sweepAngle)

            ' An empty point list ends here with no path written, although the base output is
            ' already in the stream.
            If _Points.Count = 0 Then Return

            ' Each entry holds eight values: the start point at 0 and 1, then the two control
            ' points and the end point of one cubic segment at 2 to 7. Only the first entry's
            ' start point is used, for the move.
            Dim _P As Single() = DirectCast(_Points(0), Single())

            _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} m" + vbLf, OwnerCanvas.LogicalUnit.ToPDFUnitX(_P(0)), OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_P(1)))

            For i As Integer = 0 To _Points.Count - 1
                _P = DirectCast(_Points(i), Single())

                _Sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000}" + _
                    " {5:0.000} c" + vbLf, OwnerCanvas.LogicalUnit.ToPDFUnitX(_P(2)), _
                    OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_P(3)), OwnerCanvas.LogicalUnit.ToPDFUnitX(_P(4)), _
                    OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitY(_P(5)), OwnerCanvas.LogicalUnit.ToPDFUnitX(_P(6)), _
                    OwnerCanvas.CurrentYAxisDirection * OwnerCanvas.LogicalUnit.ToPDFUnitX(_P(7)))
            Next

            ' h closes the path with a straight line from the arc's end back to its start; that
            ' line is the chord's straight edge.
            _Sb.AppendFormat("h" + vbLf + "{0}" + vbLf, _strokeOperator)

            WriteStringToStream(stream, _Sb.ToString())
        End Sub
    End Class
End Namespace
