Imports System.Text
Imports System.Drawing
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Represents an ellipse or circle
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFEllipse
        Inherits PDFRectangularObject

        ''' <summary>
        ''' Instantiates a new ellipse
        ''' </summary>
        ''' <param name="pen">A <see cref="PDFPen" /> object used to draw the ellipse outline</param>
        ''' <param name="brush">A <see cref="PDFBrush" /> object used to fill the ellipse</param>
        ''' <param name="top">The Y coordinate of the top side of the rectangle to which is incribed</param>
        ''' <param name="left">The X coordinate of the left side of the rectangle to which is incribed</param>
        ''' <param name="width">The width it the inscribed rectangle</param>
        ''' <param name="height">The height of the inscribed rectangle</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal top As Single, ByVal left As Single, ByVal width As Single, ByVal height As Single)
            ' The base constructor takes left before top, so the two are swapped here. Callers of
            ' this overload pass top first.
            MyBase.New(pen, brush, left, top, width, height)
        End Sub

        ''' <summary>
        ''' Instantiates a new empty ellipse
        ''' </summary>
        Public Sub New()

        End Sub


        ''' <summary>
        ''' Instantiates a new ellipse
        ''' </summary>
        ''' <param name="pen">A <see cref="PDFPen" /> object used to draw the ellipse outline</param>
        ''' <param name="brush">A <see cref="PDFBrush" /> object used to fill the ellipse</param>
        ''' <param name="rect">The inscribed rectangle</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal rect As RectangleF)
            MyBase.New(pen, brush, rect.Left, rect.Top, rect.Width, rect.Height)
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef graphicCount As Integer)
            ' With neither pen nor brush there is nothing to paint, so nothing is written, not
            ' even the base output.
            If Pen Is Nothing AndAlso Brush Is Nothing Then Exit Sub

            Dim pathPaint As String

            ' These are the PDF path painting operators: f fills only, S strokes only, and B fills
            ' and then strokes.
            If Pen Is Nothing Then
                pathPaint = "f"
            ElseIf Brush Is Nothing Then
                pathPaint = "S"
            Else
                pathPaint = "B"
            End If

            ' The base gets a local counter, so the caller's graphicCount is never changed here.
            Dim count As Integer = 0

            MyBase.pdf4net_symbol00003(pdfStream, count)

            ' This writes the absolute values back into the properties, so a negative size stays
            ' flipped to positive after saving.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)

            Dim contentsBuilder As New StringBuilder(64)
            ' This is the usual Bézier constant for a quarter ellipse. For rx = 100 the control
            ' points sit 55.23 units from the axis points.
            Dim k As Single = 0.5523F
            Dim x As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Left + (Width / 2))
            Dim y As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(Top - ownerCanvas.CurrentYAxisDirection * Height / 2)
            Dim rx As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Width / 2)
            Dim ry As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Height / 2)

            ' The path starts at the rightmost point and passes through y + ry, the left point and
            ' y - ry. Every emitted y is multiplied by ScaleY.
            contentsBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} m" & vbLf, x + rx, ownerCanvas.CurrentYAxisDirection * y)         'start point
            contentsBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & vbLf, x + rx, ownerCanvas.CurrentYAxisDirection * (y + ry * k), x + rx * k, ownerCanvas.CurrentYAxisDirection * (y + ry), x, ownerCanvas.CurrentYAxisDirection * (y + ry))         '1st curve
            contentsBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & vbLf, x - rx * k, ownerCanvas.CurrentYAxisDirection * (y + ry), x - rx, ownerCanvas.CurrentYAxisDirection * (y + ry * k), x - rx, ownerCanvas.CurrentYAxisDirection * y)        '2nd curve
            contentsBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & vbLf, x - rx, ownerCanvas.CurrentYAxisDirection * (y - ry * k), x - rx * k, ownerCanvas.CurrentYAxisDirection * (y - ry), x, ownerCanvas.CurrentYAxisDirection * (y - ry))         '3rd curve
            contentsBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & vbLf, x + rx * k, ownerCanvas.CurrentYAxisDirection * (y - ry), x + rx, ownerCanvas.CurrentYAxisDirection * (y - ry * k), x + rx, ownerCanvas.CurrentYAxisDirection * y)                 '4th curve
            ' The fourth curve ends at the start point, so the outline meets itself without a
            ' closepath operator.
            contentsBuilder.AppendFormat("{0}" & vbLf, pathPaint)

            writeStringToStream(pdfStream, contentsBuilder.ToString())
        End Sub

    End Class

End Namespace
