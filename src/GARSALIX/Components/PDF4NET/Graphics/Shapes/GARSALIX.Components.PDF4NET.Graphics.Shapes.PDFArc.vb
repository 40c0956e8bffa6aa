Imports System.Collections
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    ''' <exclude/>

    ''' <summary>Arc objects are a type of <see cref="PDFGeometricObject">graphics shapes</see> that can be drawn 
    ''' and filled into a <see cref="PDFBasicCanvas">canvas</see> and location of page.</summary>
    ''' <remarks>This ellipse objects are 
    ''' defined by a rectangular and is draw an arc section of it according with the start and sweep angle values.
    ''' Arcs <see cref="PDFSurface.DrawArc">draws</see> in arc with and  <see cref="PDFPen">pen</see> 
    ''' width of <see cref="PDFPen">PDFPen</see> object , in bezier approximation. So the width should be even
    ''' small fit to pdf unit system and could be wide using a small value.</remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFArc
        Inherits PDFRectangularObject

#Region "Fields"
        '''<summary>StartAngle of arc that represents distance of the ray 
        '''to the surface of arc.</summary>
        Private m_startAngle As Single
        '''<summary>SweepAngle of arc that represents the 
        '''surface area of the arc in degrees units.</summary>
        Private m_sweepAngle As Single
#End Region

#Region "Constructors"
        '''<summary>Creates a new Arc object with the specified <paramref name="pen"/>, 
        '''<paramref name="top"/>, <paramref name="left"/>, <paramref name="width"/>, 
        '''<paramref name="height"/>, <paramref name="startAngle"/> and <paramref name="sweepAngle"/></summary>
        '''<param name="pen">Defines a <see cref="PDFPen">pen</see> object, used to draw border of object.</param>
        '''<param name="top">Top coordinate of origin corner rectangle (top, left), in points. </param>
        '''<param name="left">Left coordinate of origin rectangle (top, left).</param>
        ''' <param name="width">Width of rectangle.</param>
        ''' <param name="height">Height of rectangle.</param>
        ''' <param name="startAngle">StartAngle of arc in degrees units, 
        ''' measured clockwise from the positive x-axis.</param>
        ''' <param name="sweepAngle">SweepAngle of arc in degrees units, 
        ''' measured clockwise from the positive x-axis.</param>
        Public Sub New(ByVal pen As PDFPen, _
                       ByVal top As Single, _
                       ByVal left As Single, _
                       ByVal width As Single, _
                       ByVal height As Single, _
                       ByVal startAngle As Single, _
                       ByVal sweepAngle As Single)
            ' The signature takes top before left; they are passed on in left, top order.
            MyBase.New(pen, _
                       Nothing, _
                       left, _
                       top, _
                       width, _
                       height)
            ''' Assigns specifics values for rectangular object base.
            Me.Width = width
            Me.Height = height
            ''' Start angle value
            Me.m_startAngle = startAngle
            ''' Sweep angle value
            Me.m_sweepAngle = sweepAngle
        End Sub

        ''' <summary>Initializes a new default class instance.</summary>
        Public Sub New()
            Me.m_startAngle = 0
            Me.m_sweepAngle = 0
        End Sub

        '''<summary>Creates a new Arc object with the specified <paramref name="pen"/>, bounding 
        '''<paramref name="rect"/>, <paramref name="startAngle"/> and <paramref name="sweepAngle"/></summary>
        '''<param name="pen">Defines a <see cref="PDFPen">pen</see> object, used to draw border of object.</param>
        '''<param name="rect">Bounding rectangle of the arc.</param>
        ''' <param name="startAngle">StartAngle of arc in degrees units, 
        ''' measured clockwise from the positive x-axis.</param>
        ''' <param name="sweepAngle">SweepAngle of arc in degrees units, 
        ''' measured clockwise from the positive x-axis.</param>
        Public Sub New(ByVal pen As PDFPen, _
                       ByVal rect As System.Drawing.RectangleF, _
                       ByVal startAngle As Single, _
                       ByVal sweepAngle As Single)
            MyBase.New(pen, _
                       Nothing, _
                       rect.Left, _
                       rect.Top, _
                       rect.Width, _
                       rect.Height)
            ''' Assigns specifics values for rectangular object base.
            Me.Width = rect.Width
            Me.Height = rect.Height
            ''' Start angle value
            Me.m_startAngle = startAngle
            ''' Sweep angle value
            Me.m_sweepAngle = sweepAngle
        End Sub
#End Region

#Region "Properties"
        ''' <summary>Hide Brush property, does not apply to this object.</summary>
        ''' <remarks>Getter: return Nothing.<br></br>
        ''' Setter: do nothing.</remarks>
        Private Shadows Property Brush() As PDFBrush
            Get
                Return Nothing
            End Get
            Set(ByVal value As PDFBrush)
                'Do nothing..
            End Set
        End Property

        ''' <summary>Gets or sets the <c>StartAngle</c> of this <b>PDFArc</b>.</summary>
        ''' <value>StartAngle of arc that represents distance of the ray 
        ''' to the surface of arc.</value>
        Public Property StartAngle() As Single
            Get
                Return Me.m_startAngle
            End Get
            Set(ByVal value As Single)
                Me.m_startAngle = value
            End Set
        End Property

        ''' <summary>Gets or sets the <c>SweepAngle</c> of this <b>PDFArc</b>.</summary>
        ''' <value>SweepAngle of arc that represents the 
        ''' surface area of the arc in degrees units.</value>
        Public Property SweepAngle() As Single
            Get
                Return Me.m_sweepAngle
            End Get
            Set(ByVal value As Single)
                Me.m_sweepAngle = value
            End Set
        End Property
#End Region

#Region "Private Methods"
        '''<summary>Approximate Arc using cubic Bezier curves.</summary>
        '''<param name="x1">std rectangle left coordinate.</param>
        '''<param name="y1">std rectangle top coordinate.</param>
        '''<param name="x2">std rectangle right coordinate.</param>
        '''<param name="y2">std rectangle bottom coordinate.</param>
        ''' <param name="startAngle">StartAngle of arc in degrees units, 
        '''measured clockwise from the positive x-axis.</param>
        '''<param name="sweepAngle">SweepAngle of arc in degrees units, 
        '''measured clockwise from the positive x-axis.</param>
        Friend Shared Function PDFArcToPolygonAsBezier(ByVal x1 As Single, _
                                                       ByVal y1 As Single, _
                                                       ByVal x2 As Single, _
                                                       ByVal y2 As Single, _
                                                       ByVal startAngle As Single, _
                                                       ByVal sweepAngle As Single) As ArrayList
            Dim tx As Single, ty As Single


            If x1 > x2 Then
                tx = x1
                x1 = x2
                x2 = tx
            End If

            ' Unlike x, y is ordered so that y1 >= y2, which makes ry below zero or negative. With
            ' the minus sign in the point formulas, a positive sine then moves a point toward
            ' larger y.
            If y1 < y2 Then
                ty = y1
                y1 = y2
                y2 = ty
            End If

            Dim param As Single, count As Integer
            ' A single cubic fits an arc closely only up to about 90 degrees, so larger sweeps are
            ' split into equal parts of at most 90. A sweep of 200 gives a count of 3 and a param
            ' of 66.67.
            If Math.Abs(sweepAngle) <= 90.0F Then
                param = sweepAngle
                count = 1
            Else
                count = CType(Math.Ceiling(Math.Abs(sweepAngle) / 90.0F), Integer)
                param = sweepAngle / count
            End If

            Dim centerX As Single = (x1 + x2) / 2.0!
            Dim centerY As Single = (y1 + y2) / 2.0!
            Dim rx As Single = (x2 - x1) / 2.0!
            Dim ry As Single = (y2 - y1) / 2.0!

            ' fraction is half the segment angle in radians, and bcp equals 4/3 * tan(param/4),
            ' the control-point distance on a unit circle. For a param of 90, bcp is about 0.5523.
            ' Abs keeps it positive; the sweep direction is handled by the branch below.
            Dim fraction As Single = param * Math.PI / 360.0
            Dim bcp As Single = 0
            If fraction <> 0 Then
                bcp = Math.Abs(4 / 3 * (1.0! - Math.Cos(fraction)) / Math.Sin(fraction))
            End If

            Dim arcList As New ArrayList
            Dim i As Integer
            For i = 0 To count - 1
                ' Segment i runs from startAngle + i*param to startAngle + (i+1)*param degrees,
                ' converted to radians.
                Dim angle1 As Single = CType(((startAngle + i * param) * Math.PI / 180.0), Single)
                Dim angle2 As Single = CType(((startAngle + (i + 1) * param) * Math.PI / 180.0), Single)

                Dim cos_angle1 As Single = CType(Math.Cos(angle1), Single)
                Dim cos_angle2 As Single = CType(Math.Cos(angle2), Single)
                Dim sin_angle1 As Single = CType(Math.Sin(angle1), Single)
                Dim sin_angle2 As Single = CType(Math.Sin(angle2), Single)

                ' Control points lie along the tangent in the direction of travel, so their offset
                ' sign flips with the sign of param. Each array holds the start, first control,
                ' second control and end point as x,y pairs.
                If param > 0 Then
                    Dim points1(7) As Single

                    points1(0) = centerX + rx * cos_angle1
                    points1(1) = centerY - ry * sin_angle1
                    points1(2) = centerX + rx * (cos_angle1 - bcp * sin_angle1)
                    points1(3) = centerY - ry * (sin_angle1 + bcp * cos_angle1)
                    points1(4) = centerX + rx * (cos_angle2 + bcp * sin_angle2)
                    points1(5) = centerY - ry * (sin_angle2 - bcp * cos_angle2)
                    points1(6) = centerX + rx * (cos_angle2)
                    points1(7) = centerY - ry * (sin_angle2)

                    arcList.Add(points1)
                Else
                    Dim points2(7) As Single

                    points2(0) = centerX + rx * (cos_angle1)
                    points2(1) = centerY - ry * (sin_angle1)
                    points2(2) = centerX + rx * (cos_angle1 + bcp * sin_angle1)
                    points2(3) = centerY - ry * (sin_angle1 - bcp * cos_angle1)
                    points2(4) = centerX + rx * (cos_angle2 - bcp * sin_angle2)
                    points2(5) = centerY - ry * (sin_angle2 + bcp * cos_angle2)
                    points2(6) = centerX + rx * (cos_angle2)
                    points2(7) = centerY - ry * (sin_angle2)

                    arcList.Add(points2)
                End If
            Next i

            ' Each segment ends where the next one starts, so a caller needs only one move, to the
            ' first start point.
            Return arcList
        End Function
#End Region

#Region "Internal Methods"
        ''' <summary>Creates the object in the stream, and update <paramref name="bytesWritten"/> if was it
        ''' successful.</summary>
        ''' <param name="stream">Stream where this writes the object information.</param>
        ''' <param name="bytesWritten">Total byte already written previously to this 
        ''' method, and updated after the actual object was written.</param>
        ''' <remarks></remarks>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, _
                                    ByRef bytesWritten As Integer)
            Dim resourcesbytes As Int32 = 0
            MyBase.pdf4net_symbol00003(stream, resourcesbytes)
            ' Width and Height stay non-negative on this object after rendering.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)
            Dim s As New System.Text.StringBuilder(128)

            ' Angles are passed as they are. With the non-positive ry there, a positive angle
            ' moves a point toward larger y, so the arc runs clockwise.
            Dim arcList As ArrayList = PDFArcToPolygonAsBezier(Left, Top, Left + Width, Top + Height, m_startAngle, m_sweepAngle)
            If arcList.Count = 0 Then
                Return
            End If
            Dim points As Single() = CType(arcList(0), Single())
            s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" + ControlChars.Cr, ownerCanvas.LogicalUnit.ToPDFUnitX(points(0)), ownerCanvas.PageScaleFactor * ownerCanvas.LogicalUnit.ToPDFUnitY(points(1)))

            Dim i As Integer
            ' Each segment becomes one c operator that uses the previous end point as its start.
            For i = 0 To arcList.Count - 1

                points = CType(arcList(i), Single())

                s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} c" + ControlChars.Lf, _
                ownerCanvas.LogicalUnit.ToPDFUnitX(points(2)), ownerCanvas.PageScaleFactor * ownerCanvas.LogicalUnit.ToPDFUnitY(points(3)), ownerCanvas.LogicalUnit.ToPDFUnitX(points(4)), ownerCanvas.PageScaleFactor * ownerCanvas.LogicalUnit.ToPDFUnitY(points(5)), ownerCanvas.LogicalUnit.ToPDFUnitX(points(6)), ownerCanvas.PageScaleFactor * ownerCanvas.LogicalUnit.ToPDFUnitY(points(7)))

            Next i

            ' The arc is stroked only; with Brush hidden it is never filled here.
            s.Append("S" + ControlChars.Lf)
            writeStringToStream(stream, s.ToString)
        End Sub

#End Region

    End Class


End Namespace
