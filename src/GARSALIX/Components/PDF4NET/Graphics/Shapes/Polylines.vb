Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Text
Imports System.Globalization
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Represents multiple bezier curves.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFPolyBezier : Inherits PDFGraphic

        ''' <summary>
        ''' Creates a new PDFPolyBezier object. 
        ''' </summary>
        Public Sub New()
            ' With no points, every Item index is out of range, because the bounds check uses
            ' pointsCount and not the array.
            pointsCount = 0
            pointsList = Nothing
        End Sub

        ''' <summary>
        ''' Creates a new PDFPolyBezier object with optionaly set pen.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal points As PointF())
            ' A cubic path needs a start point plus three points per segment, so four is the
            ' smallest set that can be drawn.
            If points Is Nothing Then Throw New System.ArgumentNullException("Points", "Points array can not be null.")
            If points.Length < 4 Then Throw New System.ArgumentException("Points array mulst have at least 4 values.", "Points")
            pointsCount = points.Length
            ' Each PointF is copied into a new PDFPoint, so later edits to the caller's array do
            ' not move the curve.
            pointsList = New PDFPoint(pointsCount - 1) {}
            For i As Integer = 0 To pointsCount - 1
                pointsList(i) = New PDFPoint(points(i))
            Next
            Me.Pen = pen
        End Sub

        ''' <summary>
        ''' Creates a new PDFPolyBezier object with optionaly set pen.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen, ByVal points As PDFPoint())
            If points Is Nothing Then Throw New System.ArgumentNullException("Points", "Points array can not be null.")
            If points.Length < 4 Then Throw New System.ArgumentException("Points array mulst have at least 4 values.", "Points")
            pointsCount = points.Length
            pointsList = New PDFPoint(pointsCount - 1) {}
            ' Unlike the PointF overload, this copies the array elements as they are instead of
            ' building new PDFPoint objects.
            points.CopyTo(pointsList, 0)
            Me.Pen = pen
        End Sub

        ''' <summary>
        ''' Hides the inherited Brush. Reads give Nothing and writes are dropped, so inside this
        ''' class Me.Brush is always Nothing and the curve is only ever stroked.
        ''' </summary>
        Private Shadows Property Brush() As PDFBrush
            Get
                Return Nothing
            End Get
            Set(ByVal Value As PDFBrush)
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the point with the specified index.
        ''' </summary>
        ''' <param name="Index">The index of the point.</param>
        ''' <returns>The points with the specified index.</returns>
        Default Public Property Item(ByVal Index As Integer) As PointF
            Get
                ' The bound is pointsCount, which the constructors set to the array length.
                If Index < 0 OrElse Index >= pointsCount Then
                    Throw New System.ArgumentOutOfRangeException("Index", Index, _
                    "The index for the point you are trying to access is out of range.")
                End If
                ' Returns a new PointF built from the stored point. Changing the result has no
                ' effect until it is assigned back through this property.
                Return New PointF(pointsList(Index).X, pointsList(Index).Y)
            End Get
            Set(ByVal value As PointF)
                If Index < 0 OrElse Index >= pointsCount Then
                    Throw New System.ArgumentOutOfRangeException("Index", Index, _
                    "The index for the point you are trying to access is out of range.")
                End If
                ' The stored PDFPoint is replaced by a new one, not modified in place.
                pointsList(Index) = New PDFPoint(value)
            End Set
        End Property

        ''' <summary>
        ''' The start number of each rectangle is the distance from the start of the root object to where it begins.
        ''' The end offset is the exact location of the end of the root object. 
        ''' </summary>
        ''' <param name="stream">The stream, where the operations will be written.</param>
        ''' <remarks>The start and end offset are known only when the canvas is reeady to insert it 
        ''' to the stream.</remarks>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            ' Without a pen nothing is written at all, not even the base output, because the path
            ' is only ever stroked.
            If Pen Is Nothing Then Exit Sub

            ' The caller's contentsEndOffset is not forwarded. The base always receives 0, and the
            ' caller's value is left unchanged.
            Dim baseOffset As Integer = 0

            MyBase.pdf4net_symbol00003(stream, baseOffset)

            Dim sb As New StringBuilder(64)

            ' Every coordinate goes through ToPDFUnitX or ToPDFUnitY and is multiplied by the
            ' canvas factor pdf4net_symbol00008 for x or pdf4net_symbol00009 for y. The format
            ' writes at most four decimals and drops trailing zeros, so 3.14159 becomes "3.1416"
            ' and 12.5 stays "12.5".
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbLf, _
             ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(0).X), _
             ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(0).Y))

            ' This is the index of the last point that ends a complete three-point segment. 7
            ' points give 6 - 0 = 6, 4 points give 3, and 8 points give 7 - 1 = 6, so the eighth
            ' point is never drawn.
            Dim mod3Less1 As Integer = Me.pointsCount - 1 - (Me.pointsCount - 1) Mod 3

            ' Each pass writes one c operator. Points i and i+1 are the control points, i+2 is the
            ' end point, and the previous end point is the start. With 7 points, i takes the
            ' values 1 and 4.
            For i As Integer = 1 To mod3Less1 - 1 Step 3
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} c" & _
                  vbLf, _
                  ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(i).X), _
                   ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(i).Y), _
                   ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(i + 1).X), _
                   ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(i + 1).Y), _
                   ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(i + 2).X), _
                   ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(i + 2).Y))
            Next
            ' Always stroke for now.
            sb.Append("S" + vbLf)

            ' The output ends with S and no h, so the last point is not joined back to the first.
            Me.WriteStringToStream(stream, sb.ToString())
        End Sub

    End Class

    ''' <summary>
    ''' Represents a multiple sided shape.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFPolygon : Inherits PDFGraphic

#Region "Instance constructors"

        ''' <summary>
        ''' Creates new instance of <c>PDFPolygon</c> object.
        ''' </summary>
        Public Sub New()
            ' Same empty state as PDFPolyBezier: Item rejects every index while pointsCount is 0.
            pointsCount = 0
            pointsList = Nothing
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFPolygon</c> object with optionally set <c>PDFPen</c>
        ''' and <c>PDFBrush</c>.
        ''' </summary>
        ''' <param name="pen">The pen to draw the polygon. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the polygon. Pass Nothing for no fill.</param>
        ''' <param name="points">An array of at least three <c>PDFPoint</c>s that represents the 
        ''' points that lie along the polygon's bondaries</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PointF())
            ' Three points are the fewest that enclose an area.
            If points Is Nothing Then Throw New ArgumentNullException("Points", _
            "When creating a PDFPolygon object, Points array can not be null.")
            If points.Length < 3 Then Throw New ArgumentException _
            ("When creating a PDFPolygon object, Points array must have at least 3 values.", "Points")
            pointsCount = points.Length
            ' New PDFPoint objects are built from the PointF values, so the caller's array can
            ' change afterwards without affecting the polygon.
            pointsList = New PDFPoint(pointsCount - 1) {}
            For i As Integer = 0 To pointsCount - 1
                pointsList(i) = New PDFPoint(points(i))
            Next
            Me.Pen = pen
            Me.Brush = brush
        End Sub

        ''' <summary>
        ''' Creates new instance of <c>PDFPolygon</c> object with optionally set <c>PDFPen</c>
        ''' and <c>PDFBrush</c>.
        ''' </summary>
        ''' <param name="pen">The pen to draw the polygon. Pass Nothing for no pen stroke.</param>
        ''' <param name="brush">The brush to fill the polygon. Pass Nothing for no fill.</param>
        ''' <param name="points">An array of at least three <c>PDFPoint</c>s that represents the 
        ''' points that lie along the polygon's bondaries</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PDFPoint())
            If points Is Nothing Then Throw New ArgumentNullException("Points", _
            "When creating a PDFPolygon object, Points array can not be null.")
            If points.Length < 3 Then Throw New ArgumentException _
            ("When creating a PDFPolygon object, Points array must have at least 3 values.", "Points")
            pointsCount = points.Length
            pointsList = New PDFPoint(pointsCount - 1) {}
            points.CopyTo(pointsList, 0) 'PDFPoints are reference types, so this is not suitable for structs.
            Me.Pen = pen
            Me.Brush = brush
        End Sub

#End Region

#Region "Public properties"

        Public Property FillMode() As FillMode
            Get
                Return fillMode_F
            End Get
            Set(ByVal Value As FillMode)
                fillMode_F = Value
            End Set
        End Property

        ''' <summary>
        ''' Nonzero winding unless set. Any other FillMode value selects the even-odd operators.
        ''' </summary>
        Private fillMode_F As FillMode = FillMode.NonZeroWinding

        ''' <summary>
        ''' Gets or sets the point with the specified index.
        ''' </summary>
        ''' <param name="Index">The index of the point.</param>
        ''' <returns>The points with the specified index.</returns>
        Default Public Property Item(ByVal Index As Integer) As PointF
            Get
                If Index < 0 OrElse Index >= pointsCount Then
                    Throw New System.ArgumentOutOfRangeException("Index", Index, _
                    "The index for the point you are trying to access is out of range.")
                End If
                Return New PointF(pointsList(Index).X, pointsList(Index).Y)
            End Get
            Set(ByVal value As PointF)
                If Index < 0 OrElse Index >= pointsCount Then
                    Throw New System.ArgumentOutOfRangeException("Index", Index, _
                    "The index for the point you are trying to access is out of range.")
                End If
                pointsList(Index) = New PDFPoint(value)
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
        ''' into the stream.</remarks>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef contentsEndOffset As Integer)
            Dim fillString As String
            ' An empty suffix keeps f and B on the nonzero rule, while "*" turns them into f* and
            ' B* (even-odd). S has no fill rule, so stroke-only output ignores the suffix.
            If Me.fillMode_F = FillMode.NonZeroWinding Then
                fillString = ""
            Else
                fillString = "*"
            End If

            'This method basicly draws and fills polygon.
            'When pen or brush is nothing we should not draw or fill respectively.
            'If both ( pen and brush) are nothing, don't draw anything.
            If Me.Pen Is Nothing AndAlso Me.Brush Is Nothing Then Exit Sub

            ' Determine the paint operation.
            Dim paintOperation As String
            If Me.Pen Is Nothing Then
                ' Nonstroking drawing operation, using the nonzero winding rule to determine which points lie inside.
                paintOperation = "f" + fillString
            Else
                If Me.Brush Is Nothing Then
                    ' Only stroke the path.
                    paintOperation = "S"
                Else
                    ' Fill and stroke the path
                    paintOperation = "B" + fillString
                End If
            End If

            ' Pen and brush are checked before the base call, so a polygon with neither writes
            ' nothing, not even the base output.
            Dim baseOffset As Integer = 0

            MyBase.pdf4net_symbol00003(stream, baseOffset)

            Dim sb As New StringBuilder(64)

            ' When we write this line, the current point becomes the first point of the object.
            ' Note that the current point is not part of the path until the next path construction operator is used to add 
            ' to the path. The current point is used when closing the path, see the h operator below.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" + vbLf, _
            ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(0).X), _
            ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(0).Y))
            ' One l operator is written per remaining point, in array order. The edge back to
            ' point 0 comes from h.
            For i As Integer = 1 To Me.pointsCount - 1
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, _
                ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.pointsList(i).X), _
                ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.pointsList(i).Y))
            Next
            ' h closes the subpath, so the stroke includes the final edge and gets a line join at
            ' the first point. The paint operator then consumes the whole path.
            sb.AppendFormat("h" + vbLf + "{0}" + vbLf, paintOperation)
            Me.WriteStringToStream(stream, sb.ToString())
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents multiple PDFPolygons.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFPolyPolygon : Inherits PDFGraphic

#Region "Internal fields."

        ''' <summary>
        ''' Composed by the points of each polygon.
        ''' </summary>
        Private points As PDFPoint()()
        Private fmode As FillMode = FillMode.NonZeroWinding

#End Region

#Region "Instance constructors"

        ''' <summary>
        ''' Creates new instance of <c>PDFPolyPolygon</c> object.
        ''' </summary>
        Public Sub New()
            pointsCount = 0
            points = Nothing
        End Sub

        ''' <summary>
        ''' Creates a new PDFPolyPolygon object.
        ''' </summary>
        ''' <param name="pen">The pen to draw the polygons.</param>
        ''' <param name="brush">The brush to fill the polygons.</param>
        ''' <param name="points">An array of points, that lie along their boundaries.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PointF()())
            If points Is Nothing Then Throw New System.ArgumentNullException("points", "points array can not be null.")
            ' Only points(0) is checked for three points. An empty outer array fails here with an
            ' IndexOutOfRangeException instead of an ArgumentException.
            If points(0).Length < 3 Then Throw New System.ArgumentException("points array must have at an array with 3 values.", "points")

            ' Initialize the points array.
            Dim arraysCount As Integer = points.Length
            ' The jagged array is rebuilt with new PDFPoint objects, so the caller's arrays can
            ' change later without affecting the shape.
            Me.points = New PDFPoint(arraysCount - 1)() {}

            For i As Integer = 0 To arraysCount - 1
                Me.points(i) = New PDFPoint(points(i).Length - 1) {}
                For j As Integer = 0 To Me.points(i).Length - 1
                    Me.points(i)(j) = New PDFPoint(points(i)(j))
                Next
            Next
            Me.Pen = pen
            Me.Brush = brush
        End Sub

        ''' <summary>
        ''' Creates a new PDFPolyPolygon object.
        ''' </summary>
        ''' <param name="pen">The pen to draw the polygons.</param>
        ''' <param name="brush">The brush to fill the polygons.</param>
        ''' <param name="points">An array of points, that lie along their boundaries.</param>
        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal points As PDFPoint()())
            If points Is Nothing Then Throw New System.ArgumentNullException("points", "points array can not be null.")
            If points(0).Length < 3 Then Throw New System.ArgumentException("points array must have at an array with 3 values.", "points")

            ' Initialize the points array.
            Dim arraysCount As Integer = points.Length
            Me.points = New PDFPoint(arraysCount - 1)() {}

            For i As Integer = 0 To arraysCount - 1
                Me.points(i) = New PDFPoint(points(i).Length - 1) {}
                For j As Integer = 0 To Me.points(i).Length - 1
                    ' Points are recreated from X and Y, so the stored PDFPoint objects are never
                    ' the caller's own.
                    Me.points(i)(j) = New PDFPoint(points(i)(j).X, points(i)(j).Y)
                Next
            Next
            Me.Pen = pen
            Me.Brush = brush
        End Sub

#End Region

#Region "Public properties"

        Public Property FillMode() As FillMode
            Get
                Return fmode
            End Get
            Set(ByVal Value As FillMode)
                fmode = Value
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
            Dim fillString As String
            ' Same suffix rule as PDFPolygon: "*" selects f* or B*.
            If Me.fmode = FillMode.NonZeroWinding Then
                fillString = ""
            Else
                fillString = "*"
            End If

            'This method draws and fills polypolygon.
            'When the pen or brush is nothing we should not draw or fill respectively.
            'If both ( pen and brush) are nothing, we should not draw or fill anything.
            If Me.Pen Is Nothing AndAlso Me.Brush Is Nothing Then Exit Sub

            ' Determine the paint operation.
            Dim paintOperation As String
            If Me.Pen Is Nothing Then
                ' Nonstroking drawing operation, using the nonzero winding rule to determine which points lie inside.
                paintOperation = "f" + fillString
            Else
                If Me.Brush Is Nothing Then
                    ' Only stroke the path.
                    paintOperation = "S"
                Else
                    ' Fill and stroke the path
                    paintOperation = "B" + fillString
                End If
            End If

            ' As in PDFPolygon, the base always receives 0 and runs only when a pen or brush is
            ' set.
            Dim baseOffset As Integer = 0

            MyBase.pdf4net_symbol00003(stream, baseOffset)

            Dim sb As New StringBuilder(64)

            ' Each polygon becomes its own subpath starting with m, and all of them are painted by
            ' the single operator after the loop. Because the fill rule applies to the combined
            ' path, an inner polygon can cut a hole. With even-odd this always happens; with
            ' nonzero winding it happens only when its points run opposite to the outer polygon's.
            For i As Integer = 0 To points.Length - 1
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" + vbLf, _
                 ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(points(i)(0).X), _
                 ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(points(i)(0).Y))
                ' Every sub-array must hold at least one point, because points(i)(0) is read both
                ' for the m and for the closing segment.
                For j As Integer = 1 To points(i).Length - 1
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, _
                     ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(points(i)(j).X), _
                     ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(points(i)(j).Y))
                Next
                'Draw the line from the first point to the last.
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" + vbLf, _
                              ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(points(i)(0).X), _
                              ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(points(i)(0).Y))
            Next
            ' A single paint operator covers every subpath, so stroking and filling happen once
            ' for the whole set.
            sb.AppendFormat("{0}" + vbLf, paintOperation)
            Me.WriteStringToStream(stream, sb.ToString())
        End Sub

#End Region

    End Class

End Namespace
