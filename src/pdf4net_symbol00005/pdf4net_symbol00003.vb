Namespace pdf4net_symbol00005

    ''' <summary>
    ''' A named resource entry as the import classes set and read it: pdf4net_symbol00001 with a
    ''' string sets the name, with an object sets the object, and without argument returns the
    ''' object. The name is read through ReferenceName.
    ''' </summary>
    Friend Class pdf4net_symbol00003
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedReference

        Public Sub New()
        End Sub

        Public Sub pdf4net_symbol00001(ByVal name As String)
            Me.ReferenceName = name
        End Sub

        Public Sub pdf4net_symbol00001(ByVal value As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject)
            Me.ReferedObject = value
        End Sub

        Public Function pdf4net_symbol00001() As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
            Return Me.ReferedObject
        End Function

    End Class

End Namespace
