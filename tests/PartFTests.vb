Imports System.Text.RegularExpressions
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Forms

''' <summary>
''' Part F: form fields of a page, written with the document.
''' </summary>
Public Class PartFTests

    ''' <summary>
    ''' The objects an array entry of an object refers to ("/Fields [4 0 R 9 0 R]").
    ''' </summary>
    Private Shared Function GetReferenced(ByVal File As String, ByVal Holder As String, ByVal Key As String) As List(Of String)
        ' Finds the first "Key [ ... ]" array in the holder's text. Each "n 0 R" inside it becomes
        ' the text of object n via GetObject, in array order, so callers can index fields and
        ' widgets by position. Only references with generation 0 are matched.
        Dim myArray As Match = Regex.Match(Holder, Regex.Escape(Key) & " \[([^\]]*)\]")
        ' Naming the key in the failure message shows which entry the test expected.
        Assert.True(myArray.Success, Key & " is missing")
        Dim myResult As New List(Of String)
        For Each myReference As Match In Regex.Matches(myArray.Groups(1).Value, "(\d+) 0 R")
            myResult.Add(PartGTests.GetObject(File, Integer.Parse(myReference.Groups(1).Value)))
        Next
        Return myResult
    End Function

    Private Shared Function GetFormFields(ByVal File As String) As List(Of String)
        ' The catalog must refer to the AcroForm dictionary indirectly; an inline /AcroForm << >>
        ' would not match, and the assertion fails.
        Dim myForm As Match = Regex.Match(File, "/AcroForm (\d+) 0 R")
        Assert.True(myForm.Success, "the catalog has no /AcroForm")
        ' The returned list holds only the top-level fields from /Fields; tests reach grouped or
        ' merged children through /Kids.
        Return GetReferenced(File, PartGTests.GetObject(File, Integer.Parse(myForm.Groups(1).Value)), "/Fields")
    End Function

    Private Shared Function NewTextBox(ByVal Name As String, ByVal Value As String) As PDFTextBoxField
        Dim myField As New PDFTextBoxField(Name)
        ' Rectangle in points from the page's top-left: x 50, top 100, 200 wide, 20 high.
        myField.Appearance.Rectangle = New RectangleF(50, 100, 200, 20)
        myField.Value = Value
        Return myField
    End Function

    <Fact>
    Public Sub PageKeepsATextFieldAndACheckBoxWithTheirValues()
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          ' The value holds parentheses, to check that they
                                                          ' are escaped inside the written literal string.
                                                          p.Fields.Add(NewTextBox("name", "Jane (Doe)"))
                                                          Dim myCheck As New PDFCheckBoxField("agreed")
                                                          myCheck.CheckedNormalAppearance.Rectangle = New RectangleF(50, 150, 15, 15)
                                                          myCheck.Checked = True
                                                          p.Fields.Add(myCheck)
                                                      End Sub)
        ' /Fields keeps the order in which the fields were added: the text field first, then the
        ' check box.
        Dim myFields As List(Of String) = GetFormFields(myFile)
        Assert.Equal(2, myFields.Count)
        Assert.Contains("/FT /Tx", myFields(0))
        Assert.Contains("/T (name)", myFields(0))
        ' Each parenthesis in the value is escaped with a backslash inside the literal string.
        Assert.Contains("/V (Jane \(Doe\))", myFields(0))
        Assert.Contains("/FT /Btn", myFields(1))
        Assert.Contains("/T (agreed)", myFields(1))
        ' A checked box writes the name /Yes as its value, since no other export value is set.
        Assert.Contains("/V /Yes", myFields(1))
        ' The widgets stand in the page's /Annots and point back at their fields.
        Dim myPage As Match = Regex.Match(myFile, "(?m)^\d+ 0 obj\s*<<\s*/Type /Page\b.*?endobj", RegexOptions.Singleline)
        Dim myWidgets As List(Of String) = GetReferenced(myFile, myPage.Value, "/Annots")
        ' One widget per field, in the same order as the fields.
        Assert.Equal(2, myWidgets.Count)
        Assert.Contains("/Subtype /Widget", myWidgets(0))
        ' /Rect uses PDF's bottom-up coordinates. On this 842-high page the top of 100 gives 842 -
        ' 100 = 742, the bottom of 120 gives 722, and x runs from 50 to 50 + 200 = 250.
        Assert.Contains("/Rect [50 722 250 742]", myWidgets(0))
        ' The check box widget shows its on state, /Yes, as its appearance state.
        Assert.Contains("/AS /Yes", myWidgets(1))
        Dim myTextNumber As String = Regex.Match(myFields(0), "^(\d+) 0 obj").Groups(1).Value
        ' The widget is an object of its own that points back to its field with /Parent, rather
        ' than being merged into the field dictionary.
        Assert.Contains("/Parent " & myTextNumber & " 0 R", myWidgets(0))
        ' The text field's appearance draws its value.
        Dim myAppearance As Match = Regex.Match(myWidgets(0), "/AP <</N (\d+) 0 R")
        Assert.True(myAppearance.Success)
        Assert.Contains("/Subtype /Form", PartGTests.GetObject(myFile, Integer.Parse(myAppearance.Groups(1).Value)))
    End Sub

    <Fact>
    Public Sub AnUncheckedBoxIsOffAndShowsTheOffAppearance()
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          Dim myCheck As New PDFCheckBoxField("agreed")
                                                          ' The box is left unchecked with an export value of
                                                          ' Accepted. The field's value is /Off, and the
                                                          ' widget shows /Off while its normal appearances
                                                          ' still hold both states, Accepted first.
                                                          myCheck.ExportValue = "Accepted"
                                                          p.Fields.Add(myCheck)
                                                      End Sub)
        Dim myField As String = GetFormFields(myFile)(0)
        Assert.Contains("/V /Off", myField)
        Dim myWidget As String = GetReferenced(myFile, myField, "/Kids")(0)
        Assert.Contains("/AS /Off", myWidget)
        Assert.Matches("/N <</Accepted \d+ 0 R /Off \d+ 0 R>>", myWidget)
    End Sub

    <Fact>
    Public Sub ADottedNameMakesAGroupFieldWithTheLastPartAsKid()
        ' The dotted name is split at the dot. The top-level field "address" holds only the group,
        ' and its one kid "city" carries the value.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p) p.Fields.Add(NewTextBox("address.city", "Bern")))
        Dim myGroup As String = GetFormFields(myFile)(0)
        Assert.Contains("/T (address)", myGroup)
        ' The kid is reached through the group's /Kids, because /Fields lists only "address".
        Dim myKid As String = GetReferenced(myFile, myGroup, "/Kids")(0)
        Assert.Contains("/T (city)", myKid)
        Assert.Contains("/V (Bern)", myKid)
    End Sub

    <Fact>
    Public Sub TwoFieldsOfOneNameBecomeOneFieldWithTwoWidgets()
        ' Two text boxes named "total" merge into a single field in /Fields, with each box kept as
        ' one of its two /Kids widgets.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          p.Fields.Add(NewTextBox("total", "12"))
                                                          p.Fields.Add(NewTextBox("total", "12"))
                                                      End Sub)
        Dim myFields As List(Of String) = GetFormFields(myFile)
        Assert.Equal(1, myFields.Count)
        Assert.Equal(2, GetReferenced(myFile, myFields(0), "/Kids").Count)
    End Sub

    <Fact>
    Public Sub FlagsAndMaxLenAreWrittenAndTheValueIsCut()
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          ' NewTextBox first sets an empty value. Only after
                                                          ' MaxLen is 4 is "abcdef" assigned, and the written
                                                          ' value holds its first four characters.
                                                          Dim myField As PDFTextBoxField = NewTextBox("code", "")
                                                          myField.MaxLen = 4
                                                          myField.Multiline = True
                                                          myField.Value = "abcdef"
                                                          myField.ReadOnly = True
                                                          p.Fields.Add(myField)
                                                      End Sub)
        Dim myDictionary As String = GetFormFields(myFile)(0)
        ' Read-only is 1 and multiline 4096.
        Assert.Contains("/Ff 4097", myDictionary)
        ' The limit itself is written as /MaxLen next to the flags.
        Assert.Contains("/MaxLen 4", myDictionary)
        Assert.Contains("/V (abcd)", myDictionary)
    End Sub

    <Fact>
    Public Sub AFieldCanOnlyBeAddedToTheFieldsOfAPage()
        ' A field added to the document's own Fields collection throws a PDFException. Its message
        ' names page.Fields.Add, the call that does work.
        Dim myDocument As New PDFDocument()
        Dim myError As PDFException = Assert.Throws(Of PDFException)(Sub() myDocument.Fields.Add(NewTextBox("name", "x")))
        Assert.Contains("page.Fields.Add", myError.Message)
    End Sub

    <Fact>
    Public Sub FdfDataFillsTheFieldsByTheirFullNames()
        ' Fields are built on a page. An FDF is then parsed from memory, and its values are
        ' applied to them by full dotted name.
        Dim myDocument As New PDFDocument()
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        myPage.Fields.Add(NewTextBox("person.name", ""))
        Dim myCombo As New PDFDropDownListField("city")
        myCombo.Items.Add(New PDFListItem("Paris", "PA"))
        myCombo.Items.Add(New PDFListItem("Rome", "RO"))
        myPage.Fields.Add(myCombo)
        ' The drop-down list's entry has neither flags (/Ff) nor kids of its own.
        Dim myFdf As String = "%FDF-1.2" & vbLf &
            "1 0 obj" & vbLf & "<< /FDF << /Fields [ << /T (person) /Kids [ << /T (name) /V (Jane) >> ] >> << /T (city) /V (RO) >> ] >> >>" & vbLf & "endobj" & vbLf &
            "trailer" & vbLf & "<< /Root 1 0 R >>" & vbLf & "%%EOF" & vbLf
        Using myStream As New MemoryStream(Text.Encoding.ASCII.GetBytes(myFdf))
            ' The FDF nests "name" under "person", and that entry is matched to the page field
            ' "person.name". The city entry carries the export value RO, not the display text
            ' Rome.
            myDocument.Form.ImportData(FDFFile.FromStream(myStream))
        End Using
        ' The document's Fields lookup takes the full dotted name.
        Assert.Equal("Jane", myDocument.Fields("person.name").Value)
        Assert.Equal("RO", myDocument.Fields("city").Value)
    End Sub

    <Fact>
    Public Sub FdfSetFlagsKeepTheFlagsTheyDoNotName()
        Dim myDocument As New PDFDocument()
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        Dim myField As PDFTextBoxField = NewTextBox("name", "")
        myField.ReadOnly = True
        myPage.Fields.Add(myField)
        ' /SetFf 2 turns on Required only; ReadOnly, which it does not name, stays on.
        Dim myFdf As String = "%FDF-1.2" & vbLf &
            "1 0 obj" & vbLf & "<< /FDF << /Fields [ << /T (name) /V (Jane) /SetFf 2 >> ] >> >>" & vbLf & "endobj" & vbLf &
            "trailer" & vbLf & "<< /Root 1 0 R >>" & vbLf & "%%EOF" & vbLf
        ' The FDF holds one field, "name", with a value and /SetFf 2.
        Using myStream As New MemoryStream(Text.Encoding.ASCII.GetBytes(myFdf))
            myDocument.Form.ImportData(FDFFile.FromStream(myStream))
        End Using
        Assert.True(myDocument.Fields("name").Required)
        ' The field was made read-only on the page before the import.
        Assert.True(myDocument.Fields("name").ReadOnly)
    End Sub

    <Fact>
    Public Sub ChoiceFieldsKeepTheirItemsAndSelection()
        ' Each item pairs display text with an export value ("Apple", "a"). Selection is by index:
        ' the list box selects its second item and the combo box its first.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          Dim myList As New PDFListBoxField("fruit")
                                                          myList.Appearance.Rectangle = New RectangleF(50, 100, 150, 60)
                                                          myList.Items.Add(New PDFListItem("Apple", "a"))
                                                          myList.Items.Add(New PDFListItem("Pear", "p"))
                                                          myList.SelectedIndex = 1
                                                          p.Fields.Add(myList)
                                                          Dim myCombo As New PDFDropDownListField("city")
                                                          myCombo.Appearance.Rectangle = New RectangleF(50, 200, 150, 20)
                                                          myCombo.Items.Add(New PDFListItem("Paris", "PA"))
                                                          myCombo.SelectedIndex = 0
                                                          p.Fields.Add(myCombo)
                                                      End Sub)
        Dim myFields As List(Of String) = GetFormFields(myFile)
        ' A list box has no flag bits here; a combo box has Combo, 1 << 17.
        Assert.Contains("/Ff 0", myFields(0))
        ' Selecting index 1 writes the export value p as /V and the index itself as /I [1].
        Assert.Contains("/V (p)", myFields(0))
        Assert.Contains("/I [1]", myFields(0))
        ' /Opt writes each item as a pair, export value first and display text second.
        Assert.Contains("/Opt [[(a)(Apple)]", myFields(0))
        ' 131072 is 1 << 17, the Combo flag.
        Assert.Contains("/Ff 131072", myFields(1))
        Assert.Contains("/V (PA)", myFields(1))
        Assert.Contains("/Opt [[(PA)(Paris)]", myFields(1))
    End Sub

    <Fact>
    Public Sub ARadioFieldKeepsItsCheckedItem()
        ' Three radio items placed 30 points apart, with the second one checked.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          Dim myRadio As New PDFRadioButtonListField("color")
                                                          For i As Integer = 0 To 2
                                                              Dim myItem As New PDFRadioButtonItem()
                                                              myItem.Value = "c" & i
                                                              myItem.CheckedNormalAppearance.Rectangle = New RectangleF(50 + i * 30, 100, 15, 15)
                                                              myRadio.Items.Add(myItem)
                                                          Next
                                                          myRadio.Items(1).Checked = True
                                                          p.Fields.Add(myRadio)
                                                      End Sub)
        Dim myField As String = GetFormFields(myFile)(0)
        ' Radio 1 << 15 and NoToggleToOff 1 << 14.
        Assert.Contains("/Ff 49152", myField)
        ' The field's value is the name of the checked item's Value, c1; 49152 is 32768 + 16384.
        Assert.Contains("/V /c1", myField)
        Dim myWidgets As List(Of String) = GetReferenced(myFile, myField, "/Kids")
        ' Each item is a widget under the field's /Kids, in item order.
        Assert.Equal(3, myWidgets.Count)
        ' The checked item's widget shows c1, and the others show /Off.
        Assert.Contains("/AS /c1", myWidgets(1))
        Assert.Contains("/AS /Off", myWidgets(2))
    End Sub

    ''' <summary>
    ''' A PDF file of the given objects (numbered from 1, the first the catalog) with its
    ''' cross-reference table.
    ''' </summary>
    Private Shared Function ClassicPdf(ByVal Objects As String()) As Byte()
        ' Builds a classic PDF. Each object's offset is the builder's length before it is
        ' appended, and because the text is written as Latin-1 bytes, these character counts equal
        ' byte offsets.
        Dim myText As New Text.StringBuilder("%PDF-1.7" & vbLf)
        Dim myOffsets As New List(Of Integer)
        For i As Integer = 0 To Objects.Length - 1
            myOffsets.Add(myText.Length)
            myText.Append(i + 1).Append(" 0 obj" & vbLf).Append(Objects(i)).Append(vbLf & "endobj" & vbLf)
        Next
        Dim myXref As Integer = myText.Length
        ' The xref subsection starts at 0 and has one entry more than there are objects, because
        ' entry 0 is the free-list head with generation 65535. Each entry is a ten-digit offset, a
        ' five-digit generation and a type letter, with a space before the line feed.
        myText.Append("xref" & vbLf & "0 " & (Objects.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each myOffset As Integer In myOffsets
            myText.Append(myOffset.ToString("0000000000")).Append(" 00000 n " & vbLf)
        Next
        ' /Size counts that extra entry too, and startxref gives the offset of the "xref" keyword
        ' recorded in myXref.
        myText.Append("trailer" & vbLf & "<< /Size " & (Objects.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & myXref & vbLf & "%%EOF" & vbLf)
        Return Text.Encoding.GetEncoding(28591).GetBytes(myText.ToString())
    End Function

    <Fact>
    Public Sub MergedWidgetsOfAnotherFileBecomeFieldsOfTheForm()
        ' A unique folder per run, so the source and merged files cannot clash; it is deleted
        ' recursively once the merged file has been read.
        Dim myFolder As String = Path.Combine(Path.GetTempPath(), "partf_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(myFolder)
        Dim mySource As String = Path.Combine(myFolder, "form.pdf")
        Dim myMerged As String = Path.Combine(myFolder, "merged.pdf")
        ' Tail of a stream object: an empty 15 by 15 form, used as every appearance state below.
        ' The last object adds the leading "<< ".
        Dim myState As String = "/Type /XObject /Subtype /Form /BBox [0 0 15 15] /Length 0 >>" & vbLf & "stream" & vbLf & vbLf & "endstream"
        ' Objects 4 to 6 are fields merged with their widgets. Object 7 is a radio field whose
        ' widgets 8 and 9 point back with /Parent, and the page's /Annots lists widgets 4, 5, 6, 8
        ' and 9 but not object 7.
        File.WriteAllBytes(mySource, ClassicPdf(New String() {
            "<< /Type /Catalog /Pages 2 0 R /AcroForm << /Fields [4 0 R 5 0 R 6 0 R 7 0 R] /DA (/Helv 0 Tf 0 g) >> >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Annots [4 0 R 5 0 R 6 0 R 8 0 R 9 0 R] >>",
            "<< /Type /Annot /Subtype /Widget /FT /Tx /T (fullname) /V (Ada) /Rect [100 700 300 720] /DA (/Helv 12 Tf 0 0 1 rg) /MK << /BG [1 1 0] >> >>",
            "<< /Type /Annot /Subtype /Widget /FT /Btn /T (subscribe) /V /Yes /AS /Yes /Rect [100 650 115 665] /AP << /N << /Yes 10 0 R /Off 10 0 R >> >> >>",
            "<< /Type /Annot /Subtype /Widget /FT /Ch /Ff 131072 /T (country) /V (CH) /Opt [[(DE)(Germany)] [(CH)(Switzerland)]] /Rect [100 600 250 620] >>",
            "<< /FT /Btn /Ff 49152 /T (size) /V /M /Kids [8 0 R 9 0 R] >>",
            "<< /Type /Annot /Subtype /Widget /Parent 7 0 R /Rect [100 550 115 565] /AS /Off /AP << /N << /S 10 0 R /Off 10 0 R >> >> >>",
            "<< /Type /Annot /Subtype /Widget /Parent 7 0 R /Rect [130 550 145 565] /AS /M /AP << /N << /M 10 0 R /Off 10 0 R >> >> >>",
            "<< " & myState}))
        ' Merging the single source file writes a new file whose catalog must again hold the
        ' source's form.
        PDFFile.PDFFile.MergeFiles(myMerged, New String() {mySource})
        Dim myFields As List(Of String) = GetFormFields(Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(myMerged)))
        Directory.Delete(myFolder, True)
        ' Four top-level fields, as in the source's /Fields.
        Assert.Equal(4, myFields.Count)
        ' The text field keeps its value and the color from its /DA, " 0 0 1 rg".
        Assert.Contains(myFields, Function(f) f.Contains("/T (fullname)") AndAlso f.Contains("/V (Ada)") AndAlso f.Contains(" 0 0 1 rg"))
        Assert.Contains(myFields, Function(f) f.Contains("/T (subscribe)") AndAlso f.Contains("/V /Yes"))
        ' The choice field keeps the 131072 flag it had in the source.
        Assert.Contains(myFields, Function(f) f.Contains("/T (country)") AndAlso f.Contains("/V (CH)") AndAlso f.Contains("/Ff 131072"))
        ' The two widgets of the radio field come back as one field with both kids.
        Assert.Contains(myFields, Function(f) f.Contains("/T (size)") AndAlso f.Contains("/V /M") AndAlso Regex.IsMatch(f, "/Kids \[\d+ 0 R \d+ 0 R \]"))
    End Sub

    <Fact>
    Public Sub AFieldSignedBeforeItIsAddedIsSignedWhenSaved()
        ' A self-signed test certificate (RSA 1024, CN=Part F test signer) with its key, password "partf".
        Dim myPfx As String = "MIIGEQIBAzCCBdcGCSqGSIb3DQEHAaCCBcgEggXEMIIFwDCCAr8GCSqGSIb3DQEHBqCCArAwggKsAgEAMIICpQYJKoZIhvcN" &
            "AQcBMBwGCiqGSIb3DQEMAQMwDgQIKZ7kcfBCQHACAggAgIICeLaRfzmgL3o3sAjoPZKTVFRDMMliHpfpMAA2sB5QkibYXwoS" &
            "JPnneuPwiLW588HpekOLkLkTHZDSoaBKcozqep/dvhGSvHdJ2+e0v2eeFTmU7f6sepb7THV37F1vcxx6G+b1WyrUAZWADsXA" &
            "IQV2VJaWGNQ9do4iumBn8WS7UpgRMVDOxZKFTdEjIAb/6ttzN3ltfNvgfxFfl01gz5FiDo3y2QmHbGfYn44eWwXpk6dX72xa" &
            "2FkzczFiyiQuEwmswSArZCfJxXHy1Y0SIHL88ecdYFmviwaCloF7Sn8ybg/tJuSzDbJl/y/NCTYE795cQepdptLHQr8N9CzI" &
            "+NLsMzyeytFAujP3edDEdIeA7mZqtyIsd81vF1UnJ6rtPnNp4GJiqU6a5ygV5Fl7lcZJe9HKyHqYfQ9dsyH4sNF2aVk1S7Xn" &
            "8Jf3oS9VlWCWo4q618XUDr+i1BJQoo7kzYX3zxMQ+5BW5hpWQVOCdzBJ/GqNv9nWL7whMNT4H0IMV76fU2sc11+KmTmvDagh" &
            "gBKR/kC5CUkxbFYsnZLMbYiUEozCCi6Aacdv4VSnNo5G2sKRqUXF7FPphvfMBqpeZoeVG82ediloBzF+CQS8S2VRxMgu1GxT" &
            "c/7r6Fg3UKy+q1aU81f3Rtyzn8rc9eN82nwqKVhKVTr31LcGgLWKkHvbzpWqFMmMweqhIFZkdkd1PoqfRWKWhqhwba+rF7NB" &
            "i7KKOp+qQ7bVkpiVVOyjWbEMmyVW0D+wn0VaedXeq2ngUfT5YIWIu6vfBJy1TboOf6+p9T3Uil1v4CGXIxVT7iec7WYppzIu" &
            "oA+qfMyKbZ1nfPd3UTy6cjdlg1uPMIIC+QYJKoZIhvcNAQcBoIIC6gSCAuYwggLiMIIC3gYLKoZIhvcNAQwKAQKgggKmMIIC" &
            "ojAcBgoqhkiG9w0BDAEDMA4ECMWXFqCBlywOAgIIAASCAoBrlfyAdE/s65iY7BeJ4+8hFQ7sX7vZZpZJr9vP4ve5xpEdfBCA" &
            "+kaL4/xzR9sZA5UjeO8sv9B9CVLhu6ARMJ3YSyA7MXQ4TWEH1K2KLlvYBxaMkP3DSHl/o3ytyymIdU/FQOs+oSO7Owana6C9" &
            "jO1S2tBorP57stVTtPF50TTeqLpH9RcHb8CmZYUQfLzO+ggdcJNNIhSneC3Fgnu/raye2P6RV8KPPSviTehHj37grmO1BDfj" &
            "P1lKzwhx/sOTLbOaTU90Bz/KruHYRx1V6WBpUMoNlClvH2BehsDBgmx0TLtbUTfrWL+xgSaR19xVtJBnjULLsYiX34fIJEhp" &
            "h0UbubLxUyugbCAT+Gb9ouCp7MEli9QGxab5Lymk36r8XIbY1/5IRhegAkmJ7TstpeUsBSMERhlwFbR0YUNig6t+8vQzRzfF" &
            "0XY1/juBGS3r3vihrk4G4jAFbvkKol4Xt0GITK4K+1Ecxs/PS9RfdeXe9ll9+18WT2w/axjbOZJrUUw7d8UAhwa0EClgguzq" &
            "znSxioP72Ndt5l/mRNKV9asOaR7Oo8DIT0VoNbsgWqE9TdB8DgMN9b6tbWzlmGVy6ecEnZkDOovrnmYmaAnRawpkDh6djSPj" &
            "nt2MgRrgnAQvEllFafaMOCB0yI59yEnv837Xe3QdlWh2lOpnetkMKs7qdF83YK0AB0WPIGcgX/Gnasbk4zvVziEVv2SzgcZM" &
            "bJFVazQ7c7WSGmun1oCKP8Z+9SW9Ma9tcz+tYwDHYRXbO7a5Q6E24nS3eGT1Frye4aKYQpBjK+atlb3qC1K/afammo+e1hlF" &
            "65tCxIc53ruuEM49Smqi8fmbQ5YsIJCSo9TdMSUwIwYJKoZIhvcNAQkVMRYEFELAVwHB7R/GIqmkY2jw6RUOcTkXMDEwITAJ" &
            "BgUrDgMCGgUABBRQAt9BbgPzh0pWJMLBbUD6ih48hAQIs7vaORhzz7wCAggA"
        Dim mySignature As New GARSALIX.Components.PDF4NET.Security.PDFDigitalSignature()
        ' The certificate and its key are loaded from the base64 bytes with the password, and the
        ' key is marked exportable.
        mySignature.Certificate = New Global.System.Security.Cryptography.X509Certificates.X509Certificate2(Convert.FromBase64String(myPfx), "partf", Global.System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.Exportable)
        mySignature.Reason = "Test"
        ' The signature is assigned before the field is added to the page; the signing itself
        ' happens when the document is saved.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          Dim mySigned As New PDFSignatureField("signature")
                                                          mySigned.Appearance.Rectangle = New RectangleF(50, 100, 150, 40)
                                                          mySigned.Signature = mySignature
                                                          p.Fields.Add(mySigned)
                                                      End Sub)
        Dim myField As String = GetFormFields(myFile)(0)
        Assert.Contains("/FT /Sig", myField)
        ' A signature field's /V refers to the signature dictionary object.
        Dim myValue As String = PartGTests.GetObject(myFile, Integer.Parse(Regex.Match(myField, "/V (\d+) 0 R").Groups(1).Value))
        Assert.Contains("/Type /Sig", myValue)
        ' adbe.pkcs7.sha1: the signed data holds the SHA-1 digest of the bytes /ByteRange names.
        Dim myRange As Match = Regex.Match(myValue, "/ByteRange \[\s*(\d+)\s+(\d+)\s+(\d+)\s+(\d+)\s*\]")
        Assert.True(myRange.Success)
        ' Latin-1 turns the text back into the exact saved bytes, so the digest covers the same
        ' bytes the writer signed.
        Dim myBytes As Byte() = Text.Encoding.GetEncoding(28591).GetBytes(myFile)
        Dim myData As New List(Of Byte)
        ' The two ranges are joined in order, leaving out the gap between them.
        myData.AddRange(myBytes.Skip(Integer.Parse(myRange.Groups(1).Value)).Take(Integer.Parse(myRange.Groups(2).Value)))
        myData.AddRange(myBytes.Skip(Integer.Parse(myRange.Groups(3).Value)).Take(Integer.Parse(myRange.Groups(4).Value)))
        ' Hex digest, lowercased to match the lowercased /Contents text.
        Dim myDigest As String = BitConverter.ToString(Global.System.Security.Cryptography.SHA1.Create().ComputeHash(myData.ToArray())).Replace("-", "").ToLowerInvariant()
        ' The first range starts at 0, so its length is also where it ends. The gap from there to
        ' the second range's offset is the /Contents hex string, angle brackets included.
        Dim myContents As String = myFile.Substring(Integer.Parse(myRange.Groups(2).Value), Integer.Parse(myRange.Groups(3).Value) - Integer.Parse(myRange.Groups(2).Value)).ToLowerInvariant()
        ' "3082" opens a DER SEQUENCE with a two-byte length, the outer structure of the PKCS#7
        ' signed data.
        Assert.StartsWith("<3082", myContents)
        ' "0414" is a DER OCTET STRING of 20 bytes, the length of a SHA-1 digest, so this finds
        ' the digest inside the signed data.
        Assert.Contains("0414" & myDigest, myContents)
    End Sub

    <Fact>
    Public Sub FlatteningDrawsTheFieldsOnThePageAndDropsTheForm()
        ' Compression is off so the flattened form's content is readable. FlattenFormFields runs
        ' before the save, so the fields are drawn on the page instead of being written as a form.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          d.UseCompression = False
                                                          p.Fields.Add(NewTextBox("name", "Jane"))
                                                          d.Form.FlattenFormFields()
                                                      End Sub)
        ' The flattened file has no form left, and no widget annotation remains.
        Assert.DoesNotContain("/AcroForm", myFile)
        Assert.DoesNotContain("/Subtype /Widget", myFile)
        ' The page draws the field's appearance, a form XObject written with the page.
        Dim myName As String = Regex.Match(myFile, "/(Fm_\w+) Do").Groups(1).Value
        Assert.NotEqual("", myName)
        Dim myForm As String = PartGTests.GetObject(myFile, Integer.Parse(Regex.Match(myFile, "/" & myName & " (\d+) 0 R").Groups(1).Value))
        Assert.Contains("/Subtype /Form", myForm)
        ' The value "Jane", written as a hex string.
        Assert.Contains("<4A616E65> Tj", myForm)
    End Sub

    <Fact>
    Public Sub TheBackgroundAndTheTextStayInsideTheWidgetsBox()
        ' A background color is set, so the appearance draws a filled rectangle in addition to the
        ' text.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          d.UseCompression = False
                                                          Dim myField As PDFTextBoxField = NewTextBox("name", "Jane")
                                                          myField.Appearance.BackColor = New GARSALIX.Components.PDF4NET.Graphics.PDFColor(CByte(220), CByte(220), CByte(255))
                                                          p.Fields.Add(myField)
                                                      End Sub)
        ' The single widget is the text field's only kid.
        Dim myWidget As String = GetReferenced(myFile, GetFormFields(myFile)(0), "/Kids")(0)
        Dim myForm As String = PartGTests.GetObject(myFile, Integer.Parse(Regex.Match(myWidget, "/AP <</N (\d+) 0 R").Groups(1).Value))
        ' The form's content moves the origin to the top edge (20 high), the background is
        ' drawn down from there, and the text is placed after moving the origin back down.
        Assert.Contains("1 0 0 1 0 20.0000 cm", myForm)
        ' Background rectangle from y -20 to 0, 200 wide and 20 high, the widget's own size.
        Assert.Matches("0 -20 200 20 re", myForm)
        ' The text is marked as variable text with "/Tx BMC" after the origin is moved back down
        ' by 20.
        Assert.Matches("1 0 0 1 0 -20 cm\s*/Tx BMC", myForm)
    End Sub

    <Fact>
    Public Sub RemovingANestedFieldKeepsItsSiblingsAndAPageLookupKeepsTheWidget()
        ' The field is removed by its full name through the document, and its sibling under the
        ' same group stays. A second, empty page then finds no field, and looking the field up
        ' does not change its rectangle's Left of 50.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          p.Fields.Add(NewTextBox("address.city", "Bern"))
                                                          p.Fields.Add(NewTextBox("address.zip", "3000"))
                                                          d.Fields.Remove("address.city")
                                                          ' A page without the field finds nothing and leaves its widget active.
                                                          Dim myOther As New PDFPage()
                                                          d.Pages.Add(myOther)
                                                          Assert.NotNull(d.Fields("address.zip"))
                                                          Assert.Null(myOther.Fields("address.zip"))
                                                          Assert.Equal(50.0F, CType(d.Fields("address.zip"), PDFTextBoxField).Appearance.Rectangle.Left)
                                                      End Sub)
        ' The group "address" is still the single top-level field.
        Dim myGroup As String = GetFormFields(myFile)(0)
        Assert.Contains("/T (address)", myGroup)
        Dim myKids As List(Of String) = GetReferenced(myFile, myGroup, "/Kids")
        ' Only "zip" is left under /Kids.
        Assert.Equal(1, myKids.Count)
        Assert.Contains("/T (zip)", myKids(0))
    End Sub

    <Fact>
    Public Sub TheFormsDefaultAppearanceNamesAFontWhenFieldsShareIt()
        ' Two text fields share the default font. The AcroForm's /DA then names a font resource
        ' with size 0, which asks viewers to size the text automatically.
        Dim myFile As String = PartGTests.SaveOnePage(Sub(d, p)
                                                          p.Fields.Add(NewTextBox("first", "a"))
                                                          p.Fields.Add(NewTextBox("second", "b"))
                                                      End Sub)
        Dim myForm As String = PartGTests.GetObject(myFile, Integer.Parse(Regex.Match(myFile, "/AcroForm (\d+) 0 R").Groups(1).Value))
        Assert.Matches("/DA \(/\w+ 0 Tf\)", myForm)
    End Sub

    <Fact>
    Public Sub RemovingItemsKeepsTheSelectionOnItsItem()
        ' The selection follows its item, not its index. After RemoveAt(0), c2 is still selected
        ' at index 1; removing the selected item clears the selection, and Clear gives
        ' SelectedIndex -1.
        Dim myRadio As New PDFRadioButtonListField("color")
        For i As Integer = 0 To 2
            Dim myItem As New PDFRadioButtonItem()
            myItem.Value = "c" & i
            myRadio.Items.Add(myItem)
        Next
        myRadio.Items(2).Checked = True
        myRadio.Items.RemoveAt(0)
        Assert.Equal("c2", myRadio.SelectedItem.Value)
        myRadio.Items.Remove(myRadio.Items(1))
        Assert.Null(myRadio.SelectedItem)
        myRadio.Items(0).Checked = True
        myRadio.Items.Clear()
        Assert.Equal(-1, myRadio.SelectedIndex)
        ' The list box behaves the same way: its selection moves from index 1 to 0 when item 0 is
        ' removed, and SelectedValue is still p.
        Dim myList As New PDFListBoxField("fruit")
        myList.Items.Add(New PDFListItem("Apple", "a"))
        myList.Items.Add(New PDFListItem("Pear", "p"))
        myList.SelectedIndex = 1
        myList.Items.RemoveAt(0)
        Assert.Equal("p", myList.SelectedValue)
        myList.Items.Remove(myList.Items(0))
        Assert.Null(myList.SelectedItem)
    End Sub

End Class
