Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' represents a horizontal gradient brush used to fill text
    ''' </summary>
    <ComVisible(True)> Public Class PDFHorizontalGradientBrush
        Inherits PDFGradientBrush

        ''' <summary>
        ''' default horizontal gradient brush constructor
        ''' </summary>
        Public Sub New()
            ' The base constructor builds the pattern from this instance, so the pattern receives
            ' the horizontal brush.
            MyBase.New()
        End Sub
    End Class
End Namespace
