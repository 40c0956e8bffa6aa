' Places imported page content inside a rectangle on a canvas by writing PDF content-stream
' operators around it. WriteBeginContent ends the saved graphics state, opens a new one, turns
' Left, Top and Angle into a translation and rotation, clips to the Width by Height box, then
' scales and shifts the content's clip area onto that box according to the content's Rotate value.
' WriteEndContent ends that state, opens another and reapplies a page-level shift or rotation.
' Both begin with Q, so a graphics state must already be saved when each is called.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace PDFImport

    Friend NotInheritable Class PDFImportedContentShape
        Inherits PDFRectangularObject

        Private m_importedContent As PDFImportedContent
        Private m_angle As Single

        Public Sub New(ByVal importedContent As PDFImportedContent)
            m_angle = 0
            m_importedContent = importedContent
        End Sub

        Friend Property ImportedContent() As PDFImportedContent
            Get
                Return m_importedContent
            End Get
            Set(ByVal value As PDFImportedContent)
                m_importedContent = value
            End Set
        End Property

        ''' <summary>
        ''' Hides the inherited Brush inside this class: reads return Nothing and assignments are
        ''' dropped.
        ''' </summary>
        Private Shadows Property Brush() As PDFBrush
            Get
                Return Nothing
            End Get
            Set(ByVal value As PDFBrush)
            End Set
        End Property

        Public Property Angle() As Single
            Get
                Return m_angle
            End Get
            Set(ByVal value As Single)
                m_angle = value
            End Set
        End Property

        ''' <summary>
        ''' Writes nothing; this shape's operators come from WriteBeginContent and WriteEndContent.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectId As Integer)
        End Sub

        ''' <summary>
        ''' Forwards to the overload below with Nothing as the document.
        ''' </summary>
        Friend Sub WriteBeginContent(ByVal outputStream As Stream, ByRef objectId As Integer)
            WriteBeginContent(Nothing, outputStream)
        End Sub

        Friend Sub WriteEndContent(ByVal outputStream As Stream, ByRef objectId As Integer)
            WriteEndContent(Nothing, outputStream)
        End Sub

        Friend Sub WriteBeginContent(ByVal document As PDFDocument, ByVal outputStream As Stream)
            ' Negative sizes are made positive and stored back, so the clip rectangle and scales
            ' below are positive; e.g. a Width of -200 becomes 200.
            Width = Math.Abs(Width)
            Height = Math.Abs(Height)
            Dim sinAngle As Single = CSng(Math.Sin(Angle * Math.PI / 180.0))
            Dim cosAngle As Single = CSng(Math.Cos(Angle * Math.PI / 180.0))
            Dim sb As New StringBuilder(64)
            ' Places the box's top-left corner at (Left, Top) measured down from the page top.
            ' With Angle 0 and values already in PDF units, a page height of 792, Top 100 and
            ' Height 200 give translateY = 792 - 200 - 100 = 492, the bottom edge, and translateX
            ' = Left.
            Dim translateX As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Left) + Height * sinAngle
            Dim translateY As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(ownerCanvas.Page.Height) - Height * cosAngle - ownerCanvas.LogicalUnit.ToPDFUnitY(Top)
            ' Q restores the state saved before this call and q saves a fresh one, so everything
            ' set below lives in a state that WriteEndContent's Q discards.
            sb.Append("Q" & vbLf & "q" & vbLf)
            Dim importedPage As PDFImportedPage = TryCast(ownerCanvas.Page, PDFImportedPage)
            If importedPage IsNot Nothing Then
                ' On an imported page turned 90 degrees, a counter-clockwise quarter turn and a
                ' shift by the page height are concatenated before the box placement; -90 or 270
                ' uses a shift by the page width and a clockwise quarter turn.
                If importedPage.RotationDegree = 90 Then
                    sb.Append("0 1 -1 0 0 0 cm" & vbLf)
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, -ownerCanvas.LogicalUnit.ToPDFUnitY(ownerCanvas.Page.Height))
                End If
                If importedPage.RotationDegree = -90 OrElse importedPage.RotationDegree = 270 Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, ownerCanvas.Page.LogicalUnit.ToPDFUnitY(importedPage.Width))
                    ' A lone CR is also a valid end-of-line in a PDF content stream.
                    sb.Append("0 -1 1 0 0 0 cm" & vbCr)
                End If
            End If
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, translateX, translateY)
            ' Matrix [cos sin -sin cos 0 0] turns the following drawing counter-clockwise by Angle
            ' degrees about the translated origin.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cosAngle, sinAngle, -sinAngle, cosAngle)
            ' Clips to the box from 0,0 to Width,Height in the rotated frame; n ends the path
            ' without painting it.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "0 0 {0:0.####} {1:0.####} re" & vbLf & "h W n" & vbLf, Width, Height)
            ' Maps the content's clip area onto the box; e.g. Width 200 over ClipWidth 400 gives
            ' 0.5.
            Dim scaleX As Single = Width / m_importedContent.ClipWidth
            Dim scaleY As Single = Height / m_importedContent.ClipHeight
            Dim offsetX As Single = 0
            Dim bottom As Single = 0
            Dim offsetY As Single = 0
            ' For unrotated content, the offsets move the clip area's bottom-left corner, in
            ' media-box coordinates, to the origin. Without a MediaBox both offsets stay 0.
            If m_importedContent.Rotate = 0 AndAlso m_importedContent.MediaBox IsNot Nothing Then
                offsetX = -(m_importedContent.ClipLeft + m_importedContent.MediaBox.LLX) * scaleX
                ' ClipTop counts down from the top, so the bottom is measured up: 792 - 100 - 200
                ' = 492, giving offsetY -492 with LLY 0 and scaleY 1.
                bottom = m_importedContent.Height - m_importedContent.ClipTop - m_importedContent.ClipHeight
                offsetY = -(bottom + m_importedContent.MediaBox.LLY) * scaleY
            End If
            ' A quarter-turned clip area swaps width and height, so the scales swap, ClipTop and
            ' ClipLeft feed the x and y offsets, and a shift by the scaled clip height plus a
            ' clockwise quarter turn are added.
            If m_importedContent.Rotate = 90 OrElse m_importedContent.Rotate = -270 Then
                Dim swap As Single = scaleX
                scaleX = scaleY
                scaleY = swap
                offsetX = -(m_importedContent.ClipTop + m_importedContent.MediaBox.LLX) * scaleX
                offsetY = -(m_importedContent.ClipLeft + m_importedContent.MediaBox.LLY) * scaleY
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, m_importedContent.ClipHeight * scaleX)
                sb.Append("0 -1 1 0 0 0 cm" & vbLf)
            End If
            ' A half turn shifts by the scaled clip width and height, then flips both axes with
            ' [-1 0 0 -1].
            If m_importedContent.Rotate = 180 OrElse m_importedContent.Rotate = -180 Then
                offsetX = -(m_importedContent.ClipLeft + m_importedContent.MediaBox.LLX) * scaleX
                bottom = m_importedContent.Height - m_importedContent.ClipHeight - m_importedContent.ClipTop
                offsetY = -(bottom + m_importedContent.MediaBox.LLY) * scaleY
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, m_importedContent.ClipWidth * scaleX, m_importedContent.ClipHeight * scaleY)
                sb.Append("-1 0 0 -1 0 0 cm" & vbLf)
            End If
            ' Mirrors the 90-degree case: the scales swap, the shift is along x by ClipWidth times
            ' the swapped scaleY, and the quarter turn is counter-clockwise.
            If m_importedContent.Rotate = 270 OrElse m_importedContent.Rotate = -90 Then
                Dim swap As Single = scaleX
                scaleX = scaleY
                scaleY = swap
                offsetX = -(m_importedContent.ClipTop + m_importedContent.MediaBox.LLX) * scaleX
                offsetY = -(m_importedContent.ClipLeft + m_importedContent.MediaBox.LLY) * scaleY
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, m_importedContent.ClipWidth * scaleY)
                sb.Append("0 1 -1 0 0 0 cm" & vbLf)
            End If
            ' Each cm premultiplies the current matrix, so content points are scaled first and
            ' then shifted. Rotate values that match no case above leave the scales unswapped and
            ' both offsets 0.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, offsetX, offsetY)
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} 0 0 {1:0.####} 0 0 cm" & vbLf, scaleX, scaleY)
            WriteObjectToStream(outputStream, sb)
        End Sub

        Friend Sub WriteEndContent(ByVal document As PDFDocument, ByVal outputStream As Stream)
            Dim sb As New StringBuilder()
            ' The leading LF keeps Q apart from the last token written before it. Q drops the clip
            ' and matrices set in WriteBeginContent, and q saves a new state.
            sb.Append(vbLf & "Q" & vbLf & "q" & vbLf)
            If TypeOf ownerCanvas.Page Is PDFImportedPage Then
                Dim importedPage As PDFImportedPage = DirectCast(ownerCanvas.Page, PDFImportedPage)
                ' An imported page at 0 degrees gets a shift of MediaBox.LLY plus the page height.
                ' At 90 it gets a counter-clockwise quarter turn, and at -90 or 270 a shift and a
                ' clockwise quarter turn. Any other turn adds nothing.
                If importedPage.RotationDegree = 0 Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, importedPage.MediaBox.LLY + ownerCanvas.Page.LogicalUnit.ToPDFUnitY(importedPage.Height))
                End If
                If importedPage.RotationDegree = 90 Then
                    sb.Append("0 1 -1 0 0 0 cm" & vbLf)
                End If
                If importedPage.RotationDegree = -90 OrElse importedPage.RotationDegree = 270 Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, ownerCanvas.Page.LogicalUnit.ToPDFUnitY(importedPage.Height), ownerCanvas.Page.LogicalUnit.ToPDFUnitY(importedPage.Width))
                    sb.Append("0 -1 1 0 0 0 cm" & vbCr)
                End If
            Else
                ' Any other page gets a shift up by its height in PDF units.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.0000} cm" & vbLf, ownerCanvas.Page.LogicalUnit.ToPDFUnitY(ownerCanvas.Page.Height))
            End If
            WriteObjectToStream(outputStream, sb)
        End Sub

    End Class

End Namespace
