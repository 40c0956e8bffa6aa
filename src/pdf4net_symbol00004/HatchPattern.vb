' Builds the content stream of a tiling-pattern cell that draws a hatch. GetContentBytes paints an
' optional background over the cell, selects the foreground color, and sets a 0.5 line width. It
' then hands the same StringBuilder to exactly one Draw method, chosen by the hatch style. Each
' Draw method appends stroked lines in cell coordinates and returns that builder, and the text is
' finally encoded as ASCII. Set the colors, the style and the base cell size before calling
' GetContentBytes, because it reads them at that moment.
Option Explicit On
Option Strict On
Namespace pdf4net_symbol00004
    Friend Class HatchPattern
        Inherits PDFTilingPattern
#Region "Fields"
        Protected m_hatchStyle As GARSALIX.Components.PDF4NET.Graphics.HatchType
        Protected m_backgroundColor As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor
        ''' <summary>
        ''' Defaults to black built from three zero bytes, so a pattern whose foreground is never
        ''' set still draws visible lines.
        ''' </summary>
        Protected m_foregroundColor As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor = New GARSALIX.Components.PDF4NET.Graphics.PDFColor(CByte(0), CByte(0), CByte(0))
        Private m_patternWidth As Single = 1
        Private m_patternHeight As Single = 1
#End Region
#Region "Constructors"
        ''' <summary>
        ''' Only the paint and tiling type codes are fixed here; style, colors and cell size are
        ''' left for the caller.
        ''' </summary>
        Friend Sub New()
            MyBase.New()
            Me.m_paintType = 1
            Me.m_tilingType = 2
        End Sub
#End Region
#Region "Properties"
        Friend Property HatchStyle() As GARSALIX.Components.PDF4NET.Graphics.HatchType
            Get
                Return Me.m_hatchStyle
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.HatchType)
                Me.m_hatchStyle = value
            End Set
        End Property
        Friend Property BackgroundColor() As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor
            Get
                Return Me.m_backgroundColor
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor)
                Me.m_backgroundColor = value
            End Set
        End Property
        Friend Property ForegroundColor() As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor
            Get
                Return Me.m_foregroundColor
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.PDFBaseColor)
                Me.m_foregroundColor = value
            End Set
        End Property
#End Region
#Region "Internal and Private Methods"
        Friend Overrides Function GetContentBytes(ByVal colorSpace As GARSALIX.Components.PDF4NET.ColorSpace) As Byte()
            ' The stored pattern size is refreshed from the cell size on every call, so it tracks
            ' any cell-size change made since the last build.
            Me.m_patternHeight = Me.m_cellHeight
            Me.m_patternWidth = Me.m_cellWidth
            Dim sb As New System.Text.StringBuilder
            ' With no background color the fill step is skipped entirely, so only the hatch lines
            ' get painted in the cell.
            If Not (Me.m_backgroundColor Is Nothing) Then
                sb.Append(PdfContentOperators.PDFOperators.SetColorSpace(colorSpace, False))
                sb.Append(ChrW(10))
                sb.Append(PdfContentOperators.PDFOperators.SetColor(Me.m_backgroundColor, colorSpace, False))
                sb.Append(ChrW(10))
                sb.Append(PdfContentOperators.PDFOperators.RectangleOperator(0, 0, Me.m_cellWidth, Me.m_cellHeight))
                sb.Append(ChrW(10))
                sb.Append(PdfContentOperators.PDFOperators.FillOperator())
                sb.Append(ChrW(10))
            End If
            ' The background uses the False form of the color operators and the lines use the True
            ' form, so the fill color and the line color are set independently.
            sb.Append(PdfContentOperators.PDFOperators.SetColorSpace(colorSpace, True))
            sb.Append(ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.SetColor(Me.m_foregroundColor, colorSpace, True))
            sb.Append(ChrW(10))
            ' The PDF "w" operator sets the stroke width to 0.5 units for every line that follows.
            sb.Append("0.5 w" & ChrW(10))
            Select Case Me.m_hatchStyle
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.BackwardDiagonal
                    sb = Me.DrawBackwardDiagonal(sb)
                    Exit Select
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.ForwardDiagonal
                    sb = Me.DrawForwardDiagonal(sb)
                    Exit Select
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.Cross
                    sb = Me.DrawCross(sb)
                    Exit Select
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.DiagonalCross
                    sb = Me.DrawDiagonalCross(sb)
                    Exit Select
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.Vertical
                    sb = Me.DrawVertical(sb)
                    Exit Select
                Case GARSALIX.Components.PDF4NET.Graphics.HatchType.Horizontal
                    sb = Me.DrawHorizontal(sb)
                    Exit Select
                ' Any style without its own case, including values outside the enum, is drawn as a
                ' horizontal hatch.
                Case Else
                    sb = Me.DrawHorizontal(sb)
                    Exit Select
            End Select
            ' ASCII encoding is sufficient because every appended operator and number is plain
            ' ASCII text.
            Return System.Text.Encoding.ASCII.GetBytes(sb.ToString)
        End Function
        ''' <summary>
        ''' Beside the main diagonal, two lines with the same slope h/w pass through the corners
        ''' (w,0) and (0,h). For an 8 by 8 cell these are (0,-8)-(16,8) and (-8,0)-(8,16), so the
        ''' stroke near each corner is drawn, not only the centre line.
        ''' </summary>
        Private Function DrawBackwardDiagonal(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, 0, Me.m_cellWidth, Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, -Me.m_cellHeight, 2 * Me.m_cellWidth, Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(-Me.m_cellWidth, 0, Me.m_cellWidth, 2 * Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
        ''' <summary>
        ''' The mirror of the backward case. The main line runs from (0,h) to (w,0), and its
        ''' parallel copies pass through the corners (0,0) and (w,h), for example (-8,8)-(8,-8) and
        ''' (0,16)-(16,0) in an 8 by 8 cell.
        ''' </summary>
        Private Function DrawForwardDiagonal(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, Me.m_cellHeight, Me.m_cellWidth, 0))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(-Me.m_cellWidth, Me.m_cellHeight, Me.m_cellWidth, -Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, 2 * Me.m_cellHeight, 2 * Me.m_cellWidth, 0))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
        ''' <summary>
        ''' One vertical line and one horizontal line, both through the cell centre (w/2, h/2), so
        ''' adjacent tiles join into a continuous grid.
        ''' </summary>
        Private Function DrawCross(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(Me.m_cellWidth / 2, 0, Me.m_cellWidth / 2, Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, Me.m_cellHeight / 2, Me.m_cellWidth, Me.m_cellHeight / 2))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
        ''' <summary>
        ''' Both corner-to-corner diagonals, with no corner copies, unlike the single-diagonal
        ''' styles.
        ''' </summary>
        Private Function DrawDiagonalCross(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, 0, Me.m_cellWidth, Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, Me.m_cellHeight, Me.m_cellWidth, 0))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
        ''' <summary>
        ''' A single line at x = w/2 spanning the full cell height, so stacked tiles form unbroken
        ''' vertical lines.
        ''' </summary>
        Private Function DrawVertical(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(Me.m_cellWidth / 2, 0, Me.m_cellWidth / 2, Me.m_cellHeight))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
        ''' <summary>
        ''' A single line at y = h/2 spanning the full cell width. This is also the fallback used
        ''' for unmatched styles.
        ''' </summary>
        Private Function DrawHorizontal(ByVal sb As System.Text.StringBuilder) As System.Text.StringBuilder
            sb.Append(PdfContentOperators.PDFOperators.LineToOperator2(0, Me.m_cellHeight / 2, Me.m_cellWidth, Me.m_cellHeight / 2))
            sb.Append(" S" & ChrW(10))
            Return sb
        End Function
#End Region
    End Class
End Namespace
