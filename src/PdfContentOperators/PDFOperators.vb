' Builds the text of PDF content-stream operators as StringBuilders or strings, for drawing code
' to append to a page or form stream. Every method is Shared and keeps no state, so calls may come
' in any order. The caller must still emit them in a valid PDF sequence: set the color space
' before the color, build a path with the move, line, curve, rectangle, ellipse, arc or pie
' helpers, then end it with a fill or stroke operator. Fractional numbers are formatted with the
' invariant culture so the decimal separator is always a period, as PDF syntax requires.
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace PdfContentOperators

    Friend Class PDFOperators
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' "f" fills the current path using the nonzero winding rule and ends it, so the path must
        ''' already be fully built.
        ''' </summary>
        Friend Shared Function FillOperator() As String
            Return "f"
        End Function


        ''' <summary>
        ''' "S" strokes the current path with the line width, cap and color set earlier.
        ''' </summary>
        Friend Shared Function StrokeOperator() As String
            Return "S"
        End Function


        ''' <summary>
        ''' "B" fills with the nonzero rule and then strokes the same path in one step.
        ''' </summary>
        Friend Shared Function FillAndStrokeOperator() As String
            Return "B"
        End Function


        ''' <summary>
        ''' Returns the color space name followed by CS for stroking or cs for filling, so RGB with
        ''' forStroking False gives "/DeviceRGB cs". A value outside the three handled cases appends
        ''' only the operator.
        ''' </summary>
        Friend Shared Function SetColorSpace(ByVal colorSpace As ColorSpace, ByVal forStroking As Boolean) As StringBuilder
            Dim str As New StringBuilder
            Dim op As String = If(forStroking, " CS", " cs")
            Select Case colorSpace
                Case colorSpace.RGB
                    str.Append("/DeviceRGB")
                    Exit Select
                Case colorSpace.CMYK
                    str.Append("/DeviceCMYK")
                    Exit Select
                Case colorSpace.Grayscale
                    str.Append("/DeviceGray")
                    Exit Select
            End Select
            str.Append(op)
            Return str
        End Function

        ''' <summary>
        ''' For a PDFColor, writes the components for the given space, then SC or sc. RGB bytes are
        ''' divided by 255 and rounded to three decimals, so R=255, G=128, B=0 gives "1 0.502 0 sc".
        ''' CMYK and gray values are written as stored, rounded the same way.
        ''' </summary>
        Friend Shared Function SetColor(ByVal col As PDFBaseColor, ByVal colorSpace As ColorSpace, ByVal forStroking As Boolean) As StringBuilder
            Dim str As New StringBuilder
            Dim op As String = If(forStroking, " SC", " sc")
            Dim c As PDFColor = TryCast(col, PDFColor)
            If Not c Is Nothing Then
                Select Case colorSpace
                    Case colorSpace.RGB
                        str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###}", c.R / 255.0F, c.G / 255.0F, c.B / 255.0F)
                        Exit Select
                    Case colorSpace.CMYK
                        str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###}", c.C, c.M, c.Y, c.K)
                        Exit Select
                    Case colorSpace.Grayscale
                        str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###}", c.Gray)
                        Exit Select
                End Select
                str.Append(op)
            Else
                ' Any color that is not a PDFColor is taken as a PDFExtendedColor, which supplies
                ' its own complete stroke or fill command in place of a component list.
                Dim extColor As PDFExtendedColor = TryCast(col, PDFExtendedColor)
                str.Append(If(forStroking, extColor.StrokeColorCommand(), extColor.FillColorCommand()))
            End If
            Return str
        End Function


        ''' <summary>
        ''' Uses the same components and scaling as SetColor, but wraps them in square brackets with
        ''' no operator, so RGB 255, 128, 0 gives "[1 0.502 0]". An unhandled color space yields an
        ''' empty builder.
        ''' </summary>
        Friend Shared Function SetColorAsArray(ByVal c As PDFColor, ByVal colorSpace As ColorSpace) As StringBuilder
            Dim str As New StringBuilder
            Select Case colorSpace
                Case colorSpace.RGB
                    str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "[{0:0.###} {1:0.###} {2:0.###}]", c.R / 255.0F, c.G / 255.0F, c.B / 255.0F)
                    Exit Select
                Case colorSpace.CMYK
                    str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "[{0:0.###} {1:0.###} {2:0.###} {3:0.###}]", c.C, c.M, c.Y, c.K)
                    Exit Select
                Case colorSpace.Grayscale
                    str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "[{0:0.###}]", c.Gray)
                    Exit Select
            End Select
            Return str
        End Function

        ''' <summary>
        ''' Writes the w operator rounded to three decimals with trailing zeros dropped: 0.5 gives
        ''' "0.5 w" and 1.23456 gives "1.235 w".
        ''' </summary>
        Friend Shared Function SetLineWidth(ByVal lineWidth As Single) As StringBuilder
            Dim str As New StringBuilder
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} w", lineWidth)
            Return str
        End Function


        ''' <summary>
        ''' Emits the J operator with the integer exactly as passed and no range check; no culture
        ''' is given because an integer has no decimal separator.
        ''' </summary>
        Friend Shared Function SetLineStyle(ByVal startCap As Integer) As StringBuilder
            Dim str As New StringBuilder
            str.AppendFormat("{0} J", startCap)
            Return str
        End Function

        ''' <summary>
        ''' Appends one re operator, which adds a closed rectangle subpath, so (10, 20, 100, 50)
        ''' gives "10 20 100 50 re".
        ''' </summary>
        Friend Shared Function RectangleOperator(ByVal x As Single, ByVal y As Single, _
            ByVal width As Single, ByVal height As Single) As StringBuilder
            Dim str As New StringBuilder
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###} re", x, y, width, height)
            Return str
        End Function

        ''' <summary>
        ''' Treats x, y as the lower-left corner and traces the outline counterclockwise from the
        ''' bottom edge; each rounded corner takes half of arcWidth and half of arcHeight. Each
        ''' corner uses the y operator, whose single control point is the sharp corner itself. With
        ''' x=0, y=0, width=100, height=50, arcWidth=20, arcHeight=10, the path moves to 10 0, runs
        ''' to 90 0, and then curves through the control point 100 0 to 100 5.
        ''' </summary>
        Friend Shared Function AddRoundRectOperator(ByVal x As Single, ByVal y As Single, _
            ByVal width As Single, ByVal height As Single, _
            ByVal arcWidth As Single, ByVal arcHeight As Single) As StringBuilder

            Dim str As New StringBuilder
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l" & ControlChars.Lf, _
                             x + arcWidth / 2.0F, y, x + width - arcWidth / 2.0F, y)

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & ControlChars.Lf, (x + width), y, _
                             (x + width), y + arcHeight / 2.0F)

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & ControlChars.Lf, (x + width), (y + height - arcHeight / 2.0F))

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & ControlChars.Lf, (x + width), (y + height), _
                             (x + width - arcWidth / 2.0F), (y + height))

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & ControlChars.Lf, (x + arcWidth / 2.0F), (y + height))

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & ControlChars.Lf, x, y + height, x, (y + height - arcHeight / 2.0F))

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} l" & ControlChars.Lf, x, (y + arcHeight / 2.0F))

            ' The last corner ends exactly on the starting point x + arcWidth/2, y, so the outline
            ' is closed in shape even though no h operator is written.
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} y" & ControlChars.Lf, x, (y), x + arcWidth / 2.0F, y)

            Return str
        End Function

        ''' <summary>
        ''' Despite its name, this emits a move-to that begins a new subpath at x, y, such as "5 7.5
        ''' m"; a following LineToOperator1 draws from that point.
        ''' </summary>
        Friend Shared Function LineToOperator(ByVal x As Single, ByVal y As Single) As StringBuilder
            Dim str As New StringBuilder
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} m", x, y)
            Return str
        End Function

        ''' <summary>
        ''' Appends a straight segment with l from the current point, so a move must already have
        ''' set that point.
        ''' </summary>
        Friend Shared Function LineToOperator1(ByVal x As Single, ByVal y As Single) As StringBuilder
            Dim str As New StringBuilder

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} l", x, y)

            Return str
        End Function

        ''' <summary>
        ''' Writes a move and a line in one string, giving a standalone segment such as "0 0 m 10 10
        ''' l".
        ''' </summary>
        Friend Shared Function LineToOperator2(ByVal x1 As Single, ByVal y1 As Single, _
            ByVal x2 As Single, ByVal y2 As Single) As StringBuilder
            Dim str As New StringBuilder

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} m {2:0.###} {3:0.###} l", x1, y1, x2, y2)

            Return str
        End Function

        ''' <summary>
        ''' Writes a cubic Bezier with c: the first two pairs are control points and the third is
        ''' the end point. The curve starts at the current point.
        ''' </summary>
        Friend Shared Function LineToOperator3(ByVal x1 As Single, ByVal y1 As Single, _
            ByVal x2 As Single, ByVal y2 As Single, _
            ByVal x3 As Single, ByVal y3 As Single) As StringBuilder
            Dim str As New StringBuilder

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###} {4:0.###} {5:0.###} c", x1, y1, x2, y2, x3, y3)

            Return str
        End Function

        ''' <summary>
        ''' Treats x, y as the upper-left corner of a dx by dy box in a y-up space, so the center
        ''' lies half the size to the right and down. With x=0, y=100, dx=40, dy=20, the center is
        ''' 20, 90 and the radii are 20 and 10.
        ''' </summary>
        Friend Shared Function AddEllipseOperator(ByVal x As Single, ByVal y As Single, ByVal dx As Single, ByVal dy As Single) As StringBuilder
            Dim str As New StringBuilder(64)
            Dim magic As Single = 0.5523F
            Dim xs As Single = x + dx / 2.0F
            Dim ys As Single = y - dy / 2.0F
            Dim rx As Single = dx / 2.0F
            Dim ry As Single = dy / 2.0F
            ' Starts at the rightmost point and draws four quarter curves counterclockwise,
            ' through the top, left and bottom points and back to the start. Each control point
            ' sits magic times the radius off the axis; in the example, the first curve's controls
            ' are 40 95.523 and 31.046 100, and it ends at 20 100.
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} m" & ControlChars.Lf, xs + rx, ys)
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & ControlChars.Lf, _
                            xs + rx, ys + ry * magic, xs + rx * magic, ys + ry, xs, ys + ry)

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & ControlChars.Lf, _
                            xs - rx * magic, ys + ry, xs - rx, ys + ry * magic, xs - rx, ys)

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & ControlChars.Lf, _
                            xs - rx, ys - ry * magic, xs - rx * magic, ys - ry, xs, ys - ry)

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & ControlChars.Lf, _
                            xs + rx * magic, ys - ry, xs + rx, ys - ry * magic, xs + rx, ys)

            Return str
        End Function

        ''' <summary>
        ''' Passes the box corners left, top and left + width, top + height, with both angles
        ''' negated, to PDFArc.PDFArcToPolygonAsBezier. Each list element is read as a Single array:
        ''' entries 0 and 1 are the segment start, and entries 2 to 7 are the operands of c. An
        ''' empty list returns an empty builder, so no stray move is written.
        ''' </summary>
        Friend Shared Function AddArcOperator(ByVal left As Single, ByVal top As Single, _
                ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepLength As Single) As StringBuilder
            Dim str As New StringBuilder
            Dim pa As ArrayList = GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFArc.PDFArcToPolygonAsBezier(left, top, left + width, top + height, -startAngle, -sweepLength)
            If pa.Count = 0 Then
                Return str
            End If

            Dim pt As Single() = DirectCast(pa(0), Single())

            ' Only the first segment's start point is written. For later segments, entries 0 and 1
            ' are not read, because each c continues from the point where the previous curve
            ' ended.
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbCr, pt(0), pt(1))

            Dim i As Integer = 0
            While i < pa.Count
                pt = DirectCast(pa(i), Single())
                str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} {1:0.000} {2:0.000} {3:0.000} {4:0.000} {5:0.000} c" & ControlChars.Lf, _
                                pt(2), pt(3), pt(4), pt(5), pt(6), pt(7))
                i += 1
            End While

            Return str
        End Function

        ''' <summary>
        ''' Uses the same arc list as AddArcOperator, but the path first moves to the box center,
        ''' left + width/2, top - height/2, and then draws a line to the arc start to form the
        ''' wedge. For example, left=0, top=100, width=40, height=40 moves to 20 80.
        ''' </summary>
        Friend Shared Function AddPieOperator(ByVal left As Single, ByVal top As Single, _
                ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepLength As Single) As StringBuilder
            Dim str As New StringBuilder
            Dim pa As ArrayList = GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFArc.PDFArcToPolygonAsBezier(left, top, left + width, top + height, _
                -startAngle, -sweepLength)
            If pa.Count = 0 Then
                Return str
            End If

            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} m" & vbCr, left + width / 2.0F, top - height / 2.0F)
            Dim pt As Single() = DirectCast(pa(0), Single())
            str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} l" & vbCr, pt(0), pt(1))

            Dim i As Integer = 0
            While i < pa.Count
                pt = DirectCast(pa(i), Single())
                ' Pie curve values use the trimmed three-decimal format, while AddArcOperator pads
                ' to three decimals, so 2.5 is written as "2.5" here and as "2.500" there.
                str.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###} {4:0.###} {5:0.###} c" & ControlChars.Lf, _
                                pt(2), pt(3), pt(4), pt(5), pt(6), pt(7))
                i += 1
            End While

            Return str
        End Function
    End Class
End Namespace
