' Merges the PDF files found in configured source folders into one growing destination PDF per
' folder. The folder list is read from a text file beside the executable. Main first fills the
' shared folder dictionary through GetFoldersList. Only when that dictionary has entries does
' ProcessMerging walk each folder and pass the PDFs it finds to MergeFiles. MergeFiles creates a
' one-page destination if none exists, merges into a temporary file, deletes or renames the
' sources and then swaps the temporary file in. Every step reports through WriteLog.
Imports System.IO

Namespace pdfMerger
Module Module1

    Dim myLogfile As String = ""
    Dim myFoldersListFile As String = My.Application.Info.DirectoryPath & "\pdfMergerWatchlist.txt"
    ''' <summary>
    ''' Keyed by the source folder text exactly as read from the configuration line, so when a
    ''' source folder appears on several lines only the first line is used.
    ''' </summary>
    Dim myFoldersList As New Dictionary(Of String, WatchFolder)

    Sub Main()

        myLogfile = My.Application.Info.DirectoryPath & "\pdfMerger.log"

        Call GetFoldersList()

        If myFoldersList.Count > 0 Then
            Call ProcessMerging()
        Else
            Call WriteLog("Die Konfigurationsdatei ""pdfMergerWatchlist.txt"" wurde nicht gefunden oder enthält keine gültigen Einträge!")
        End If

    End Sub

    Private Sub ProcessMerging()

        Dim myMergedFilesCount As Integer = 0
        Call WriteLog(vbCrLf)
        Call WriteLog("Merging gestartet, definierte Ordner werden durchsucht...")

        For Each myWatchFolder As WatchFolder In myFoldersList.Values

            Dim myFiles() As String = Directory.GetFiles(myWatchFolder.SourceFolderPath, "*.pdf")
            ' Removes the destination from the list when it sits inside the watched folder, so the
            ' merged file is never merged into itself; the comparison ignores case.
            myFiles = Array.FindAll(myFiles, Function(myFile As String) Not String.Equals(myFile, myWatchFolder.DestFileName, StringComparison.OrdinalIgnoreCase))

            If myFiles.Length > 0 Then
                If MergeFiles(myFiles, myWatchFolder) Then
                    Call WriteLog("Merging " & myWatchFolder.DestFileName & " (" & myFiles.Length & ") done...")
                    ' Counts source files only, not folders and not the destination.
                    myMergedFilesCount = myMergedFilesCount + myFiles.Length
                End If
            End If

        Next

        Call WriteLog("Merging beendet, " & myMergedFilesCount & " Dateien verarbeitet.")

    End Sub

    Private Function MergeFiles(ByVal SourceFiles() As String, ByVal FileWatchFolder As WatchFolder) As Boolean

        MergeFiles = False

        ' A missing destination is first created as a blank one-page document, so the merge below
        ' always has a file to start from and the result begins with that blank page.
        If File.Exists(FileWatchFolder.DestFileName) = False Then
            If Directory.Exists(Path.GetDirectoryName(FileWatchFolder.DestFileName)) Then
                Try
                    CreateNewDocumentFromScratch(FileWatchFolder.DestFileName)
                Catch ex As Exception
                    Call WriteLog("Fehler beim Erstellen der neuen Pdf-Datei " & FileWatchFolder.DestFileName & " / " & ex.Message)
                End Try
            End If
        End If

        If File.Exists(FileWatchFolder.DestFileName) Then

            ' For C:\out\all.pdf the merge target becomes C:\out\all_<ticks>.pdf in the same
            ' folder.
            Dim myTempFile As String = Path.GetDirectoryName(FileWatchFolder.DestFileName) & "\" & Path.GetFileNameWithoutExtension(FileWatchFolder.DestFileName) & "_" & DateTime.Now.Ticks & Path.GetExtension(FileWatchFolder.DestFileName)
            ' The destination comes first, so pages that are already merged stay in front and the
            ' new sources are appended in the order Directory.GetFiles returned them.
            Dim myFileNameList() As String = (FileWatchFolder.DestFileName & "|" & Join(SourceFiles, "|")).Split("|"c)

            Try
                GARSALIX.Components.PDF4NET.PDFFile.PDFFile.MergeFiles(myTempFile, myFileNameList)

                ' Sources are touched only after the merge call returned. Kept files get the .pd0
                ' extension so the next *.pdf search skips them, and a name clash adds ticks:
                ' scan.pdf becomes scan.pd0 or scan_<ticks>.pd0.
                For Each mySourceFile As String In SourceFiles
                    If FileWatchFolder.SourceFileDelete Then
                        File.Delete(mySourceFile)
                    Else
                        Dim myKeptFile As String = Path.ChangeExtension(mySourceFile, ".pd0")
                        If File.Exists(myKeptFile) Then myKeptFile = Path.ChangeExtension(mySourceFile, Nothing) & "_" & DateTime.Now.Ticks & ".pd0"
                        File.Move(mySourceFile, myKeptFile)
                    End If
                Next

                ' The old destination is replaced only here, so an exception before this line
                ' leaves it unchanged and the method returns False.
                File.Delete(FileWatchFolder.DestFileName)
                File.Move(myTempFile, FileWatchFolder.DestFileName)
                MergeFiles = True

            Catch ex As Exception
                Call WriteLog("Fehler beim Merging -> " & FileWatchFolder.DestFileName & " / " & ex.Message)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Saves a document holding a single empty A4 page with fixed document information; Dispose
    ''' runs even when saving fails, and the exception still reaches the caller.
    ''' </summary>
    Public Sub CreateNewDocumentFromScratch(ByVal FileName As String)

        With New GARSALIX.Components.PDF4NET.PDFDocument

            With .DocumentInformation
                .Author = "contoso.example"
                .Creator = "contoso.example"
                .Title = "pdfMerger"
                .Subject = .Title
            End With

            Dim myPage As New GARSALIX.Components.PDF4NET.PDFPage
            .Pages.Add(myPage)
            myPage.Size = GARSALIX.Components.PDF4NET.PageSize.A4

            Try
                Call .SaveToFile(FileName)
            Finally
                Call .Dispose()
            End Try

        End With

    End Sub

    ''' <summary>
    ''' Each non-empty line not starting with # is split on commas after semicolons and tabs are
    ''' turned into commas. The fields are source folder, destination file, an optional size and an
    ''' optional delete flag. Only a fourth field of 1 deletes sources, any other value keeps them,
    ''' and a line without a fourth field keeps the WatchFolder default.
    ''' </summary>
    Private Sub GetFoldersList()

        If File.Exists(myFoldersListFile) Then
            Dim myFoldersListLines As String() = File.ReadAllLines(myFoldersListFile)

            If myFoldersListLines.Length > 0 Then
                For Each myLine As String In myFoldersListLines
                    If myLine.Length > 0 And Not myLine.StartsWith("#") Then
                        Dim myLineSplit() As String = myLine.Replace(";", ",").Replace(vbTab, ",").Split(","c)
                        If (myLineSplit.Length >= 2) And Not (myFoldersList.ContainsKey(myLineSplit(0))) Then
                            Dim myNewWatchFolder As New WatchFolder
                            With myNewWatchFolder
                                .SourceFolderPath = myLineSplit(0).Trim
                                .DestFileName = myLineSplit(1).Trim
                                ' Val reads the leading number and yields 0 for text, so a
                                ' non-numeric size becomes 0.
                                If myLineSplit.Length >= 3 Then .DestFileMaxSize = CInt(Val(myLineSplit(2)))
                                If myLineSplit.Length >= 4 Then .SourceFileDelete = CBool(Val(myLineSplit(3)) = 1)
                                ' Entries whose source folder or destination folder does not exist
                                ' are dropped without a log message.
                                If (Directory.Exists(.SourceFolderPath) And Directory.Exists(Path.GetDirectoryName(.DestFileName))) Then
                                    myFoldersList.Add(myLineSplit(0), myNewWatchFolder)
                                End If
                            End With
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Console output always happens, while errors writing the log file are swallowed so logging
    ''' cannot stop a run.
    ''' </summary>
    Private Sub WriteLog(ByVal LoggingText As String)

        Console.WriteLine(LoggingText)

        Try
            Dim myLoggingStream As StreamWriter = File.AppendText(myLogfile)
            ' A bare line break is written without a timestamp, giving separator lines before each
            ' run's entries.
            If LoggingText = vbCrLf Then
                myLoggingStream.WriteLine("{0} {1}", "", LoggingText)
            Else
                myLoggingStream.WriteLine("{0} {1}", DateTime.Now, LoggingText)
            End If
            myLoggingStream.Flush()
            myLoggingStream.Close()
        Catch ex As Exception
        End Try

    End Sub

End Module
End Namespace
