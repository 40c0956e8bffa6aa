Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports PdfTextUtilities

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Represents a line of text placed at a point; the alignment tells which point of the text
    ''' box lies at (X, Y).
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFText
        Inherits PDFGraphic

        Protected _text As String
        Protected _font As PDFFont
        Protected textAlign As TextAlign
        Protected textOrientation As Single
        Protected textUnderline As Boolean

        Public Sub New()
            MyBase.New()
            Me._text = ""
            Me._font = New PDFFont()
            Me.textAlign = TextAlign.TopLeft
            Me.mPointsCount = 2
            Me.pointsList = New PDFPoint() {New PDFPoint(0, 0), New PDFPoint(0, 0)}
        End Sub

        Public Sub New(ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign)
            Me.New()
            Me._text = If(text Is Nothing, "", text)
            Me._font = font
            Me.Pen = pen
            Me.Brush = brush
            Me.pointsList(0).X = x
            Me.pointsList(0).Y = y
            Me.pointsList(1).X = x
            Me.pointsList(1).Y = y
            Me.textOrientation = orientation
            Me.textAlign = align
        End Sub

        Public Sub New(ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign, ByVal underline As Boolean)
            Me.New(text, font, pen, brush, x, y, orientation, align)
            Me.textUnderline = underline
        End Sub

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value Is Nothing, "", value)
            End Set
        End Property

        Public Property Font() As PDFFont
            Get
                Return _font
            End Get
            Set(ByVal value As PDFFont)
                _font = value
            End Set
        End Property

        Public Property X() As Single
            Get
                Return pointsList(0).X
            End Get
            Set(ByVal value As Single)
                pointsList(0).X = value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return pointsList(0).Y
            End Get
            Set(ByVal value As Single)
                pointsList(0).Y = value
            End Set
        End Property

        ''' <summary>
        ''' Angle of the baseline, in degrees counterclockwise.
        ''' </summary>
        Public Property Orientation() As Single
            Get
                Return textOrientation
            End Get
            Set(ByVal value As Single)
                textOrientation = value
            End Set
        End Property

        Public Property Align() As TextAlign
            Get
                Return textAlign
            End Get
            Set(ByVal value As TextAlign)
                textAlign = value
            End Set
        End Property

        Public Property Underline() As Boolean
            Get
                Return textUnderline
            End Get
            Set(ByVal value As Boolean)
                textUnderline = value
            End Set
        End Property

        ''' <summary>
        ''' The Tr operator for the pen and brush: a brush fills (0), a pen strokes (1), both fill
        ''' and stroke (2), neither leaves the text invisible (3).
        ''' </summary>
        Protected Function getTextRenderingMode() As String
            Dim mode As Integer
            If Me.Pen IsNot Nothing AndAlso Me.Brush IsNot Nothing Then
                mode = 2
            ElseIf Me.Pen IsNot Nothing Then
                mode = 1
            ElseIf Me.Brush IsNot Nothing Then
                mode = 0
            Else
                mode = 3
            End If
            Return mode.ToString(CultureInfo.InvariantCulture) & " Tr"
        End Function

        ''' <summary>
        ''' Writes the pen and brush settings of the text.
        ''' </summary>
        Friend Sub WriteGraphicsStateToStream(ByVal stream As Stream)
            Me.writeGraphicSettings(stream)
        End Sub

        ''' <summary>
        ''' The text as a hex string in the encoding of its font.
        ''' </summary>
        Friend Function EncodeText(ByVal value As String) As String
            Dim unicode As Boolean = False
            If TypeOf CObj(_font) Is TrueTypeFont Then
                Dim ttf As TrueTypeFont = CType(CObj(_font), TrueTypeFont)
                unicode = ttf.CheckPdfCodePage()
                If unicode Then value = ttf.EncodeString(value)
            ElseIf TypeOf CObj(_font) Is CJKFont Then
                unicode = True
            End If
            Return encodeStringUnicode(value, unicode, False)
        End Function

        ''' <summary>
        ''' Writes "BT /font size Tf mode Tr a b c d x y Tm dx dy Td &lt;text&gt; Tj ET" after the pen
        ''' and brush settings. Tm turns the text about (X, Y), and Td moves the text box so the
        ''' aligned point is at (X, Y). An index of -1 writes the settings only.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            MyBase.pdf4net_symbol00003(stream, 0)
            If index = -1 Then Exit Sub
            If _font Is Nothing OrElse _text.Length = 0 Then Exit Sub

            Dim textWidth As Single = FontExtensions.MeasureString(_font, _text)
            Dim textHeight As Single = FontExtensions.GetLineHeight(_font)
            Dim ascent As Single = FontExtensions.GetAscent(_font)

            Dim offset As PointF = AlignOffset(textWidth, textHeight)
            Dim dx As Single = offset.X
            Dim dy As Single = offset.Y - ascent

            Dim angle As Double = textOrientation * Math.PI / 180.0
            Dim cosA As Single = CSng(Math.Cos(angle))
            Dim sinA As Single = CSng(Math.Sin(angle))
            Dim px As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.X)
            Dim py As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Y)

            Dim sb As New StringBuilder(128)
            sb.AppendFormat(CultureInfo.InvariantCulture, "BT" & vbLf & "/{0} {1:0.####} Tf" & vbLf & "{2}" & vbLf, _font.GetResource().GetName(), _font.Size, getTextRenderingMode())
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} Tm" & vbLf, cosA, sinA, -sinA, cosA, px, py)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf, dx, dy)
            sb.AppendFormat("<{0}> Tj" & vbLf & "ET" & vbLf, EncodeText(_text))

            ' The underline is a stroke 0.14 size below the baseline, as wide as the text, drawn
            ' in the colour of the brush.
            If (textUnderline OrElse _font.Underline) AndAlso Me.Brush IsNot Nothing AndAlso Me.Brush.Color IsNot Nothing Then
                Dim lineOffset As Single = _font.Size * 0.14F
                Dim x0 As Single = px + dx * cosA - (dy - lineOffset) * sinA
                Dim y0 As Single = py + dx * sinA + (dy - lineOffset) * cosA
                Dim x1 As Single = x0 + textWidth * cosA
                Dim y1 As Single = y0 + textWidth * sinA
                sb.Append("q" & vbLf)
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} w" & vbLf, _font.Size / 20.0F)
                If TypeOf Me.Brush.Color Is ColorSpaces.PDFExtendedColor Then
                    Dim ec As ColorSpaces.PDFExtendedColor = CType(Me.Brush.Color, ColorSpaces.PDFExtendedColor)
                    sb.Append(ec.ColorSpace.StrokingColorSpaceOperator() & vbLf & ec.StrokeColorCommand() & vbLf)
                Else
                    sb.Append(Global.pdf4net_symbol00004.pdf4net_symbol00002.pdf4net_symbol00001(TryCast(Me.Brush.Color, PDFColor), ownerCanvas.ColorSpace, True).ToString() & vbLf)
                End If
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l S" & vbLf & "Q" & vbLf, x0, y0, x1, y1)
            End If

            writeStringToStream(stream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Where the text box lies from the aligned point, in text space units: X left of it
        ''' (negative or 0) and Y the depth of the box top below it.
        ''' </summary>
        Private Function AlignOffset(ByVal textWidth As Single, ByVal textHeight As Single) As PointF
            Dim offset As PointF
            If (textAlign And TextAlign.Middle) = TextAlign.Middle Then offset.Y = textHeight / 2.0F
            If (textAlign And TextAlign.Bottom) = TextAlign.Bottom Then offset.Y = textHeight
            If (textAlign And TextAlign.Center) = TextAlign.Center Then offset.X = -textWidth / 2.0F
            If (textAlign And TextAlign.Right) = TextAlign.Right Then offset.X = -textWidth
            Return offset
        End Function

        ''' <summary>
        ''' The box of the text in canvas units: from the aligned start to the end of the text,
        ''' one line high (the graphic a gradient brush fills).
        ''' </summary>
        Friend Overrides Function coordsGet() As PDFPoint()
            Dim textWidth As Single = 0
            Dim textHeight As Single = 0
            If _font IsNot Nothing AndAlso _text IsNot Nothing Then
                textWidth = FontExtensions.MeasureString(_font, _text)
                textHeight = FontExtensions.GetLineHeight(_font)
            End If
            Dim unitX As Single = 1
            Dim unitY As Single = 1
            If ownerCanvas IsNot Nothing AndAlso ownerCanvas.LogicalUnit IsNot Nothing Then
                unitX = ownerCanvas.LogicalUnit.ToPDFUnitX(1)
                unitY = ownerCanvas.LogicalUnit.ToPDFUnitY(1)
                If unitX = 0 Then unitX = 1
                If unitY = 0 Then unitY = 1
            End If
            Dim offset As PointF = AlignOffset(textWidth, textHeight)
            Dim left As Single = Me.X + offset.X / unitX
            Dim top As Single = Me.Y - offset.Y / unitY
            Return New PDFPoint() {New PDFPoint(left, top), New PDFPoint(left + textWidth / unitX, top + textHeight / unitY)}
        End Function

    End Class

End Namespace
