' Serves as the abstract base for colors tied to a PDFColorSpace. The constructor stores the
' space. Public code reads it through ColorSpace, and Friend code can replace it through
' InnerColorSpace. Subclasses override FillColorCommand and StrokeColorCommand, which return an
' empty string here.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

#Region " PDFExtendedColor "
    ''' <summary>
    ''' Base class for colors defined in a color space
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class PDFExtendedColor
        Inherits PDFBaseColor

        ''' <summary>
        ''' Backing field for both properties, so a value set through InnerColorSpace is what
        ''' ColorSpace returns.
        ''' </summary>
        Protected _colorSpace As PDFColorSpace

        Public Sub New(ByVal colorSpace As PDFColorSpace)
            _colorSpace = colorSpace
        End Sub

        Friend Property InnerColorSpace() As PDFColorSpace
            Get
                Return _colorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                _colorSpace = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the color space of this color
        ''' </summary>
        Public ReadOnly Property ColorSpace() As PDFColorSpace
            Get
                Return _colorSpace
            End Get
        End Property

        Friend Overridable Function FillColorCommand() As String
            ' By default no fill or stroke command is produced; a subclass must override these
            ' methods to emit one.
            Return ""
        End Function

        Friend Overridable Function StrokeColorCommand() As String
            Return ""
        End Function

    End Class
#End Region

End Namespace
