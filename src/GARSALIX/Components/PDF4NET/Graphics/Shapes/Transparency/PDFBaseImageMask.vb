' Declares an abstract base for mask types on top of PDFBaseObject, with no members.
Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
<System.Runtime.InteropServices.ComVisible(True)> _
Public MustInherit Class PDFBaseImageMask
    Inherits PDFBaseObject

    Public Sub New()

    End Sub

End Class

End Namespace
