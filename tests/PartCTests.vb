Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO.Compression
Imports GARSALIX.Components.PDF4NET

''' <summary>
''' Reading and merging (part C): PDFFile.MergeFiles on small PDF files written here, with a
''' cross-reference table or a compressed cross-reference stream and object stream.
''' </summary>
Public Class PartCTests

    ''' <summary>
    ''' Each call makes its own new folder, so files with the same name, such as merged.pdf, never
    ''' collide within a test or across tests.
    ''' </summary>
    Private Shared Function TempFile(ByVal name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "partc_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>
    ''' A PDF with a cross-reference table: one page a text, all pages sharing one font, and the
    ''' page tree giving the media box (and rotation) to the pages. extraPageKeys go into every
    ''' page dictionary (object numbers: 1 catalog, 2 page tree, 3 font, then page and content
    ''' per page).
    ''' </summary>
    Private Shared Function ClassicPdf(ByVal texts As String(), ByVal treeKeys As String, ByVal extraPageKeys As String) As Byte()
        ' Objects are collected as text in order, and an object's number is its list index plus
        ' one. That gives catalog 1, tree 2, font 3, then page i at 4 + 2i with its content at 5 +
        ' 2i.
        Dim objects As New List(Of String)
        Dim kids As New StringBuilder()
        For i As Integer = 0 To texts.Length - 1
            ' Kids lists the page objects; three texts give 4 0 R 6 0 R 8 0 R.
            kids.AppendFormat("{0} 0 R ", 4 + 2 * i)
        Next
        objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
        ' treeKeys go into the page tree only, so pages inherit media box and rotation from it
        ' unless extraPageKeys override them.
        objects.Add("<< /Type /Pages /Count " & texts.Length & " /Kids [" & kids.ToString() & "] " & treeKeys & " >>")
        objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>")
        For i As Integer = 0 To texts.Length - 1
            ' texts are placed inside a literal string unescaped, so they must hold no parentheses
            ' or backslashes.
            Dim content As String = "BT /F1 12 Tf 72 700 Td (" & texts(i) & ") Tj ET"
            objects.Add("<< /Type /Page /Parent 2 0 R /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * i) & " 0 R " & extraPageKeys & " >>")
            ' /Length is the character count, which equals the byte count because the text is
            ' ASCII.
            objects.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
        Next
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            ' The builder's length before appending is the object's byte offset, because every
            ' character becomes one ASCII byte.
            offsets.Add(pdf.Length)
            pdf.AppendFormat("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, i + 1, objects(i))
        Next
        Dim xref As Integer = pdf.Length
        ' The count includes free object 0, so n objects give n + 1. Each entry is ten digits, a
        ' space, five digits, a space, the type and CR LF, 20 bytes in all.
        pdf.AppendFormat("xref" & vbLf & "0 {0}" & vbLf & "0000000000 65535 f" & vbCr & vbLf, objects.Count + 1)
        For Each offset As Integer In offsets
            pdf.AppendFormat("{0:0000000000} 00000 n" & vbCr & vbLf, offset)
        Next
        ' startxref gives the offset of the word xref, taken before the table was appended.
        pdf.AppendFormat("trailer" & vbLf & "<< /Size {0} /Root 1 0 R >>" & vbLf & "startxref" & vbLf & "{1}" & vbLf & "%%EOF" & vbLf, objects.Count + 1, xref)
        Return Encoding.ASCII.GetBytes(pdf.ToString())
    End Function

    ''' <summary>
    ''' Raw deflate output is wrapped in the zlib format that FlateDecode reads: two header bytes,
    ''' the compressed data, then an Adler-32 checksum of the uncompressed input.
    ''' </summary>
    Private Shared Function Deflate(ByVal data As Byte()) As Byte()
        Dim output As New MemoryStream()
        output.WriteByte(&H78)
        output.WriteByte(&H9C)
        ' leaveOpen True keeps output usable after the DeflateStream is disposed, and the disposal
        ' flushes its final block.
        Using deflater As New DeflateStream(output, CompressionMode.Compress, True)
            deflater.Write(data, 0, data.Length)
        End Using
        ' Adler-32 over the data {1, 2}: a goes to 2 then 4 and b to 2 then 6, so the checksum is
        ' 6 << 16 Or 4, written as 00 06 00 04.
        Dim a As Long = 1, b As Long = 0
        For Each value As Byte In data
            a = (a + value) Mod 65521
            b = (b + a) Mod 65521
        Next
        ' The shifts 24, 16, 8 and 0 write the 32-bit checksum high byte first.
        For Each shift As Integer In New Integer() {24, 16, 8, 0}
            output.WriteByte(CByte((((b << 16) Or a) >> shift) And 255))
        Next
        Return output.ToArray()
    End Function

    ''' <summary>
    ''' A PDF 1.5 file as qpdf --object-streams=generate writes them: the catalog, page tree, page
    ''' and font in a Flate object stream, and a cross-reference stream with the PNG Up predictor.
    ''' The page is A5 landscape.
    ''' </summary>
    Private Shared Function ObjectStreamPdf(ByVal text As String) As Byte()
        Dim content As String = "BT /F1 12 Tf 50 300 Td (" & text & ") Tj ET"
        ' Objects 1 to 4 exist only inside the object stream; content object 5 stays outside as a
        ' plain stream.
        Dim inner As String() = {"<< /Type /Catalog /Pages 2 0 R >>", _
            "<< /Type /Pages /Count 1 /Kids [3 0 R] >>", _
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 420] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>", _
            "<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>"}
        Dim header As New StringBuilder()
        Dim body As New StringBuilder()
        For i As Integer = 0 To inner.Length - 1
            ' The header pairs each object number with its offset from the start of the body. The
            ' catalog plus its LF is 34 characters, so the header begins 1 0 2 34.
            header.AppendFormat("{0} {1} ", i + 1, body.Length)
            body.Append(inner(i) & vbLf)
        Next
        ' Header and body are compressed together; /First, set below to header.Length, tells a
        ' reader where the body starts.
        Dim streamData As Byte() = Deflate(Encoding.ASCII.GetBytes(header.ToString() & body.ToString()))

        Dim pdf As New MemoryStream()
        ' Writing s.Length bytes matches the encoded length only because every character here is
        ' ASCII.
        Dim write As Action(Of String) = Sub(s) pdf.Write(Encoding.ASCII.GetBytes(s), 0, s.Length)
        write("%PDF-1.5" & vbLf)
        ' The offsets of objects 5, 6 and 7 are taken from the stream position before each is
        ' written, and they feed the type 1 rows below.
        Dim offset5 As Long = pdf.Position
        write("5 0 obj" & vbLf & "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream" & vbLf & "endobj" & vbLf)
        Dim offset6 As Long = pdf.Position
        write("6 0 obj" & vbLf & "<< /Type /ObjStm /N 4 /First " & header.Length & " /Filter /FlateDecode /Length " & streamData.Length & " >>" & vbLf & "stream" & vbLf)
        pdf.Write(streamData, 0, streamData.Length)
        write(vbLf & "endstream" & vbLf & "endobj" & vbLf)
        Dim offset7 As Long = pdf.Position

        ' Entries of /W [1 2 1] for objects 0 to 7, each row behind the predictor's Up byte.
        Dim rows As New List(Of Byte())
        ' Object 0 is type 0, with 0 in the two-byte field and 255 in the one-byte generation
        ' column.
        rows.Add(New Byte() {0, 0, 0, 255})
        For i As Integer = 0 To 3
            ' Objects 1 to 4 are type 2, stored in object stream 6 (the two bytes 0, 6) at index i
            ' within it.
            rows.Add(New Byte() {2, 0, 6, CByte(i)})
        Next
        ' Type 1 rows hold a two-byte offset, high byte first, so these offsets must stay below
        ' 65536.
        rows.Add(New Byte() {1, CByte(offset5 >> 8), CByte(offset5 And 255), 0})
        rows.Add(New Byte() {1, CByte(offset6 >> 8), CByte(offset6 And 255), 0})
        rows.Add(New Byte() {1, CByte(offset7 >> 8), CByte(offset7 And 255), 0})
        Dim predicted As New MemoryStream()
        ' The row above the first row counts as all zeros.
        Dim previous As Byte() = New Byte(3) {}
        For Each row As Byte() In rows
            ' Each row is preceded by filter type 2 (Up), and each byte is stored as its
            ' difference from the byte above, mod 256. The row {2,0,6,0} under {0,0,0,255} becomes
            ' 2 followed by {2,0,6,1}.
            predicted.WriteByte(2)
            For k As Integer = 0 To 3
                predicted.WriteByte(CByte((CInt(row(k)) - CInt(previous(k)) + 256) Mod 256))
            Next
            previous = row
        Next
        Dim xrefData As Byte() = Deflate(predicted.ToArray())
        ' /Predictor 12 with /Columns 4 matches the four-byte rows above. /Size 8 covers objects 0
        ' to 7, and the stream itself is object 7.
        write("7 0 obj" & vbLf & "<< /Type /XRef /Size 8 /W [1 2 1] /Root 1 0 R /Filter /FlateDecode /DecodeParms << /Predictor 12 /Columns 4 >> /Length " & xrefData.Length & " >>" & vbLf & "stream" & vbLf)
        pdf.Write(xrefData, 0, xrefData.Length)
        ' startxref points at the cross-reference stream object; there is no trailer keyword,
        ' because its keys sit in the stream dictionary.
        write(vbLf & "endstream" & vbLf & "endobj" & vbLf & "startxref" & vbLf & offset7 & vbLf & "%%EOF" & vbLf)
        Return pdf.ToArray()
    End Function

    Private Shared Function PageText(ByVal file As PDFFile.PDFFile, ByVal pageNumber As Integer) As String
        ' Page numbers count from 1, and the content bytes are read as ASCII.
        Return Encoding.ASCII.GetString(file.ExtractPageContent(pageNumber).ContentStream)
    End Function

    <Fact>
    Public Sub MergeFilesWritesAllPagesOfTheFilesInTheirOrder()
        Dim first As String = TempFile("first.pdf")
        Dim second As String = TempFile("second.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' The first file's pages take 612 by 792 from the page tree; the second file keeps
        ' everything but its content in an object stream.
        File.WriteAllBytes(first, ClassicPdf(New String() {"Letter one", "Letter two"}, "/MediaBox [0 0 612 792]", ""))
        File.WriteAllBytes(second, ObjectStreamPdf("A5 landscape"))

        ' The output path comes first, then the inputs in the order their pages should appear.
        PDFFile.PDFFile.MergeFiles(merged, New String() {first, second})

        Dim result As PDFFile.PDFFile = PDFFile.PDFFile.FromFile(merged)
        Assert.Equal(3, result.PagesCount)
        Assert.Contains("(Letter one)", PageText(result, 1))
        Assert.Contains("(Letter two)", PageText(result, 2))
        Assert.Contains("(A5 landscape)", PageText(result, 3))
        ' The widths show that boxes come through: 612 inherited from the first file's tree, 595
        ' by 420 from the page in the object stream.
        Assert.Equal(612.0F, result.ExtractPageContent(1).Width)
        Assert.Equal(595.0F, result.ExtractPageContent(3).Width)
        Assert.Equal(420.0F, result.ExtractPageContent(3).Height)
    End Sub

    <Fact>
    Public Sub AnObjectSeveralPagesUseIsWrittenOnce()
        Dim source As String = TempFile("shared.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' All three pages refer to the same font object 3.
        File.WriteAllBytes(source, ClassicPdf(New String() {"one", "two", "three"}, "/MediaBox [0 0 612 792]", ""))

        PDFFile.PDFFile.MergeFiles(merged, New String() {source})

        Dim written As String = Encoding.ASCII.GetString(File.ReadAllBytes(merged))
        ' The font dictionary appears once in the output, so the pages sharing it must point to
        ' one written copy.
        Assert.Equal(1, Regex.Matches(written, "/BaseFont /Helvetica").Count)
    End Sub

    <Fact>
    Public Sub PagesTakeTheBoxAndRotationOfTheirPageTree()
        Dim source As String = TempFile("rotated.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' The media box and rotation come only from the tree, the crop box only from the page.
        File.WriteAllBytes(source, ClassicPdf(New String() {"turned"}, "/MediaBox [0 0 420 595] /Rotate 90", "/CropBox [10 10 410 585]"))

        PDFFile.PDFFile.MergeFiles(merged, New String() {source})

        Dim written As String = Encoding.ASCII.GetString(File.ReadAllBytes(merged))
        Assert.Matches("/MediaBox \[0 0 420 595\]", written)
        Assert.Matches("/CropBox \[10 10 410 585\]", written)
        Assert.Matches("/Rotate 90", written)
    End Sub

    <Fact>
    Public Sub AnIncrementalUpdateReplacesTheOlderObject()
        Dim source As String = TempFile("updated.pdf")
        Dim merged As String = TempFile("merged.pdf")
        Dim original As Byte() = ClassicPdf(New String() {"old text"}, "/MediaBox [0 0 612 792]", "")
        ' This is the offset of the word xref in the original; the match starts at the LF before
        ' it, hence the + 1.
        Dim oldXref As Integer = Encoding.ASCII.GetString(original).IndexOf(vbLf & "xref" & vbLf) + 1
        Dim content As String = "BT /F1 12 Tf 72 700 Td (new text) Tj ET"
        Dim update As New StringBuilder()
        ' The new object 5 starts right after the original bytes, so its offset equals
        ' original.Length.
        Dim objectOffset As Integer = original.Length
        ' Object 5 is the content stream of the only page, so redefining it replaces the old text.
        update.AppendFormat("5 0 obj" & vbLf & "<< /Length {0} >>" & vbLf & "stream" & vbLf & "{1}" & vbLf & "endstream" & vbLf & "endobj" & vbLf, content.Length, content)
        ' The offset is taken before the xref text is appended, so it is where the new section
        ' begins.
        Dim xref As Integer = original.Length + update.Length
        ' The new section covers only object 5, and /Prev links back to the original table. A
        ' reader starting at the last startxref therefore finds the newest object 5 first.
        update.AppendFormat("xref" & vbLf & "5 1" & vbLf & "{0:0000000000} 00000 n" & vbCr & vbLf & "trailer" & vbLf & "<< /Size 6 /Root 1 0 R /Prev {1} >>" & vbLf & "startxref" & vbLf & "{2}" & vbLf & "%%EOF" & vbLf, objectOffset, oldXref, xref)
        File.WriteAllBytes(source, original.Concat(Encoding.ASCII.GetBytes(update.ToString())).ToArray())

        PDFFile.PDFFile.MergeFiles(merged, New String() {source})

        Dim page As String = PageText(PDFFile.PDFFile.FromFile(merged), 1)
        Assert.Contains("(new text)", page)
        Assert.DoesNotContain("(old text)", page)
    End Sub

    <Fact>
    Public Sub ALinkToAnotherPageOfTheFilePointsAtThatPageInTheMergedFile()
        Dim source As String = TempFile("link.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' extraPageKeys go into every page, so both pages carry a link whose destination is object
        ' 6, the second page of this file.
        File.WriteAllBytes(source, ClassicPdf(New String() {"one", "two"}, "/MediaBox [0 0 612 792]", "/Annots [<< /Type /Annot /Subtype /Link /Rect [0 0 10 10] /Dest [6 0 R /Fit] >>]"))

        ' A one-page file goes first, so this file's two pages become the second and third pages
        ' written.
        PDFFile.PDFFile.MergeFiles(merged, New String() {ClassicPdfFile(), source})

        Dim written As String = Encoding.ASCII.GetString(File.ReadAllBytes(merged))
        Dim target As Match = Regex.Match(written, "/Dest \[(\d+) 0 R /Fit\]")
        Assert.True(target.Success)
        ' Page objects are matched in file order, so the check relies on pages being written in
        ' page order.
        Dim pages As MatchCollection = Regex.Matches(written, "(\d+) 0 obj\s*<<\s*/Type /Page\b")
        ' The merged file starts with one page of the first file, so the second page of the
        ' linked file is the third page written.
        Assert.Equal(pages(2).Groups(1).Value, target.Groups(1).Value)
    End Sub

    ''' <summary>
    ''' Writes a one-page file in its own folder, used as a valid input.
    ''' </summary>
    Private Shared Function ClassicPdfFile() As String
        Dim name As String = TempFile("front.pdf")
        File.WriteAllBytes(name, ClassicPdf(New String() {"front"}, "/MediaBox [0 0 612 792]", ""))
        Return name
    End Function

    <Fact>
    Public Sub AFileThatIsNoPdfOrIsMissingEndsTheMergeWithAnException()
        Dim notPdf As String = TempFile("x.pdf")
        Dim merged As String = TempFile("merged.pdf")
        File.WriteAllText(notPdf, "This is a text file.")

        ' A valid file followed by a text file must end the merge in PDFException.
        Assert.Throws(Of PDFException)(Sub() PDFFile.PDFFile.MergeFiles(merged, New String() {ClassicPdfFile(), notPdf}))
        ' A path that doesn't exist raises FileNotFoundException.
        Assert.Throws(Of FileNotFoundException)(Sub() PDFFile.PDFFile.MergeFiles(merged, New String() {Path.Combine(Path.GetDirectoryName(notPdf), "missing.pdf")}))
        ' Neither failed merge may leave the output file behind.
        Assert.False(File.Exists(merged))
    End Sub

    <Fact>
    Public Sub AHexStringAtTheEndOfAnInnerDictionaryKeepsTheKeysAfterIt()
        Dim source As String = TempFile("hex.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' The hex string is followed at once by the >> that closes the inner dictionary, and
        ' /Rotate 90 comes after that. The tree has no /Rotate, so any rotation in the output can
        ' only come from this page.
        File.WriteAllBytes(source, ClassicPdf(New String() {"hex end"}, "/MediaBox [0 0 612 792]", "/PieceInfo <</Note <41>>> /Rotate 90"))

        PDFFile.PDFFile.MergeFiles(merged, New String() {source})

        Dim written As String = Encoding.ASCII.GetString(File.ReadAllBytes(merged))
        ' The rotation would be lost if the reader took the closing >> as part of the hex string.
        Assert.Matches("/Rotate 90", written)
    End Sub

    <Fact>
    Public Sub AFractionalPageBoxIsWrittenWithAPointUnderACommaCulture()
        Dim source As String = TempFile("box.pdf")
        Dim merged As String = TempFile("merged.pdf")
        ' The fractional media box values are inherited from the tree.
        File.WriteAllBytes(source, ClassicPdf(New String() {"box"}, "/MediaBox [0 0 595.5 841.9]", ""))
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Only the merge runs under de-DE, where 595.5 would format as 595,5; reading back happens
        ' after the culture is restored.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            PDFFile.PDFFile.MergeFiles(merged, New String() {source})
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        ' The width reads back as 595.5 only if the merge wrote it with a point.
        Assert.Equal(595.5F, PDFFile.PDFFile.FromFile(merged).ExtractPageContent(1).Width)
    End Sub

End Class
