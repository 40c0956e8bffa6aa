Imports System.Text.RegularExpressions
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Security

''' <summary>
''' Part G: annotations and actions of a page, written with the document.
''' </summary>
Public Class PartGTests

    ''' <summary>
    ''' Saves a document of one A4 page carrying what Setup adds (annotations here, fields in
    ''' PartFTests), and returns the bytes as Latin-1 text, one character a byte.
    ''' </summary>
    Friend Shared Function SaveOnePage(ByVal Setup As Action(Of PDFDocument, PDFPage)) As String
        ' Setup runs only after the page is in the document and has its A4 size, so anything it
        ' places is measured against that page; the document is disposed inside the Using, and the
        ' stream's bytes are read afterwards.
        Dim myDocument As New PDFDocument()
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        myPage.Size = PageSize.A4
        Setup(myDocument, myPage)
        Using myStream As New MemoryStream()
            myDocument.SaveToStream(myStream)
            myDocument.Dispose()
            ' Code page 28591 turns each byte 0 to 255 into the character of the same code, so
            ' octal escapes and binary streams come through one to one, and a string index found
            ' with IndexOf is also the byte offset in the file.
            Return Text.Encoding.GetEncoding(28591).GetString(myStream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' The text of object Number, from "Number 0 obj" to its "endobj".
    ''' </summary>
    Friend Shared Function GetObject(ByVal File As String, ByVal Number As Integer) As String
        ' Multiline makes ^ match at each line start, and Singleline lets the lazy .*? run across
        ' lines up to the first endobj, which closes this object; for Number 7 the ^ keeps "17 0
        ' obj" from matching, and only generation 0 is looked for.
        Dim myMatch As Match = Regex.Match(File, "(?m)^" & Number & " 0 obj.*?endobj", RegexOptions.Singleline)
        Assert.True(myMatch.Success, "object " & Number & " is missing")
        Return myMatch.Value
    End Function

    ''' <summary>
    ''' The objects the page's /Annots array refers to, in their order.
    ''' </summary>
    Private Shared Function GetPageAnnotations(ByVal File As String) As List(Of String)
        ' The \b keeps /Type /Pages out, since the s after Page is a word character, so the match
        ' starts at the page object and lazily takes the first /Annots array after it; group 1
        ' holds the text between its brackets.
        Dim myAnnots As Match = Regex.Match(File, "/Type /Page\b.*?/Annots \[([^\]]*)\]", RegexOptions.Singleline)
        Assert.True(myAnnots.Success)
        Dim myResult As New List(Of String)
        ' Each "N 0 R" reference is resolved in turn, so index 0 is the annotation added first.
        For Each myReference As Match In Regex.Matches(myAnnots.Groups(1).Value, "(\d+) 0 R")
            myResult.Add(GetObject(File, Integer.Parse(myReference.Groups(1).Value)))
        Next
        Return myResult
    End Function

    ''' <summary>
    ''' A note and a link are added in that order; the note's parentheses must come out
    ''' backslash-escaped inside the PDF literal string, the first constructor argument lands in /T,
    ''' and the link's URI action is its own object, reached through /A.
    ''' </summary>
    <Fact>
    Public Sub PageKeepsATextAnnotationAndALinkToAWebAddress()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               Dim myNote As New PDFTextAnnotation("Reviewer", "Please check (page 2)")
                                               myNote.Rectangle = New RectangleF(50, 50, 20, 20)
                                               p.Annotations.Add(myNote)
                                               Dim myLink As New PDFLinkAnnotation()
                                               myLink.Rectangle = New RectangleF(50, 100, 200, 20)
                                               Dim myUri As New PDFURIAction()
                                               myUri.URI = "https://contoso.example/a?b=1"
                                               myLink.Action = myUri
                                               p.Annotations.Add(myLink)
                                           End Sub)
        Dim myAnnotations As List(Of String) = GetPageAnnotations(myFile)
        Assert.Equal(2, myAnnotations.Count)
        Assert.Contains("/Subtype /Text", myAnnotations(0))
        Assert.Contains("/Contents (Please check \(page 2\))", myAnnotations(0))
        Assert.Contains("/T (Reviewer)", myAnnotations(0))
        Assert.Contains("/Subtype /Link", myAnnotations(1))
        Dim myAction As Match = Regex.Match(myAnnotations(1), "/A (\d+) 0 R")
        Assert.True(myAction.Success)
        Dim myActionObject As String = GetObject(myFile, Integer.Parse(myAction.Groups(1).Value))
        Assert.Contains("/S /URI", myActionObject)
        Assert.Contains("/URI (https://contoso.example/a?b=1)", myActionObject)
    End Sub

    <Fact>
    Public Sub RectangleIsMeasuredFromTheTopOfThePage()
        ' A4 is 842 points high: a box 100 below the top and 20 high spans y 722 to 742.
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               Dim myLink As New PDFLinkAnnotation()
                                               myLink.Rectangle = New RectangleF(50, 100, 200, 20)
                                               p.Annotations.Add(myLink)
                                           End Sub)
        ' RectangleF gives left 50, top 100, width 200, height 20; /Rect is left, bottom, right,
        ' top measured from the page's foot, so x runs from 50 to 50 + 200 = 250.
        Assert.Contains("/Rect [50 722 250 742]", GetPageAnnotations(myFile)(0))
    End Sub

    ''' <summary>
    ''' The second action hangs off the first's Actions list, which is written as the first's /Next
    ''' array; the test then requires the second object to come earlier in the file than the first.
    ''' </summary>
    <Fact>
    Public Sub ChainedActionsAreWrittenBeforeTheActionThatNamesThemInNext()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               Dim myLink As New PDFLinkAnnotation()
                                               Dim myFirst As New PDFURIAction()
                                               myFirst.URI = "https://contoso.example/1"
                                               Dim mySecond As New PDFURIAction()
                                               mySecond.URI = "https://contoso.example/2"
                                               myFirst.Actions.Add(mySecond)
                                               myLink.Action = myFirst
                                               p.Annotations.Add(myLink)
                                           End Sub)
        Dim myFirstNumber As Integer = Integer.Parse(Regex.Match(GetPageAnnotations(myFile)(0), "/A (\d+) 0 R").Groups(1).Value)
        Dim myFirstObject As String = GetObject(myFile, myFirstNumber)
        Dim mySecondNumber As Integer = Integer.Parse(Regex.Match(myFirstObject, "/Next \[(\d+) 0 R").Groups(1).Value)
        Assert.Contains("/URI (https://contoso.example/2)", GetObject(myFile, mySecondNumber))
        ' Both offsets come from the Latin-1 text, so comparing them compares the byte positions
        ' of the two object headers.
        Assert.True(myFile.IndexOf(mySecondNumber & " 0 obj") < myFile.IndexOf(myFirstNumber & " 0 obj"))
    End Sub

    <Fact>
    Public Sub NonLatinContentsAreUtf16AndLineBreaksBecomeCarriageReturns()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               ' An empty title and a text holding Ω, which has no
                                               ' single-byte code, so the whole contents must
                                               ' switch to UTF-16.
                                               Dim myNote As New PDFTextAnnotation("", "Ω" & vbCrLf & "x")
                                               p.Annotations.Add(myNote)
                                           End Sub)
        ' \376\377 is the byte-order mark FE FF, Ω (U+03A9) becomes \003\251, the CR LF pair is
        ' cut to one CR written \000\015, and x keeps its letter after a \000 high byte.
        Assert.Contains("/Contents (\376\377\003\251\000\015\000x)", GetPageAnnotations(myFile)(0))
    End Sub

    <Fact>
    Public Sub AnAccentedRemoteFileKeepsItsLettersAndANonLatinOneIsUtf16()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               ' Two links in this order: é has a one-byte code, Ω
                                               ' has none.
                                               For Each myName As String In New String() {"é.pdf", "Ω.pdf"}
                                                   Dim myLink As New PDFLinkAnnotation()
                                                   Dim myRemote As New PDFRemoteGoToAction()
                                                   myRemote.RemoteFile = myName
                                                   myLink.Action = myRemote
                                                   p.Annotations.Add(myLink)
                                               Next
                                           End Sub)
        Dim myActions As New List(Of String)
        For Each myLink As String In GetPageAnnotations(myFile)
            myActions.Add(GetObject(myFile, Integer.Parse(Regex.Match(myLink, "/A (\d+) 0 R").Groups(1).Value)))
        Next
        ' é is kept as the single byte E9, escaped \351, while the Ω name is written whole in
        ' UTF-16 with the byte-order mark, each character of ".pdf" preceded by \000; the file
        ' specification is an inline dictionary inside the action object.
        Assert.Contains("/F <</Type /FileSpec /F (\351.pdf)", myActions(0))
        Assert.Contains("/F <</Type /FileSpec /F (\376\377\003\251\000.\000p\000d\000f)", myActions(1))
    End Sub

    <Fact>
    Public Sub APopupIsWrittenBeforeItsNoteAndPointsBackAtIt()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               Dim myNote As New PDFTextAnnotation("Reviewer", "See below")
                                               ' Setting PopupRectangle makes the note carry a
                                               ' second, popup annotation on the page.
                                               myNote.PopupRectangle = New RectangleF(100, 100, 150, 80)
                                               p.Annotations.Add(myNote)
                                           End Sub)
        Dim myAnnotations As List(Of String) = GetPageAnnotations(myFile)
        Assert.Equal(2, myAnnotations.Count)
        ' The popup is listed first in /Annots, the note second.
        Assert.Contains("/Subtype /Popup", myAnnotations(0))
        ' GetObject's text always begins with the object's own "N 0 obj" header, so ^ reads the
        ' number of each annotation from there.
        Dim myNoteNumber As String = Regex.Match(myAnnotations(1), "^(\d+) 0 obj").Groups(1).Value
        Dim myPopupNumber As String = Regex.Match(myAnnotations(0), "^(\d+) 0 obj").Groups(1).Value
        Assert.Contains("/Parent " & myNoteNumber & " 0 R", myAnnotations(0))
        Assert.Contains("/Popup " & myPopupNumber & " 0 R", myAnnotations(1))
    End Sub

    <Fact>
    Public Sub AnEncryptedDocumentHidesTheWebAddress()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               ' A security manager made with its defaults encrypts
                                               ' the strings, so the URI goes out as a hex string
                                               ' of cipher bytes and its plain text appears nowhere
                                               ' in the file.
                                               d.SecurityManager = New PDFSecurityManager()
                                               Dim myLink As New PDFLinkAnnotation()
                                               Dim myUri As New PDFURIAction()
                                               myUri.URI = "https://contoso.example/secret"
                                               myLink.Action = myUri
                                               p.Annotations.Add(myLink)
                                           End Sub)
        Assert.DoesNotContain("contoso.example", myFile)
        Assert.Matches("/URI <[0-9A-F]+>", myFile)
    End Sub

    <Fact>
    Public Sub AMovieIsEmbeddedAndPlayedByARenditionAction()
        Dim myFile As String = SaveOnePage(Sub(d, p)
                                               ' A movie annotation is written as a Screen
                                               ' annotation whose Rendition action points back at
                                               ' it through /AN, and whose rendition object names
                                               ' the content type, the file name and the duration
                                               ' of 5 as /V.
                                               Dim myMovie As New PDFMovieAnnotation()
                                               myMovie.MovieFile = "clip.mpg"
                                               myMovie.MovieData = New Byte() {0, 0, 1, 186}
                                               myMovie.MovieType = MovieType.Video_Mpeg
                                               myMovie.Duration = 5
                                               p.Annotations.Add(myMovie)
                                           End Sub)
        Dim myScreen As String = GetPageAnnotations(myFile)(0)
        Assert.Contains("/Subtype /Screen", myScreen)
        Dim myScreenNumber As String = Regex.Match(myScreen, "^(\d+) 0 obj").Groups(1).Value
        Dim myAction As String = GetObject(myFile, Integer.Parse(Regex.Match(myScreen, "/A (\d+) 0 R").Groups(1).Value))
        Assert.Contains("/S /Rendition", myAction)
        Assert.Contains("/AN " & myScreenNumber & " 0 R", myAction)
        Dim myRendition As String = GetObject(myFile, Integer.Parse(Regex.Match(myAction, "/R (\d+) 0 R").Groups(1).Value))
        Assert.Contains("/CT (video/mpeg)", myRendition)
        Assert.Contains("/F (clip.mpg)", myRendition)
        Assert.Contains("/V 5", myRendition)
        ' The clip bytes are an embedded file stream reached through /EF; its /Subtype name writes
        ' the slash of video/mpeg as #2F, because a PDF name escapes / as # followed by its hex
        ' code 2F.
        Dim myClip As String = GetObject(myFile, Integer.Parse(Regex.Match(myRendition, "/EF <</F (\d+) 0 R>>").Groups(1).Value))
        Assert.Contains("/Subtype /video#2Fmpeg", myClip)
    End Sub

    <Fact>
    Public Sub AMovieBorderColourIsWrittenAsItsColourWithDecimalPoints()
        ' Saved under a culture whose decimal separator is a comma: PDF numbers keep the point.
        Dim myCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as decimal separator; Finally puts the thread's culture back so later
        ' tests on the same thread are not affected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim myFile As String = SaveOnePage(Sub(d, p)
                                                   Dim myMovie As New PDFMovieAnnotation()
                                                   myMovie.MovieFile = "clip.mpg"
                                                   myMovie.MovieData = New Byte() {0, 0, 1, 186}
                                                   myMovie.BorderColor = New GARSALIX.Components.PDF4NET.Graphics.PDFColor(128, 0, 0)
                                                   p.Annotations.Add(myMovie)
                                               End Sub)
            Dim myScreen As String = GetPageAnnotations(myFile)(0)
            ' Red 128 over 255 is 0.50196, rounded to three places 0.502 with a point, not a
            ' comma; the zero channels are written as plain 0.
            Assert.Contains("/C [0.502 0 0]", myScreen)
            ' No /Border array may be written for this movie.
            Assert.DoesNotContain("/Border [", myScreen)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = myCulture
        End Try
    End Sub

End Class
