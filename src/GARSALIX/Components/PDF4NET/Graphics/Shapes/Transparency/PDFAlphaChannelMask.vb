' Provides an image mask whose three constructors pass a file name, stream or image straight to
' PDFImageMask and add no state of their own.
Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFAlphaChannelMask
    Inherits PDFImageMask

    Public Sub New(ByVal fileName As String)
        MyBase.New(fileName)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream)
        MyBase.New(stream)
    End Sub
    Public Sub New(ByVal image As Drawing.Image)
        MyBase.New(image)
    End Sub

End Class

End Namespace
