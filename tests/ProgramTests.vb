Imports System.Diagnostics
Imports System.Windows.Forms

Public Class ProgramTests

    ''' <summary>
    ''' Copies the console program and the library into a new folder and runs it there with
    ''' Mono, as its users start it, so that it reads and writes its files beside itself.
    ''' </summary>
    Friend Shared Function RunConsoleProgram(ByVal Watchlist As String, ByRef Output As String) As String
        Dim myFolder As String = Path.Combine(Path.GetTempPath(), "pdfMerger_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(myFolder)
        For Each myFile As String In {"pdfMerger.exe", "GARSALIX.Components.PDF4NET.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, myFile), Path.Combine(myFolder, myFile))
        Next
        If Watchlist IsNot Nothing Then File.WriteAllText(Path.Combine(myFolder, "pdfMergerWatchlist.txt"), Watchlist)
        Dim myStart As New ProcessStartInfo("mono", "pdfMerger.exe")
        myStart.WorkingDirectory = myFolder
        myStart.UseShellExecute = False
        myStart.RedirectStandardOutput = True
        myStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using myProcess As Process = Process.Start(myStart)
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
        Assert.Matches("^\S+ \S+ " & Text.RegularExpressions.Regex.Escape(myMessage), myLog)
    End Sub

    <Fact>
    Public Sub FormsProgramListsTheEntriesAndFillsTheFieldsOfTheSelectedOne()
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMerger2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        File.WriteAllText(Path.Combine(mySource, "a.pdf"), "")
        ' The list sits beside the program, which the tests run from their own folder.
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pdfMergerFoldersList.cfg"),
                          mySource & "|" & mySource & "/Archiv.pdf|7|False|Rechnungen|Alle Rechnungen" & vbCrLf &
                          mySource & "_missing|x.pdf|5|True|Verschwunden|" & vbCrLf)
        Using myForm As New pdfMerger2.Form1()
            myForm.Show()
            Dim myList As ListBox = CType(myForm.Controls.Find("lbFolders", True)(0), ListBox)
            Assert.Equal({"Rechnungen"}, myList.Items.Cast(Of String)().ToArray())
            myList.SelectedIndex = 0
            Assert.Equal("Rechnungen", myForm.Controls.Find("TextBox1", True)(0).Text)
            Assert.Equal("Alle Rechnungen", myForm.Controls.Find("TextBox2", True)(0).Text)
            Assert.Equal(7D, CType(myForm.Controls.Find("NumericUpDown1", True)(0), NumericUpDown).Value)
            Assert.False(CType(myForm.Controls.Find("CheckBox2", True)(0), CheckBox).Checked)
            Assert.StartsWith(mySource & vbCrLf & vbCrLf & "Anzahl Quell-Pdf: 1", myForm.Controls.Find("TextBox4", True)(0).Text)
        End Using
    End Sub

End Class
