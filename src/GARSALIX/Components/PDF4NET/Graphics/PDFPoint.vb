Namespace GARSALIX.Components.PDF4NET.Graphics

#Region " PDFPoint "
    ''' <summary>
    ''' Represents a point in the coordinate system of the canvas
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPoint

        Private _x As Single
        Private _y As Single

        ''' <summary>
        ''' Leaves the point at (0, 0), since Single fields start at zero.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Single, ByVal y As Single)
            _x = x
            _y = y
        End Sub

        ''' <summary>
        ''' Copies X and Y out of the PointF; because PointF is a structure, later changes to it do
        ''' not reach this point.
        ''' </summary>
        Public Sub New(ByVal point As PointF)
            Me.New(point.X, point.Y)
        End Sub

        Public Property X() As Single
            Get
                Return _x
            End Get
            Set(ByVal value As Single)
                _x = value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return _y
            End Get
            Set(ByVal value As Single)
                _y = value
            End Set
        End Property

    End Class
#End Region

End Namespace
