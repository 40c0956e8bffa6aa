' Keeps a list of source folders, each tied to an archive PDF, saves that list to a pipe-separated
' file beside the executable, and merges the PDFs found in a chosen folder into its archive. On
' load, the saved list is read into a dictionary keyed by source folder path, and each entry's
' name is added to the list box in the same order, so list box index i and ElementAt(i) always
' refer to the same entry. When the selection changes, the edit fields are saved into the
' previously selected entry and then filled from the new one. Starting a merge saves the selected
' entry, merges through MergeFiles, and reloads the entry to refresh counts and button states.
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports GARSALIX.Components.PDF4NET

Namespace pdfMerger2
Public Class Form1

#Region "Properties"
    ''' <summary>
    ''' Set in Init to pdfMerger.log in the application folder; WriteLog appends to it.
    ''' </summary>
    Dim myLogfile As String = ""
    ''' <summary>
    ''' Each non-comment line holds six fields: source path, archive file, max size, delete flag,
    ''' name and description.
    ''' </summary>
    Dim myFoldersListFile As String = My.Application.Info.DirectoryPath & "\pdfMergerFoldersList.cfg"
    ''' <summary>
    ''' Keyed by source folder path, so each folder can have only one archive entry; its enumeration
    ''' order must match the list box item order.
    ''' </summary>
    Dim myFoldersList As New Dictionary(Of String, WatchFolder)
    ''' <summary>
    ''' The entry whose edit fields are on screen; -1 means no entry's values need to be saved
    ''' before the selection changes.
    ''' </summary>
    Dim myLBFoldersLastSelectedIndex As Int32 = -1
#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

#Region "Init"
    ''' <summary>
    ''' Sets the starting button states, since nothing is selected yet, and then fills the list from
    ''' the configuration file.
    ''' </summary>
    Private Sub Init()

        myLogfile = My.Application.Info.DirectoryPath & "\pdfMerger.log"

        btnFolderAdd.Enabled = True
        btnFolderRemove.Enabled = False

        btnMergeDestination.Enabled = False

        btnPdf.Visible = False
        btnPdf.Enabled = False

        btnProcessStart.Enabled = False

        ConfigurationGetItems()

    End Sub
#End Region

#Region "btnOrdnerliste Actions (add/remove.. folder)"
    Private Sub btnFolderAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolderAdd.Click

        ' The dialog opens in the folder picked last time if it still exists, otherwise in the
        ' application folder.
        With Me.FolderBrowserDialog1
            .ShowNewFolderButton = False
            .SelectedPath = My.Application.Info.DirectoryPath
            If lblAddItemLastSelectedFolder.Text.Length > 0 Then
                If IO.Directory.Exists(lblAddItemLastSelectedFolder.Text) Then
                    .SelectedPath = lblAddItemLastSelectedFolder.Text
                End If
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim mySelectedPath As String = .SelectedPath
                ' ConfigurationCreateNewItem takes the path ByRef and blanks it for a duplicate
                ' folder, so the Length check below selects the new item only when one was really
                ' added.
                ConfigurationCreateNewItem(mySelectedPath)
                If mySelectedPath.Length > 0 Then
                    lbFolders.SelectedIndex = lbFolders.Items.Count - 1
                End If
                lblAddItemLastSelectedFolder.Text = mySelectedPath
            End If
        End With

    End Sub

    Private Sub btnFolderRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolderRemove.Click

        ' The tracked index is reset before the item is removed, because RemoveAt raises
        ' SelectedIndexChanged, and saving into that index would write the edit fields over
        ' whichever entry now occupies it in the already shrunk dictionary.
        Dim mySelectedIndex As Int32 = Me.lbFolders.SelectedIndex
        ConfigurationRemoveItem(mySelectedIndex)
        myLBFoldersLastSelectedIndex = -1
        lbFolders.Items.RemoveAt(mySelectedIndex)
        ' After a removal the selection moves to the item above; if the first item was removed,
        ' the fields are cleared and the new first item, if any, is selected.
        If mySelectedIndex > 0 Then
            lbFolders.SelectedIndex = mySelectedIndex - 1
        Else
            ClearInputArea()
            If lbFolders.Items.Count > 0 Then
                lbFolders.SelectedIndex = 0
            End If
        End If

    End Sub
#End Region

#Region "lbOrdnerliste Actions (selection of folders in list changed)"
    Private Sub lbFolders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFolders.SelectedIndexChanged

        ' The edits of the entry being left are stored and written to file before the new entry's
        ' values replace the edit fields.
        If myLBFoldersLastSelectedIndex >= 0 Then
            ConfigurationSaveItem(myLBFoldersLastSelectedIndex)
        End If

        myLBFoldersLastSelectedIndex = lbFolders.SelectedIndex

        ' A negative SelectedIndex means nothing is selected, and the Remove and destination
        ' buttons stay as they were.
        If myLBFoldersLastSelectedIndex >= 0 Then
            ConfigurationGetItem(myLBFoldersLastSelectedIndex)
            btnFolderRemove.Enabled = True
            btnMergeDestination.Enabled = True
        End If

    End Sub

#End Region

#Region "gbOrdner Actions (edit of folder list item and a app. archive pdf.. )"
    Private Sub btnMergeDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMergeDestination.Click

        With Me.FolderBrowserDialog1
            .ShowNewFolderButton = False
            ' Without an archive file yet, the dialog starts in the entry's source folder;
            ' otherwise it starts in the archive's current folder.
            If Me.txtDestFileName.Text = "" Then
                Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(lbFolders.SelectedIndex)
                Dim myWatchFolder As WatchFolder = myFWF.Value
                If Not (myWatchFolder Is Nothing) Then
                    .SelectedPath = myWatchFolder.SourceFolderPath
                End If
                myWatchFolder = Nothing
            Else
                .SelectedPath = System.IO.Path.GetDirectoryName(Me.txtDestFileName.Text)
            End If

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Saving and then reloading the entry rewrites the file and runs the count and
                ' validation again for the new destination.
                BuildDestFileName(.SelectedPath())
                ConfigurationSaveItem(lbFolders.SelectedIndex)
                ConfigurationGetItem(lbFolders.SelectedIndex)
            End If
        End With

    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' Any name edit disables Start until the entry is validated again on reload.
        btnProcessStart.Enabled = False
        ' Clearing the name while entries exist replaces it with Archiv_ plus the current tick
        ' count; setting Text raises this handler again, which then finds a non-empty name.
        If Me.txtName.Text.Length = 0 And Me.lbFolders.Items.Count > 0 Then
            txtName.Text = "Archiv_" & System.DateTime.Now.Ticks
        End If
        BuildDestFileName("")
    End Sub

    Private Sub txtName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.LostFocus
        If Me.txtName.Text.Length = 0 And Me.lbFolders.Items.Count > 0 Then
            txtName.Text = "Archiv_" & System.DateTime.Now.Ticks
        End If
        ' The name and archive path are written straight into the entry here, so the list box can
        ' show the new name after the reload below.
        If myLBFoldersLastSelectedIndex >= 0 Then
            Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(myLBFoldersLastSelectedIndex)
            Dim myWatchFolder As WatchFolder = myFWF.Value
            If Not (myWatchFolder Is Nothing) Then
                BuildDestFileName("")
                myWatchFolder.Name = Me.txtName.Text
                myWatchFolder.DestFileName = Me.txtDestFileName.Text
            End If
            myWatchFolder = Nothing
            ' The file is rewritten and the list reloaded so the list box shows the edited name,
            ' and then the same entry is selected again. Its index is kept first, as clearing the
            ' list can raise SelectedIndexChanged, which sets myLBFoldersLastSelectedIndex to -1.
            Dim mySelectedIndex As Int32 = myLBFoldersLastSelectedIndex
            ConfigurationsWriteItemsToFile()
            ConfigurationGetItems()
            lbFolders.SelectedIndex = mySelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Builds the archive path from the name, with each of , ; . : turned into an underscore and
    ''' .pdf added. For example, the name Q1:Sales.v2 with SelectedPath C:\Out gives
    ''' C:\Out\Q1_Sales_v2.pdf. An empty SelectedPath keeps the folder of the current archive path.
    ''' If both are empty, the field is left unchanged.
    ''' </summary>
    Private Sub BuildDestFileName(ByVal SelectedPath As String)

        Dim myString As String = ""
        Dim myInvalidChars As String = ",;.:"
        For Each MyChar As Char In Me.txtName.Text.ToCharArray()
            If Array.IndexOf(myInvalidChars.ToCharArray, MyChar) = -1 Then
                myString &= MyChar
            Else
                myString &= "_"
            End If
        Next

        myString &= ".pdf"

        If (txtDestFileName.Text.Length + SelectedPath.Length) > 0 Then
            Dim myDestPath As String = ""
            If SelectedPath.Length > 0 Then
                myDestPath = SelectedPath
            Else
                myDestPath = System.IO.Path.GetDirectoryName(txtDestFileName.Text)
            End If
            txtDestFileName.Text = myDestPath & "\" & myString
        End If

    End Sub

    Private Sub btnProcessStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProcessStart.Click
        ' Start stays disabled during the merge; ProcessMergeItem turns it back on through the
        ' reload and validation if the entry still passes.
        btnProcessStart.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ConfigurationSaveItem(lbFolders.SelectedIndex)
        ProcessMergeItem(lbFolders.SelectedIndex)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub btnPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPdf.Click
    End Sub

#End Region

#Region "Configuration Actions (get,update,values during runtime)"
    ''' <summary>
    ''' Resets the fields to their defaults of an empty name, a maximum size of 10 and deletion on,
    ''' and disables the buttons that need a valid selection.
    ''' </summary>
    Private Sub ClearInputArea()
        With Me
            .txtName.Text = ""
            .txtDescription.Text = ""
            .txtDestFileName.Text = ""
            .txtSourceFolder.Text = ""
            .nudDestFileMaxSize.Value = 10
            .cbSourceFileDelete.Checked = True

            .btnFolderRemove.Enabled = False

            .btnMergeDestination.Enabled = False
            .btnProcessStart.Enabled = False

            .btnPdf.Visible = False
        End With
    End Sub

    ''' <summary>
    ''' The list box is rebuilt from the dictionary. Reading skips keys already in the dictionary,
    ''' so a reload keeps the entries in memory and only adds new lines from the file.
    ''' </summary>
    Private Sub ConfigurationGetItems()

        lbFolders.Items.Clear()
        ConfigurationReadItemsFromFile()
        If myFoldersList.Count > 0 Then
            Dim myWatchFolder As WatchFolder
            For Each myWatchFolder In myFoldersList.Values
                lbFolders.Items.Add(myWatchFolder.Name)
            Next
        End If
    End Sub

    Private Sub ConfigurationCreateNewItem(ByRef SourceFolderPath As String)
        ' New entries get the default name Archiv_ plus ticks, and the other fields keep their
        ' WatchFolder defaults.
        Dim myWatchFolder As New WatchFolder()
        With myWatchFolder
            .Name = "Archiv_" & System.DateTime.Now.Ticks
            .SourceFolderPath = SourceFolderPath

            If Not myFoldersList.ContainsKey(SourceFolderPath) Then
                ' Copying drops slots freed by removals, so the new entry enumerates last.
                myFoldersList = New Dictionary(Of String, WatchFolder)(myFoldersList)
                myFoldersList.Add(SourceFolderPath, myWatchFolder)
                lbFolders.Items.Add(.Name)
            Else
                SourceFolderPath = ""
                MsgBox("Es exisiterit bereits ein Archivordner für " & .SourceFolderPath & "!")
            End If
        End With
        myWatchFolder = Nothing
    End Sub

    Private Sub ConfigurationGetItem(ByVal ItemIndex As Int32)

        ' Clearing first disables Start and hides the PDF button; both are switched back on below
        ' only if this entry qualifies.
        ClearInputArea()

        Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(ItemIndex)
        Dim myWatchFolder As WatchFolder = myFWF.Value
        If Not (myWatchFolder Is Nothing) Then
            With (myWatchFolder)
                txtName.Text = .Name
                txtDescription.Text = .Description
                txtDestFileName.Text = .DestFileName
                nudDestFileMaxSize.Value = .DestFileMaxSize
                cbSourceFileDelete.Checked = .SourceFileDelete
                txtSourceFolder.Text = .SourceFolderPath
                Me.lblSourceFilesCount.Text = "0"
                Me.lblDestFileSize.Text = ""
                If System.IO.Directory.Exists(.SourceFolderPath) Then
                    ' Counts the *.pdf files in the source folder. If the archive itself sits in
                    ' that folder and exists, it is subtracted, so five PDFs including the archive
                    ' show as 4.
                    Dim myFiles() As String = System.IO.Directory.GetFiles(.SourceFolderPath, "*.pdf")
                    Dim myCount As Int32 = myFiles.Length
                    If .DestFileName.Length > 0 Then
                        Dim myIgnoreDestFile As Boolean = ((.SourceFolderPath = System.IO.Path.GetDirectoryName(.DestFileName)) And System.IO.File.Exists(.DestFileName))
                        If myIgnoreDestFile Then
                            myCount = myCount - 1
                        End If
                        If System.IO.File.Exists(.DestFileName) Then
                            ' GetFileSize returns kilobytes; dividing by 1024, scaling by 10,
                            ' rounding and dividing by 10 gives megabytes to one decimal, so 2560
                            ' KB shows as 2.5 MB.
                            Me.lblDestFileSize.Text = "derzeit: " & CInt((GetFileSize(.DestFileName) / 1024) * 10) / 10 & " MB"
                            btnPdf.Visible = True
                        End If
                    End If
                    Me.lblSourceFilesCount.Text = myCount
                    txtSourceFolder.Text &= vbCrLf & vbCrLf & "Anzahl Quell-Pdf: " & lblSourceFilesCount.Text
                End If
            End With
        End If

        ' Runs after the count label is set, since the validation reads the source file count from
        ' that label.
        ConfigurationValidateItem(myWatchFolder)
        myWatchFolder = Nothing
    End Sub

    ''' <summary>
    ''' Copies the edit fields into the entry at ItemIndex and rewrites the whole file. The source
    ''' path is never taken from the form, so the dictionary key stays unchanged.
    ''' </summary>
    Private Sub ConfigurationSaveItem(ByVal ItemIndex As Int32)

        Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(ItemIndex)
        Dim myWatchFolder As WatchFolder = myFWF.Value
        If Not (myWatchFolder Is Nothing) Then
            With (myWatchFolder)
                .Name = txtName.Text
                .Description = txtDescription.Text
                .DestFileName = txtDestFileName.Text
                .DestFileMaxSize = nudDestFileMaxSize.Value
                .SourceFileDelete = cbSourceFileDelete.Checked
            End With
        End If
        myWatchFolder = Nothing

        ConfigurationsWriteItemsToFile()

    End Sub

    Private Sub ConfigurationValidateItem(ByVal WatchFolder As WatchFolder)

        ' Start is enabled only if the entry has a name, an existing source folder with at least
        ' one PDF, and an archive path whose folder exists.
        btnProcessStart.Enabled = False
        Dim myChecksTrue As Boolean = False
        With WatchFolder
            myChecksTrue = .Name.Length > 0 _
                             And .SourceFolderPath.Length > 0 _
                             And System.IO.Directory.Exists(.SourceFolderPath) _
                             And Val(Me.lblSourceFilesCount.Text) > 0 _
                             And .DestFileName.Length > 0
            ' VB's And evaluates every operand, so the archive folder is checked in a separate
            ' step, only after the archive path is known to be non-empty.
            If myChecksTrue Then
                myChecksTrue = myChecksTrue And System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(.DestFileName))
            End If
        End With
        btnProcessStart.Enabled = myChecksTrue

    End Sub

    Private Sub ConfigurationRemoveItem(ByVal ItemIndex As Int32)

        ' Looks up the entry by list position and then removes it by its source path key.
        Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(ItemIndex)
        Dim myFolderName As String = myFWF.Value.SourceFolderPath

        myFoldersList.Remove(myFolderName)
        ConfigurationsWriteItemsToFile()

    End Sub

    Private Sub ConfigurationReadItemsFromFile()

        If IO.File.Exists(myFoldersListFile) Then
            Dim myFilelines() As String = IO.File.ReadAllLines(myFoldersListFile)
            If myFilelines.Length > 0 Then
                For Each myLine As String In myFilelines
                    ' Blank lines and lines starting with # are skipped. Only lines with exactly
                    ' six fields and a source path not already loaded are used.
                    If myLine.Length > 0 And myLine.StartsWith("#") = False Then
                        Dim myWatchFolderElements() As String = myLine.Split("|"c)
                        If myWatchFolderElements.Length = 6 And Not myFoldersList.ContainsKey(myWatchFolderElements(0)) Then
                            Dim myWatchFolder As New WatchFolder
                            With (myWatchFolder)
                                .Name = myWatchFolderElements(4).Trim
                                .Description = myWatchFolderElements(5).Trim
                                .SourceFolderPath = myWatchFolderElements(0).Trim
                                .DestFileName = myWatchFolderElements(1).Trim
                                ' Val reads the leading number and gives 0 for text that is not a
                                ' number; the delete flag is true only for the text true in any
                                ' letter case.
                                .DestFileMaxSize = Val(myWatchFolderElements(2))
                                .SourceFileDelete = (myWatchFolderElements(3).ToLower() = "true")
                                ' Entries whose source folder no longer exists are left out of the
                                ' dictionary, so the next save drops them from the file.
                                If System.IO.Directory.Exists(.SourceFolderPath) Then
                                    myFoldersList.Add(myWatchFolderElements(0), myWatchFolder)
                                End If
                            End With
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub ConfigurationsWriteItemsToFile()

        Dim myFileLines As String = ""
        If myFoldersList.Count > 0 Then
            Dim myWatchFolder As WatchFolder
            For Each myWatchFolder In myFoldersList.Values
                With myWatchFolder
                    ' Name and description have | replaced by _, so each line always splits back
                    ' into six fields; the Boolean is written as True or False, which reading
                    ' compares in lower case.
                    myFileLines &= .SourceFolderPath & "|" _
                                & .DestFileName & "|" _
                                & .DestFileMaxSize & "|" _
                                & .SourceFileDelete & "|" _
                                & .Name.Replace("|", "_") & "|" _
                                & .Description.Replace("|", "_") & (vbCrLf)
                End With
            Next
        End If
        ' A failed write is reported, and the in-memory list keeps the changes.
        Try
            IO.File.WriteAllText(myFoldersListFile, myFileLines)
        Catch ex As Exception
            MsgBox("Die Ordnerliste konnte nicht gespeichert werden: " & ex.Message)
        End Try


    End Sub

#End Region

#Region "Merging actions"

    Private Sub ProcessMerging()

        Dim myMergedFiles As Int32 = 0
        WriteLog(vbCrLf)
        WriteLog("Merging gestartet, definierte Ordner werden durchsucht...")

        Dim myFWF As WatchFolder
        For Each myFWF In myFoldersList.Values

            Dim myFiles() As String = System.IO.Directory.GetFiles(myFWF.SourceFolderPath, "*.pdf")
            If myFiles.Length > 0 Then
                If MergeFiles(myFiles, myFWF) = True Then
                    WriteLog("Merging " & myFWF.DestFileName & " (" & myFiles.Length & ") done...")
                    myMergedFiles += myFiles.Length
                End If
            End If
        Next
        WriteLog("Merging beendet, " & myMergedFiles & " Dateien verarbeitet.")
    End Sub

    Private Sub ProcessMergeItem(ByVal ItemIndex As Int32)

        ' Uses the same list index to dictionary position mapping as the rest of the form.
        Dim myFWF As KeyValuePair(Of String, WatchFolder) = myFoldersList.ElementAt(ItemIndex)
        Dim myWatchFolder As WatchFolder = myFWF.Value
        If Not (myWatchFolder Is Nothing) Then
            Dim myFiles() As String = System.IO.Directory.GetFiles(myWatchFolder.SourceFolderPath, "*.pdf")
            ' The archive is removed from the file list without regard to case, so an archive kept
            ' inside its own source folder is not merged into itself or deleted as a source.
            myFiles = Array.FindAll(myFiles, Function(myFile As String) Not String.Equals(myFile, myWatchFolder.DestFileName, StringComparison.OrdinalIgnoreCase))
            If myFiles.Length > 0 Then
                If MergeFiles(myFiles, myWatchFolder) = True Then
                    WriteLog("Merging " & myWatchFolder.DestFileName & " (" & myFiles.Length & ") done...")
                End If
            End If
            ' Reloading refreshes the file count and the archive size and runs validation again,
            ' which decides whether Start is enabled afterwards.
            ConfigurationGetItem(ItemIndex)
        End If
        myWatchFolder = Nothing


    End Sub

#End Region

#Region "Merging processes"
    Private Function MergeFiles(ByVal SourceFiles() As String, _
                                ByVal FileWatchFolder As WatchFolder) As Boolean

        Dim myRet As Boolean = False

        ' If no archive exists yet but its folder does, a one-page blank A4 PDF is created first,
        ' so that a merge always has an archive to add to; that page is kept in the merged result.
        If Not System.IO.File.Exists(FileWatchFolder.DestFileName) Then
            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(FileWatchFolder.DestFileName)) Then
                Try
                    CreateNewDocumentFromScratch(FileWatchFolder.DestFileName)
                Catch ex As Exception
                    WriteLog("Fehler beim Erstellen der neuen Pdf-Datei " & FileWatchFolder.DestFileName & " / " & ex.Message)
                End Try
            End If
        End If

        If System.IO.File.Exists(FileWatchFolder.DestFileName) Then

            'files
            Dim myTargetFile As String = System.IO.Path.GetDirectoryName(FileWatchFolder.DestFileName) _
                                            & "\" & System.IO.Path.GetFileNameWithoutExtension(FileWatchFolder.DestFileName) _
                                            & "_" & System.DateTime.Now.Ticks _
                                            & System.IO.Path.GetExtension(FileWatchFolder.DestFileName)


            Dim myMergingSourceFiles() As String
            'create sortorder: 
            If rbInsert.Checked Then
                ' With rbInsert checked, the new files come before the existing archive pages;
                ' otherwise they are added after them. Windows paths cannot contain |, so joining
                ' and splitting on it gives back the same list.
                myMergingSourceFiles = (Join(SourceFiles, "|") & "|" & FileWatchFolder.DestFileName).Split("|"c)
            Else
                myMergingSourceFiles = (FileWatchFolder.DestFileName & "|" & Join(SourceFiles, "|")).Split("|"c)
            End If

            Try
                GARSALIX.Components.PDF4NET.PDFFile.PDFFile.MergeFiles(myTargetFile, myMergingSourceFiles)

                ' Each merged source file is then deleted or renamed to .pd0; if that name is
                ' taken, a tick suffix is added so no earlier kept file is overwritten.
                For Each myEndedSourceFile As String In SourceFiles
                    If FileWatchFolder.SourceFileDelete Then
                        System.IO.File.Delete(myEndedSourceFile)
                    Else
                        Dim myKeptFile As String = System.IO.Path.ChangeExtension(myEndedSourceFile, ".pd0")
                        If System.IO.File.Exists(myKeptFile) Then
                            myKeptFile = System.IO.Path.ChangeExtension(myEndedSourceFile, Nothing) & "_" & System.DateTime.Now.Ticks & ".pd0"
                        End If
                        System.IO.File.Move(myEndedSourceFile, myKeptFile)
                    End If
                Next
                ' The old archive is replaced by the merged file only after all source files have
                ' been dealt with; any exception in these steps is logged and the function returns
                ' False.
                System.IO.File.Delete(FileWatchFolder.DestFileName)
                System.IO.File.Move(myTargetFile, FileWatchFolder.DestFileName)

                myRet = True
            Catch ex As Exception
                WriteLog("Fehler beim Merging -> " & FileWatchFolder.DestFileName & " / " & ex.Message)
            End Try

        End If

        Return myRet

    End Function

    ''' <summary>
    ''' Builds a document with one blank A4 page, with fixed author, creator and title text, and
    ''' saves it; the document is disposed even if saving fails.
    ''' </summary>
    Public Sub CreateNewDocumentFromScratch(ByVal FileName As String)

        '
        ' create a new document
        '
        Dim document As New PDFDocument()

        '
        ' set document's properties
        '
        With document.DocumentInformation
            .Author = "contoso.example"
            .Creator = "contoso.example"
            .Title = "pdfMerger"
            .Subject = .Title
        End With

        '
        ' create a page and add it to the pdf document
        '
        Dim page As New PDFPage()
        document.Pages.Add(page)

        ' set page size to A4
        page.Size = PageSize.A4

        ' save the pdf document to a file
        Try
            document.SaveToFile(FileName)
        Finally
            ' release the resources
            document.Dispose()
        End Try
        page = Nothing
        document = Nothing

    End Sub

    Private Function GetFileSize(ByVal FileName As String) As Int32

        Dim myRetFileSize As Int32 = 0
        If IO.File.Exists(FileName) Then
            Dim myFI As FileInfo = New FileInfo(FileName)
            ' The byte length divided by 1024 is converted to Int32 with rounding, so 1536 bytes
            ' gives 2 KB; a missing file gives 0.
            myRetFileSize = myFI.Length / 1024
        End If
        Return myRetFileSize

    End Function

#End Region

#Region "Logging"
    Private Sub WriteLog(ByVal LoggingText As String)

        ' Log text goes to the console as well as to the log file.
        Console.WriteLine(LoggingText)
        ' Logging errors are swallowed, so a log file that cannot be written never stops a merge.
        Try
            Dim myWriter As StreamWriter = System.IO.File.AppendText(myLogfile)
            ' A bare line break is written without a timestamp and acts as a separator line in the
            ' log; every other entry is prefixed with the current date and time.
            If LoggingText = vbCrLf Then
                myWriter.WriteLine("{0} {1}", "", LoggingText)
            Else
                myWriter.WriteLine("{0} {1}", DateTime.Now, LoggingText)
            End If
            myWriter.Flush()
            myWriter.Close()
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
End Namespace
