' Holds one configuration entry: the folder to scan, the PDF to merge into, whether merged sources
' are deleted, and a size figure, each exposed through a property over a private field with a
' default.
Namespace pdfMerger
Public Class WatchFolder

    Private mySourceFolderPath As String = ""
    Property SourceFolderPath() As String
        Get
            Return mySourceFolderPath
        End Get
        Set(ByVal Value As String)
            mySourceFolderPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to deleting sources, which applies to configuration lines without a fourth field.
    ''' </summary>
    Private mySourceFileDelete As Boolean = True
    Property SourceFileDelete() As Boolean
        Get
            Return mySourceFileDelete
        End Get
        Set(ByVal Value As Boolean)
            mySourceFileDelete = Value
        End Set
    End Property

    Private myDestFileName As String = ""
    Property DestFileName() As String
        Get
            Return myDestFileName
        End Get
        Set(ByVal Value As String)
            myDestFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' 5 × 1024 × 1024 gives 5,242,880, kept unless a third configuration field is present.
    ''' </summary>
    Private myDestFileMaxSize As Integer = 1024 * 1024 * 5
    Property DestFileMaxSize() As Integer
        Get
            Return myDestFileMaxSize
        End Get
        Set(ByVal Value As Integer)
            myDestFileMaxSize = Value
        End Set
    End Property

End Class
End Namespace
