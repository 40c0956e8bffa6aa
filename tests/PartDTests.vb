Imports System.Text.RegularExpressions
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

''' <summary>
''' Part D: the canvas of a page writes the page's content and resources.
''' </summary>
Public Class PartDTests

    ''' <summary>
    ''' A new A4 document whose page Draw fills, saved without compression unless compress is set;
    ''' the bytes as Latin-1 text, one character a byte.
    ''' </summary>
    Private Shared Function SavePage(ByVal Draw As Action(Of PDFCanvas), Optional ByVal Compress As Boolean = False) As String
        ' Wraps the canvas action in a page action, so both helpers build, fill and save the
        ' document the same way; the page's Canvas is only reached after the page is in the
        ' document and sized.
        Return SaveDocumentPage(Sub(myPage) Draw(myPage.Canvas), Compress)
    End Function

    ''' <summary>
    ''' The page is added to the document before it is sized and filled, so Fill can reach
    ''' myPage.Document (the grayscale test sets the document's color space through it) and draws on
    ''' an A4 page.
    ''' </summary>
    Private Shared Function SaveDocumentPage(ByVal Fill As Action(Of PDFPage), Optional ByVal Compress As Boolean = False) As String
        Dim myDocument As New PDFDocument()
        ' Off by default so content operators can be read as plain text; when Compress is set,
        ' StreamData inflates the Flate data before any test searches it.
        myDocument.UseCompression = Compress
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        myPage.Size = PageSize.A4
        ' Fill runs before SaveToStream, so everything it draws, and every resource it uses, is
        ' written with the page.
        Fill(myPage)
        Using myStream As New MemoryStream()
            myDocument.SaveToStream(myStream)
            ' The document is disposed once saved; the MemoryStream still holds the saved bytes,
            ' which ToArray copies out.
            myDocument.Dispose()
            ' Code page 28591 is Latin-1, which maps each byte 0 to 255 to the character of the
            ' same code. String offsets therefore equal byte offsets, a /Length count can be used
            ' directly with Substring, and GetBytes turns the text back into the same bytes, which
            ' the signature and import tests rely on.
            Return Text.Encoding.GetEncoding(28591).GetString(myStream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' The data of every stream object of the file, inflated when it is Flate-compressed.
    ''' </summary>
    Private Shared Function StreamData(ByVal File As String) As String
        ' Each stream's data is followed by a line feed, so a pattern anchored with ^ in multiline
        ' mode also matches at the start of the next stream.
        Dim myAll As New Text.StringBuilder()
        ' The dictionary body is matched lazily and may not cross a ">>" that is followed by
        ' "stream", so each match ends at the first stream keyword after its "<<". The data then
        ' starts right after that keyword's end-of-line, which may be CRLF or LF.
        For Each myMatch As Match In Regex.Matches(File, "<<((?:(?!>>\s*stream).)*?)>>\s*stream\r?\n", RegexOptions.Singleline)
            ' /Length is the byte count of the data, and with one character per byte it is also
            ' the character count Substring takes. A dictionary with no /Length gives an empty
            ' group, and Integer.Parse then throws, failing the test.
            Dim myLength As Integer = Integer.Parse(Regex.Match(myMatch.Groups(1).Value, "/Length (\d+)").Groups(1).Value)
            Dim myData As String = File.Substring(myMatch.Index + myMatch.Length, myLength)
            If myMatch.Groups(1).Value.Contains("/FlateDecode") Then
                ' The Latin-1 text is turned back into the exact stored bytes so they can be
                ' inflated.
                Dim myBytes As Byte() = Text.Encoding.GetEncoding(28591).GetBytes(myData)
                ' Skips two bytes because PDF Flate data is zlib-wrapped, and DeflateStream reads
                ' only the raw deflate data that follows the two-byte zlib header.
                Using myInput As New MemoryStream(myBytes, 2, myBytes.Length - 2)
                    Using myInflater As New Compression.DeflateStream(myInput, Compression.CompressionMode.Decompress)
                        Using myOutput As New MemoryStream()
                            myInflater.CopyTo(myOutput)
                            ' The inflated bytes become Latin-1 text again, so assertions compare
                            ' operators and hex strings literally, the same way as for an
                            ' uncompressed save.
                            myData = Text.Encoding.GetEncoding(28591).GetString(myOutput.ToArray())
                        End Using
                    End Using
                End Using
            End If
            myAll.Append(myData).Append(vbLf)
        Next
        Return myAll.ToString()
    End Function

    ''' <summary>
    ''' The form the content draws with Do is a form XObject object of the file, named in the
    ''' page's /XObject resources by its number.
    ''' </summary>
    Private Shared Sub AssertFormIsWritten(ByVal File As String)
        ' Takes the first Fm_ name drawn with "Do" in any stream of the file. An empty name means
        ' no form was drawn, and the next assertion fails.
        Dim myName As String = Regex.Match(StreamData(File), "/(Fm_\w+) Do").Groups(1).Value
        Assert.NotEqual("", myName)
        ' Looks the name up as "/Fm_x n 0 R", the way a resource dictionary refers to an object.
        ' Object 0 is never a live object in a PDF cross-reference, so "0" is rejected.
        Dim myNumber As String = Regex.Match(File, "/" & myName & " (\d+) 0 R").Groups(1).Value
        Assert.NotEqual("0", myNumber)
        ' The numbered object must itself open, at the start of a line, with a dictionary whose
        ' /Type is /XObject and /Subtype /Form, so a mere reference elsewhere in the file does not
        ' satisfy it.
        Assert.Matches("(?m)^" & myNumber & " 0 obj\s*<<\s*/Type /XObject\s*/Subtype /Form", File)
    End Sub

    <Fact>
    Public Sub LineRectangleAndTextOfAPageAreItsContentOperators()
        ' Coordinates given to the canvas are in points from the page's top-left corner. The
        ' assertions check them with y negated, after the transform below moves the origin to the
        ' top edge, 842 points up on A4.
        Dim myFile As String = SavePage(Sub(myCanvas)
                                            Dim myPen As New PDFPen(New PDFColor(CByte(0), CByte(0), CByte(0)), 1)
                                            myCanvas.DrawLine(myPen, 50, 100, 200, 100)
                                            myCanvas.DrawRectangle2(myPen, 50, 150, 100, 50)
                                            myCanvas.DrawText("Hello PDF", New PDFFont(FontFace.Helvetica, 12), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 50, 300)
                                        End Sub)
        Dim myContent As String = StreamData(myFile)
        ' The content runs from the top of the page, y downwards.
        Assert.Matches("1 0 0 1 0 842(\.0+)? cm", myContent)
        ' Example: DrawLine from (50, 100) to (200, 100) becomes "50 -100 m" and "200 -100 l",
        ' since y is negated under the top-edge origin.
        Assert.Contains("50 -100 m", myContent)
        Assert.Contains("200 -100 l", myContent)
        ' With a pen only, the rectangle is stroked and not filled. It is written from its
        ' lower-left corner: top 150 plus height 50 gives y = -200, with width 100 and height 50
        ' unchanged.
        Assert.Matches("50 -200 100 50 re\s+S", myContent)
        Assert.Contains("/Helvetica 12 Tf", myContent)
        ' Text is written as a hex string with two hex digits per character code of "Hello PDF",
        ' followed by the Tj show operator.
        Assert.Contains("<48656C6C6F20504446> Tj", myContent)
        ' The standard font is a resource of the page, written as a Type 1 font.
        Assert.Matches("/Font\s*<<\s*/Helvetica \d+ 0 R", myFile)
        Assert.Matches("/Subtype /Type1\s+/BaseFont /Helvetica\s", myFile)
    End Sub

    <Fact>
    Public Sub ABlankPageWritesNoDrawing()
        ' No drawing at all, so whatever the content stream holds has no rectangle or text-show
        ' operator. Since no font was used, no /Font resource may appear anywhere in the file.
        Dim myFile As String = SavePage(Sub(myCanvas)
                                        End Sub)
        Dim myContent As String = StreamData(myFile)
        Assert.DoesNotContain(" re", myContent)
        Assert.DoesNotContain("Tj", myContent)
        Assert.DoesNotContain("/Font", myFile)
    End Sub

    <Fact>
    Public Sub PenSettingsAreWrittenOnlyWhenTheyChange()
        ' Two lines drawn with the same red pen, then one with a blue pen of the same width. The
        ' canvas keeps the current pen state and writes width or color only when it changes, so
        ' each setting appears once.
        Dim myContent As String = StreamData(SavePage(Sub(myCanvas)
                                                          Dim myRed As New PDFPen(New PDFColor(CByte(255), CByte(0), CByte(0)), 2)
                                                          myCanvas.DrawLine(myRed, 10, 10, 100, 10)
                                                          myCanvas.DrawLine(myRed, 10, 20, 100, 20)
                                                          myCanvas.DrawLine(New PDFPen(New PDFColor(CByte(0), CByte(0), CByte(255)), 2), 10, 30, 100, 30)
                                                      End Sub))
        ' Anchored at a line start, so a width such as "12 w" or a number ending in 2 inside
        ' another operator is not counted.
        Assert.Equal(1, Regex.Matches(myContent, "(?m)^2 w").Count)
        ' The stroke color operator takes RGB fractions: bytes 255, 0, 0 become "1 0 0", and 0, 0,
        ' 255 becomes "0 0 1".
        Assert.Equal(1, Regex.Matches(myContent, "1 0 0 RG").Count)
        Assert.Equal(1, Regex.Matches(myContent, "0 0 1 RG").Count)
    End Sub

    <Fact>
    Public Sub ColorOperandsUseAPointInAnyCulture()
        ' The culture is saved and restored in Finally, so a failing assertion does not leave
        ' German formatting on the thread for later tests.
        Dim myCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE formats 0.5 as "0,5", so a culture-sensitive number format would write "0 0,5 1 0
        ' sc" and the assertion would fail.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim myContent As String = StreamData(SavePage(Sub(myCanvas) myCanvas.DrawRectangle(New PDFBrush(New ColorSpaces.PDFCmykColor(0, 0.5, 1, 0)), 10, 10, 100, 100)))
            ' A CMYK brush sets the fill color with "sc", its four components written with a
            ' decimal point.
            Assert.Contains("0 0.5 1 0 sc", myContent)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = myCulture
        End Try
    End Sub

    <Fact>
    Public Sub CompressedContentInflatesToTheSameText()
        ' Same text drawing, but saved with compression. The file must name the Flate filter, and
        ' after inflation the content holds the same hex text "abc" as an uncompressed save: 61 62
        ' 63.
        Dim myFile As String = SavePage(Sub(myCanvas) myCanvas.DrawText("abc", New PDFFont(FontFace.Courier, 10), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 20, 20), True)
        Assert.Contains("/FlateDecode", myFile)
        Assert.Contains("<616263> Tj", StreamData(myFile))
    End Sub

    <Fact>
    Public Sub TextIsWrittenInWinAnsiCodes()
        ' "é" and "€" are written with their WinAnsi codes E9 and 80. The euro sign, U+20AC in
        ' Unicode, has to be remapped to its one-byte WinAnsi code.
        Dim myContent As String = StreamData(SavePage(Sub(myCanvas) myCanvas.DrawText("é€", New PDFFont(FontFace.TimesRoman, 10), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 20, 20)))
        Assert.Contains("<E980> Tj", myContent)
    End Sub

    <Fact>
    Public Sub HtmlBoldTextIsDrawnWithTheBoldFont()
        ' The <b> tag switches "Bold" to the bold face of the same family, and " plain" goes back
        ' to the regular face. Both are selected with Tf at the same size, and the bold face is
        ' written as its own base font.
        Dim myFile As String = SavePage(Sub(myCanvas) myCanvas.DrawHTMLText("<b>Bold</b> plain", New PDFFont(FontFace.Helvetica, 10), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 50, 50))
        Dim myContent As String = StreamData(myFile)
        Assert.Contains("/Helvetica-Bold 10 Tf", myContent)
        Assert.Contains("/Helvetica 10 Tf", myContent)
        Assert.Contains("<426F6C64> Tj", myContent)
        Assert.Matches("/BaseFont /Helvetica-Bold\s", myFile)
    End Sub

    <Fact>
    Public Sub HatchBrushFillsThroughATilingPattern()
        ' Baseline file with a rectangle given a Nothing pen and no brush. It must contain no
        ' /Pattern, so any pattern in the second file comes from the hatch brush alone.
        Dim myFile As String = SavePage(Sub(myCanvas) myCanvas.DrawRectangle2(CType(Nothing, PDFPen), 10, 10, 100, 100))
        Dim myHatched As String = SavePage(Sub(myCanvas) myCanvas.DrawRectangle(New PDFHatchBrush(HatchType.Cross), 10, 10, 100, 100))
        Dim myContent As String = StreamData(myHatched)
        ' The hatch fill selects the Pattern color space with "cs" and then names the pattern
        ' resource with "scn".
        Assert.Contains("/Pattern cs", myContent)
        Assert.Matches("/Pattern_\w+ scn", myContent)
        ' The pattern object is a tiling pattern (PatternType 1), colored (PaintType 1), with
        ' constant spacing (TilingType 2).
        Assert.Matches("/Type /Pattern\s[\s\S]*?/PatternType 1\s+/PaintType 1\s+/TilingType 2", myHatched)
        Assert.DoesNotContain("/Pattern", myFile)
    End Sub

    <Fact>
    Public Sub ABitmapIsAnImageXObjectDrawnWithDo()
        ' A 2 by 2 bitmap with one red pixel. The image XObject keeps the bitmap's pixel size
        ' rather than the 50 by 50 points it is drawn at.
        Dim myBitmap As New Drawing.Bitmap(2, 2, Drawing.Imaging.PixelFormat.Format24bppRgb)
        myBitmap.SetPixel(0, 0, Drawing.Color.Red)
        Dim myFile As String = SavePage(Sub(myCanvas) myCanvas.DrawImage(myBitmap, 100, 100, 50, 50))
        Assert.Matches("/Subtype /Image\s+/Width 2\s+/Height 2", myFile)
        ' The image gets an Image_ name in the page's /XObject resources, and the content draws it
        ' with Do.
        Assert.Matches("/XObject\s*<<\s*/Image_\w+ \d+ 0 R", myFile)
        Assert.Matches("/Image_\w+ Do", StreamData(myFile))
    End Sub

    <Fact>
    Public Sub ALayerAndItsPageNameEachResourceOnce()
        ' The page's canvas and a layer's canvas both draw Helvetica text. The layer must add
        ' exactly one optional-content entry to /Properties, and the font must still be named once
        ' in the page's /Font resources.
        Dim myFile As String = SavePage(Sub(myCanvas)
                                            Dim myBlack As New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0)))
                                            myCanvas.DrawText("Page", New PDFFont(FontFace.Helvetica, 12), Nothing, myBlack, 10, 10)
                                            myCanvas.Layers.Add("Notes").Canvas.DrawText("Layer", New PDFFont(FontFace.Helvetica, 12), Nothing, myBlack, 10, 30)
                                        End Sub)
        ' Only the first /Properties and /Font dictionaries are read; the lazy .*? stops at the
        ' first ">>".
        Dim myProperties As String = Regex.Match(myFile, "/Properties\s*<<(.*?)>>", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal(1, Regex.Matches(myProperties, "/OC_\w+ \d+ 0 R").Count)
        Dim myFonts As String = Regex.Match(myFile, "/Font\s*<<(.*?)>>", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal(1, Regex.Matches(myFonts, "/Helvetica \d+ 0 R").Count)
    End Sub

    <Fact>
    Public Sub APageBackgroundIsAFormDrawnOnThePage()
        ' The background's canvas draws into a form of its own, which the page then draws with Do;
        ' AssertFormIsWritten checks that this form is written as an object of the file.
        AssertFormIsWritten(SaveDocumentPage(Sub(myPage)
                                                 Dim myBackground As New PDFPageBackground()
                                                 myBackground.Canvas.DrawRectangle(New PDFBrush(New PDFColor(CByte(200), CByte(200), CByte(200))), 0, 0, 100, 100)
                                                 myPage.Background = myBackground
                                             End Sub))
    End Sub

    <Fact>
    Public Sub AFormDrawnOnAPageIsWrittenWithIt()
        ' A 100 by 50 form is drawn at (50, 50) at its own size. Its text must travel with the
        ' form object, which has to be written with the page that draws it.
        AssertFormIsWritten(SavePage(Sub(myCanvas)
                                         Dim myForm As New PDFFormXObject(100, 50)
                                         myForm.Canvas.DrawText("In a form", New PDFFont(FontFace.Helvetica, 12), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 5, 5)
                                         myCanvas.DrawFormXObject(myForm, 50, 50, 100, 50)
                                     End Sub))
    End Sub

    <Fact>
    Public Sub ImportedContentIsDrawnWithItsStreams()
        ' The source PDF is written with Latin-1, so the file on disk holds the same bytes
        ' SavePage produced.
        Dim mySource As String = Path.GetTempFileName()
        File.WriteAllText(mySource, SavePage(Sub(myCanvas) myCanvas.DrawText("Imported", New PDFFont(FontFace.Courier, 10), Nothing, New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0))), 20, 20)), Text.Encoding.GetEncoding(28591))
        Dim myImported As PDFFile.PDFFile = PDFFile.PDFFile.FromFile(mySource)
        ' Page 1 of the source is extracted and drawn into a 300 by 420 box. Its text and its
        ' Courier font resource have to be carried into the new page.
        Dim myFile As String = SavePage(Sub(myCanvas) myCanvas.DrawImportedContent(myImported.ExtractPageContent(1), 0, 0, 300, 420))
        File.Delete(mySource)
        Assert.Contains("<496D706F72746564> Tj", StreamData(myFile))
        Assert.Matches("/Font\s*<<\s*/Courier \d+ 0 R", myFile)
    End Sub

    <Fact>
    Public Sub AMetricsFileIsClosedAfterItIsRead()
        Dim myMetrics As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".afm")
        File.WriteAllText(myMetrics, "StartFontMetrics 4.1" & vbLf & "FontName Sample" & vbLf)
        ' The metrics file holds only a header and a name, and no .pfb exists beside it, so the
        ' constructor throws; ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() New Fonts.PostScriptFont(myMetrics, myMetrics & ".pfb", 10, False))
        ' Opening with FileShare.None fails if the constructor left the metrics file open, so this
        ' Using is the actual check; the stream closes at once.
        Using myStream As New FileStream(myMetrics, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        File.Delete(myMetrics)
    End Sub

    <Fact>
    Public Sub AMetricsFileIsReadWithPointDecimalsUnderACommaCulture()
        Dim myMetrics As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".afm")
        ' An AFM file with decimal values. Under de-DE, a culture-sensitive parse would not read
        ' "718.5" or "-166.5" as those numbers.
        File.WriteAllText(myMetrics, "StartFontMetrics 4.1" & vbLf & "FontName Sample" & vbLf & "FontBBox -166.5 -225 1000 931" & vbLf & "CapHeight 718.5" & vbLf & _
            "StartCharMetrics 1" & vbLf & "C 32 ; WX 278.5 ; N space ;" & vbLf & "EndCharMetrics" & vbLf & "EndFontMetrics" & vbLf)
        Dim myCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' Unlike the previous test the metrics are complete, and the constructor is expected
            ' to succeed although no .pfb file exists.
            Dim myFont As New Fonts.PostScriptFont(myMetrics, myMetrics & ".pfb", 10, False)
            Assert.Equal(718.5F, myFont.Metrics.CapHeight)
            Assert.Equal(-166.5F, myFont.Metrics.BoundingBox.LLX)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = myCulture
            File.Delete(myMetrics)
        End Try
    End Sub

    <Fact>
    Public Sub AProportionalPrinterFontMetricsFileIsNotReadAsFixedPitch()
        Dim myMetrics As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".pfm")
        ' A 700-byte buffer, all zeros except the values written below at fixed offsets.
        Dim myData(699) As Byte
        Using myWriter As New BinaryWriter(New MemoryStream(myData))
            myWriter.Seek(74, SeekOrigin.Begin) : myWriter.Write(CUShort(900))
            ' Pitch and family: the low bit set means variable pitch; then the average and maximum width.
            myWriter.Seek(90, SeekOrigin.Begin) : myWriter.Write(CByte(&H21)) : myWriter.Write(CUShort(500)) : myWriter.Write(CUShort(1000))
            myWriter.Write(CByte(32)) : myWriter.Write(CByte(33))
            myWriter.Seek(119, SeekOrigin.Begin) : myWriter.Write(200UI) : myWriter.Write(300UI)
            myWriter.Seek(139, SeekOrigin.Begin) : myWriter.Write(400UI)
            myWriter.Seek(300, SeekOrigin.Begin) : myWriter.Write(CUShort(278)) : myWriter.Write(CUShort(278))
            myWriter.Seek(400, SeekOrigin.Begin) : myWriter.Write(Text.Encoding.ASCII.GetBytes("Sample"))
        End Using
        File.WriteAllBytes(myMetrics, myData)
        ' Only the metrics file exists; the .pfb path names no file.
        Dim myFont As New Fonts.PostScriptFont(myMetrics, myMetrics & ".pfb", 10, False)
        ' The file is deleted before Metrics is read, so the constructor must already have loaded
        ' everything the assertion uses.
        File.Delete(myMetrics)
        ' Only the left bound of the box is checked. -100 is the value expected for this data,
        ' whose pitch byte marks variable pitch.
        Assert.Equal(-100.0F, myFont.Metrics.BoundingBox.LLX)
    End Sub

    <Fact>
    Public Sub AGrayHatchColorIsWrittenAsAFractionInAGrayDocument()
        Dim myContent As String = StreamData(SaveDocumentPage(Sub(myPage)
                                                                  ' Works through myPage.Document because
                                                                  ' SaveDocumentPage adds the page to the document
                                                                  ' before calling Fill.
                                                                  myPage.Document.ColorSpace = ColorSpace.Grayscale
                                                                  Dim myBrush As New PDFHatchBrush(HatchType.Cross)
                                                                  myBrush.HatchColor = New PDFColor(0.5F)
                                                                  myPage.Canvas.DrawRectangle(myBrush, 10, 10, 100, 100)
                                                              End Sub))
        ' Expected 0.498 is 127 / 255: the gray 0.5 held as the byte 127, written as a fraction to
        ' three decimals rather than as the byte value itself.
        Assert.Contains("0.498 SC", myContent)
        Assert.DoesNotContain("127 SC", myContent)
    End Sub

End Class
