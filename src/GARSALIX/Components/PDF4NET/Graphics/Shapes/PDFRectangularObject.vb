Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Base class of the shapes placed in a rectangle: the first point is the top-left corner
    ''' and the second point the corner opposite to it.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRectangularObject
        Inherits PDFGraphic

        Public Sub New()
            MyBase.New()
            Me.mPointsCount = 2
            Me.pointsList = New PDFPoint() {New PDFPoint(0, 0), New PDFPoint(0, 0)}
        End Sub

        Public Sub New(ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            Me.New()
            Me.Pen = pen
            Me.Brush = brush
            Me.pointsList(0).X = left
            Me.pointsList(0).Y = top
            Me.pointsList(1).X = left + width
            Me.pointsList(1).Y = top + height
        End Sub

        ''' <summary>
        ''' Gets or sets the x coordinate of the left side; the width is kept.
        ''' </summary>
        Public Property Left() As Single
            Get
                Return pointsList(0).X
            End Get
            Set(ByVal value As Single)
                Dim w As Single = Me.Width
                pointsList(0).X = value
                pointsList(1).X = value + w
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the y coordinate of the top side; the height is kept.
        ''' </summary>
        Public Property Top() As Single
            Get
                Return pointsList(0).Y
            End Get
            Set(ByVal value As Single)
                Dim h As Single = Me.Height
                pointsList(0).Y = value
                pointsList(1).Y = value + h
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return pointsList(1).X - pointsList(0).X
            End Get
            Set(ByVal value As Single)
                pointsList(1).X = pointsList(0).X + value
            End Set
        End Property

        Public Property Height() As Single
            Get
                Return pointsList(1).Y - pointsList(0).Y
            End Get
            Set(ByVal value As Single)
                pointsList(1).Y = pointsList(0).Y + value
            End Set
        End Property

    End Class

End Namespace
