Namespace pdf4net_symbol00004
    ''' <summary>
    ''' An imported XObject (image or form), as the import classes name it.
    ''' </summary>
    Friend Class pdf4net_symbol00007
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFXObjectStream

        Friend Sub New()
        End Sub
    End Class
End Namespace
