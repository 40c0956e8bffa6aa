Namespace GARSALIX.Components.PDF4NET.Graphics

#Region " PDFPen "
    ''' <summary>
    ''' Represents a pen used to draw lines and outlines
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPen

        ''' <summary>
        ''' Holds whatever the Color property or a constructor gives it, Nothing included; the copy
        ''' constructor clones it and keeps black when the source pen's color is Nothing.
        ''' </summary>
        Protected _color As PDFBaseColor
        Protected _width As Single
        Protected _dashStyle As DashStyle
        ''' <summary>
        ''' The constructors and the DashPattern setter keep this from being Nothing (an empty array
        ''' when unset), which the Clone call in the copy constructor relies on.
        ''' </summary>
        Protected _dashPattern As Single()
        Protected _dashOffset As Single
        Protected _lineCap As LineCap
        Protected _lineJoin As LineJoin
        Protected _useOverprint As Boolean

        ''' <summary>
        ''' A black solid pen of width 1.
        ''' </summary>
        Public Sub New()
            ' Bytes 0, 0, 0 give black; delegating to the two-argument constructor keeps all the
            ' defaults in one place.
            Me.New(New PDFColor(CByte(0), CByte(0), CByte(0)), 1.0F)
        End Sub

        Public Sub New(ByVal color As PDFBaseColor)
            Me.New(color, 1.0F)
        End Sub

        ''' <summary>
        ''' Everything except color and width starts from fixed defaults: solid dashes, an empty
        ''' pattern, offset 0, flat caps and miter joins, while _useOverprint keeps the Boolean
        ''' default False.
        ''' </summary>
        Public Sub New(ByVal color As PDFBaseColor, ByVal width As Single)
            _color = color
            _width = width
            _dashStyle = DashStyle.Solid
            _dashPattern = New Single() {}
            _dashOffset = 0
            _lineCap = LineCap.Flat
            _lineJoin = LineJoin.Miter
        End Sub

        ''' <summary>
        ''' Copies the pen; the color is cloned so the two pens do not share it.
        ''' </summary>
        Public Sub New(ByVal pen As PDFPen)
            ' Running the default constructor first means a Nothing pen yields a black solid pen
            ' of width 1 instead of failing, and any field not copied below keeps its default.
            Me.New()
            If pen IsNot Nothing Then
                ' A source pen with no color leaves the black default in place rather than copying
                ' Nothing.
                If pen.Color IsNot Nothing Then _color = CType(pen.Color.Clone(), PDFBaseColor)
                _width = pen.Width
                _dashStyle = pen.DashStyle
                ' The array is cloned, so changing an element of one pen's pattern does not change
                ' the other's.
                _dashPattern = CType(pen.DashPattern.Clone(), Single())
                _dashOffset = pen.DashOffset
                _lineCap = pen.LineCap
                _lineJoin = pen.LineJoin
                _useOverprint = pen.UseOverprint
            End If
        End Sub

        Public Property Color() As PDFBaseColor
            Get
                Return _color
            End Get
            Set(ByVal value As PDFBaseColor)
                _color = value
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property

        Public Property DashStyle() As DashStyle
            Get
                Return _dashStyle
            End Get
            Set(ByVal value As DashStyle)
                _dashStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Lengths of the dashes and gaps used with DashStyle.Custom.
        ''' </summary>
        Public Property DashPattern() As Single()
            Get
                Return _dashPattern
            End Get
            Set(ByVal value As Single())
                ' Nothing is replaced by an empty array, so readers and the copy constructor never
                ' get Nothing; a non-Nothing array is stored as given, so later changes by the
                ' caller show in the pen.
                _dashPattern = If(value Is Nothing, New Single() {}, value)
            End Set
        End Property

        Public Property DashOffset() As Single
            Get
                Return _dashOffset
            End Get
            Set(ByVal value As Single)
                _dashOffset = value
            End Set
        End Property

        Public Property LineCap() As LineCap
            Get
                Return _lineCap
            End Get
            Set(ByVal value As LineCap)
                _lineCap = value
            End Set
        End Property

        Public Property LineJoin() As LineJoin
            Get
                Return _lineJoin
            End Get
            Set(ByVal value As LineJoin)
                _lineJoin = value
            End Set
        End Property

        Public Property UseOverprint() As Boolean
            Get
                Return _useOverprint
            End Get
            Set(ByVal value As Boolean)
                _useOverprint = value
            End Set
        End Property

    End Class
#End Region

End Namespace
