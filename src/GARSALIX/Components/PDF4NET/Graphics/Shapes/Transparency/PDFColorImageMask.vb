' Holds a start and an end PDFColor as a color mask. The parameterless constructor sets both to
' (255, 255, 255), and the other takes them from its arguments without checks.
Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
<System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class PDFColorImageMask
    Inherits PDFBaseImageMask
    Private maskStartColor As PDFColor
    Private maskEndColor As PDFColor
    Public Sub New()
        ' Each default is its own instance, so the two start out equal without being the same
        ' object.
        Me.maskStartColor = New PDFColor(255, 255, 255)
        Me.maskEndColor = New PDFColor(255, 255, 255)
    End Sub
    Public Sub New(ByVal startColor As PDFColor, ByVal endColor As PDFColor)
        Me.maskStartColor = startColor
        Me.maskEndColor = endColor
    End Sub
    Public Property StartColor() As PDFColor
        Get
            Return maskStartColor
        End Get
        Set(ByVal Value As PDFColor)
            maskStartColor = Value
        End Set
    End Property
    Public Property EndColor() As PDFColor
        Get
            Return maskEndColor
        End Get
        Set(ByVal Value As PDFColor)
            maskEndColor = Value
        End Set
    End Property
End Class

End Namespace
