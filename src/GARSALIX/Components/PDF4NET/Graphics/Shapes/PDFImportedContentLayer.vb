Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Graphics

    ''' <summary>
    ''' Content imported from another document, placed in a rectangle of the canvas: its content
    ''' streams are drawn between SaveLayer (q, placement, clip) and SaveEnd (Q).
    ''' </summary>
    Friend Class PDFImportedContentLayer
        Inherits Shapes.PDFRectangularObject

        Private m_content As PDFImportedContent
        Private m_orientation As Single

        Friend Sub New(ByVal importedContent As PDFImportedContent)
            MyBase.New(Nothing, Nothing, 0, 0, importedContent.Width, importedContent.Height)
            m_content = importedContent
        End Sub

        ''' <summary>
        ''' The imported content drawn.
        ''' </summary>
        Friend ReadOnly Property Layer() As PDFImportedContent
            Get
                Return m_content
            End Get
        End Property

        Friend Property Orientation() As Single
            Get
                Return m_orientation
            End Get
            Set(ByVal value As Single)
                m_orientation = value
            End Set
        End Property

        ''' <summary>
        ''' q, the matrix that maps the content's media box onto the rectangle (turned by
        ''' Orientation about its top-left corner) and the clip to that box.
        ''' </summary>
        Private Function LayerPrefix() As String
            Dim lu As PDFLogicalUnitBase = ownerCanvas.LogicalUnit
            Dim box As Shapes.PDFRect = m_content.MediaBox
            Dim llx As Single = 0, lly As Single = 0
            Dim boxWidth As Single = m_content.Width
            Dim boxHeight As Single = m_content.Height
            If box IsNot Nothing Then
                llx = Math.Min(box.LLX, box.URX)
                lly = Math.Min(box.LLY, box.URY)
                boxWidth = box.Width
                boxHeight = box.Height
            End If
            Dim w As Single = lu.ToPDFUnitX(Math.Abs(Me.Width))
            Dim h As Single = lu.ToPDFUnitY(Math.Abs(Me.Height))
            Dim sx As Single = If(boxWidth = 0, 1.0F, w / boxWidth)
            Dim sy As Single = If(boxHeight = 0, 1.0F, h / boxHeight)
            Dim angle As Double = m_orientation * Math.PI / 180.0
            Dim cosA As Single = CSng(Math.Cos(angle))
            Dim sinA As Single = CSng(Math.Sin(angle))
            Dim x As Single = ownerCanvas.CurrentXAxisDirection * lu.ToPDFUnitX(Me.Left)
            Dim y As Single = ownerCanvas.CurrentYAxisDirection * lu.ToPDFUnitY(Me.Top)
            Dim sb As New StringBuilder(128)
            sb.Append("q" & vbLf)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" & vbLf, cosA, sinA, -sinA, cosA, x, y)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.######} 0 0 {1:0.######} {2:0.####} {3:0.####} cm" & vbLf, sx, sy, -llx * sx, -h - lly * sy)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} re W n" & vbLf, llx, lly, boxWidth, boxHeight)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Writes the opening part before the imported content streams.
        ''' </summary>
        Friend Sub SaveLayer(ByVal doc As PDFDocument, ByVal stream As Stream)
            writeStringToStream(stream, LayerPrefix())
        End Sub

        Friend Sub SaveLayer(ByVal stream As Stream, ByRef objID As Integer)
            writeStringToStream(stream, LayerPrefix())
        End Sub

        ''' <summary>
        ''' Writes the closing Q after the imported content streams.
        ''' </summary>
        Friend Sub SaveEnd(ByVal doc As PDFDocument, ByVal stream As Stream)
            writeStringToStream(stream, vbLf & "Q" & vbLf)
        End Sub

        Friend Sub SaveEnd(ByVal stream As Stream, ByRef objID As Integer)
            writeStringToStream(stream, vbLf & "Q" & vbLf)
        End Sub

        ''' <summary>
        ''' On a form the content is written inline: opening part, the imported operators, Q.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            writeStringToStream(stream, LayerPrefix())
            If m_content.ContentStreams IsNot Nothing Then
                For Each item As Object In m_content.ContentStreams
                    Dim content As PDFStream = TryCast(item, PDFStream)
                    If content IsNot Nothing AndAlso content.contents IsNot Nothing Then
                        stream.Write(content.contents, 0, content.contents.Length)
                        writeStringToStream(stream, vbLf)
                    End If
                Next
            End If
            writeStringToStream(stream, "Q" & vbLf)
            ownerCanvas.StrokeColorspaceName = ""
            ownerCanvas.FillColorspaceName = ""
        End Sub

    End Class

End Namespace
