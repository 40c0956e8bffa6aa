Imports System.IO
Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser
Imports PDFDictionary = pdf4net_symbol000041.pdf4net_symbol00005

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' An existing PDF file opened for reading. It reads the cross-reference tables and streams
    ''' (with their object streams), walks the page tree and imports pages, with everything they
    ''' use, as PDFImportedPage objects that a PDFDocument can save. MergeFiles joins the pages of
    ''' several files into one new file.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFFile

#Region " Fields "

        Private m_fileName As String
        Private m_data As Byte()
        Private m_trailer As PDFDictionary

        ' Where each object is: the byte offset of "n g obj", or the object stream and the index
        ' in it. The newest section read first wins, so updates replace older definitions.
        Private m_offsets As New Dictionary(Of Integer, Long)
        Private m_compressed As New Dictionary(Of Integer, Integer())
        Private m_objectStreams As New Dictionary(Of Integer, pdf4net_symbol00005.ObjectStream)
        Private m_values As New Dictionary(Of Integer, Byte())
        Private m_streams As New Dictionary(Of Integer, Byte())

        ' Page objects in page order, and the attributes inherited from the page tree.
        Private m_pages As New List(Of Integer)
        Private m_inherited As New Dictionary(Of Integer, PDFDictionary)

        ' Every object copied from this file so far, so an object used by several pages is
        ' written once; and the imported pages by their source object number.
        Private m_imported As New Dictionary(Of Integer, PDFImportedStream)
        Private m_importedPages As New Dictionary(Of Integer, PDFImportedPage)

#End Region

#Region " Open and close "

        Private Sub New(ByVal data As Byte(), ByVal fileName As String)
            m_data = data
            m_fileName = fileName
            Load()
        End Sub

        ''' <summary>
        ''' Opens a PDF file. A missing file throws FileNotFoundException, a file that is no PDF
        ''' or that cannot be read throws PDFException.
        ''' </summary>
        Public Shared Function FromFile(ByVal fileName As String) As PDFFile
            If Not File.Exists(fileName) Then
                Throw New FileNotFoundException("The PDF file was not found.", fileName)
            End If
            Return New PDFFile(File.ReadAllBytes(fileName), fileName)
        End Function

        ''' <summary>
        ''' Releases the file's data. Pages already imported keep what they copied.
        ''' </summary>
        Public Sub Close()
            m_data = Nothing
            m_values.Clear()
            m_streams.Clear()
            m_objectStreams.Clear()
        End Sub

        Public ReadOnly Property PagesCount() As Integer
            Get
                Return m_pages.Count
            End Get
        End Property

#End Region

#Region " Merge "

        ''' <summary>
        ''' Writes one PDF file with all pages of the input files, file after file and each in
        ''' its own page order, and with the document information of the first file. The first
        ''' file that cannot be read ends the merge with its exception, before anything is written.
        ''' </summary>
        Public Shared Sub MergeFiles(ByVal outputFile As String, ByVal inputFiles() As String)
            Dim files As New List(Of PDFFile)
            Dim document As New PDFDocument()
            Try
                For Each inputFile As String In inputFiles
                    Dim source As PDFFile = PDFFile.FromFile(inputFile)
                    files.Add(source)
                    If files.Count = 1 Then source.CopyInformation(document.DocumentInformation)
                    For i As Integer = 0 To source.PagesCount - 1
                        Dim page As PDFImportedPage = source.ExtractPage(i)
                        document.Pages.Add(page)
                        ' Widgets of form fields become fields of the new document.
                        page.InitializeTabOrderObjects()
                    Next
                Next
                document.SaveToFile(outputFile)
            Finally
                For Each source As PDFFile In files
                    source.Close()
                Next
                document.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Gives a document the Title, Subject, Author, Keywords and Creator of this file's /Info;
        ''' an entry that is missing or no string leaves the document's as it is.
        ''' </summary>
        Private Sub CopyInformation(ByVal information As PDFDocumentInformation)
            Dim info As PDFDictionary = GetDictionary(m_trailer("/Info"))
            If info Is Nothing Then Exit Sub
            For Each key As String In New String() {"Title", "Subject", "Author", "Keywords", "Creator"}
                Dim value As Byte() = ResolveValue(info("/" & key))
                If PDFParser.GetTokenType(value) <> pdf4net_symbol00006.PdfTokenType.String Then Continue For
                CallByName(information, key, CallType.Set, Global.PdfCore.PdfUtils.DecodeText(Forms.PDFHelper.GetString(value)))
            Next
        End Sub

#End Region

#Region " Reading the file structure "

        Private Sub Load()
            Dim header As Integer = IndexOf(m_data, "%PDF-", 0, Math.Min(m_data.Length, 1024))
            If header < 0 Then
                Throw New PDFException(String.Format("The file {0} is not a PDF file.", m_fileName))
            End If

            Dim startXref As Integer = LastIndexOf(m_data, "startxref")
            If startXref < 0 Then
                Throw New PDFException(String.Format("The file {0} has no cross-reference table.", m_fileName))
            End If
            Dim pos As Integer = startXref + 9
            Dim xrefOffset As Long = ReadInteger(m_data, pos)

            Dim visited As New List(Of Long)
            ReadXrefSection(xrefOffset, visited)

            If m_trailer Is Nothing OrElse Not m_trailer.ContainsKey("/Root") Then
                Throw New PDFException(String.Format("The file {0} has no document catalog.", m_fileName))
            End If
            If m_trailer.ContainsKey("/Encrypt") Then
                Throw New PDFException(String.Format("The file {0} is encrypted.", m_fileName))
            End If

            Dim catalog As PDFDictionary = GetDictionary(m_trailer("/Root"))
            If catalog Is Nothing OrElse Not catalog.ContainsKey("/Pages") Then
                Throw New PDFException(String.Format("The file {0} has no page tree.", m_fileName))
            End If
            Dim rootNumber As Integer, rootGeneration As Integer
            PDFParser.ParseReference(catalog("/Pages"), rootNumber, rootGeneration)
            CollectPages(rootNumber, New PDFDictionary(), New List(Of Integer))
        End Sub

        ''' <summary>
        ''' Reads one cross-reference section, a table with its trailer or a cross-reference
        ''' stream, then the sections it points back to.
        ''' </summary>
        Private Sub ReadXrefSection(ByVal offset As Long, ByVal visited As List(Of Long))
            If offset <= 0 OrElse offset >= m_data.Length OrElse visited.Contains(offset) Then
                If visited.Count = 0 Then
                    Throw New PDFException(String.Format("The cross-reference offset of {0} is wrong.", m_fileName))
                End If
                Exit Sub
            End If
            visited.Add(offset)

            Dim pos As Integer = SkipSpace(m_data, CInt(offset))
            Dim section As PDFDictionary
            If StartsWith(m_data, pos, "xref") Then
                pos += 4
                Do
                    pos = SkipSpace(m_data, pos)
                    If pos >= m_data.Length OrElse StartsWith(m_data, pos, "trailer") Then Exit Do
                    Dim first As Integer = CInt(ReadInteger(m_data, pos))
                    Dim count As Integer = CInt(ReadInteger(m_data, pos))
                    For i As Integer = 0 To count - 1
                        Dim entryOffset As Long = ReadInteger(m_data, pos)
                        ReadInteger(m_data, pos)
                        pos = SkipSpace(m_data, pos)
                        Dim kind As Byte = m_data(pos)
                        pos += 1
                        Dim number As Integer = first + i
                        If kind = Asc("n"c) AndAlso Not IsKnown(number) Then
                            m_offsets(number) = entryOffset
                        ElseIf kind = Asc("f"c) AndAlso Not IsKnown(number) Then
                            m_offsets(number) = -1
                        End If
                    Next
                Loop
                pos = SkipSpace(m_data, pos + 7)
                section = PDFParser.ParseDictionary(Slice(m_data, pos, ValueEnd(m_data, pos) - pos), Nothing)
                If m_trailer Is Nothing Then m_trailer = section
                If section.ContainsKey("/XRefStm") Then
                    ReadXrefSection(PDFParser.ParseInteger(section("/XRefStm")), visited)
                End If
            Else
                section = ReadXrefStream(pos)
                If m_trailer Is Nothing Then m_trailer = section
            End If

            If section.ContainsKey("/Prev") Then
                ReadXrefSection(CLng(PDFParser.ParseFloat(section("/Prev"))), visited)
            End If
        End Sub

        ''' <summary>
        ''' A cross-reference stream (PDF 1.5): entries of /W byte widths for the subsections in
        ''' /Index. Type 1 gives an offset, type 2 an object stream and the index in it.
        ''' </summary>
        Private Function ReadXrefStream(ByVal pos As Integer) As PDFDictionary
            Dim dictionary As PDFDictionary = Nothing
            Dim data As Byte() = DecodeStream(ReadStreamAt(pos, dictionary), dictionary)
            If dictionary Is Nothing OrElse data Is Nothing OrElse Not dictionary.ContainsKey("/W") Then
                Throw New PDFException(String.Format("The cross-reference stream of {0} cannot be read.", m_fileName))
            End If

            Dim widths As Integer() = PDFParser.ParseIntegerArray(dictionary("/W"))
            Dim index As Integer()
            If dictionary.ContainsKey("/Index") Then
                index = PDFParser.ParseIntegerArray(dictionary("/Index"))
            Else
                index = New Integer() {0, PDFParser.ParseInteger(dictionary("/Size"))}
            End If

            Dim entrySize As Integer = widths(0) + widths(1) + widths(2)
            Dim p As Integer = 0
            For s As Integer = 0 To index.Length - 2 Step 2
                For i As Integer = 0 To index(s + 1) - 1
                    If p + entrySize > data.Length Then Exit For
                    ' A type field of width 0 means type 1.
                    Dim kind As Long = If(widths(0) = 0, 1, ReadField(data, p, widths(0)))
                    Dim field2 As Long = ReadField(data, p + widths(0), widths(1))
                    Dim field3 As Long = ReadField(data, p + widths(0) + widths(1), widths(2))
                    p += entrySize
                    Dim objectNumber As Integer = index(s) + i
                    If IsKnown(objectNumber) Then Continue For
                    Select Case kind
                        Case 0
                            m_offsets(objectNumber) = -1
                        Case 1
                            m_offsets(objectNumber) = field2
                        Case 2
                            m_compressed(objectNumber) = New Integer() {CInt(field2), CInt(field3)}
                    End Select
                Next
            Next
            Return dictionary
        End Function

        Private Shared Function ReadField(ByVal data As Byte(), ByVal pos As Integer, ByVal width As Integer) As Long
            Dim value As Long = 0
            For i As Integer = 0 To width - 1
                value = (value << 8) Or data(pos + i)
            Next
            Return value
        End Function

        Private Function IsKnown(ByVal number As Integer) As Boolean
            Return m_offsets.ContainsKey(number) OrElse m_compressed.ContainsKey(number)
        End Function

        ''' <summary>
        ''' Walks the page tree in order. Resources, MediaBox, CropBox and Rotate given on a
        ''' /Pages node hold for the pages below it that do not set their own.
        ''' </summary>
        Private Sub CollectPages(ByVal number As Integer, ByVal inherited As PDFDictionary, ByVal path As List(Of Integer))
            ' A node that lists one of its ancestors as a kid would loop forever.
            If path.Contains(number) Then Exit Sub
            Dim node As PDFDictionary = GetDictionary(number)
            If node Is Nothing Then Exit Sub

            If node.GetText("/Type") = "/Page" OrElse Not node.ContainsKey("/Kids") Then
                m_pages.Add(number)
                m_inherited(number) = inherited
                Exit Sub
            End If

            Dim own As New PDFDictionary()
            For Each key As String In inherited.Keys
                own.pdf4net_symbol00001(key, inherited(key))
            Next
            For Each key As String In New String() {"/Resources", "/MediaBox", "/CropBox", "/Rotate"}
                If node.ContainsKey(key) Then own.pdf4net_symbol00001(key, node(key))
            Next

            path.Add(number)
            For Each kid As Byte() In PDFParser.ParseArray(ResolveValue(node("/Kids")))
                If PDFParser.IsIndirectReference(kid) Then
                    Dim kidNumber As Integer, kidGeneration As Integer
                    PDFParser.ParseReference(kid, kidNumber, kidGeneration)
                    CollectPages(kidNumber, own, path)
                End If
            Next
            path.Remove(number)
        End Sub

#End Region

#Region " Reading objects "

        ''' <summary>
        ''' The value of an object as written in the file: "&lt;&lt;...&gt;&gt;", "[...]", a
        ''' number and so on. Nothing for a free or missing object.
        ''' </summary>
        Friend Function GetObjectValue(ByVal number As Integer) As Byte()
            Dim value As Byte() = Nothing
            If m_values.TryGetValue(number, value) Then Return value

            Dim location As Integer() = Nothing
            Dim offset As Long
            If m_compressed.TryGetValue(number, location) Then
                Dim container As pdf4net_symbol00005.ObjectStream = GetObjectStream(location(0))
                If container IsNot Nothing AndAlso location(1) < container.ObjectCount Then
                    Dim objectData As Byte() = container.GetObjectData(location(1))
                    Dim start As Integer = SkipSpace(objectData, 0)
                    value = Slice(objectData, start, ValueEnd(objectData, start) - start)
                End If
            ElseIf m_offsets.TryGetValue(number, offset) AndAlso offset > 0 AndAlso offset < m_data.Length Then
                Dim pos As Integer = CInt(offset)
                ReadInteger(m_data, pos)
                ReadInteger(m_data, pos)
                pos = SkipSpace(m_data, pos)
                If StartsWith(m_data, pos, "obj") Then
                    pos = SkipSpace(m_data, pos + 3)
                    value = Slice(m_data, pos, ValueEnd(m_data, pos) - pos)
                    Dim afterValue As Integer = SkipSpace(m_data, pos + value.Length)
                    If StartsWith(m_data, afterValue, "stream") Then
                        Dim dictionary As PDFDictionary = Nothing
                        m_streams(number) = ReadStreamAt(CInt(offset), dictionary)
                    End If
                End If
            End If

            m_values(number) = value
            Return value
        End Function

        ''' <summary>
        ''' The data of a stream object as stored, still encoded; Nothing when the object is no
        ''' stream.
        ''' </summary>
        Friend Function GetStreamData(ByVal number As Integer) As Byte()
            GetObjectValue(number)
            Dim data As Byte() = Nothing
            m_streams.TryGetValue(number, data)
            Return data
        End Function

        ''' <summary>
        ''' Reads the stream object whose "n g obj" starts at pos: its dictionary and its data as
        ''' stored. The data runs /Length bytes from the end of line after "stream"; when
        ''' "endstream" does not follow there, it runs to the "endstream" that does.
        ''' </summary>
        Private Function ReadStreamAt(ByVal pos As Integer, ByRef dictionary As PDFDictionary) As Byte()
            ReadInteger(m_data, pos)
            ReadInteger(m_data, pos)
            pos = SkipSpace(m_data, pos)
            If Not StartsWith(m_data, pos, "obj") Then Return Nothing
            pos = SkipSpace(m_data, pos + 3)
            Dim dictionaryEnd As Integer = ValueEnd(m_data, pos)
            dictionary = PDFParser.ParseDictionary(Slice(m_data, pos, dictionaryEnd - pos), Nothing)

            pos = SkipSpace(m_data, dictionaryEnd)
            If Not StartsWith(m_data, pos, "stream") Then Return Nothing
            pos += 6
            If pos < m_data.Length AndAlso m_data(pos) = 13 Then pos += 1
            If pos < m_data.Length AndAlso m_data(pos) = 10 Then pos += 1

            Dim length As Integer = -1
            If dictionary.ContainsKey("/Length") Then
                Dim lengthValue As Byte() = ResolveValue(dictionary("/Length"))
                If lengthValue IsNot Nothing AndAlso PDFParser.GetTokenType(lengthValue) = pdf4net_symbol00006.PdfTokenType.Number Then
                    length = PDFParser.ParseInteger(lengthValue)
                End If
            End If
            If length >= 0 AndAlso pos + length <= m_data.Length AndAlso StartsWith(m_data, SkipSpace(m_data, pos + length), "endstream") Then
                Return Slice(m_data, pos, length)
            End If

            Dim streamEnd As Integer = IndexOf(m_data, "endstream", pos, m_data.Length)
            If streamEnd < 0 Then Return Nothing
            Dim dataEnd As Integer = streamEnd
            If dataEnd > pos AndAlso m_data(dataEnd - 1) = 10 Then dataEnd -= 1
            If dataEnd > pos AndAlso m_data(dataEnd - 1) = 13 Then dataEnd -= 1
            Return Slice(m_data, pos, dataEnd - pos)
        End Function

        Private Function GetObjectStream(ByVal number As Integer) As pdf4net_symbol00005.ObjectStream
            Dim container As pdf4net_symbol00005.ObjectStream = Nothing
            If m_objectStreams.TryGetValue(number, container) Then Return container

            Dim dictionary As PDFDictionary = GetDictionary(number)
            Dim data As Byte() = DecodeStream(GetStreamData(number), dictionary)
            If dictionary IsNot Nothing AndAlso data IsNot Nothing Then
                container = New pdf4net_symbol00005.ObjectStream()
                container.Data = data
                container.ObjectCount = PDFParser.ParseInteger(ResolveValue(dictionary("/N")))
                container.FirstOffset = PDFParser.ParseInteger(ResolveValue(dictionary("/First")))
                container.ParseOffsets()
            End If
            m_objectStreams(number) = container
            Return container
        End Function

        ''' <summary>
        ''' Follows a reference ("12 0 R") to the value of the object; any other value is
        ''' returned as it is.
        ''' </summary>
        Friend Function ResolveValue(ByVal value As Byte()) As Byte()
            Dim depth As Integer = 0
            While value IsNot Nothing AndAlso PDFParser.IsIndirectReference(value) AndAlso depth < 32
                Dim number As Integer, generation As Integer
                PDFParser.ParseReference(value, number, generation)
                value = GetObjectValue(number)
                depth += 1
            End While
            Return value
        End Function

        Friend Function GetDictionary(ByVal value As Byte()) As PDFDictionary
            value = ResolveValue(value)
            If value Is Nothing OrElse PDFParser.GetTokenType(value) <> pdf4net_symbol00006.PdfTokenType.Dictionary Then
                Return Nothing
            End If
            Return PDFParser.ParseDictionary(value, Nothing)
        End Function

        Friend Function GetDictionary(ByVal number As Integer) As PDFDictionary
            Return GetDictionary(GetObjectValue(number))
        End Function

        ''' <summary>
        ''' Decodes stream data through the filters of its dictionary.
        ''' </summary>
        Friend Function DecodeStream(ByVal data As Byte(), ByVal dictionary As PDFDictionary) As Byte()
            If data Is Nothing OrElse dictionary Is Nothing Then Return data
            Dim filter As Byte() = ResolveValue(dictionary("/Filter"))
            If filter Is Nothing Then Return data
            Dim parameters As Byte() = ResolveValue(dictionary("/DecodeParms"))
            Return PDFObjectsFunctions.DecodeFilters(data, filter, parameters, Me)
        End Function

#End Region

#Region " Importing pages "

        ''' <summary>
        ''' Imports a page (zero-based index) with its content, resources and annotations.
        ''' Asking twice for the same page gives the same PDFImportedPage.
        ''' </summary>
        Friend Function ExtractPage(ByVal pageIndex As Integer) As PDFImportedPage
            If pageIndex < 0 OrElse pageIndex >= m_pages.Count Then
                Throw New ArgumentOutOfRangeException("pageIndex", pageIndex, "The page index is out of range.")
            End If
            Dim number As Integer = m_pages(pageIndex)
            Dim page As PDFImportedPage = Nothing
            If m_importedPages.TryGetValue(number, page) Then Return page

            Dim node As PDFDictionary = GetDictionary(number)
            Dim inherited As PDFDictionary = m_inherited(number)
            page = New PDFImportedPage()
            page.PageID = number
            page.IndexInPdfFile = pageIndex
            m_importedPages(number) = page

            Dim mediaBox As PDFRect = ReadRectangle(PageValue(node, inherited, "/MediaBox"))
            If mediaBox Is Nothing Then mediaBox = New PDFRect(0, 0, 612, 792)
            Dim cropBox As PDFRect = ReadRectangle(PageValue(node, inherited, "/CropBox"))
            If cropBox Is Nothing Then cropBox = New PDFRect(mediaBox.LLX, mediaBox.LLY, mediaBox.URX, mediaBox.URY)
            page.Mediabox = mediaBox
            page.CropBox = cropBox

            Dim rotate As Byte() = PageValue(node, inherited, "/Rotate")
            Dim rotation As Integer = 0
            If rotate IsNot Nothing AndAlso PDFParser.GetTokenType(rotate) = pdf4net_symbol00006.PdfTokenType.Number Then
                rotation = PDFParser.ParseInteger(rotate) Mod 360
                If rotation < 0 Then rotation += 360
            End If
            page.RotationDegree = rotation
            page.UpdateImportedPageValues()

            page.PageTrimbox = BoxText(node("/TrimBox"))
            page.PageArtbox = BoxText(node("/ArtBox"))
            page.PageBleedbox = BoxText(node("/BleedBox"))
            Dim tabs As Byte() = ResolveValue(node("/Tabs"))
            If tabs IsNot Nothing Then page.PageTabs = Encoding.ASCII.GetString(tabs).Trim()

            page.pageGroup = ImportValue(node("/Group"), GetType(PDFImportedStream))
            ImportContents(page, node)
            page.IndirectResourcesObjects = ImportResources(PageValue(node, inherited, "/Resources"))
            ImportAnnotations(page, node)
            Return page
        End Function

        ''' <summary>
        ''' Imports the content of a page (one-based number) for drawing on a canvas, as a
        ''' template does.
        ''' </summary>
        Public Function ExtractPageContent(ByVal pageNumber As Integer) As PDFImportedContent
            Dim page As PDFImportedPage = ExtractPage(pageNumber - 1)
            Dim content As New PDFImportedContent()
            content.MediaBox = page.Mediabox
            content.CropBox = page.CropBox
            content.Rotate = page.RotationDegree
            content.Resources = page.IndirectResourcesObjects
            content.ContentStreams = page.ContentIndirectReferences
            content.FixClipBox()
            Return content
        End Function

        Private Function PageValue(ByVal node As PDFDictionary, ByVal inherited As PDFDictionary, ByVal key As String) As Byte()
            If node.ContainsKey(key) Then Return node(key)
            Return inherited(key)
        End Function

        Private Function ReadRectangle(ByVal value As Byte()) As PDFRect
            value = ResolveValue(value)
            If value Is Nothing OrElse PDFParser.GetTokenType(value) <> pdf4net_symbol00006.PdfTokenType.Array Then
                Return Nothing
            End If
            Dim values As Single() = PDFParser.ParseFloatArray(value)
            If values.Length < 4 Then Return Nothing
            Dim x1 As Single, y1 As Single, x2 As Single, y2 As Single
            PDFParser.ParseRectangle(value, x1, y1, x2, y2)
            Return New PDFRect(x1, y1, x2, y2)
        End Function

        ''' <summary>
        ''' A box as the page dictionary takes it verbatim, "[0 0 595 842]", or "" when absent.
        ''' </summary>
        Private Function BoxText(ByVal value As Byte()) As String
            Dim box As PDFRect = ReadRectangle(value)
            If box Is Nothing Then Return ""
            Return String.Format(CultureInfo.InvariantCulture, "[{0:0.####} {1:0.####} {2:0.####} {3:0.####}]", box.LLX, box.LLY, box.URX, box.URY)
        End Function

        ''' <summary>
        ''' The content streams, decoded, both as the page keeps them for ContentStream and as
        ''' the streams its canvas writes in /Contents.
        ''' </summary>
        Private Sub ImportContents(ByVal page As PDFImportedPage, ByVal node As PDFDictionary)
            Dim streamNumbers As New List(Of Integer)
            Dim contents As Byte() = node("/Contents")
            If contents IsNot Nothing Then
                If PDFParser.IsIndirectReference(contents) Then
                    Dim number As Integer, generation As Integer
                    PDFParser.ParseReference(contents, number, generation)
                    Dim target As Byte() = GetObjectValue(number)
                    If target IsNot Nothing AndAlso PDFParser.GetTokenType(target) = pdf4net_symbol00006.PdfTokenType.Array Then
                        contents = target
                    Else
                        streamNumbers.Add(number)
                    End If
                End If
                If PDFParser.GetTokenType(contents) = pdf4net_symbol00006.PdfTokenType.Array Then
                    For Each item As Byte() In PDFParser.ParseArray(contents)
                        If PDFParser.IsIndirectReference(item) Then
                            Dim number As Integer, generation As Integer
                            PDFParser.ParseReference(item, number, generation)
                            streamNumbers.Add(number)
                        End If
                    Next
                End If
            End If

            Dim rawStreams As New ArrayList()
            Dim pageStreams As New ArrayList()
            For Each number As Integer In streamNumbers
                Dim dictionary As PDFDictionary = GetDictionary(number)
                Dim data As Byte() = GetStreamData(number)
                If dictionary Is Nothing OrElse data Is Nothing Then Continue For

                Dim rawStream As New PDFImportedContentStream()
                rawStream.Load(Me, number, GetObjectValue(number), data)
                rawStream.InfoDict = dictionary
                rawStreams.Add(rawStream)

                ' Separate streams of one page are joined as if they were one, so each ends
                ' with a line feed.
                Dim decoded As Byte() = DecodeStream(data, dictionary)
                If decoded Is Nothing Then Continue For
                Dim pageStream As New PDFStream()
                pageStream.contents = PDFObjectsFunctions.ConcatBytes(decoded, New Byte() {10})
                pageStreams.Add(pageStream)
            Next
            page.ContentIndirectReferences = rawStreams
            page.PageContentsArray = pageStreams
        End Sub

        ''' <summary>
        ''' The resource dictionary of a page, its entries copied by category.
        ''' </summary>
        Friend Function ImportResources(ByVal value As Byte()) As PDFPageResources
            Dim resources As New PDFPageResources()
            Dim dictionary As PDFDictionary = GetDictionary(value)
            If dictionary Is Nothing Then Return resources

            resources.FontsReferences = ImportResourceCategory(dictionary("/Font"), GetType(PDFFontObject))
            resources.XObjectsReferences = ImportResourceCategory(dictionary("/XObject"), GetType(PDFXObjectStream))
            resources.GraphicsStatesReferences = ImportResourceCategory(dictionary("/ExtGState"), GetType(PDFGraphicsState))
            resources.ColorSpacesReferences = ImportResourceCategory(dictionary("/ColorSpace"), GetType(PDFImportedColorSpace))
            resources.PatternsReferences = ImportResourceCategory(dictionary("/Pattern"), GetType(PDFArtificialTiling))
            resources.ShadingsReferences = ImportResourceCategory(dictionary("/Shading"), GetType(PDFShading))
            resources.PropertiesReferences = ImportResourceCategory(dictionary("/Properties"), GetType(PDFImportedStream))
            Return resources
        End Function

        Private Function ImportResourceCategory(ByVal value As Byte(), ByVal kind As Type) As ArrayList
            Dim category As PDFDictionary = GetDictionary(value)
            If category Is Nothing Then Return Nothing
            Dim entries As New ArrayList()
            For Each name As String In category.Keys
                Dim entryKind As Type = kind
                If kind Is GetType(PDFImportedStream) Then
                    ' A marked-content property that is an optional content group is a layer.
                    Dim entry As PDFDictionary = GetDictionary(category(name))
                    If entry IsNot Nothing AndAlso entry.GetText("/Type") = "/OCG" Then entryKind = GetType(PDFImportedLayer)
                End If
                Dim imported As PDFImportedStream = ImportValue(category(name), entryKind)
                If imported IsNot Nothing Then
                    entries.Add(New NonModel_Items.PDFNameObject(name, imported))
                End If
            Next
            Return entries
        End Function

        ''' <summary>
        ''' The annotations of a page. Each is copied with what it uses; a reference to a page of
        ''' this file becomes a reference to that page once it is imported.
        ''' </summary>
        Private Sub ImportAnnotations(ByVal page As PDFImportedPage, ByVal node As PDFDictionary)
            Dim annotations As Byte() = ResolveValue(node("/Annots"))
            If annotations Is Nothing OrElse PDFParser.GetTokenType(annotations) <> pdf4net_symbol00006.PdfTokenType.Array Then Exit Sub
            Dim imported As New ArrayList()
            For Each item As Byte() In PDFParser.ParseArray(annotations)
                Dim annotation As PDFImportedStream = ImportValue(item, GetType(PDFImportedAnnotation))
                If annotation IsNot Nothing Then
                    imported.Add(annotation)
                End If
            Next
            page.SetImportedAnnotations(imported)
        End Sub

        ''' <summary>
        ''' Copies a value: a reference brings the object it points to (copied once for the
        ''' file), a direct value becomes an object of its own.
        ''' </summary>
        Friend Function ImportValue(ByVal value As Byte(), ByVal kind As Type) As PDFImportedStream
            If value Is Nothing Then Return Nothing
            If PDFParser.IsIndirectReference(value) Then
                Dim number As Integer, generation As Integer
                PDFParser.ParseReference(value, number, generation)
                Return ImportObject(number, kind)
            End If
            If PDFParser.GetTokenType(value) = pdf4net_symbol00006.PdfTokenType.Null Then Return Nothing
            If kind Is GetType(PDFImportedStream) Then kind = NaturalKind(value)
            Dim copy As PDFImportedStream = CType(Activator.CreateInstance(kind, True), PDFImportedStream)
            copy.Load(Me, -1, value, Nothing)
            Return copy
        End Function

        ''' <summary>
        ''' The copy of an object of this file, made on first use. Pages of the file are not
        ''' copied this way: references to them are kept apart (see PDFImportedStream).
        ''' </summary>
        Friend Function ImportObject(ByVal number As Integer, ByVal kind As Type) As PDFImportedStream
            Dim copy As PDFImportedStream = Nothing
            If m_imported.TryGetValue(number, copy) AndAlso kind.IsInstanceOfType(copy) Then Return copy
            Dim value As Byte() = GetObjectValue(number)
            If value Is Nothing Then Return Nothing
            If kind Is GetType(PDFImportedStream) Then
                kind = NaturalKind(value)
                If copy IsNot Nothing AndAlso kind.IsInstanceOfType(copy) Then Return copy
            End If
            ' An object copied before as another kind gets a copy of its own of this kind.
            Dim firstCopy As Boolean = copy Is Nothing
            copy = CType(Activator.CreateInstance(kind, True), PDFImportedStream)
            ' Registered before its own references are followed, so cycles end here.
            If firstCopy Then m_imported(number) = copy
            copy.Load(Me, number, value, GetStreamData(number))
            Return copy
        End Function

        ''' <summary>
        ''' The class an object is copied as when nothing asks for one: an annotation, font,
        ''' XObject, graphics state, pattern, shading, layer or color space by what its value
        ''' says, so an object reached first through another object gets the class it has when
        ''' reached as a resource or annotation, and is copied once.
        ''' </summary>
        Private Function NaturalKind(ByVal value As Byte()) As Type
            Dim tokenType As Global.pdf4net_symbol00006.PdfTokenType = PDFParser.GetTokenType(value)
            If tokenType = Global.pdf4net_symbol00006.PdfTokenType.Array Then
                Dim elements As ArrayList = PDFParser.ParseArray(value)
                If elements.Count > 0 Then
                    Select Case Encoding.ASCII.GetString(CType(elements(0), Byte())).Trim()
                        Case "/ICCBased", "/Indexed", "/Separation", "/DeviceN", "/CalRGB", "/CalGray", "/Lab", "/Pattern"
                            Return GetType(PDFImportedColorSpace)
                    End Select
                End If
                Return GetType(PDFImportedStream)
            End If
            If tokenType <> Global.pdf4net_symbol00006.PdfTokenType.Dictionary Then Return GetType(PDFImportedStream)

            Dim dictionary As PDFDictionary = PDFParser.ParseDictionary(value, Nothing)
            Select Case dictionary.GetText("/Type")
                Case "/Annot"
                    Return GetType(PDFImportedAnnotation)
                Case "/Font"
                    Return GetType(PDFFontObject)
                Case "/XObject"
                    Return GetType(PDFXObjectStream)
                Case "/ExtGState"
                    Return GetType(PDFGraphicsState)
                Case "/Pattern"
                    Return GetType(PDFArtificialTiling)
                Case "/OCG"
                    Return GetType(PDFImportedLayer)
            End Select
            If dictionary.ContainsKey("/PatternType") Then Return GetType(PDFArtificialTiling)
            If dictionary.ContainsKey("/ShadingType") Then Return GetType(PDFShading)
            If dictionary.ContainsKey("/Rect") AndAlso dictionary.ContainsKey("/Subtype") AndAlso Not dictionary.ContainsKey("/Type") Then
                Return GetType(PDFImportedAnnotation)
            End If
            Return GetType(PDFImportedStream)
        End Function

        ''' <summary>
        ''' True when the object is a page of this file.
        ''' </summary>
        Friend Function IsPage(ByVal number As Integer) As Boolean
            Return m_inherited.ContainsKey(number)
        End Function

        Friend Function IsPageTreeNode(ByVal number As Integer) As Boolean
            If IsPage(number) Then Return True
            Dim dictionary As PDFDictionary = GetDictionary(number)
            Return dictionary IsNot Nothing AndAlso dictionary.GetText("/Type") = "/Pages"
        End Function

        ''' <summary>
        ''' The imported page made from a page object of this file, or Nothing while that page is
        ''' not imported.
        ''' </summary>
        Friend Function GetImportedPage(ByVal number As Integer) As PDFImportedPage
            Dim page As PDFImportedPage = Nothing
            m_importedPages.TryGetValue(number, page)
            Return page
        End Function

#End Region

#Region " Bytes "

        Friend Shared Function SkipSpace(ByVal data As Byte(), ByVal pos As Integer) As Integer
            While pos < data.Length
                If PDFParser.IsWhitespace(data(pos)) Then
                    pos += 1
                ElseIf data(pos) = Asc("%"c) Then
                    While pos < data.Length AndAlso data(pos) <> 10 AndAlso data(pos) <> 13
                        pos += 1
                    End While
                Else
                    Exit While
                End If
            End While
            Return pos
        End Function

        ''' <summary>
        ''' Reads an integer after pos and leaves pos behind it.
        ''' </summary>
        Friend Shared Function ReadInteger(ByVal data As Byte(), ByRef pos As Integer) As Long
            pos = SkipSpace(data, pos)
            Dim start As Integer = pos
            If pos < data.Length AndAlso (data(pos) = Asc("-"c) OrElse data(pos) = Asc("+"c)) Then pos += 1
            While pos < data.Length AndAlso data(pos) >= Asc("0"c) AndAlso data(pos) <= Asc("9"c)
                pos += 1
            End While
            If pos = start Then
                Throw New PDFException("A number was expected in the PDF file.")
            End If
            Return Long.Parse(Encoding.ASCII.GetString(data, start, pos - start), CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function StartsWith(ByVal data As Byte(), ByVal pos As Integer, ByVal text As String) As Boolean
            If pos < 0 OrElse pos + text.Length > data.Length Then Return False
            For i As Integer = 0 To text.Length - 1
                If data(pos + i) <> AscW(text(i)) Then Return False
            Next
            Return True
        End Function

        Friend Shared Function IndexOf(ByVal data As Byte(), ByVal text As String, ByVal start As Integer, ByVal limit As Integer) As Integer
            For i As Integer = start To limit - text.Length
                If StartsWith(data, i, text) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function LastIndexOf(ByVal data As Byte(), ByVal text As String) As Integer
            For i As Integer = data.Length - text.Length To 0 Step -1
                If StartsWith(data, i, text) Then Return i
            Next
            Return -1
        End Function

        Friend Shared Function Slice(ByVal data As Byte(), ByVal start As Integer, ByVal length As Integer) As Byte()
            Dim result(Math.Max(length, 0) - 1) As Byte
            If length > 0 Then Array.Copy(data, start, result, 0, length)
            Return result
        End Function

        ''' <summary>
        ''' The end of the value that starts at pos: a dictionary or array with what it holds, a
        ''' string, a name, or a number, keyword or reference ("12 0 R" is one value).
        ''' </summary>
        Friend Shared Function ValueEnd(ByVal data As Byte(), ByVal pos As Integer) As Integer
            Dim tokenStart As Integer
            Dim tokenEnd As Integer = NextToken(data, pos, tokenStart)
            If tokenEnd = tokenStart Then Return pos
            Dim first As Byte = data(tokenStart)

            If first = Asc("["c) OrElse IsPair(data, tokenStart, tokenEnd, Asc("<"c)) Then
                Dim depth As Integer = 1
                Dim p As Integer = tokenEnd
                While depth > 0
                    Dim s As Integer
                    Dim e As Integer = NextToken(data, p, s)
                    If e = s Then Return p
                    If data(s) = Asc("["c) OrElse IsPair(data, s, e, Asc("<"c)) Then depth += 1
                    If data(s) = Asc("]"c) OrElse IsPair(data, s, e, Asc(">"c)) Then depth -= 1
                    p = e
                End While
                Return p
            End If

            If IsNumberToken(data, tokenStart, tokenEnd) Then
                ' "12 0 R" reads as one value.
                Dim s2 As Integer, s3 As Integer
                Dim e2 As Integer = NextToken(data, tokenEnd, s2)
                If IsNumberToken(data, s2, e2) Then
                    Dim e3 As Integer = NextToken(data, e2, s3)
                    If e3 - s3 = 1 AndAlso data(s3) = Asc("R"c) Then Return e3
                End If
            End If
            Return tokenEnd
        End Function

        ''' <summary>
        ''' The next token after pos: returns where it ends and sets tokenStart. Strings,
        ''' names, "&lt;&lt;", "&gt;&gt;", "[", "]", "{", "}" and runs of regular characters are
        ''' tokens. At the end of the data both are the data length.
        ''' </summary>
        Friend Shared Function NextToken(ByVal data As Byte(), ByVal pos As Integer, ByRef tokenStart As Integer) As Integer
            pos = SkipSpace(data, pos)
            tokenStart = pos
            If pos >= data.Length Then Return pos
            Dim b As Byte = data(pos)
            Select Case b
                Case Asc("("c)
                    Dim depth As Integer = 0
                    While pos < data.Length
                        If data(pos) = Asc("\"c) Then
                            pos += 2
                            Continue While
                        End If
                        If data(pos) = Asc("("c) Then depth += 1
                        If data(pos) = Asc(")"c) Then
                            depth -= 1
                            If depth = 0 Then Return pos + 1
                        End If
                        pos += 1
                    End While
                    Return data.Length
                Case Asc("<"c)
                    If pos + 1 < data.Length AndAlso data(pos + 1) = Asc("<"c) Then Return pos + 2
                    While pos < data.Length AndAlso data(pos) <> Asc(">"c)
                        pos += 1
                    End While
                    Return Math.Min(pos + 1, data.Length)
                Case Asc(">"c)
                    If pos + 1 < data.Length AndAlso data(pos + 1) = Asc(">"c) Then Return pos + 2
                    Return pos + 1
                Case Asc("["c), Asc("]"c), Asc("{"c), Asc("}"c), Asc(")"c)
                    Return pos + 1
                Case Else
                    pos += 1
                    While pos < data.Length AndAlso Not PDFParser.IsWhitespace(data(pos)) AndAlso Not PDFParser.IsDelimiter(data(pos)) AndAlso data(pos) <> Asc("%"c)
                        pos += 1
                    End While
                    Return pos
            End Select
        End Function

        ''' <summary>
        ''' True when the token is "&lt;&lt;" or "&gt;&gt;" (and not an empty hex string).
        ''' </summary>
        Friend Shared Function IsPair(ByVal data As Byte(), ByVal start As Integer, ByVal [end] As Integer, ByVal bracket As Integer) As Boolean
            Return [end] - start = 2 AndAlso data(start) = bracket AndAlso data(start + 1) = bracket
        End Function

        Friend Shared Function IsNumberToken(ByVal data As Byte(), ByVal start As Integer, ByVal [end] As Integer) As Boolean
            If [end] <= start Then Return False
            For i As Integer = start To [end] - 1
                If data(i) < Asc("0"c) OrElse data(i) > Asc("9"c) Then Return False
            Next
            Return True
        End Function

#End Region

    End Class

End Namespace
