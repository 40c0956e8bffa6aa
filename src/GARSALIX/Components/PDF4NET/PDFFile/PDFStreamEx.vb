Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' A stream as imported content keeps it: the data as stored (Contents) and the names of
    ''' its filters (Filter, "" for none).
    ''' </summary>
    Friend Class PDFStreamEx
        Inherits PDFImportedStream

        Friend Sub New()
        End Sub

    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items

    ''' <summary>
    ''' A resource entry as imported content reads it: ReferenceName is the name ("/F1"),
    ''' ReferedObject the copied object.
    ''' </summary>
    Friend Class PDFNameObject
        Inherits PDFImportedReference

        Friend Sub New(ByVal name As String, ByVal value As PDFImportedObject)
            MyBase.New(name, value)
        End Sub

    End Class

End Namespace
