Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Base class of the units in which drawing coordinates are given; converts them to PDF
    ''' points (1/72 inch).
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class PDFLogicalUnitBase

        Public MustOverride Function ToPDFUnitX(ByVal value As Single) As Single
        Public MustOverride Function ToPDFUnitY(ByVal value As Single) As Single

    End Class

    ''' <summary>
    ''' The PDF point unit: coordinates are written as they are given.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFPointLogicalUnit
        Inherits PDFLogicalUnitBase

        Public Overrides Function ToPDFUnitX(ByVal value As Single) As Single
            Return value
        End Function

        Public Overrides Function ToPDFUnitY(ByVal value As Single) As Single
            Return value
        End Function

    End Class

End Namespace
