Imports System.Diagnostics
Imports System.Windows.Forms
Imports GARSALIX.Components.PDF4NET

Public Class ProgramTests

    ''' <summary>
    ''' Copies the console program and the library into a new folder and runs it there with
    ''' Mono, as its users start it, so that it reads and writes its files beside itself.
    ''' </summary>
    Friend Shared Function RunConsoleProgram(ByVal Watchlist As String, ByRef Output As String) As String
        ' A new folder per run, named with a 32-digit GUID, keeps each run's watchlist and log
        ' apart from the others'.
        Dim myFolder As String = Path.Combine(Path.GetTempPath(), "pdfMerger_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(myFolder)
        For Each myFile As String In {"pdfMerger.exe", "GARSALIX.Components.PDF4NET.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, myFile), Path.Combine(myFolder, myFile))
        Next
        ' Passing Nothing writes no watchlist at all, the case the first console test checks.
        If Watchlist IsNot Nothing Then File.WriteAllText(Path.Combine(myFolder, "pdfMergerWatchlist.txt"), Watchlist)
        ' The working directory is the copy folder, so the program finds the watchlist and writes
        ' its log there.
        Dim myStart As New ProcessStartInfo("mono", "pdfMerger.exe")
        myStart.WorkingDirectory = myFolder
        ' Redirecting standard output needs UseShellExecute off; MONO_IOMAP set to all asks Mono
        ' to treat file paths leniently as to case and separators.
        myStart.UseShellExecute = False
        myStart.RedirectStandardOutput = True
        myStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using myProcess As Process = Process.Start(myStart)
            ' The output is read to its end before WaitForExit, so a full pipe cannot keep the
            ' process from exiting; the folder is returned so the caller can read pdfMerger.log in
            ' it.
            Output = myProcess.StandardOutput.ReadToEnd()
            myProcess.WaitForExit()
        End Using
        Return myFolder
    End Function

    <Fact>
    Public Sub ConsoleProgramWithoutWatchlistLogsThatItFoundNone()
        Dim myOutput As String = ""
        Dim myFolder As String = RunConsoleProgram(Nothing, myOutput)
        Dim myMessage As String = "Die Konfigurationsdatei ""pdfMergerWatchlist.txt"" wurde nicht gefunden oder enthält keine gültigen Einträge!"
        Assert.Contains(myMessage, myOutput)
        Dim myLog As String = File.ReadAllText(Path.Combine(myFolder, "pdfMerger.log"))
        ' Without multiline, ^ anchors at the start of the log, so its first line must be two
        ' space-free fields followed by the message.
        Assert.Matches("^\S+ \S+ " & Text.RegularExpressions.Regex.Escape(myMessage), myLog)
    End Sub

    ''' <summary>
    ''' Writes a document with one page of each size given.
    ''' </summary>
    Private Shared Sub WriteDocument(ByVal FileName As String, ParamArray Sizes() As PageSize)
        Using myDocument As New PDFDocument()
            For Each mySize As PageSize In Sizes
                Dim myPage As New PDFPage()
                myDocument.Pages.Add(myPage)
                myPage.Size = mySize
            Next
            myDocument.SaveToFile(FileName)
        End Using
    End Sub

    Private Shared Function PageWidths(ByVal FileName As String) As Single()
        Dim myFile As PDFFile.PDFFile = PDFFile.PDFFile.FromFile(FileName)
        ' Pages are counted from 1 to PagesCount, and each width is in points.
        Return Enumerable.Range(1, myFile.PagesCount).Select(Function(n) myFile.ExtractPageContent(n).Width).ToArray()
    End Function

    <Fact>
    Public Sub ConsoleProgramMergesEachFolderIntoItsArchiveThenDeletesOrRenamesTheSources()
        Dim myRoot As String = Path.Combine(Path.GetTempPath(), "pdfMergerJob_" & Guid.NewGuid().ToString("N"))
        Dim myFirst As String = Path.Combine(myRoot, "eins")
        Dim mySecond As String = Path.Combine(myRoot, "zwei")
        Directory.CreateDirectory(myFirst)
        Directory.CreateDirectory(mySecond)
        WriteDocument(Path.Combine(myFirst, "a.pdf"), PageSize.Letter)
        WriteDocument(Path.Combine(myFirst, "b.pdf"), PageSize.A5, PageSize.A5)
        WriteDocument(Path.Combine(myRoot, "zwei.pdf"), PageSize.A3, PageSize.A3)
        WriteDocument(Path.Combine(mySecond, "c.pdf"), PageSize.Legal)

        Dim myOutput As String = ""
        ' The first entry separates its folder and archive with a semicolon, the second with
        ' commas and adds two more fields; both forms are read as entries.
        Dim myFolder As String = RunConsoleProgram("# Archive" & vbCrLf & myFirst & ";" & myRoot & "/eins.pdf" & vbCrLf &
                                                   mySecond & "," & myRoot & "/zwei.pdf,1000,0" & vbCrLf, myOutput)

        ' The missing archive starts with a blank A4 page; the other keeps its pages ahead.
        Dim myFirstWidths As Single() = PageWidths(Path.Combine(myRoot, "eins.pdf"))
        ' eins.pdf did not exist, so it starts with a blank A4 page 595 wide; the other three
        ' widths are sorted because the order of a.pdf's Letter page (612) and b.pdf's two A5
        ' pages (420) is not pinned.
        Assert.Equal(595.0F, myFirstWidths(0))
        Assert.Equal({420.0F, 420.0F, 612.0F}, myFirstWidths.Skip(1).OrderBy(Function(w) w).ToArray())
        ' The new archive keeps the information it was made with.
        Dim myArchive As String = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Path.Combine(myRoot, "eins.pdf")))
        Assert.Contains("/Title (pdfMerger)", myArchive)
        Assert.Contains("/Author (contoso.example)", myArchive)
        ' zwei.pdf keeps its two A3 pages, 842 wide, ahead of c.pdf's Legal page, 612 wide.
        Assert.Equal({842.0F, 842.0F, 612.0F}, PageWidths(Path.Combine(myRoot, "zwei.pdf")))
        ' The first folder's sources are deleted while the second's c.pdf is renamed c.pd0, the
        ' two entries choosing different handling.
        Assert.Empty(Directory.GetFiles(myFirst))
        Assert.Equal({Path.Combine(mySecond, "c.pd0")}, Directory.GetFiles(mySecond))
        Dim myLog As String = File.ReadAllText(Path.Combine(myFolder, "pdfMerger.log"))
        ' The count in brackets is the number of sources merged into each archive, two and one,
        ' and the closing line gives their sum of three.
        Assert.Contains("Merging " & myRoot & "/eins.pdf (2) done...", myLog)
        Assert.Contains("Merging " & myRoot & "/zwei.pdf (1) done...", myLog)
        Assert.Contains("Merging beendet, 3 Dateien verarbeitet.", myLog)
    End Sub

    <Fact>
    Public Sub ConsoleProgramKeepsAnEarlierRenamedSourceAndLeavesAnArchiveInTheSourceFolderOut()
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMergerKeep_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        WriteDocument(Path.Combine(mySource, "a.pdf"), PageSize.Letter)
        ' An older a.pd0 with the text alt is already in the folder when a.pdf is renamed.
        File.WriteAllText(Path.Combine(mySource, "a.pd0"), "alt")
        WriteDocument(Path.Combine(mySource, "archiv.pdf"), PageSize.A3)

        Dim myOutput As String = ""
        RunConsoleProgram(mySource & ";" & mySource & "/archiv.pdf;10;0" & vbCrLf, myOutput)

        ' archiv.pdf lies in the source folder yet is not merged into itself: it holds its A3
        ' page, 842 wide, then a.pdf's Letter page, 612.
        Assert.Equal({842.0F, 612.0F}, PageWidths(Path.Combine(mySource, "archiv.pdf")))
        Assert.Equal("alt", File.ReadAllText(Path.Combine(mySource, "a.pd0")))
        ' alt is unchanged and two a*.pd0 files exist, so the renamed a.pdf got a name of its own
        ' rather than overwriting the older one.
        Assert.Equal(2, Directory.GetFiles(mySource, "a*.pd0").Length)
    End Sub

    <Fact>
    Public Sub FormsProgramListsTheEntriesAndFillsTheFieldsOfTheSelectedOne()
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMerger2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        ' An empty a.pdf suffices for the count of one checked below.
        File.WriteAllText(Path.Combine(mySource, "a.pdf"), "")
        ' The list sits beside the program, which the tests run from their own folder.
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pdfMergerFoldersList.cfg"),
                          mySource & "|" & mySource & "/Archiv.pdf|7|False|Rechnungen|Alle Rechnungen" & vbCrLf &
                          mySource & "_missing|x.pdf|5|True|Verschwunden|" & vbCrLf)
        Using myForm As New pdfMerger2.Form1()
            myForm.Show()
            Dim myList As ListBox = CType(myForm.Controls.Find("lbFolders", True)(0), ListBox)
            ' Each line holds folder, archive, size, delete flag, name and description separated
            ' by pipes; only Rechnungen is listed, and the second entry, whose folder does not
            ' exist, is left out.
            Assert.Equal({"Rechnungen"}, myList.Items.Cast(Of String)().ToArray())
            myList.SelectedIndex = 0
            Assert.Equal("Rechnungen", myForm.Controls.Find("txtName", True)(0).Text)
            Assert.Equal("Alle Rechnungen", myForm.Controls.Find("txtDescription", True)(0).Text)
            Assert.Equal(7D, CType(myForm.Controls.Find("nudDestFileMaxSize", True)(0), NumericUpDown).Value)
            Assert.False(CType(myForm.Controls.Find("cbSourceFileDelete", True)(0), CheckBox).Checked)
            ' The source box shows the folder, a blank line, then the count of PDFs found in it,
            ' here the one a.pdf.
            Assert.StartsWith(mySource & vbCrLf & vbCrLf & "Anzahl Quell-Pdf: 1", myForm.Controls.Find("txtSourceFolder", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub FormsProgramMergesTheSelectedEntrysPdfsBeforeTheArchivesPagesWhenAskedTo()
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMerger2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        WriteDocument(Path.Combine(mySource, "neu.pdf"), PageSize.Legal)
        Dim myArchive As String = mySource & "_Archiv.pdf"
        WriteDocument(myArchive, PageSize.A3, PageSize.A3)
        ' This entry's archive lies beside the source folder, not in it, and its delete flag is
        ' True.
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pdfMergerFoldersList.cfg"),
                          mySource & "|" & myArchive & "|10|True|Vorne|" & vbCrLf)
        Using myForm As New pdfMerger2.Form1()
            myForm.Show()
            CType(myForm.Controls.Find("lbFolders", True)(0), ListBox).SelectedIndex = 0
            CType(myForm.Controls.Find("rbInsert", True)(0), RadioButton).Checked = True
            ' The checks run after the Using, so the click's merge must be complete before the
            ' form is disposed.
            CType(myForm.Controls.Find("btnProcessStart", True)(0), Button).PerformClick()
        End Using
        ' With rbInsert checked, the Legal page from neu.pdf, 612 wide, comes before the archive's
        ' two A3 pages, 842 wide, and the delete flag empties the source folder.
        Assert.Equal({612.0F, 842.0F, 842.0F}, PageWidths(myArchive))
        Assert.Empty(Directory.GetFiles(mySource))
    End Sub

    <Fact>
    Public Sub FormsProgramMergesWithTheDeleteOptionAsTheUserLeftIt()
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMerger2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        WriteDocument(Path.Combine(mySource, "neu.pdf"), PageSize.Legal)
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pdfMergerFoldersList.cfg"),
                          mySource & "|" & mySource & "_Archiv.pdf|10|True|Behalten|" & vbCrLf)
        Using myForm As New pdfMerger2.Form1()
            myForm.Show()
            CType(myForm.Controls.Find("lbFolders", True)(0), ListBox).SelectedIndex = 0
            ' The entry says True, but the box is cleared before the click, so neu.pdf is renamed
            ' to neu.pd0 rather than deleted: the box's state at the click decides.
            CType(myForm.Controls.Find("cbSourceFileDelete", True)(0), CheckBox).Checked = False
            CType(myForm.Controls.Find("btnProcessStart", True)(0), Button).PerformClick()
        End Using
        Assert.Equal({Path.Combine(mySource, "neu.pd0")}, Directory.GetFiles(mySource))
    End Sub

End Class
