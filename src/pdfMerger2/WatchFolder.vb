' Holds one watch folder's settings: name, source folder, whether source files are deleted,
' destination file name, and a size limit defaulting to 10.
Namespace pdfMerger2
Public Class WatchFolder
	Public Property Name As String = ""
	Public Property Description As String = ""
	Public Property SourceFolderPath As String = ""
	Public Property SourceFileDelete As Boolean = True
	Public Property DestFileName As String = ""
	Public Property DestFileMaxSize As Integer = 10

#Region "Constructors"
	Public Sub New()

	End Sub
#End Region

End Class
End Namespace
