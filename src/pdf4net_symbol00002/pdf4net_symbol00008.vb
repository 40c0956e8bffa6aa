Namespace pdf4net_symbol00002
    ''' <summary>
    ''' The /Usage dictionary of an imported optional content group, copied with what it uses.
    ''' </summary>
    Friend Class pdf4net_symbol00008
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedStream

        Friend Sub New()
        End Sub
    End Class
End Namespace
