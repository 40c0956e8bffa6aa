' Writes a gradient brush as a complete "n 0 obj ... endobj" text block, built by GetDictionary
' from the graphic's horizontal extent and the brush's two colours. pdf4net_symbol00003 writes
' that block once per stream, using the document's colour space or RGB when no document is set.
' SaveObject writes it once per save session and passes the byte count to the document's
' cross-reference list.
Imports System.Globalization
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace pdf4net_symbol00009
    ''' <summary>
    ''' The shading pattern (PatternType 2) of a gradient brush: an axial shading from the
    ''' brush's start colour at the left edge of the graphic it fills to its end colour at the
    ''' right edge, extended beyond both edges.
    ''' </summary>
    Friend Class GradientPattern
        Inherits Global.pdf4net_symbol000051.PatternObject

        Private ReadOnly m_brush As PDFGradientBrush

        Friend Sub New(ByVal brush As PDFGradientBrush)
            m_brush = brush
            ' This marks the base pattern as a shading pattern; the dictionary text also writes
            ' /PatternType 2 itself.
            intPatternType = 2
        End Sub

        ''' <summary>
        ''' The horizontal extent of the filled graphic in PDF units, 0 to 100 without a graphic.
        ''' </summary>
        Private Sub GetExtent(ByRef x0 As Single, ByRef x1 As Single)
            x0 = 0
            x1 = 100
            Dim graphic As PDFGraphic = m_brush.FilledGraphic
            If graphic Is Nothing OrElse graphic.Canvas Is Nothing Then Return
            Dim box As PDFPoint() = Nothing
            Try
                box = graphic.coordsGet()
            Catch ex As NullReferenceException
                ' A graphic without points has no extent of its own.
                Return
            End Try
            ' Only the X values of the first two points are used, as left and right. If left
            ' exceeds right, the axis stays 0 to 100.
            If box Is Nothing OrElse box(0).X > box(1).X Then Return
            Dim canvas As PDFBasicCanvas = graphic.Canvas
            ' The axis direction multiplies both ends. For example, converted values of 10 and 110
            ' with direction -1 give an axis from -10 to -110.
            x0 = canvas.CurrentXAxisDirection * canvas.LogicalUnit.ToPDFUnitX(box(0).X)
            x1 = canvas.CurrentXAxisDirection * canvas.LogicalUnit.ToPDFUnitX(box(1).X)
            ' Equal ends would give a zero-length axis, so it is widened by one unit: 50 and 50
            ' become 50 to 51.
            If x1 = x0 Then x1 = x0 + 1
        End Sub

        Private Shared Function ColorArray(ByVal color As PDFColor, ByVal colorSpace As ColorSpace) As String
            If color Is Nothing Then color = New PDFColor(CByte(0), CByte(0), CByte(0))
            Select Case colorSpace
                ' CMYK components are written unscaled, while RGB ones are divided by 255. For
                ' example, 255,128,0 gives [1 0.502 0].
                Case colorSpace.CMYK
                    Return String.Format(CultureInfo.InvariantCulture, "[{0:0.###} {1:0.###} {2:0.###} {3:0.###}]", color.C, color.M, color.Y, color.K)
                Case colorSpace.Grayscale
                    Return String.Format(CultureInfo.InvariantCulture, "[{0:0.###}]", color.Gray)
            End Select
            Return String.Format(CultureInfo.InvariantCulture, "[{0:0.###} {1:0.###} {2:0.###}]", color.R / 255.0F, color.G / 255.0F, color.B / 255.0F)
        End Function

        Private Function GetDictionary(ByVal objectNumber As Long, ByVal colorSpace As ColorSpace) As String
            Dim x0, x1 As Single
            GetExtent(x0, x1)
            ' The colour space name is chosen the same way as ColorArray picks its component
            ' count, so /C0 and /C1 always match it.
            Dim csName As String = "/DeviceRGB"
            If colorSpace = colorSpace.CMYK Then csName = "/DeviceCMYK"
            If colorSpace = colorSpace.Grayscale Then csName = "/DeviceGray"
            Dim sb As New StringBuilder(256)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<</Type /Pattern" & vbLf & "/PatternType 2" & vbLf, objectNumber)
            ' Both y coordinates are 0, so the colour varies only along x. /Extend [true true]
            ' paints the end colours past both ends.
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Shading <</ShadingType 2 /ColorSpace {0} /Coords [{1:0.###} 0 {2:0.###} 0] /Extend [true true]" & vbLf, csName, x0, x1)
            ' A type 2 function with /N 1 interpolates linearly from C0 at 0 to C1 at 1.
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Function <</FunctionType 2 /Domain [0 1] /C0 {0} /C1 {1} /N 1>> >>" & vbLf, ColorArray(m_brush.StartColor, colorSpace), ColorArray(m_brush.EndColor, colorSpace))
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            Return sb.ToString()
        End Function

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef objectID As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then Return
            ' The base call runs before Me.objectID is read for the object header.
            MyBase.pdf4net_symbol00003(pdfStream, objectID)
            Dim cs As ColorSpace = ColorSpace.RGB
            If pdfDocument IsNot Nothing Then cs = pdfDocument.ColorSpace
            Me.writeStringToStream(pdfStream, GetDictionary(Me.objectID, cs))
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If Me.IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            ' The start position is kept so that the length of the written block can go with the
            ' object number into the cross-reference list.
            Dim start As Long = pdfStream.Position
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(GetDictionary(Me.objectID, doc.ColorSpace))
            pdfStream.Write(bytes, 0, bytes.Length)
            doc.UpdateCrossRefList(Me.objectID, pdfStream.Position - start)
        End Sub
    End Class
End Namespace
