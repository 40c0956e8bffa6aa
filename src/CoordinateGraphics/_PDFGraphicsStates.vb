' Defines small graphic objects and a text-run data holder. Each graphic overrides
' pdf4net_symbol00003, which either writes a PDF graphics-state operator to the output stream or
' changes state on the inherited ownerCanvas (axis directions, logical unit). Save and restore
' come from two separate GraphicsStateGraphic instances, one built with True and one with False.
' Under PDF rules, each "q" must be closed by a later "Q" in the same content stream. TextRunInfo
' bundles the text, font, pen, brush, spacing values and flags for one run of text.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace CoordinateGraphics
    ''' <summary>
    ''' Records axis orientation as signed multipliers and applies them to the owning canvas when
    ''' the graphic is processed.
    ''' </summary>
    Friend Class AxisDirectionGraphic
        Inherits PDFGraphic

        Friend Sub New(ByVal xDirection As GARSALIX.Components.PDF4NET.XAxisDirection, ByVal yDirection As GARSALIX.Components.PDF4NET.YAxisDirection)
            ' LeftToRight becomes 1, and every other XAxisDirection value becomes -1, so the
            ' stored value can act as a sign.
            Me.xAxisDirection = If(xDirection = GARSALIX.Components.PDF4NET.XAxisDirection.LeftToRight, 1, -1)
            ' BottomToTop becomes 1, and every other YAxisDirection value becomes -1.
            Me.yAxisDirection = If(yDirection = GARSALIX.Components.PDF4NET.YAxisDirection.BottomToTop, 1, -1)
        End Sub

        ''' <summary>
        ''' Writes nothing to outputStream and leaves objectId unchanged. It only copies the stored
        ''' signs onto the owning canvas.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(outputStream As System.IO.Stream, ByRef objectId As Integer)
            ownerCanvas.CurrentXAxisDirection = xAxisDirection
            ownerCanvas.CurrentYAxisDirection = yAxisDirection
        End Sub
    End Class
End Namespace

Namespace StateGraphics
    Friend Class GraphicsStateGraphic
        Inherits GARSALIX.Components.PDF4NET.Graphics.PDFGraphic

        ''' <summary>
        ''' True means the graphic emits a save; False means it emits a restore.
        ''' </summary>
        Private isSaveState As Boolean = True

        Public Sub New(ByVal isSave As Boolean)
            Me.isSaveState = isSave
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(outputStream As System.IO.Stream, ByRef objectId As Integer)
            ' "q" pushes the PDF graphics state and "Q" pops it. Each operator is followed by a
            ' line feed so the next operator starts on its own line.
            Me.writeStringToStream(outputStream, If(Me.isSaveState, "q" & vbLf, "Q" & vbLf))
        End Sub
    End Class
End Namespace

Namespace UnitGraphics
    Friend Class LogicalUnitGraphic
        Inherits GARSALIX.Components.PDF4NET.Graphics.PDFGraphic

        ''' <summary>
        ''' Keeps the given logical unit and assigns it to the canvas later, in pdf4net_symbol00003.
        ''' </summary>
        Public Sub New(ByVal lub As GARSALIX.Components.PDF4NET.PDFLogicalUnitBase)
            Me.logicalUnit = lub
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(outputStream As System.IO.Stream, ByRef objectId As Integer)
            ' Like the axis graphic, it emits no content. It only changes the canvas's current
            ' unit.
            ownerCanvas.LogicalUnit = Me.logicalUnit
        End Sub
    End Class
End Namespace

Namespace TextInfo
    ''' <summary>
    ''' Mutable holder for one text run's content and drawing settings. It can be built with
    ''' defaults or copied from another run.
    ''' </summary>
    Friend Class TextRunInfo

#Region "Fields"
        Private _textString As String
        Private _stringLiteral As String
        Private _firstOption As Boolean
        Private _secondOption As Boolean
        Private _firstSpacing As Single
        Private _secondSpacing As Single
        Private _font As PDFFont
        Private _pen As PDFPen
        Private _brush As PDFBrush
        Private _thirdOption As Boolean
#End Region

#Region "Properties"
        Public Property TextString() As String
            Get
                Return _textString
            End Get
            Set(value As String)
                _textString = value
            End Set
        End Property

        Public Property StringLiteral() As String
            Get
                Return _stringLiteral
            End Get
            Set(value As String)
                _stringLiteral = value
            End Set
        End Property

        Public Property FirstOption() As Boolean
            Get
                Return _firstOption
            End Get
            Set(value As Boolean)
                _firstOption = value
            End Set
        End Property

        Public Property SecondOption() As Boolean
            Get
                Return _secondOption
            End Get
            Set(value As Boolean)
                _secondOption = value
            End Set
        End Property

        Public Property FirstSpacing() As Single
            Get
                Return _firstSpacing
            End Get
            Set(value As Single)
                _firstSpacing = value
            End Set
        End Property

        Public Property SecondSpacing() As Single
            Get
                Return _secondSpacing
            End Get
            Set(value As Single)
                _secondSpacing = value
            End Set
        End Property

        Public Property Font() As PDFFont
            Get
                Return _font
            End Get
            Set(value As PDFFont)
                _font = value
            End Set
        End Property

        Public Property Pen() As PDFPen
            Get
                Return _pen
            End Get
            Set(value As PDFPen)
                _pen = value
            End Set
        End Property

        Public Property Brush() As PDFBrush
            Get
                Return _brush
            End Get
            Set(value As PDFBrush)
                _brush = value
            End Set
        End Property

        Public Property ThirdOption() As Boolean
            Get
                Return Me._thirdOption
            End Get
            Set(value As Boolean)
                Me._thirdOption = value
            End Set
        End Property

        ''' <summary>
        ''' Counts single space characters only, so tabs and other whitespace are ignored. For
        ''' example, "a b  c" gives 3 because both adjacent spaces count. TextString must not be
        ''' Nothing; the default constructor starts it as an empty string, which gives 0.
        ''' </summary>
        Public ReadOnly Property SpaceCount() As Integer
            Get
                Dim wordsCounted As Integer = 0
                For i As Integer = 0 To Me._textString.Length - 1
                    If Me._textString(i) = " "c Then
                        wordsCounted += 1
                    End If
                Next

                Return wordsCounted
            End Get
        End Property
#End Region

#Region "Constructor"
        Friend Sub New()
            Me._textString = ""
            Me._font = New PDFFont()
            ' A new run has no pen but has a brush with a default PDFColor. Unset fields keep
            ' their type defaults, such as 0 and False.
            Me._pen = Nothing
            Me._brush = New PDFBrush(New PDFColor())
            Me._firstSpacing = 0
            Me._stringLiteral = ""
        End Sub

        Friend Sub New(copy As TextRunInfo)
            Me._textString = copy.TextString
            ' The font is rebuilt through the constructor of its concrete type. A Nothing font
            ' matches none of the TypeOf tests and reaches the Else branch.
            If TypeOf copy.Font Is Fonts.TrueTypeFont Then
                ' The TrueType and PostScript copies pass the source Size explicitly, while the
                ' CJK and base copies pass only the font.
                Me._font = New Fonts.TrueTypeFont(CType(copy.Font, Fonts.TrueTypeFont), copy.Font.Size)
            ElseIf TypeOf copy.Font Is Fonts.PostScriptFont Then
                Me._font = New Fonts.PostScriptFont(CType(copy.Font, Fonts.PostScriptFont), copy.Font.Size)
            ElseIf TypeOf copy.Font Is Fonts.CJKFont Then
                Me._font = New Fonts.CJKFont(CType(copy.Font, Fonts.CJKFont))
            Else
                Me._font = New PDFFont(copy.Font)
            End If

            ' Pen and brush are assigned from the source's properties as they are, without being
            ' rebuilt like the font.
            Me._pen = copy.Pen
            Me._brush = copy.Brush

            Me._firstSpacing = copy.FirstSpacing
            Me._secondSpacing = copy.SecondSpacing
            Me._thirdOption = copy.ThirdOption
            Me._firstOption = copy.FirstOption
            Me._secondOption = copy.SecondOption
            Me._stringLiteral = copy.StringLiteral
        End Sub
#End Region

    End Class
End Namespace
