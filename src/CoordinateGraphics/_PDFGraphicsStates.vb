Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace CoordinateGraphics
    Friend Class AxisDirectionGraphic
        Inherits PDFGraphic

        Friend Sub New(ByVal xDirection As GARSALIX.Components.PDF4NET.XAxisDirection, ByVal yDirection As GARSALIX.Components.PDF4NET.YAxisDirection)
            ' Any value other than LeftToRight or BottomToTop becomes -1, so each axis is either
            ' +1 or -1.
            Me.xAxisDirection = If(xDirection = GARSALIX.Components.PDF4NET.XAxisDirection.LeftToRight, 1, -1)
            Me.yAxisDirection = If(yDirection = GARSALIX.Components.PDF4NET.YAxisDirection.BottomToTop, 1, -1)
        End Sub

        ''' <summary>
        ''' Nothing is written to the stream here; the axis signs are passed to the owning canvas
        ''' instead.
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

        Private isSaveState As Boolean = True

        Public Sub New(ByVal isSave As Boolean)
            Me.isSaveState = isSave
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(outputStream As System.IO.Stream, ByRef objectId As Integer)
            ' "q" pushes and "Q" pops the PDF graphics state. Each save must be matched by a later
            ' restore in the same content stream.
            Me.writeStringToStream(outputStream, If(Me.isSaveState, "q" & vbLf, "Q" & vbLf))
        End Sub
    End Class
End Namespace

Namespace UnitGraphics
    Friend Class LogicalUnitGraphic
        Inherits GARSALIX.Components.PDF4NET.Graphics.PDFGraphic

        Public Sub New(ByVal lub As GARSALIX.Components.PDF4NET.PDFLogicalUnitBase)
            Me.logicalUnit = lub
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(outputStream As System.IO.Stream, ByRef objectId As Integer)
            ' The unit is handed to the owning canvas rather than written as content.
            ownerCanvas.LogicalUnit = Me.logicalUnit
        End Sub
    End Class
End Namespace

Namespace TextInfo
    Friend Class TextRunInfo

#Region "Fields"
        Private acx As String
        Private acy As String
        Private acz As Boolean
        Private ada As Boolean
        Private adb As Single
        Private adc As Single
        Private ade As PDFFont
        Private adf As PDFPen
        Private adg As PDFBrush
        Private adh As Boolean
#End Region

#Region "Properties"
        Public Property TextString() As String
            Get
                Return acx
            End Get
            Set(value As String)
                acx = value
            End Set
        End Property

        Public Property StringLiteral() As String
            Get
                Return acy
            End Get
            Set(value As String)
                acy = value
            End Set
        End Property

        Public Property FirstOption() As Boolean
            Get
                Return acz
            End Get
            Set(value As Boolean)
                acz = value
            End Set
        End Property

        Public Property SecondOption() As Boolean
            Get
                Return ada
            End Get
            Set(value As Boolean)
                ada = value
            End Set
        End Property

        Public Property FirstSpacing() As Single
            Get
                Return adb
            End Get
            Set(value As Single)
                adb = value
            End Set
        End Property

        Public Property SecondSpacing() As Single
            Get
                Return adc
            End Get
            Set(value As Single)
                adc = value
            End Set
        End Property

        Public Property Font() As PDFFont
            Get
                Return ade
            End Get
            Set(value As PDFFont)
                ade = value
            End Set
        End Property

        Public Property Pen() As PDFPen
            Get
                Return adf
            End Get
            Set(value As PDFPen)
                adf = value
            End Set
        End Property

        Public Property Brush() As PDFBrush
            Get
                Return adg
            End Get
            Set(value As PDFBrush)
                adg = value
            End Set
        End Property

        Public Property ThirdOption() As Boolean
            Get
                Return Me.adh
            End Get
            Set(value As Boolean)
                Me.adh = value
            End Set
        End Property

        Public ReadOnly Property SpaceCount() As Integer
            Get
                Dim wordsCounted As Integer = 0
                ' Counts only the ASCII space character, not tabs or other whitespace. For
                ' example, "a b  c" gives 3. An empty string gives 0, and a Nothing TextString
                ' throws.
                For i As Integer = 0 To Me.acx.Length - 1
                    If Me.acx(i) = " "c Then
                        wordsCounted += 1
                    End If
                Next

                Return wordsCounted
            End Get
        End Property
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Text and literal start empty so SpaceCount works at once. The pen starts as Nothing and
        ''' the brush uses a default color.
        ''' </summary>
        Friend Sub New()
            Me.acx = ""
            Me.ade = New PDFFont()
            Me.adf = Nothing
            Me.adg = New PDFBrush(New PDFColor())
            Me.adb = 0
            Me.acy = ""
        End Sub

        Friend Sub New(copy As TextRunInfo)
            Me.acx = copy.TextString
            ' The font is cloned by its concrete type so the copy owns a separate font object.
            ' TrueType and PostScript fonts are rebuilt at the source size; CJK and plain fonts
            ' use their own copy constructors.
            If TypeOf copy.Font Is Fonts.TrueTypeFont Then
                Me.ade = New Fonts.TrueTypeFont(CType(copy.Font, Fonts.TrueTypeFont), copy.Font.Size)
            ElseIf TypeOf copy.Font Is Fonts.PostScriptFont Then
                Me.ade = New Fonts.PostScriptFont(CType(copy.Font, Fonts.PostScriptFont), copy.Font.Size)
            ElseIf TypeOf copy.Font Is Fonts.CJKFont Then
                Me.ade = New Fonts.CJKFont(CType(copy.Font, Fonts.CJKFont))
            Else
                Me.ade = New PDFFont(copy.Font)
            End If

            ' Pen and brush are shared by reference, so changing either one also changes the run
            ' it was copied from.
            Me.adf = copy.Pen
            Me.adg = copy.Brush

            Me.adb = copy.FirstSpacing
            Me.adc = copy.SecondSpacing
            Me.adh = copy.ThirdOption
            Me.acz = copy.FirstOption
            Me.ada = copy.SecondOption
            Me.acy = copy.StringLiteral
        End Sub
#End Region

    End Class
End Namespace
