Namespace pdf4net_symbol00009
    ''' <summary>
    ''' An imported shading, as the import classes name it.
    ''' </summary>
    Friend Class pdf4net_symbol00010
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFShading

        Friend Sub New()
        End Sub
    End Class
End Namespace
