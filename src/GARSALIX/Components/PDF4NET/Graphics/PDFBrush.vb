' A fill brush that holds a color and an overprint flag. The parameterless constructor uses white
' (255, 255, 255). The brush-copy constructor clones the source's color, or uses white when the
' source is Nothing, so the two brushes do not share the color object. The color constructor keeps
' the given object itself.
Namespace GARSALIX.Components.PDF4NET.Graphics

#Region " PDFBrush "
    ''' <summary>
    ''' Represents a brush used to fill shapes
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFBrush

        Protected _useOverprint As Boolean
        Protected _color As PDFBaseColor

        Public Sub New()
            Me.New(New PDFColor(CByte(255), CByte(255), CByte(255)))
        End Sub

        Public Sub New(ByVal brush As PDFBrush)
            ' When brush is not Nothing, its Color must be set, since Clone is called on it.
            Dim sourceColor As PDFBaseColor = If(brush IsNot Nothing, brush.Color, New PDFColor(CByte(255), CByte(255), CByte(255)))
            _color = CType(sourceColor.Clone(), PDFBaseColor)
            ' Overprint is reset to False rather than copied from the source brush.
            _useOverprint = False
        End Sub

        Public Sub New(ByVal color As PDFBaseColor)
            ' Stores the caller's object without copying, so later changes to it show in this
            ' brush.
            _color = color
        End Sub

        Public Property UseOverprint() As Boolean
            Get
                Return _useOverprint
            End Get
            Set(ByVal value As Boolean)
                _useOverprint = value
            End Set
        End Property

        Public Property Color() As PDFBaseColor
            Get
                Return _color
            End Get
            Set(ByVal value As PDFBaseColor)
                _color = value
            End Set
        End Property

    End Class
#End Region

End Namespace
