Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.Text.StringBuilder
Imports System.Drawing

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    ''' <summary>
    ''' Represents a pie shape
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFPie
        Inherits PDFRectangularObject
        ''' <summary>
        ''' In degrees, counter-clockwise from the x-axis, measured about the bounding rectangle's
        ''' center.
        ''' </summary>
        Private m_startAngle As Single
        Private m_sweepAngle As Single
        ''' <summary>
        ''' Creates a new pie shape with specified parameters
        ''' </summary>
        ''' <param name="pen">The <b>pen</b> used to draw the pie. <b>Can be null</b> to skip drawing the pie outline </param>
        ''' <param name="brush">The <b>brush</b> used to fill the pie. <b>Can be null</b> to skip filling up the pie </param>
        ''' <param name="top">The y coordinate of the pie bounding rectangle's top-left corner. This value is in user space at time of drawing </param>
        ''' <param name="left">The x coordinate of the pie bounding rectangle's top-left corner. This value is in user space at time of drawing </param>
        ''' <param name="width">The width of the pie bounding rectangle. <b>Can be negative.</b> This value is in user space at time of drawing </param>
        ''' <param name="height">The height of the pie bounding rectangle. <b>Can be negative.</b> This value is in user space at time of drawing </param>
        ''' <param name="startAngle">The counter-clockwise angle between the x-axis, in degrees, and the first side of the pie. This value is relative to the pie bounding rectangle center </param>
        ''' <param name="sweepAngle">The counter-clockwise angle between the first and the second sides of the pie. The sweep angle can be negative, indicating a clockwise angle </param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, _
         ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            ' Callers pass top before left, while the base constructor takes left first.
            MyBase.New(pen, brush, left, top, _
             width, height)
            m_startAngle = startAngle
            m_sweepAngle = sweepAngle
        End Sub

        ''' <summary>
        ''' Creates a new pie shape with default parameters
        ''' </summary>
        Public Sub New()
            ' A zero sweep is stored as given. Draw relies on GetBezierArcs to decide whether
            ' anything is drawn.
            m_startAngle = 0
            m_sweepAngle = 0
        End Sub
        ''' <summary>
        ''' Creates a new pie shape with specified parameters
        ''' </summary>
        ''' <param name="pen">The <b>pen</b> used to draw the pie. <b>Can be Nothing</b> to skip drawing the pie outline </param>
        ''' <param name="brush">The <b>brush</b> used to fill the pie. <b>Can be Nothing</b> to skip filling up the pie </param>
        ''' <param name="rect">The bounding rectangle of the pie. This value is in user space at time of drawing </param>
        ''' <param name="startAngle">The counter-clockwise angle between the x-axis, in degrees, and the first side of the pie. This value is relative to the pie bounding rectangle center</param>
        ''' <param name="sweepAngle">The counter-clockwise angle between the first and the second sides of the pie. The sweep angle can be negative, indicating a clockwise angle</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF, ByVal startAngle As Single, _
         ByVal sweepAngle As Single)
            MyBase.New(pen, brush, rect.Left, rect.Top, _
             rect.Width, rect.Height)
            m_startAngle = startAngle
            m_sweepAngle = sweepAngle
        End Sub

        ''' <summary>
        ''' Sets or gets the start angle of the pie
        ''' </summary>
        Public Property StartAngle() As Single
            Get
                Return m_startAngle
            End Get
            Set(ByVal value As Single)
                m_startAngle = value
            End Set
        End Property
        ''' <summary>
        ''' Sets or gets the sweep angle of the pie. Can be negative
        ''' </summary>
        Public Property SweepAngle() As Single
            Get
                Return m_sweepAngle
            End Get
            Set(ByVal value As Single)
                m_sweepAngle = value
            End Set
        End Property


        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As System.IO.Stream, ByRef objectId As Integer)
            Dim oper As String
            If Pen Is Nothing AndAlso Brush Is Nothing Then
                Return
            End If
            If Pen Is Nothing Then
                oper = "f"
            Else
                If Brush Is Nothing Then
                    oper = "S"
                Else
                    oper = "B"
                End If
            End If

            ' The base output runs before Width and Height are made absolute, so it sees the
            ' signed values.
            MyBase.pdf4net_symbol00003(outputStream, 0)
            ' This overwrites the stored size. For example, Left 100 and Width -40 draw the pie
            ' over 100 to 140 from then on, not 60 to 100.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(128)

            ' Both angles are passed negated. The rectangle is given as two corners.
            Dim arcs As System.Collections.ArrayList = PDFArc.PDFArcToPolygonAsBezier(Left, Top, Left + Width, Top + Height, -m_startAngle, -m_sweepAngle)
            ' With no arcs, nothing beyond the base output is written and no painting operator
            ' follows.
            If arcs.Count = 0 Then
                Return
            End If

            'draw pie
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} m" & vbLf, ownerCanvas.LogicalUnit.ToPDFUnitX(Left + Width / 2), ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY((Top - ownerCanvas.CurrentYAxisDirection * Height / 2))))
            ' Draws the first straight side from the center to the start of the first arc.
            Dim pointFloat As Single() = DirectCast(arcs(0), Single())
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.0000} {1:0.0000} l" & vbLf, ownerCanvas.LogicalUnit.ToPDFUnitX(pointFloat(0)), ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY(pointFloat(1))))
            ' Each arc holds eight values: start point in 0 and 1, then two control points and the
            ' end point in 2 to 7.
            For i As Integer = 0 To arcs.Count - 1
                pointFloat = DirectCast(arcs(i), Single())
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & vbLf, ownerCanvas.LogicalUnit.ToPDFUnitX(pointFloat(2)), ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY(pointFloat(3))), ownerCanvas.LogicalUnit.ToPDFUnitX(pointFloat(4)), ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY(pointFloat(5))), _
                 ownerCanvas.LogicalUnit.ToPDFUnitX(pointFloat(6)), ownerCanvas.CurrentYAxisDirection * (ownerCanvas.LogicalUnit.ToPDFUnitY(pointFloat(7))))
            Next
            ' "h" draws the second straight side back to the center before painting. There is no
            ' even-odd variant here.
            sb.AppendFormat("h" & vbLf & "{0}" & vbLf, oper)


            WriteStringToStream(outputStream, sb.ToString())
        End Sub

    End Class
End Namespace
