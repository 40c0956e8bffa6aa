Imports System.Text.RegularExpressions
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Security

''' <summary>
''' Part B: a new document written to a file, and the rules of its writer.
''' </summary>
Public Class PartBTests

    ''' <summary>
    ''' Builds the document pdfMerger's CreateNewDocumentFromScratch builds, lets Setup change it,
    ''' saves it and returns the bytes as Latin-1 text, one character a byte.
    ''' </summary>
    Private Shared Function SaveNewDocument(ByVal Setup As Action(Of PDFDocument)) As String
        Dim myDocument As New PDFDocument()
        With myDocument.DocumentInformation
            .Author = "contoso.example"
            .Creator = "contoso.example"
            .Title = "pdfMerger"
            ' Subject copies the title just set, so both entries read pdfMerger, as the console
            ' test below expects.
            .Subject = .Title
        End With
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        ' The A4 size is set after the page has joined the document; the console test expects it
        ' written as a 595 by 842 media box.
        myPage.Size = PageSize.A4
        ' Setup runs after the page is added, so a callback can reach it as d.Pages(0). It also
        ' runs before the save, so every change it makes is in the bytes returned. Passing Nothing
        ' leaves the document as built.
        If Setup IsNot Nothing Then Setup(myDocument)
        Using myStream As New MemoryStream()
            myDocument.SaveToStream(myStream)
            ' The document is disposed once its bytes are in the stream; the stream stays open
            ' until ToArray has copied them.
            myDocument.Dispose()
            ' Code page 28591 maps every byte 0 to 255 to the character with the same code. A
            ' string index then equals a byte offset, which ReadCrossReference needs in order to
            ' follow offsets with Substring.
            Return Text.Encoding.GetEncoding(28591).GetString(myStream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' The object numbers and offsets of the cross-reference table's entries in use.
    ''' </summary>
    Private Shared Function ReadCrossReference(ByVal File As String) As Dictionary(Of Integer, Integer)
        ' The regex is anchored at the end of the text, so only the last startxref counts, and
        ' whitespace after %%EOF is allowed. With no match the group value is empty and
        ' Integer.Parse throws.
        Dim myStartXref As Integer = Integer.Parse(Regex.Match(File, "startxref\s+(\d+)\s+%%EOF\s*$").Groups(1).Value)
        ' The offset must land on a cross-reference table; a file ending in a cross-reference
        ' stream fails here.
        Assert.True(File.Substring(myStartXref).StartsWith("xref"))
        ' Only one subsection, starting at object 0, is read. The trailing \s+ takes the line
        ' break, so the match ends at the first entry.
        Dim mySection As Match = Regex.Match(File.Substring(myStartXref), "^xref\s+0 (\d+)\s+")
        Dim mySize As Integer = Integer.Parse(mySection.Groups(1).Value)
        Dim myEntries As New Dictionary(Of Integer, Integer)
        Dim myPosition As Integer = myStartXref + mySection.Length
        For myNumber As Integer = 0 To mySize - 1
            ' Entries are a fixed 20 bytes, so entry n starts 20 * n characters past the
            ' subsection header; entry 3, for example, starts 60 characters in.
            Dim myEntry As String = File.Substring(myPosition + 20 * myNumber, 20)
            Assert.Matches("^\d{10} \d{5} [nf]\r\n$", myEntry)
            ' Character 17 is the type letter, after ten offset digits, a space, five generation
            ' digits and another space. Free entries, object 0 among them, are left out, so the
            ' count is the number of objects in use. For example, 0000000015 00000 n at number 1
            ' gives the entry 1 to 15.
            If myEntry(17) = "n"c Then myEntries(myNumber) = Integer.Parse(myEntry.Substring(0, 10))
        Next
        Return myEntries
    End Function

    <Fact>
    Public Sub ConsoleProgramStartsAMissingArchiveWithABlankA4Page()
        ' The folder's only PDF is no PDF, so the merge fails and the new archive stays as made.
        Dim mySource As String = Path.Combine(Path.GetTempPath(), "pdfMergerB_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mySource)
        ' A fresh folder for each run holds one file named like a PDF whose text is no PDF.
        File.WriteAllText(Path.Combine(mySource, "x.pdf"), "no pdf")
        Dim myArchive As String = Path.Combine(mySource, "Archiv.pdf")
        Dim myOutput As String = ""
        ' The input is one line holding the folder and the archive path joined by a semicolon,
        ' ended by vbCrLf as a typed line would be.
        ProgramTests.RunConsoleProgram(mySource & ";" & myArchive & vbCrLf, myOutput)
        ' The archive is read as Latin-1 for the same reason as in SaveNewDocument: indexes must
        ' be byte offsets.
        Dim myFile As String = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(myArchive))
        Assert.StartsWith("%PDF-1.4", myFile)
        ' The page tree has exactly one kid and a count of 1, so the blank page is the only page.
        Assert.Matches("/Type /Pages\s+/Kids \[\d+ 0 R \]\s+/Count 1", myFile)
        ' 595 by 842 points is the A4 size set on the page.
        Assert.Contains("/MediaBox [0 0 595 842]", myFile)
        Assert.Contains("/Title (pdfMerger)", myFile)
        Assert.Contains("/Subject (pdfMerger)", myFile)
        Assert.Contains("/Author (contoso.example)", myFile)
        Assert.Contains("/Creator (contoso.example)", myFile)
        ' Catalog, page, its resources and content stream, page tree, viewer preferences, information.
        Assert.Equal(7, ReadCrossReference(myFile).Count)
    End Sub

    <Fact>
    Public Sub EachObjectIsWrittenOnceWhereTheCrossReferenceSaysAndTheTrailerNamesRootAndInfo()
        ' Nothing means no setup runs, so the plain new document is checked.
        Dim myFile As String = SaveNewDocument(Nothing)
        Dim myEntries As Dictionary(Of Integer, Integer) = ReadCrossReference(myFile)
        For Each myEntry As KeyValuePair(Of Integer, Integer) In myEntries
            ' Each offset must point exactly at the start of its own object header, not just near
            ' it.
            Assert.StartsWith(myEntry.Key & " 0 obj", myFile.Substring(myEntry.Value))
            ' With (?m) the ^ anchors at line starts, so a reference such as 3 0 R inside a
            ' dictionary doesn't count, but a second header for the same number would.
            Assert.Equal(1, Regex.Matches(myFile, "(?m)^" & myEntry.Key & " 0 obj").Count)
        Next
        ' Group 1 is /Size, 2 the root, 3 the information object and 4 the first ID. The
        ' backreference \4 requires the second ID to equal the first, and both must be 32
        ' uppercase hex digits.
        Dim myTrailer As Match = Regex.Match(myFile, "trailer\s+<<\s+/Size (\d+)\s+/Root (\d+) 0 R\s+/Info (\d+) 0 R\s+/ID \[<([0-9A-F]{32})> <\4>\]")
        Assert.True(myTrailer.Success)
        ' /Size must be one more than the highest object number in use; with objects 1 to 7, for
        ' example, it is 8.
        Assert.Equal(myEntries.Keys.Max() + 1, Integer.Parse(myTrailer.Groups(1).Value))
        ' The object the trailer names as root is found through its cross-reference offset and
        ' must carry /Type /Catalog.
        Assert.Contains("/Type /Catalog", myFile.Substring(myEntries(Integer.Parse(myTrailer.Groups(2).Value))))
        ' The information object must start with its header, an LF, the dictionary opening and
        ' /Title as its first key. So line ends inside objects are LF, while the table entries
        ' above end in CR LF.
        Assert.StartsWith(myTrailer.Groups(3).Value & " 0 obj" & vbLf & "<<" & vbLf & "/Title", myFile.Substring(myEntries(Integer.Parse(myTrailer.Groups(3).Value))))
    End Sub

    <Fact>
    Public Sub SavingAgainNumbersAndWritesTheSameObjectsAgain()
        ' A bare document with one default page is saved twice into separate streams, without
        ' disposing between the saves.
        Dim myDocument As New PDFDocument()
        myDocument.Pages.Add(New PDFPage())
        Dim myFirst As New MemoryStream()
        Dim mySecond As New MemoryStream()
        myDocument.SaveToStream(myFirst)
        myDocument.SaveToStream(mySecond)
        Dim myLatin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
        Dim myFirstEntries As Dictionary(Of Integer, Integer) = ReadCrossReference(myLatin1.GetString(myFirst.ToArray()))
        Dim mySecondEntries As Dictionary(Of Integer, Integer) = ReadCrossReference(myLatin1.GetString(mySecond.ToArray()))
        ' Only the sorted sets of object numbers in use are compared; offsets may differ between
        ' the two saves.
        Assert.Equal(myFirstEntries.Keys.OrderBy(Function(n) n), mySecondEntries.Keys.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub InformationTextIsEscapedAndNonAsciiTextIsUtf16()
        Dim myFile As String = SaveNewDocument(Sub(d)
                                                   ' Parentheses and the backslash are the characters a
                                                   ' literal string must escape, each with a backslash.
                                                   d.DocumentInformation.Title = "a(b)\c"
                                                   d.DocumentInformation.Keywords = "Grüße"
                                               End Sub)
        Assert.Contains("/Title (a\(b\)\\c)", myFile)
        ' \376\377 is the byte order mark FE FF in octal. Each character then takes a high and a
        ' low byte, so G is \000G, ü (U+00FC) is \000\374 and ß (U+00DF) is \000\337.
        Assert.Contains("/Keywords (\376\377\000G\000r\000\374\000\337\000e)", myFile)
    End Sub

    <Fact>
    Public Sub EncryptedDocumentNamesItsEncryptionDictionaryAndHidesItsText()
        ' A security manager with default settings is enough to encrypt the document.
        Dim myFile As String = SaveNewDocument(Sub(d) d.SecurityManager = New PDFSecurityManager())
        ' Group 1 is the object number of the encryption dictionary, looked up in the
        ' cross-reference table below.
        Dim myEncrypt As Match = Regex.Match(myFile, "/Encrypt (\d+) 0 R")
        Assert.True(myEncrypt.Success)
        Dim myEntries As Dictionary(Of Integer, Integer) = ReadCrossReference(myFile)
        ' The default dictionary is standard security with a 128-bit key, version 2 and revision
        ' 3. /O and /U are 32 bytes each, written as 64 hex digits, and /P is negative.
        Assert.Matches("^\d+ 0 obj\n<<\n/Filter /Standard\n/Length 128\n/O <[0-9A-F]{64}>\n/U <[0-9A-F]{64}>\n/P -\d+\n/V 2\n/R 3", myFile.Substring(myEntries(Integer.Parse(myEncrypt.Groups(1).Value))))
        ' The title no longer appears as a literal string anywhere in the file.
        Assert.DoesNotContain("(pdfMerger)", myFile)
        ' RC4 keeps the length, so the nine bytes of pdfMerger become nine encrypted bytes,
        ' written as 18 hex digits.
        Assert.Matches("/Title <[0-9A-F]{18}>", myFile)
    End Sub

    <Fact>
    Public Sub AesEncryptedTextHoldsItsIvAndAPaddedBlockEvenWhenEmpty()
        Dim myFile As String = SaveNewDocument(Sub(d)
                                                   d.SecurityManager = New PDFSecurityManager()
                                                   ' The algorithm is changed on the manager after it
                                                   ' is attached; this still happens before the save,
                                                   ' so the writer sees AES.
                                                   d.SecurityManager.EncryptionAlgorithm = EncryptionAlgorithm.AES
                                               End Sub)
        ' The nine bytes of the title and the empty keywords each take 16 bytes of IV and one block.
        Assert.Matches("/Title <[0-9A-F]{64}>", myFile)
        ' Empty keywords must still come out as IV plus one block, 32 bytes or 64 hex digits, not
        ' as an empty string.
        Assert.Matches("/Keywords <[0-9A-F]{64}>", myFile)
    End Sub

    <Fact>
    Public Sub Rc4WithPlainMetadataWritesTheUValueOfTheRevision4KeyItNames()
        Dim myFile As String = SaveNewDocument(Sub(d)
                                                   d.SecurityManager = New PDFSecurityManager()
                                                   ' A 40-bit key is asked for, yet the regex below
                                                   ' expects /Length 128, /V 4 and /R 4. With
                                                   ' EncryptMetadata off, the dictionary names revision
                                                   ' 4 and a 16-byte key, and the U check is computed
                                                   ' with that key.
                                                   d.SecurityManager.KeySize = EncryptionKeySize.Use40BitKey
                                                   d.SecurityManager.EncryptMetadata = False
                                               End Sub)
        ' Group 1 is /O, group 2 the first 16 bytes of /U and group 3 the /P value. Only the first
        ' half of /U is captured, because only those bytes come from the computation below.
        Dim myDictionary As Match = Regex.Match(myFile, "/Length 128\n/O <([0-9A-F]{64})>\n/U <([0-9A-F]{32})[0-9A-F]{32}>\n/P (-?\d+)\n/V 4\n/R 4\n")
        Assert.True(myDictionary.Success)
        ' Hex turns each pair of hex digits into one byte, so 0A1F gives {10, 31}.
        Dim Hex As Func(Of String, Byte()) = Function(h) Enumerable.Range(0, h.Length \ 2).Select(Function(i) Convert.ToByte(h.Substring(2 * i, 2), 16)).ToArray()
        ' myPad goes first into both hashes below.
        Dim myPad As Byte() = Hex("28BF4E5E4E758A4164004E56FFFA01082E2E00B6D0683E802F0CA9FE6453697A")
        ' The first ID in the trailer enters both the key and the U value.
        Dim myId As Byte() = Hex(Regex.Match(myFile, "/ID \[<([0-9A-F]{32})>").Groups(1).Value)
        ' Rc4 is plain RC4: the first loop permutes 0 to 255 under key k, then each data byte is
        ' XORed with the next keystream byte. The same call both encrypts and decrypts.
        Dim Rc4 As Func(Of Byte(), Byte(), Byte()) = Function(k, data)
                                                           Dim s As Integer() = Enumerable.Range(0, 256).ToArray()
                                                           Dim j As Integer = 0
                                                           For i As Integer = 0 To 255
                                                               j = (j + s(i) + k(i Mod k.Length)) And 255
                                                               Dim t As Integer = s(i) : s(i) = s(j) : s(j) = t
                                                           Next
                                                           Dim x As Integer = 0, y As Integer = 0
                                                           Return data.Select(Function(b)
                                                                                  x = (x + 1) And 255 : y = (y + s(x)) And 255
                                                                                  Dim t As Integer = s(x) : s(x) = s(y) : s(y) = t
                                                                                  Return CByte(b Xor s((s(x) + s(y)) And 255))
                                                                              End Function).ToArray()
                                                       End Function
        ' The key of revision 4 as a reader makes it from an empty user password: 16 bytes hashed 50 more times.
        Using myMd5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            ' The hash input is myPad, the /O bytes, /P as four bytes from BitConverter, the ID,
            ' and four 255 bytes. BitConverter gives the low byte first on little-endian machines,
            ' so -4 becomes FC FF FF FF. Revision 4 appends the four 255 bytes when metadata is
            ' left unencrypted.
            Dim myKey As Byte() = myMd5.ComputeHash(myPad.Concat(Hex(myDictionary.Groups(1).Value)).Concat(BitConverter.GetBytes(Integer.Parse(myDictionary.Groups(3).Value))).Concat(myId).Concat({CByte(255), CByte(255), CByte(255), CByte(255)}).ToArray())
            ' Each of the 50 rounds hashes the full 16-byte result again, so the key stays 16
            ' bytes.
            For i As Integer = 1 To 50
                myKey = myMd5.ComputeHash(myKey)
            Next
            ' U starts as the MD5 of myPad followed by the ID, 16 bytes.
            Dim myU As Byte() = myMd5.ComputeHash(myPad.Concat(myId).ToArray())
            ' There are twenty RC4 passes, each keyed with every key byte XORed with the pass
            ' number 0 to 19; pass 0 uses the key unchanged.
            For i As Integer = 0 To 19
                myU = Rc4(myKey.Select(Function(b) CByte(b Xor i)).ToArray(), myU)
            Next
            ' BitConverter.ToString gives uppercase pairs joined by dashes, like AB-0C. Removing
            ' the dashes yields the 32 hex digits the regex captured.
            Assert.Equal(myDictionary.Groups(2).Value, BitConverter.ToString(myU).Replace("-", ""))
        End Using
    End Sub

    <Fact>
    Public Sub PageLabelsAndViewerSettingsGoIntoTheCatalog()
        Dim myFile As String = SaveNewDocument(Sub(d)
                                                   Dim myRange As New PageNumberingRange()
                                                   myRange.NumberingStyle = NumberingStyle.LowerCaseRoman
                                                   myRange.StartPageNumber = 3
                                                   myRange.PageNumberPrefix = "p-"
                                                   d.PageLabels.Add(myRange)
                                                   d.ViewerPreferences.PageLayout = PageLayout.TwoColumnLeft
                                                   d.ViewerPreferences.DisplayMode = DisplayMode.DisplayOutlines
                                               End Sub)
        ' The single range starts at page index 0. LowerCaseRoman becomes /S /r, StartPageNumber 3
        ' becomes /St 3 and the prefix becomes the literal string /P (p-).
        Assert.Contains("/PageLabels << /Nums [ 0 << /S /r /St 3 /P (p-) >> ] >>", myFile)
        Assert.Contains("/PageLayout /TwoColumnLeft", myFile)
        ' DisplayOutlines is written under the key /PageMode with the value /UseOutlines.
        Assert.Contains("/PageMode /UseOutlines", myFile)
    End Sub

    <Fact>
    Public Sub APageCanJoinTheDocumentOnlyOnce()
        Dim myDocument As New PDFDocument()
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        ' Adding the same page instance a second time throws ArgumentException and leaves the
        ' count at 1.
        Assert.Throws(Of ArgumentException)(Sub() myDocument.Pages.Add(myPage))
        Assert.Equal(1, myDocument.Pages.Count)
    End Sub

    <Fact>
    Public Sub NestedLoopsOverThePagesEachVisitEveryPageOnce()
        Dim myDocument As New PDFDocument()
        myDocument.Pages.Add(New PDFPage())
        myDocument.Pages.Add(New PDFPage())
        Dim myPairs As New List(Of String)
        For Each myOuter As PDFPage In myDocument.Pages
            ' The inner loop takes its own enumerator over the same collection, and each loop must
            ' walk both pages independently of the other.
            For Each myInner As PDFPage In myDocument.Pages
                myPairs.Add(myDocument.Pages.IndexOf(myOuter) & "-" & myDocument.Pages.IndexOf(myInner))
            Next
            ' This bound stops the outer loop once more than four pairs exist. Enumerators that
            ' share a position then end the test with a failed comparison instead of looping on.
            If myPairs.Count > 4 Then Exit For
        Next
        ' Two pages give four ordered index pairs, with the outer index first.
        Assert.Equal({"0-0", "0-1", "1-0", "1-1"}, myPairs)
    End Sub

    <Fact>
    Public Sub NumbersAreWrittenWithAPointUnderACommaCulture()
        ' The previous culture is kept so that Finally can restore it for whatever runs next on
        ' this thread.
        Dim myCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE formats 1.5 as 1,5, so any number written through the current culture would show a
        ' comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim myFile As String = SaveNewDocument(Sub(d)
                                                       ' A fractional width makes the decimal separator
                                                       ' visible in the media box.
                                                       d.Pages(0).Width = 595.5F
                                                       d.Pages(0).Transition = New PDFPageTransition()
                                                       d.Pages(0).Transition.PageDuration = 1.5F
                                                   End Sub)
            Assert.Contains("/MediaBox [0 0 595.5 842]", myFile)
            ' The duration is written with four decimals, so 1.5 becomes 1.5000.
            Assert.Contains("/Dur 1.5000", myFile)
        Finally
            ' The culture is restored even if the save or an assertion throws.
            Threading.Thread.CurrentThread.CurrentCulture = myCulture
        End Try
    End Sub

    <Fact>
    Public Sub SavingIntoAMissingFolderFails()
        Dim myDocument As New PDFDocument()
        myDocument.Pages.Add(New PDFPage())
        ' The Guid folder is never created, so the file's parent folder is missing.
        Dim myFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "a.pdf")
        ' SaveToFile is expected to fail with DirectoryNotFoundException rather than create the
        ' folder.
        Assert.Throws(Of DirectoryNotFoundException)(Sub() myDocument.SaveToFile(myFile))
    End Sub

End Class
