' Defines an ApplicationException subtype that carries only a message.
Namespace pdf4net_symbol000031
Class PdfLibraryException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
End Namespace
