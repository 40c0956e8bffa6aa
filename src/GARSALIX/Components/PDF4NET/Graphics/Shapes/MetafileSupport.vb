Imports System.Collections
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Little-endian numbers of metafile records.
    ''' </summary>
    Friend NotInheritable Class BinaryData
        Private Sub New()
        End Sub

        Friend Shared Function ReadInt32(ByVal data As Byte(), ByVal offset As Integer) As Integer
            Return BitConverter.ToInt32(data, offset)
        End Function

        Friend Shared Function ReadInt16(ByVal data As Byte(), ByVal offset As Integer) As Short
            Return BitConverter.ToInt16(data, offset)
        End Function
    End Class

    ''' <summary>
    ''' The GDI world transform (XFORM): x' = x eM11 + y eM21 + eDx, y' = x eM12 + y eM22 + eDy.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Class XFORM
        Public eM11 As Single = 1
        Public eM12 As Single
        Public eM21 As Single
        Public eM22 As Single = 1
        Public eDx As Single
        Public eDy As Single

        Public Sub New()
        End Sub

        ''' <summary>
        ''' From the six elements of a System.Drawing matrix (m11, m12, m21, m22, dx, dy).
        ''' </summary>
        Public Sub New(ByVal elements As Single())
            eM11 = elements(0)
            eM12 = elements(1)
            eM21 = elements(2)
            eM22 = elements(3)
            eDx = elements(4)
            eDy = elements(5)
        End Sub
    End Class

    Partial Public NotInheritable Class PDFArc
        ''' <summary>
        ''' The Bezier curves of the arc of the ellipse in the box (x, y, width, height), as
        ''' PDFArcToPolygonAsBezier gives them.
        ''' </summary>
        Friend Shared Function GetBezierPoints(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal startAngle As Single, ByVal sweepAngle As Single) As ArrayList
            Return PDFArcToPolygonAsBezier(x, y, x + width, y + height, startAngle, sweepAngle)
        End Function
    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' The graphics state and transformation operators of the canvas: q and Q, cm, clipping by
    ''' a path, raw image data and a polypolygon object.
    ''' </summary>
    Partial Public Class PDFBasicCanvas

        ''' <summary>
        ''' The colour space of the document the canvas draws in (RGB without a document).
        ''' </summary>
        Friend ReadOnly Property ColorSpace() As Global.GARSALIX.Components.PDF4NET.ColorSpace
            Get
                If Me.Document IsNot Nothing Then Return Me.Document.ColorSpace
                Return Global.GARSALIX.Components.PDF4NET.ColorSpace.RGB
            End Get
        End Property

        ''' <summary>
        ''' Saves the graphics state (q).
        ''' </summary>
        Friend Sub SaveState()
            AddDictionarySources(New GraphicsStatePrimitive(True))
        End Sub

        ''' <summary>
        ''' Restores the graphics state saved last (Q); the pen and brush are written again with
        ''' the next graphic.
        ''' </summary>
        Friend Sub RestoreState()
            AddDictionarySources(New GraphicsStatePrimitive(False))
        End Sub

        ''' <summary>
        ''' Concatenates the matrix [m11 m12 m21 m22 dx dy] to the transformation (cm), in PDF
        ''' units.
        ''' </summary>
        Friend Sub ConcatTransform(ByVal m11 As Single, ByVal m12 As Single, ByVal m21 As Single, ByVal m22 As Single, ByVal dx As Single, ByVal dy As Single)
            Translate(m11, m12, m21, m22, dx, dy)
        End Sub

        ''' <summary>
        ''' Concatenates a matrix to the transformation (a b c d e f cm).
        ''' </summary>
        Friend Sub Matrix(ByVal a As Single, ByVal b As Single, ByVal c As Single, ByVal d As Single, ByVal e As Single, ByVal f As Single)
            Translate(a, b, c, d, e, f)
        End Sub

        Friend Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single)
            Translate(1, 0, 0, 1, dx, dy)
        End Sub

        Friend Sub ScaleTransform(ByVal sx As Single, ByVal sy As Single)
            Translate(sx, 0, 0, sy, 0, 0)
        End Sub

        ''' <summary>
        ''' Rotates the transformation by angle degrees (counterclockwise).
        ''' </summary>
        Friend Sub RotateTransform(ByVal angle As Single)
            Dim r As Double = angle * Math.PI / 180.0
            Dim c As Single = CSng(Math.Cos(r))
            Dim s As Single = CSng(Math.Sin(r))
            Translate(c, s, -s, c, 0, 0)
        End Sub

        ''' <summary>
        ''' Clips the following graphics by the graphic (W n); with saveState a q is written first,
        ''' which RestoreState ends.
        ''' </summary>
        Friend Sub SetClipPath(ByVal clipGraphic As PDFGraphic, ByVal saveState As Boolean)
            Dim clip As New PDFClippingRegion(clipGraphic)
            clip.WriteQ = saveState
            AddDictionarySources(clip)
        End Sub

        ''' <summary>
        ''' Draws raw image data: pixelWidth x pixelHeight pixels of 8-bit RGB, rows from the top
        ''' (jpeg True: the data is a JPEG file), in the box (left, top, width, height).
        ''' </summary>
        Friend Sub DrawImageData(ByVal data As Byte(), ByVal jpeg As Boolean, ByVal pixelWidth As Integer, ByVal pixelHeight As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio)
            ' Slot 1 of PDFImage holds raw RGB samples, slot 0 JPEG data (see createImageDefinition).
            Dim image As New PDFImage(data, If(jpeg, 0, 1), pixelWidth, pixelHeight, 24, left, top, width, height, orientation)
            image.KeepAspectRatio = keepAspectRatio
            AddDictionarySources(image)
        End Sub

        Public Sub DrawPolyPolygon(ByVal polyPolygon As PDFPolyPolygon)
            If polyPolygon Is Nothing Then Return
            AddDictionarySources(polyPolygon)
        End Sub

    End Class

    ''' <summary>
    ''' q (save) or Q (restore) in the content; after a restore the canvas writes the pen and
    ''' brush settings again.
    ''' </summary>
    Friend Class GraphicsStatePrimitive
        Inherits PDFGraphic

        Private ReadOnly m_save As Boolean

        Friend Sub New(ByVal save As Boolean)
            m_save = save
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef index As Integer)
            If m_save Then
                writeStringToStream(stream, "q" & vbLf)
                Return
            End If
            writeStringToStream(stream, "Q" & vbLf)
            Dim canvas As PDFBasicCanvas = Me.Canvas
            If canvas IsNot Nothing Then
                ' The state before q is back: what the canvas recorded must be written again.
                canvas.DefaultPen = New PDFPen(New PDFColor(CByte(255), CByte(255), CByte(255)), 99.0F)
                canvas.DefaultBrush = New PDFBrush(New PDFColor(CByte(41), CByte(254), CByte(111)))
                canvas.StrokeColorspaceName = ""
                canvas.FillColorspaceName = ""
            End If
        End Sub
    End Class

End Namespace
