' Keeps a document's pages in order and drives the per-page steps of saving it. Add and Insert
' pass the work to the owning document. Lookup, removal and clearing act on the list here, and
' each removed page lowers the document's NextObjectID by three. Each Friend save member walks the
' pages in list order, usually handling an imported page's under canvas before its main canvas.
' Most come in pairs: one overload takes a ByRef objectId that the called objects advance, the
' other takes only the stream. The progress overloads report progress once per page and add the
' growth of objectId to NextObjectID; two other members seek back into written output to overwrite
' reference text, then restore the stream position.
Imports System.Collections
Imports System.IO

Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Forms

Imports Brush = GARSALIX.Components.PDF4NET.Graphics.PDFBrush

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Represents the collection of document pages.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public NotInheritable Class PDFPages
        Inherits GARSALIX.Components.PDF4NET.PDFObject
        Implements IEnumerator
        Implements IEnumerable

        ''' <summary>
        ''' The owning document. Add and Insert forward to it, removals and the progress overloads
        ''' change its NextObjectID, and every progress loop hands progress to it once per page.
        ''' </summary>
        Dim m_document As PDFDocument
        ''' <summary>
        ''' Position used by Current, MoveNext and Reset when the collection acts as its own
        ''' IEnumerator, with -1 meaning before the first page. All callers of these three members
        ''' share this one position, unlike the separate enumerators that GetEnumerator returns.
        ''' </summary>
        Dim m_enumeratorPosition As Integer = -1
        ''' <summary>
        ''' Pages in document order, which is the order every save step below follows. An entry may
        ''' be a PDFImportedPage; such a page also casts to PDFPage, so its under canvas and its
        ''' main canvas are both handled.
        ''' </summary>
        Dim m_pagesArray As New ArrayList


#Region "CONSTRUCTORS"

        ''' <summary>
        ''' Only the owner is stored; the list starts empty.
        ''' </summary>
        Friend Sub New(ByVal owner As PDFDocument)
            m_document = owner
        End Sub

#End Region

#Region "PROPERTIES"

        Public ReadOnly Property Count() As Integer
            Get
                ' Count is also the upper bound that Item checks against and that every loop below
                ' runs to.
                Return m_pagesArray.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns page for the given index
        ''' </summary>
        ''' <param name="Index">Zero-based index of the desired page</param>
        Default Public Property Item(ByVal Index As Integer) As PDFPage
            Get
                ' Valid indexes run from 0 to Count - 1, so with 3 pages an index of 3 or -1
                ' throws before the list is read.
                If (Index < 0) OrElse (Index >= m_pagesArray.Count) Then
                    Throw New ArgumentOutOfRangeException("Index", Index, "The index for the page you are trying to access is out of range.")
                End If
                Return CType(m_pagesArray(Index), PDFPage)
            End Get
            Set(ByVal value As PDFPage)
                ' The setter uses the same range check as the getter. It then replaces the entry
                ' in the list directly, without going through the owning document as Add and
                ' Insert do.
                If (Index < 0) OrElse (Index >= m_pagesArray.Count) Then
                    Throw New ArgumentOutOfRangeException("Index", Index, "The index for the page you are trying to access is out of range.")
                End If
                m_pagesArray(Index) = value
            End Set
        End Property

#End Region

#Region "METHODS"

        ''' <summary>
        ''' Gets the page the enumerator is currently at
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                ' Reads the list at the shared position, so the value is only meaningful after
                ' MoveNext has returned True. Once MoveNext returns False the position is back at
                ' -1.
                Return m_pagesArray(m_enumeratorPosition)
            End Get
        End Property

        ''' <summary>
        ''' Moves the enumerator to the next position.
        ''' </summary>
        ''' <returns>Whether the move was successful.</returns>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            ' The position starts at -1, so the first call moves to page 0. Running past the end
            ' resets the position, so the next pass starts from the first page.
            m_enumeratorPosition += 1
            If m_enumeratorPosition >= m_pagesArray.Count Then 'trying to enumerate past the innerData
                Reset()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Resets this enumerator.
        ''' </summary>
        Public Sub Reset() Implements IEnumerator.Reset
            ' Setting the position back to -1 makes the next MoveNext land on index 0.
            m_enumeratorPosition = -1
        End Sub
        ''' <summary>
        ''' Each For Each gets its own enumerator over the pages as they are now, so loops can nest.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_pagesArray.ToArray().GetEnumerator()
        End Function

        ''' <summary>
        ''' Inserts straight into the list, relying on ArrayList's own check. An index below 0 or
        ''' above Count throws, and an index equal to Count appends.
        ''' </summary>
        Friend Sub AddPage(ByVal index As Integer, ByVal page As PDFPage)
            m_pagesArray.Insert(index, page)
        End Sub

        ''' <summary>
        ''' Adds the given page at the end of the page collection.
        ''' </summary>
        ''' <param name="page">The page to add</param>
        Public Sub Add(ByVal page As PDFPage)
            ' The page is handed to the owning document instead of being appended here, so the
            ' document's AddPage decides how this list changes.
            m_document.AddPage(page)
        End Sub

        ''' <summary>
        ''' Adds a new page with default canvas size at the end of this document.
        ''' </summary>
        ''' <returns>The newly added empty page</returns>
        Public Function Add() As PDFPage
            ' The document creates the new page and returns it; this collection does nothing
            ' further with it.
            Return m_document.AddPage()
        End Function

        ''' <summary>
        ''' Inserts a page at the specified index.
        ''' </summary>
        ''' <param name="index">The zero-based index at which page should be inserted</param>
        ''' <param name="page">The page to insert</param>
        Public Sub Insert(ByVal index As Integer, ByVal page As PDFPage)
            ' Like Add, the insertion goes through the document, and no range check is done here.
            m_document.InsertPage(index, page)
        End Sub

        ''' <summary>
        ''' Inserts a new page with default canvas size at the specified index.
        ''' </summary>
        ''' <param name="index">The zero-based index at which newly created page should be inserted</param>
        ''' <returns>The inserted page</returns>
        Public Function Insert(ByVal index As Integer) As PDFPage
            ' The document creates and inserts the page, and the inserted page is returned
            ' unchanged.
            Return m_document.InsertPage(index)
        End Function

        ''' <summary>
        ''' Removes the given page from the collection.
        ''' </summary>
        ''' <param name="page">Page to remove</param>
        ''' <returns>Whether page found</returns>
        Public Function Remove(ByVal page As PDFPage) As Boolean
            ' The page is found by reference. If it is not in the list, the method returns False
            ' and nothing changes, including NextObjectID.
            If m_pagesArray.IndexOf(page) <> -1 Then
                Dim fields As PDFFields = page.Fields
                ' The field names are copied into a separate list first, so the removal loop below
                ' never indexes into the fields collection it is removing from.
                Dim fieldNames As New ArrayList
                Dim fieldIndex As Integer = 0
                Do While fieldIndex < fields.Count
                    fieldNames.Add(fields(fieldIndex).Name)

                    fieldIndex = fieldIndex + 1
                Loop
                Dim nameIndex As Integer = 0
                Do While nameIndex < fieldNames.Count
                    ' Each field is removed by name with RemoveAllWidgets, and all of this happens
                    ' before the page leaves the list.
                    page.Fields.Remove(CType(fieldNames(nameIndex), String), FieldRemoveOptions.RemoveAllWidgets)

                    nameIndex = nameIndex + 1
                Loop
                m_pagesArray.Remove(page)
                ' Each removed page lowers NextObjectID by exactly three; for example, 20 becomes
                ' 17. Clear applies the same three per page.
                m_document.NextObjectID = m_document.NextObjectID - 3
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Removes the page from the given index.
        ''' </summary>
        ''' <param name="index">Zero-based index of the page to remove</param>
        Public Sub RemoveAt(ByVal index As Integer)
            ' Unlike Remove, nothing is looked up. An index outside 0 to Count - 1 makes ArrayList
            ' throw ArgumentOutOfRangeException before any field is touched.
            Dim page As PDFPage = CType(m_pagesArray.Item(index), PDFPage)
            Dim fields As PDFFields = page.Fields
            Dim fieldNames As New ArrayList
            Dim fieldIndex As Integer = 0
            Do While fieldIndex < fields.Count
                fieldNames.Add(fields(fieldIndex).Name)

                fieldIndex = fieldIndex + 1
            Loop
            Dim nameIndex As Integer = 0
            ' The same two-pass field removal as in Remove: names are collected first, then
            ' removed by name.
            Do While nameIndex < fieldNames.Count
                page.Fields.Remove(CType(fieldNames(nameIndex), String), FieldRemoveOptions.RemoveAllWidgets)

                nameIndex = nameIndex + 1
            Loop
            m_pagesArray.RemoveAt(index)
            ' The same three-per-page decrement as in Remove.
            m_document.NextObjectID = m_document.NextObjectID - 3
        End Sub

        ''' <summary>
        ''' Removes all pages from the collection.
        ''' </summary>
        Public Sub Clear()
            ' The decrement is based on the count before anything is removed: 4 pages lower
            ' NextObjectID by 12, and an empty collection subtracts 0.
            m_document.NextObjectID = m_document.NextObjectID - (3 * m_pagesArray.Count)
            Dim pageIndex As Integer = 0
            ' Count stays the same throughout this loop because entries are set to Nothing rather
            ' than removed, so every index remains valid for Me(pageIndex).
            Do While pageIndex < Count
                Me(pageIndex).Clear()
                ' Each slot is emptied right after its page's own Clear, and the list itself is
                ' cleared once the loop ends.
                m_pagesArray(pageIndex) = Nothing

                pageIndex = pageIndex + 1
            Loop
            m_pagesArray.Clear()
        End Sub

        ''' <summary>
        ''' Returns index of the given page
        ''' </summary>
        ''' <param name="page">Page to find</param>
        ''' <returns>Index of the page or -1 if not found</returns>
        Public Function IndexOf(ByVal page As PDFPage) As Integer
            ' The page is found by reference, and -1 is returned when it is absent.
            Return m_pagesArray.IndexOf(page)
        End Function

        ''' <summary>
        ''' Returns result, which this method never changes, so the result is always 0. The objectId
        ''' argument is updated through ByRef.
        ''' </summary>
        Friend Function pdf4net_symbol00001(ByRef objectId As Integer) As Integer
            Dim result As Integer = 0

            ' Each page's annotations are copied with ToArray and sorted with PdfMarkupComparer.
            ' The page's own AnnotationList keeps its order; only the visit order changes. Each
            ' annotation's pdf4net_symbol00002 receives objectId by reference in that sorted
            ' order.
            For i As Integer = 0 To m_pagesArray.Count - 1
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim annots() As PDFAnnotation = CType(page.Annotations.AnnotationList.ToArray(GetType(PDFAnnotation)), PDFAnnotation())
                Array.Sort(annots, New PdfMarkup.PdfMarkupComparer)
                For Each pa As PDFAnnotation In annots
                    pa.pdf4net_symbol00002(objectId)
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Each page is written with SavePageAndResources. Because objectId is passed by reference,
        ''' every page continues from the number the previous page left, and progress goes to the
        ''' document after each page.
        ''' </summary>
        Friend Sub pdf4net_symbol00001(ByRef progress As Single, ByVal outputStream As Stream, ByRef objectId As Integer)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                page.SavePageAndResources(outputStream, objectId)
                m_document.pdf4net_symbol00001(progress)

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' Uses the same copy-and-sort visit order as the function above, but calls each
        ''' annotation's pdf4net_symbol00003 with the stream and the running objectId.
        ''' </summary>
        Friend Sub pdf4net_symbol00001(ByVal outputStream As Stream, ByRef objectId As Integer)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim annots() As PDFAnnotation = CType(page.Annotations.AnnotationList.ToArray(GetType(PDFAnnotation)), PDFAnnotation())
                Array.Sort(annots, New PdfMarkup.PdfMarkupComparer)
                Dim j As Integer = 0
                Do While j < annots.Length
                    Dim annot As PDFAnnotation = annots(j)
                    annot.pdf4net_symbol00003(outputStream, objectId)

                    j = j + 1
                Loop

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' The stream-only twin of the overload above: same pages and same sorted order, calling
        ''' pdf4net_symbol00004 on each annotation.
        ''' </summary>
        Friend Sub pdf4net_symbol00001(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim annots() As PDFAnnotation = CType(page.Annotations.AnnotationList.ToArray(GetType(PDFAnnotation)), PDFAnnotation())
                Array.Sort(annots, New PdfMarkup.PdfMarkupComparer)
                Dim j As Integer = 0
                Do While j < annots.Length
                    Dim annot As PDFAnnotation = annots(j)
                    annot.pdf4net_symbol00004(outputStream)

                    j = j + 1
                Loop

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' Only pages whose PageSeparationInfo exists and has a non-empty SeparationID are visited.
        ''' The info is pointed at this document before pdf4net_symbol00003 runs, and SourceDocument
        ''' stays set afterwards.
        ''' </summary>
        Friend Sub pdf4net_symbol00002(ByVal outputStream As Stream, ByRef objectId As Integer)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)

                If ((page.PageSeparationInfo IsNot Nothing) AndAlso (page.PageSeparationInfo.SeparationID.Length > 0)) Then
                    page.PageSeparationInfo.SourceDocument = m_document
                    page.PageSeparationInfo.pdf4net_symbol00003(outputStream, objectId)
                End If

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' The filter is the same as in the overload above, so both visit the same pages; no
        ''' document is assigned here.
        ''' </summary>
        Friend Sub pdf4net_symbol00002(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)

                If ((page.PageSeparationInfo IsNot Nothing) AndAlso (page.PageSeparationInfo.SeparationID.Length > 0)) Then
                    page.PageSeparationInfo.pdf4net_symbol00004(outputStream)
                End If

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' For an imported page, the patterns of its under canvas are handled first, then those of
        ''' its main canvas. A list of [plain, imported] therefore runs as plain canvas, imported
        ''' under canvas, imported canvas. Only hatch and gradient brushes are written; other
        ''' pattern entries are skipped.
        ''' </summary>
        Friend Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectId As Integer)
            For pageIndex As Integer = 0 To m_pagesArray.Count - 1
                Dim brush As PDFHatchBrush
                Dim brush2 As PDFGradientBrush
                If TypeOf m_pagesArray(pageIndex) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(pageIndex), PDFImportedPage)
                    Dim i As Integer = 0
                    Do While (i < importedPage.UnderCanvas.Patterns.Count)
                        If (TypeOf importedPage.UnderCanvas.Patterns.Item(i) Is PDFHatchBrush) Then
                            brush = CType(importedPage.UnderCanvas.Patterns.Item(i), PDFHatchBrush)
                            ' Just before writing, the hatch pattern's ForegroundColor is copied
                            ' from the brush's HatchColor, so the written pattern carries the
                            ' brush's current colour. The cast assumes a hatch brush's Pattern is
                            ' a pdf4net_symbol00004.HatchPattern.
                            CType(brush.Pattern, pdf4net_symbol00004.HatchPattern).ForegroundColor = brush.HatchColor
                            ' Each pattern is given the document of the page that owns it, then
                            ' pdf4net_symbol00003 writes it with the running objectId.
                            brush.Pattern.pdf4net_symbol00001(importedPage.Document)
                            brush.Pattern.pdf4net_symbol00003(outputStream, objectId)
                        Else
                            If (TypeOf importedPage.UnderCanvas.Patterns.Item(i) Is PDFGradientBrush) Then
                                brush2 = CType(importedPage.UnderCanvas.Patterns.Item(i), PDFGradientBrush)
                                brush2.Pattern.pdf4net_symbol00001(importedPage.Document)
                                brush2.Pattern.pdf4net_symbol00003(outputStream, objectId)
                            End If
                        End If
                        i = (i + 1)
                    Loop
                    ' Once its patterns are written, the under canvas's layers run
                    ' PrepareHatchBrushColorSpaceResourcesReferences with the same objectId.
                    importedPage.UnderCanvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(outputStream, objectId)
                End If
                ' An imported page is also a PDFPage, so it falls through to here and its main
                ' canvas is processed as well.
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                Dim j As Integer = 0
                Do While (j < page.Canvas.Patterns.Count)
                    If (TypeOf page.Canvas.Patterns.Item(j) Is PDFHatchBrush) Then
                        Dim brush3 As PDFHatchBrush = CType(page.Canvas.Patterns.Item(j), PDFHatchBrush)
                        CType(brush3.Pattern, pdf4net_symbol00004.HatchPattern).ForegroundColor = brush3.HatchColor
                        brush3.Pattern.pdf4net_symbol00001(page.Document)
                        brush3.Pattern.pdf4net_symbol00003(outputStream, objectId)
                    Else
                        If (TypeOf page.Canvas.Patterns.Item(j) Is PDFGradientBrush) Then
                            Dim brush4 As PDFGradientBrush = CType(page.Canvas.Patterns.Item(j), PDFGradientBrush)
                            brush4.Pattern.pdf4net_symbol00001(page.Document)
                            brush4.Pattern.pdf4net_symbol00003(outputStream, objectId)
                        End If
                    End If
                    j = (j + 1)
                Loop
                page.Canvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(outputStream, objectId)
            Next
        End Sub

        ''' <summary>
        ''' Walks the same canvases in the same order as the objectId overload. Here, though, every
        ''' pattern entry is cast to PDFCustomBrush with no hatch or gradient check, and its
        ''' pattern's pdf4net_symbol00004 is called.
        ''' </summary>
        Friend Sub pdf4net_symbol00003(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                If TypeOf m_pagesArray(i) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(i), PDFImportedPage)
                    Dim j As Integer = 0
                    Do While j < importedPage.UnderCanvas.Patterns.Count
                        Dim underBrush As PDFCustomBrush = CType(importedPage.UnderCanvas.Patterns.Item(j), PDFCustomBrush)
                        underBrush.Pattern.pdf4net_symbol00004(outputStream)

                        j = j + 1
                    Loop
                    importedPage.UnderCanvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(outputStream)
                End If
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim k As Integer = 0
                Do While k < page.Canvas.Patterns.Count
                    Dim brush As PDFCustomBrush = CType(page.Canvas.Patterns.Item(k), PDFCustomBrush)
                    brush.Pattern.pdf4net_symbol00004(outputStream)

                    k = k + 1
                Loop
                page.Canvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(outputStream)

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' Images are saved with SaveObject and the running objectId, first for the under canvas
        ''' and then for the main canvas. Each canvas is followed by its layers'
        ''' WritePenBrushImagesReferences.
        ''' </summary>
        Friend Sub pdf4net_symbol00004(ByVal outputStream As Stream, ByRef objectId As Integer)
            For pageIndex As Integer = 0 To (m_pagesArray.Count - 1)
                If TypeOf m_pagesArray(pageIndex) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(pageIndex), PDFImportedPage)
                    Dim i As Integer = 0
                    Do While (i < importedPage.UnderCanvas.Images.Count)
                        CType(importedPage.UnderCanvas.Images.Item(i), PDFImageData).SaveObject(outputStream, objectId)
                        i = (i + 1)
                    Loop
                    importedPage.UnderCanvas.Layers.WritePenBrushImagesReferences(outputStream, objectId)
                End If
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                Dim j As Integer = 0
                Do While (j < page.Canvas.Images.Count)
                    CType(page.Canvas.Images.Item(j), PDFImageData).SaveObject(outputStream, objectId)
                    j = (j + 1)
                Loop
                page.Canvas.Layers.WritePenBrushImagesReferences(outputStream, objectId)
            Next
        End Sub

        ''' <summary>
        ''' Covers the same canvases in the same order as the objectId overload, calling
        ''' SaveXRefStream for each image and the stream-only WritePenBrushImagesReferences.
        ''' </summary>
        Friend Sub pdf4net_symbol00004(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                If (TypeOf m_pagesArray(i) Is PDFImportedPage) Then
                    Dim underpage As PDFImportedPage = CType(m_pagesArray(i), PDFImportedPage)
                    Dim j As Integer = 0
                    Do While j < underpage.UnderCanvas.Images.Count
                        Dim underImage As PDFImageData = CType(underpage.UnderCanvas.Images.Item(j), PDFImageData)
                        underImage.SaveXRefStream(outputStream)

                        j = j + 1
                    Loop
                    underpage.UnderCanvas.Layers.WritePenBrushImagesReferences(outputStream)
                End If
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim k As Integer = 0
                Do While k < page.Canvas.Images.Count
                    Dim image As PDFImageData = CType(page.Canvas.Images.Item(k), PDFImageData)
                    image.SaveXRefStream(outputStream)

                    k = k + 1
                Loop
                page.Canvas.Layers.WritePenBrushImagesReferences(outputStream)

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' Writes every colour space except a PDFImportedSeparationColorSpace, first for the under
        ''' canvas and then for the main canvas, each followed by its layers'
        ''' WriteContentColorSpaceResourcesReferences.
        ''' </summary>
        Friend Sub pdf4net_symbol00005(ByVal outputStream As Stream, ByRef objectId As Integer)
            For pageIndex As Integer = 0 To m_pagesArray.Count - 1
                If TypeOf m_pagesArray(pageIndex) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(pageIndex), PDFImportedPage)
                    Dim i As Integer = 0
                    Do While (i < importedPage.UnderCanvas.ColorSpaces.Count)
                        If Not TypeOf importedPage.UnderCanvas.ColorSpaces.Item(i) Is PDFImportedSeparationColorSpace Then
                            Dim space As Graphics.ColorSpaces.PDFColorSpace = CType(importedPage.UnderCanvas.ColorSpaces.Item(i), Graphics.ColorSpaces.PDFColorSpace)
                            ' pdf4net_symbol00001 is called with this document before the write
                            ' and with Nothing after it, bracketing the pdf4net_symbol00003 call
                            ' for each space.
                            space.pdf4net_symbol00001(m_document)
                            space.pdf4net_symbol00003(outputStream, objectId)
                            space.pdf4net_symbol00001(CType(Nothing, PDFDocument))
                        End If
                        i = (i + 1)
                    Loop
                    importedPage.UnderCanvas.Layers.WriteContentColorSpaceResourcesReferences(outputStream, objectId)
                End If
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                Dim j As Integer = 0
                Do While (j < page.Canvas.ColorSpaces.Count)
                    If Not TypeOf page.Canvas.ColorSpaces.Item(j) Is PDFImportedSeparationColorSpace Then
                        Dim pageSpace As Graphics.ColorSpaces.PDFColorSpace = CType(page.Canvas.ColorSpaces.Item(j), Graphics.ColorSpaces.PDFColorSpace)
                        ' The same bracketing as for the under canvas: bind to the document, write
                        ' with the running objectId, then pass Nothing.
                        pageSpace.pdf4net_symbol00001(m_document)
                        pageSpace.pdf4net_symbol00003(outputStream, objectId)
                        pageSpace.pdf4net_symbol00001(CType(Nothing, PDFDocument))
                    End If
                    j = (j + 1)
                Loop
                page.Canvas.Layers.WriteContentColorSpaceResourcesReferences(outputStream, objectId)
            Next
        End Sub

        ''' <summary>
        ''' Uses the same PDFImportedSeparationColorSpace exclusion as the objectId overload, so
        ''' both visit the same spaces in the same order.
        ''' </summary>
        Friend Sub pdf4net_symbol00005(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                If TypeOf m_pagesArray(i) Is PDFImportedPage Then
                    Dim underpage As PDFImportedPage = CType(m_pagesArray(i), PDFImportedPage)
                    Dim j As Integer = 0
                    Do While j < underpage.UnderCanvas.ColorSpaces.Count
                        If Not TypeOf underpage.UnderCanvas.ColorSpaces.Item(j) Is PDFImportedSeparationColorSpace Then
                            Dim underSpace As Graphics.ColorSpaces.PDFColorSpace = CType(underpage.UnderCanvas.ColorSpaces.Item(j), Graphics.ColorSpaces.PDFColorSpace)
                            underSpace.pdf4net_symbol00004(outputStream)
                        End If
                        j = j + 1
                    Loop
                    underpage.UnderCanvas.Layers.WriteContentColorSpaceResourcesReferences(outputStream)
                End If
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim k As Integer = 0
                Do While k < page.Canvas.ColorSpaces.Count
                    If Not TypeOf page.Canvas.ColorSpaces.Item(k) Is PDFImportedSeparationColorSpace Then
                        Dim space As Graphics.ColorSpaces.PDFColorSpace = CType(page.Canvas.ColorSpaces.Item(k), Graphics.ColorSpaces.PDFColorSpace)
                        space.pdf4net_symbol00004(outputStream)
                    End If
                    k = k + 1
                Loop
                page.Canvas.Layers.WriteContentColorSpaceResourcesReferences(outputStream)

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' The layers of the under canvas, then of the main canvas, write their references with the
        ''' running objectId.
        ''' </summary>
        Friend Sub pdf4net_symbol00006(ByVal outputStream As Stream, ByRef objectId As Integer)
            For pageIndex As Integer = 0 To m_pagesArray.Count - 1
                If TypeOf m_pagesArray(pageIndex) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(pageIndex), PDFImportedPage)
                    importedPage.UnderCanvas.Layers.WriteReferences(outputStream, objectId)
                End If
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                page.Canvas.Layers.WriteReferences(outputStream, objectId)
            Next
        End Sub

        ''' <summary>
        ''' Stream-only counterpart: SaveXRef on each layer collection, in the same order as above.
        ''' </summary>
        Friend Sub pdf4net_symbol00006(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                If (TypeOf m_pagesArray(i) Is PDFImportedPage) Then
                    Dim underpage As PDFImportedPage = CType(m_pagesArray(i), PDFImportedPage)
                    underpage.UnderCanvas.Layers.SaveXRef(outputStream)
                End If
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                page.Canvas.Layers.SaveXRef(outputStream)

                i = i + 1
            Loop
        End Sub

        ''' <summary>
        ''' Unlike pdf4net_symbol00002, this writes every page that has a PageSeparationInfo, even
        ''' when its SeparationID is empty. SourceDocument is set to this document for the call and
        ''' reset to Nothing afterwards.
        ''' </summary>
        Friend Sub pdf4net_symbol00007(ByVal outputStream As Stream, ByRef objectId As Integer)
            For pageIndex As Integer = 0 To (m_pagesArray.Count - 1)
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                If (page.PageSeparationInfo IsNot Nothing) Then
                    page.PageSeparationInfo.SourceDocument = m_document
                    page.PageSeparationInfo.pdf4net_symbol00003(outputStream, objectId)
                    page.PageSeparationInfo.SourceDocument = Nothing
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same filter as the overload above: any PageSeparationInfo that is not Nothing.
        ''' </summary>
        Friend Sub pdf4net_symbol00007(ByVal outputStream As Stream)
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                If (page.PageSeparationInfo IsNot Nothing) Then
                    page.PageSeparationInfo.pdf4net_symbol00004(outputStream)
                End If
                i = i + 1
            Loop
        End Sub

        Friend Sub pdf4net_symbol00002(ByRef progress As Single, ByVal outputStream As Stream, ByRef objectId As Integer)
            ' startObjectId records where numbering began, so the amount of numbering used can be
            ' added to NextObjectID at the end.
            Dim startObjectId As Integer = objectId
            Dim index As Integer = 0
            Do While index < m_pagesArray.Count
                If TypeOf m_pagesArray(index) Is PDFImportedPage Then
                    Dim page2 As PDFImportedPage = CType(m_pagesArray(index), PDFImportedPage)
                    ' For an imported page, the under canvas's content and canvas references are
                    ' written before those of the main canvas.
                    page2.UnderCanvas.SaveContent(outputStream, objectId)
                    page2.UnderCanvas.Layers.WriteCanvasReferences(outputStream, objectId)
                End If
                Dim page As PDFPage = CType(m_pagesArray(index), PDFPage)
                page.Canvas.SaveContent(outputStream, objectId)
                page.Canvas.Layers.WriteCanvasReferences(outputStream, objectId)

                ' Progress is reported once per page, after both canvases have been written.
                m_document.pdf4net_symbol00001(progress)

                index = index + 1
            Loop
            ' For example, an objectId of 100 on entry and 130 on exit raises NextObjectID by 30.
            ' With no pages, it is unchanged.
            m_document.NextObjectID = m_document.NextObjectID + (objectId - startObjectId)
        End Sub

        ''' <summary>
        ''' Each page can have imported content layers from up to three sources, handled in this
        ''' order: the under canvas of an imported page, the main canvas, and the template canvas
        ''' when ApplyTemplate is set and Template exists.
        ''' </summary>
        Friend Sub pdf4net_symbol00003(ByRef progress As Single, ByVal outputStream As Stream, ByRef objectId As Integer)
            Dim startObjectId As Integer = objectId
            Dim index As Integer = 0
            Do While index < m_pagesArray.Count
                If TypeOf m_pagesArray(index) Is PDFImportedPage Then
                    Dim importedPage As PDFImportedPage = CType(m_pagesArray(index), PDFImportedPage)

                    If importedPage.UnderCanvas.ImportedLayers.Count > 0 Then
                        Dim j As Integer = 0
                        Do While j < importedPage.UnderCanvas.ImportedLayers.Count
                            Dim contentLayer As PDFImportedContentLayer = CType(importedPage.UnderCanvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                            ' Each layer is bound to this document only for its
                            ' pdf4net_symbol00003 call, then unbound again.
                            contentLayer.Layer.SourceDocument = m_document
                            contentLayer.Layer.pdf4net_symbol00003(outputStream, objectId)
                            contentLayer.Layer.SourceDocument = Nothing
                            j = j + 1
                        Loop
                    End If

                    ' The under canvas's imported-content references are written after its layers,
                    ' and before anything from the main canvas.
                    importedPage.UnderCanvas.Layers.WriteImportedContentsReferences(outputStream, objectId)
                End If
                Dim page As PDFPage = CType(m_pagesArray(index), PDFPage)

                If page.Canvas.ImportedLayers.Count > 0 Then
                    For j As Integer = 0 To page.Canvas.ImportedLayers.Count - 1
                        Dim contentLayer As PDFImportedContentLayer = CType(page.Canvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                        contentLayer.Layer.SourceDocument = m_document
                        contentLayer.Layer.pdf4net_symbol00003(outputStream, objectId)
                        contentLayer.Layer.SourceDocument = Nothing

                    Next
                End If
                page.Canvas.Layers.WriteImportedContentsReferences(outputStream, objectId)

                ' Template layers are written only when both conditions hold. The reference writes
                ' in this method cover only the under canvas and the main canvas.
                If page.ApplyTemplate AndAlso page.Template IsNot Nothing Then
                    If page.Template.Canvas.ImportedLayers.Count > 0 Then
                        For j As Integer = 0 To page.Template.Canvas.ImportedLayers.Count - 1
                            Dim contentLayer As PDFImportedContentLayer = CType(page.Template.Canvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                            contentLayer.Layer.SourceDocument = m_document
                            contentLayer.Layer.pdf4net_symbol00003(outputStream, objectId)
                            contentLayer.Layer.SourceDocument = Nothing
                        Next
                    End If
                End If

                m_document.pdf4net_symbol00001(progress)

                index = index + 1
            Loop
            ' Uses the same NextObjectID accounting as the progress overload of
            ' pdf4net_symbol00002.
            m_document.NextObjectID = m_document.NextObjectID + (objectId - startObjectId)
        End Sub

        ''' <summary>
        ''' For each page, an imported page's separation info is written first, with no SeparationID
        ''' check, and then the page's raw annotation list.
        ''' </summary>
        Friend Sub pdf4net_symbol00004(ByRef progress As Single, ByVal outputStream As Stream, ByRef objectId As Integer)
            Dim startObjectId As Integer = objectId
            Dim index As Integer = 0
            Do While index < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(index), PDFPage)
                If TypeOf page Is PDFImportedPage Then
                    Dim underPage As PDFImportedPage = CType(page, PDFImportedPage)

                    If underPage.PageSeparationInfo IsNot Nothing Then
                        underPage.PageSeparationInfo.SourceDocument = m_document
                        underPage.PageSeparationInfo.pdf4net_symbol00003(outputStream, objectId)
                        underPage.PageSeparationInfo.SourceDocument = Nothing
                    End If
                End If

                If page.RawAnnotationsList IsNot Nothing Then
                    Dim sorter As New pdf4net_symbol00001.ParentFirstComparer()
                    ' The sort works in place on the page's own RawAnnotationsList, unlike the
                    ' ToArray copies used for AnnotationList. The new order therefore stays on the
                    ' page for later passes such as pdf4net_symbol000031.
                    page.RawAnnotationsList.Sort(sorter)
                    Dim annotIndex As Integer = 0
                    Do While annotIndex < page.RawAnnotationsList.Count
                        Dim rawAnnotation As PDFImportedObject = CType(page.RawAnnotationsList.Item(annotIndex), PDFImportedObject)
                        ' Each raw annotation is bound to this document only while it is written.
                        rawAnnotation.SourceDocument = m_document
                        rawAnnotation.pdf4net_symbol00003(outputStream, objectId)
                        rawAnnotation.SourceDocument = Nothing

                        annotIndex = (annotIndex + 1)
                    Loop
                End If

                m_document.pdf4net_symbol00001(progress)

                index = index + 1
            Loop
            ' Uses the same NextObjectID accounting as the other progress overloads.
            m_document.NextObjectID = m_document.NextObjectID + (objectId - startObjectId)
        End Sub

        ''' <summary>
        ''' Builds or resizes appearance forms for free-text annotations that have a Font, and draws
        ''' each one on its page's canvas. Annotations of other types, or without a font, are left
        ''' alone.
        ''' </summary>
        Friend Sub pdf4net_symbol00001()
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                Dim z As Integer = 0
                Do While z < page.Annotations.Count
                    Dim annot As PDFFreeTextAnnotation = TryCast(page.Annotations.Item(z), PDFFreeTextAnnotation)

                    If annot IsNot Nothing Then
                        If annot.Font IsNot Nothing Then
                            ' If the annotation's current form is registered in the document's
                            ' pdfFormObjects, it is detached with Nothing and removed from that
                            ' list before the rebuild decision is made.
                            If annot.FormXObject IsNot Nothing AndAlso page.Document.pdfFormObjects.IndexOf(annot.FormXObject.XObject) <> -1 Then
                                annot.FormXObject.XObject.pdf4net_symbol00001(CType(Nothing, PDFDocument))
                                page.Document.pdfFormObjects.Remove(annot.FormXObject.XObject)
                            End If
                            ' A new form is built when there is none or its canvas is empty;
                            ' otherwise the existing form is only resized.
                            If annot.FormXObject Is Nothing OrElse annot.FormXObject.Canvas.IsEmpty Then
                                ' The text colour falls back to BorderColor when TextColor is
                                ' Nothing.
                                Dim color As PDFColor = If(annot.TextColor IsNot Nothing, annot.TextColor, annot.BorderColor)
                                Dim brush As Brush = New Brush(color)
                                annot.FormXObject = New PDFFormXObject()
                                annot.FormXObject.IsSharedObject = False
                                annot.FormXObject.Width = annot.Width
                                annot.FormXObject.Height = annot.Height
                                ' The margin is 30% of the font size plus the border width. A font
                                ' of 10 with a border width of 1 gives 3 + 1 = 4, so the text box
                                ' below sits at (4, 4) with a size of Width - 8 by Height - 8.
                                Dim margin As Single = annot.Font.Size * 0.3F
                                If annot.Border IsNot Nothing Then
                                    margin += annot.Border.Width
                                End If
                                If annot.FillColor IsNot Nothing Then
                                    Dim background As Brush = New Brush(annot.FillColor)
                                    ' The fill is drawn first, so the border and the text land on
                                    ' top of it.
                                    annot.FormXObject.Canvas.DrawRectangle2(background, 0.0F, 0.0F, annot.Width, annot.Height)
                                End If
                                ' A border is drawn only when there is a colour, a Border and a
                                ' width above zero.
                                If annot.BorderColor IsNot Nothing AndAlso annot.Border IsNot Nothing AndAlso annot.Border.Width > 0.0F Then
                                    Dim width As Single = annot.Border.Width
                                    Dim pen As New PDFPen(annot.BorderColor, width)
                                    ' Dashed borders use the pen's default dash unless the Border
                                    ' supplies its own DashPattern.
                                    If annot.Border.BorderStyle = Annotations.BorderStyle.Dashed Then
                                        pen.DashStyle = Graphics.DashStyle.Dash
                                        If annot.Border.DashPattern IsNot Nothing Then
                                            pen.DashPattern = annot.Border.DashPattern
                                        End If
                                    End If
                                    ' The rectangle is inset by half the pen width on each side. A
                                    ' width of 2 on a 100 by 50 annotation strokes a 98 by 48
                                    ' rectangle at (1, 1), so a stroke centred on that path stays
                                    ' within 0 to 100 and 0 to 50.
                                    annot.FormXObject.Canvas.DrawRectangle2(pen, width / 2.0F, width / 2.0F, annot.Width - width, annot.Height - width)
                                End If
                                annot.FormXObject.Canvas.DrawTextBox(annot.Contents, annot.Font, CType(Nothing, PDFPen), brush, margin, margin, annot.Width - 2.0F * margin, annot.Height - 2.0F * margin)
                            Else 'resize form xobject
                                ' Rotation is read only from imported pages; any other page counts
                                ' as 0.
                                Dim pageRotation As Integer = 0
                                Dim pageImport As PDFImportedPage = TryCast(page, PDFImportedPage)
                                If pageImport IsNot Nothing Then
                                    pageRotation = pageImport.RotationDegree
                                End If
                                ' At 0 and 180 degrees the width and height are kept; at 90, 270
                                ' and -90 they are swapped. For example, a 200 by 50 annotation on
                                ' a page rotated 90 gets a 50 by 200 form. Any other value leaves
                                ' the form's size as it was.
                                If pageRotation = 0 OrElse pageRotation = 180 Then
                                    annot.FormXObject.Width = annot.Width
                                    annot.FormXObject.Height = annot.Height
                                End If
                                Select Case pageRotation
                                    Case 90, 270, -90
                                        annot.FormXObject.Width = annot.Height
                                        annot.FormXObject.Height = annot.Width
                                End Select
                            End If
                            ' The form, whether new or resized, is drawn on the page canvas with
                            ' the arguments 0, 0, 1, 1 each time this method reaches it.
                            page.Canvas.DrawFormXObject(annot.FormXObject, 0.0F, 0.0F, 1.0F, 1.0F)
                        End If
                    End If

                    z = (z + 1)
                Loop

                i = (i + 1)
            Loop
        End Sub

        ''' <summary>
        ''' Overwrites references in output that has already been written. For each
        ''' PDFImportedAnnotation in a page's raw list, it seeks to a fixed offset inside that
        ''' annotation's written bytes and writes a reference there. The stream position is restored
        ''' at the end, so the caller carries on where it left off.
        ''' </summary>
        Friend Sub pdf4net_symbol00008(ByVal outputStream As Stream)
            Dim sPosition As Long = outputStream.Position
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)

                If page.RawAnnotationsList IsNot Nothing Then
                    For j As Integer = 0 To page.RawAnnotationsList.Count - 1
                        If TypeOf page.RawAnnotationsList(j) Is PDFImportedAnnotation Then
                            Dim annotation As PDFImportedAnnotation = CType(page.RawAnnotationsList.Item(j), PDFImportedAnnotation)
                            If annotation.GetChild("/Popup") IsNot Nothing Then
                                Dim objectNumber As Long = annotation.ObjectNumber
                                ' The offset is the digit count of the object number in invariant
                                ' culture plus 26. Object 57 gives 2 + 26 = 28 bytes past
                                ' StreamOffset.
                                Dim offset As Integer = objectNumber.ToString(System.Globalization.CultureInfo.InvariantCulture).Length + 26
                                outputStream.Position = CLng((CType(annotation, PDFImportedObject).StreamOffset + offset))
                                Dim reference As String = String.Format("{0} 0 R", CType(annotation.GetChild("/Popup"), PDFBaseObject).ObjectNumber)
                                ' Padding to 12 characters gives short references a fixed width:
                                ' "8 0 R" becomes "8 0 R" followed by seven spaces.
                                reference = reference.PadRight(12, " "c)
                                writeStringToStream(outputStream, reference)
                            End If
                            If annotation.GetChild("/Parent") IsNot Nothing Then
                                ' For the Parent reference the base offset is 47, so object 57
                                ' lands 2 + 47 = 49 bytes past StreamOffset.
                                Dim baseOffset As Integer = 47
                                If annotation.GetChild("/Parent") Is Nothing Then
                                    baseOffset -= 16
                                End If
                                Dim objectNumber As Long = annotation.ObjectNumber
                                Dim offset As Integer = objectNumber.ToString(System.Globalization.CultureInfo.InvariantCulture).Length + baseOffset
                                outputStream.Position = CLng((CType(annotation, PDFImportedObject).StreamOffset + offset))
                                Dim reference As String = String.Format("{0} 0 R", CType(annotation.GetChild("/Parent"), PDFBaseObject).ObjectNumber)
                                reference = reference.PadRight(12, " "c)
                                writeStringToStream(outputStream, reference)
                            End If
                        End If
                    Next
                End If

                i = (i + 1)
            Loop

            ' Putting the position back undoes all the seeking above, so later writes continue
            ' where they left off.
            outputStream.Position = sPosition
        End Sub

        ''' <summary>
        ''' Works in two passes. The first groups pages by a non-empty SeparationID. The second
        ''' writes each group's kids array into the output already written for every page in that
        ''' group, then restores the stream position.
        ''' </summary>
        Friend Sub pdf4net_symbol00009(ByVal outputStream As Stream)
            Dim sPosition As Long = outputStream.Position
            Dim separations As New Hashtable
            Dim index As Integer = 0
            Do While index < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(index), PDFPage)
                If ((page.PageSeparationInfo IsNot Nothing) AndAlso (page.PageSeparationInfo.SeparationID.Length > 0)) Then
                    ' Each Hashtable entry starts as an ArrayList of pages in list order, created
                    ' the first time its SeparationID is seen.
                    Dim list As ArrayList = CType(separations.Item(page.PageSeparationInfo.SeparationID), ArrayList)
                    If (list Is Nothing) Then
                        list = New ArrayList
                        separations.Item(page.PageSeparationInfo.SeparationID) = list
                    End If
                    list.Add(page)
                End If

                index = (index + 1)
            Loop
            Dim i As Integer = 0
            Do While i < m_pagesArray.Count
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                If ((page.PageSeparationInfo IsNot Nothing) AndAlso (page.PageSeparationInfo.SeparationID.Length > 0)) Then
                    Dim groupEntry As Object = separations.Item(page.PageSeparationInfo.SeparationID)
                    Dim kidsArray As String
                    Dim pages As ArrayList = TryCast(groupEntry, ArrayList)

                    ' The first page reached in a group builds the array and replaces the
                    ' Hashtable entry with the resulting string. Later pages in the same group
                    ' then fail the TryCast and reuse the identical text.
                    If (pages IsNot Nothing) Then
                        Dim kids As New System.Text.StringBuilder
                        kids.Append("[")

                        Dim groupIndex As Integer = 0
                        Do While (groupIndex < pages.Count)
                            Dim groupPage As PDFPage = CType(pages.Item(groupIndex), PDFPage)
                            ' For example, two pages with object numbers 10 and 14 give "[10 0 R
                            ' 14 0 R ]", which is then padded with spaces to 130 characters.
                            kids.AppendFormat("{0} 0 R ", groupPage.ObjectNumber)

                            groupIndex = (groupIndex + 1)
                        Loop
                        kids.Append("]")
                        kidsArray = kids.ToString.PadRight(130, " "c)
                        separations.Item(page.PageSeparationInfo.SeparationID) = kidsArray
                    Else
                        kidsArray = CStr(groupEntry)
                    End If

                    Dim objectNumber As Long = page.PageSeparationInfo.ObjectNumber
                    ' The offset comes from the separation info's own object number, not the
                    ' page's. Object 123 gives 3 + 17 = 20 bytes past its StreamOffset.
                    Dim offset As Integer = objectNumber.ToString(System.Globalization.CultureInfo.InvariantCulture).Length + 17

                    outputStream.Position = CLng((CType(page.PageSeparationInfo, PDFImportedObject).StreamOffset + offset))
                    writeStringToStream(outputStream, kidsArray)
                End If

                i = (i + 1)
            Loop

            ' The saved position is restored, so whatever writes next continues from the point
            ' reached before the patching.
            outputStream.Position = sPosition
        End Sub

        ''' <summary>
        ''' Each page's zero-based PageIndex is set to its current list position before
        ''' DrawPageNumber runs, so numbering follows the order left by any inserts or removals; the
        ''' first page gets 0.
        ''' </summary>
        Friend Sub pdf4net_symbol00002()
            For z As Integer = 0 To m_pagesArray.Count - 1
                Dim page As PDFPage = CType(m_pagesArray(z), PDFPage)
                page.PageIndex = z
                page.DrawPageNumber()
            Next
        End Sub

        ''' <summary>
        ''' Builds two lists of background references, printed and not printed, joined by " | ".
        ''' Each entry is "n 0 R ", where n is the object number of the first PropertyResources item
        ''' of the background's form.
        ''' </summary>
        Friend Function GetBackgroundReferences() As String
            Dim printed As New System.Text.StringBuilder
            Dim notPrinted As New System.Text.StringBuilder
            Dim previous As String = ""
            For i As Integer = 0 To m_pagesArray.Count - 1
                If Me.Item(i).Background IsNot Nothing Then
                    Dim n As Long = CType(Me.Item(i).Background.FormXObject.ContentProperties.PropertyResources.Items(0), PDFBaseObject).ObjectNumber
                    Dim sn As String = n.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' previous holds only the last number recorded, so a number is skipped only
                    ' when it repeats that last one. Backgrounds 7, 7, 9, 7 record 7, 9, 7.
                    If previous.IndexOf("|" & sn & "|") = -1 Then
                        If Me.Item(i).Background.Print Then printed.AppendFormat("{0} 0 R ", sn) Else notPrinted.AppendFormat("{0} 0 R ", sn)
                        previous = "|" & sn & "|"
                    End If
                End If
            Next
            ' For example, printed 7 and not printed 9 give "7 0 R  | 9 0 R ". With no
            ' backgrounds, the result is " | ".
            Return printed.ToString & " | " & notPrinted.ToString
        End Function

        ''' <summary>
        ''' Calls SaveXRef on each page, in list order.
        ''' </summary>
        Friend Sub pdf4net_symbol00010(ByVal outputStream As Stream)
            For z As Integer = 0 To m_pagesArray.Count - 1
                Dim page As PDFPage = CType(m_pagesArray(z), PDFPage)
                page.SaveXRef(outputStream)
            Next
        End Sub

        ''' <summary>
        ''' Covers the same canvases in the same order as the progress overload of
        ''' pdf4net_symbol00002, using SaveContentXRef and the stream-only WriteCanvasReferences.
        ''' Neither progress nor NextObjectID changes here.
        ''' </summary>
        Friend Sub pdf4net_symbol000011(ByVal outputStream As Stream)
            For i As Integer = 0 To m_pagesArray.Count - 1
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                If TypeOf m_pagesArray(i) Is PDFImportedPage Then
                    Dim imported As PDFImportedPage = CType(m_pagesArray.Item(i), PDFImportedPage)
                    imported.UnderCanvas.SaveContentXRef(outputStream)
                    imported.UnderCanvas.Layers.WriteCanvasReferences(outputStream)
                End If
                page.Canvas.SaveContentXRef(outputStream)
                page.Canvas.Layers.WriteCanvasReferences(outputStream)
            Next
        End Sub

        ''' <summary>
        ''' Covers the same three layer sources in the same order as the progress overload of
        ''' pdf4net_symbol00003, calling pdf4net_symbol00004 on each layer. No SourceDocument is
        ''' assigned.
        ''' </summary>
        Friend Sub pdf4net_symbol000021(ByVal outputStream As Stream)
            For i As Integer = 0 To m_pagesArray.Count - 1
                If (TypeOf m_pagesArray(i) Is PDFImportedPage) Then
                    Dim underpage As PDFImportedPage = CType(m_pagesArray(i), PDFImportedPage)
                    If underpage.UnderCanvas.ImportedLayers.Count > 0 Then
                        Dim j As Integer = 0
                        Do While j < underpage.UnderCanvas.ImportedLayers.Count
                            Dim contentLayer As PDFImportedContentLayer = CType(underpage.UnderCanvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                            contentLayer.Layer.pdf4net_symbol00004(outputStream)

                            j = j + 1
                        Loop
                    End If
                    underpage.UnderCanvas.Layers.WriteImportedContentsReferences(outputStream)
                End If
                Dim page As PDFPage = CType(m_pagesArray(i), PDFPage)
                If page.Canvas.ImportedLayers.Count > 0 Then
                    For j As Integer = 0 To page.Canvas.ImportedLayers.Count - 1
                        Dim contentLayer As PDFImportedContentLayer = CType(page.Canvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                        contentLayer.Layer.pdf4net_symbol00004(outputStream)
                    Next
                End If
                page.Canvas.Layers.WriteImportedContentsReferences(outputStream)

                If page.ApplyTemplate AndAlso page.Template IsNot Nothing Then
                    If page.Template.Canvas.ImportedLayers.Count > 0 Then
                        For j As Integer = 0 To page.Template.Canvas.ImportedLayers.Count - 1
                            Dim contentLayer As PDFImportedContentLayer = CType(page.Template.Canvas.ImportedLayers.Item(j), PDFImportedContentLayer)
                            contentLayer.Layer.pdf4net_symbol00004(outputStream)
                        Next
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same sources as the progress overload of pdf4net_symbol00004 but does not sort.
        ''' Raw annotations are visited in whatever order the list holds, which is the sorted order
        ''' if that overload ran first, and every entry is cast to PDFImportedObject.
        ''' </summary>
        Friend Sub pdf4net_symbol000031(ByVal outputStream As Stream)
            For pageIndex As Integer = 0 To m_pagesArray.Count - 1
                Dim page As PDFPage = CType(m_pagesArray(pageIndex), PDFPage)
                If (TypeOf page Is PDFImportedPage) Then
                    Dim underpage As PDFImportedPage = CType(page, PDFImportedPage)

                    If underpage.PageSeparationInfo IsNot Nothing Then
                        underpage.PageSeparationInfo.pdf4net_symbol00004(outputStream)
                    End If
                End If

                If page.RawAnnotationsList IsNot Nothing Then
                    For j As Integer = 0 To page.RawAnnotationsList.Count - 1
                        Dim obj As PDFImportedObject = CType(page.RawAnnotationsList.Item(j), PDFImportedObject)
                        obj.pdf4net_symbol00004(outputStream)
                    Next
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
