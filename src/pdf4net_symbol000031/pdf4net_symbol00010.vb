Namespace pdf4net_symbol000031
    ''' <summary>
    ''' An imported color space (a name or an array, with the objects it refers to), as the import
    ''' classes name it.
    ''' </summary>
    Friend Class pdf4net_symbol00010
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedColorSpace

        Friend Sub New()
        End Sub
    End Class
End Namespace
