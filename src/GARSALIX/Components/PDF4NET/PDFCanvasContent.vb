Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' What the page reads off its canvas when it is saved: the resources the graphics use, the
    ''' content streams and the link annotations.
    ''' </summary>
    Partial Public NotInheritable Class PDFCanvas

        Private m_drawingStartIndex As Integer

#Region "Resources"

        ''' <summary>
        ''' The resource key of an imported resource, slash included.
        ''' </summary>
        Private Shared Function ResourceKey(ByVal reference As PDFImportedReference) As String
            Dim name As String = reference.ReferenceName
            If name.StartsWith("/") Then Return name
            Return "/" & name
        End Function

        ''' <summary>
        ''' The link annotations drawn, written as annotations of the page.
        ''' </summary>
        Friend ReadOnly Property Links() As ArrayList
            Get
                Return linkList
            End Get
        End Property

        ''' <summary>
        ''' The imported content drawn on the canvas, whose shared resources the page writes.
        ''' </summary>
        Friend ReadOnly Property FormContents() As ArrayList
            Get
                Dim result As New ArrayList(contentLayers.Count)
                For Each layer As PDFImportedContentLayer In contentLayers
                    result.Add(New PDFFormContent(layer.Layer))
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' The graphics in drawing order.
        ''' </summary>
        Friend ReadOnly Property Operations() As ArrayList
            Get
                Return graphics
            End Get
        End Property

        ''' <summary>
        ''' Index in Operations of the first graphic of the drawing being added (the page number).
        ''' </summary>
        Friend Property DrawingStartIndex() As Integer
            Get
                Return m_drawingStartIndex
            End Get
            Set(ByVal value As Integer)
                m_drawingStartIndex = value
            End Set
        End Property

        Friend ReadOnly Property ImagesCount() As Integer
            Get
                Return images.Count
            End Get
        End Property

        Friend ReadOnly Property FormsCount() As Integer
            Get
                Return FormXObjects().Count
            End Get
        End Property

        ''' <summary>
        ''' The forms drawn on the canvas and the page background it draws.
        ''' </summary>
        Friend Overrides Function FormXObjects() As ArrayList
            Dim result As ArrayList = MyBase.FormXObjects()
            If DrawsBackground() Then result.Add(ownerPage.Background.pdfXObject.XObject)
            Return result
        End Function

        ''' <summary>
        ''' Whether CreateContentStream draws the page's background on this canvas: the page
        ''' canvas does, not a layer, and on an imported page only a template overlay.
        ''' </summary>
        Private Function DrawsBackground() As Boolean
            Return Visible AndAlso ownerPage IsNot Nothing AndAlso ownerPage.Background IsNot Nothing AndAlso Not isLayer AndAlso _
                (isTemplateOverlay OrElse Not TypeOf ownerPage Is PDFImportedPage)
        End Function

        ''' <summary>
        ''' The canvas marks no content of its own as optional content: the groups of its layers
        ''' are Layers.GetPropertiesReferences, which the page adds beside this.
        ''' </summary>
        Friend Function GetPropertiesReferences() As String
            Return ""
        End Function

        ''' <summary>
        ''' The resource dictionaries of the imported content, for the page to merge.
        ''' </summary>
        Friend Function GetResources() As String
            Return BuildPageResourcesStr()
        End Function

        Friend Function GetLinkReferences() As String
            Return LinkAnnotationsStr()
        End Function

#End Region

#Region "Content streams"

        ''' <summary>
        ''' Builds the content streams from the graphics; a layer with child layers adds the
        ''' stream that closes its marked content.
        ''' </summary>
        Friend Sub CreateContentStreams()
            If Not Visible Then
                streams.Clear()
                Return
            End If
            CreateContentStream()
            If LayerCanvas Then CreateEndCanvasStream()
        End Sub

        ''' <summary>
        ''' Writes the content streams and the forms they draw.
        ''' </summary>
        Friend Sub SaveContentStreams(ByVal doc As PDFDocument, ByVal stream As Stream)
            SaveStreams(doc, stream)
            For Each form As PDFFormXObject In FormXObjects()
                form.SaveObject(doc, stream)
            Next
        End Sub

        ''' <summary>
        ''' "n 0 R " for each content stream, the closing streams last.
        ''' </summary>
        Friend Function GetContentStreamReferences() As String
            Return BuildContentsStr()
        End Function

        ''' <summary>
        ''' Numbers the content streams and then the forms they draw (with the forms' resources).
        ''' </summary>
        Friend Sub AssignIDToContentStreams(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            AssignStreamID(saveSessionID, pdfObjectID, assignMode)
            For Each form As PDFFormXObject In FormXObjects()
                form.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
        End Sub

        Friend Sub AssignContentStreamsToFirstPage(ByVal firstPageID As Integer)
            AssignStreamToFirstPage(firstPageID)
            For Each form As PDFFormXObject In FormXObjects()
                form.AssignObjectToFirstPage(firstPageID)
            Next
        End Sub

        ''' <summary>
        ''' Writes the content as stream objects numbered from objID (the stream-order save).
        ''' </summary>
        Friend Sub SaveContent(ByVal stream As Stream, ByRef objID As Integer)
            SaveCanvas(stream, objID)
        End Sub

        ''' <summary>
        ''' The stream-order save of the resources of the canvas: its fonts, images and graphic
        ''' states, numbered from objID (patterns and colour spaces are written by their own
        ''' passes).
        ''' </summary>
        Friend Sub WriteResourceReferences(ByVal stream As Stream, ByRef objID As Integer)
            For Each entry As DictionaryEntry In usedFonts
                Dim font As PDFFontResource = TryCast(entry.Value, PDFFontResource)
                If font Is Nothing Then Continue For
                If Page IsNot Nothing Then font.Definition.Document = Page.Document
                font.pdf4net_symbol00003(stream, objID)
            Next
            For Each image As PDFImageData In images
                image.SaveObject(stream, objID)
            Next
            For Each state As PDFObject In graphicStates
                state.pdf4net_symbol00003(stream, objID)
            Next
        End Sub

        ''' <summary>
        ''' The cross-reference entries of the objects WriteResourceReferences wrote, in its order.
        ''' </summary>
        Friend Sub WriteResourceReferences(ByVal stream As Stream)
            For Each entry As DictionaryEntry In usedFonts
                Dim font As PDFFontResource = TryCast(entry.Value, PDFFontResource)
                If font IsNot Nothing Then font.pdf4net_symbol00004(stream)
            Next
            For Each image As PDFImageData In images
                image.SaveXRefStream(stream)
            Next
            For Each state As PDFObject In graphicStates
                state.pdf4net_symbol00004(stream)
            Next
        End Sub

        ''' <summary>
        ''' Writes the closing content streams of the canvas (the EMC that ends the marked content
        ''' of its layers), after its content streams.
        ''' </summary>
        Friend Sub CommitFormContentToFile(ByVal stream As Stream)
            If Page Is Nothing OrElse Page.Document Is Nothing Then Return
            SaveStreamEndToObject(Page.Document, stream)
        End Sub

        ''' <summary>
        ''' Whether this is the under-canvas of an imported page (drawn beneath it): the imported
        ''' page's own content belongs to its page canvas only.
        ''' </summary>
        Private Function IsUnderCanvas() As Boolean
            Dim imported As PDFImportedPage = TryCast(ownerPage, PDFImportedPage)
            Return imported IsNot Nothing AndAlso imported.UnderCanvas Is Me
        End Function

        Friend Sub SaveContentXRef(ByVal stream As Stream)
            InsertContentsStreamToXrefTable(stream)
            InsertContentsEndStreamToXrefTable(stream)
        End Sub

        ''' <summary>
        ''' The references of the content streams SaveContent wrote.
        ''' </summary>
        Friend Function GetContentReferences() As String
            Return ContentsStreamStr() & ContentsEndStr()
        End Function

        ''' <summary>
        ''' References to the link annotations numbered from nextObjectID, two numbers a link.
        ''' </summary>
        Friend Function SaveLinkAnnotations(ByRef nextObjectID As Long) As StringBuilder
            Return LinkAnnotationsStr(nextObjectID)
        End Function

        ''' <summary>
        ''' Releases the graphics and resources of the canvas.
        ''' </summary>
        Friend Sub ReleaseResources()
            FinalizeCanvas()
        End Sub

#End Region

#Region "Registration"

        ''' <summary>
        ''' Graphics drawn through the drawing methods are registered as page graphics.
        ''' </summary>
        Friend Overrides Sub AddDictionarySources(ByVal graphic As PDFGraphic)
            SaveGraphics(graphic)
        End Sub

#End Region

    End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET
    Partial Public NotInheritable Class PDFCanvas

        Private m_visible As Boolean = True

        ''' <summary>
        ''' Whether the content of the canvas is written; a hidden canvas writes no content.
        ''' </summary>
        Friend Property Visible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        ''' <summary>
        ''' Removes every graphic, link, imported content and resource from the canvas.
        ''' </summary>
        Friend Overrides Sub Clear()
            MyBase.Clear()
            linkList.Clear()
            contentLayers.Clear()
            ContentStreams.Clear()
        End Sub

        ''' <summary>
        ''' References to the link annotations numbered from nextObjectID, two numbers a link.
        ''' </summary>
        Friend Function GetAnnotationReferences(ByRef nextObjectID As Long) As StringBuilder
            Return LinkAnnotationsStr(nextObjectID)
        End Function

        ''' <summary>
        ''' The resource dictionaries of the imported content drawn on the canvas.
        ''' </summary>
        Friend Function GetImportedResourcesReferences() As String
            Return BuildPageResourcesStr()
        End Function

        ''' <summary>
        ''' Gives the fonts and images of the canvas consecutive numbers from objID (stream-order
        ''' writer).
        ''' </summary>
        Friend Sub AssignIDToImagesAndFontsObjects(ByVal objID As Integer)
            Dim nextID As Long = objID
            For Each entry As DictionaryEntry In usedFonts
                Dim font As PDFObject = TryCast(entry.Value, PDFObject)
                If font IsNot Nothing Then
                    font.ObjectNumber = nextID
                    nextID += 1
                End If
            Next
            For Each image As Object In images
                Dim data As PDFObject = TryCast(image, PDFObject)
                If data IsNot Nothing Then
                    data.ObjectNumber = nextID
                    nextID += 1
                End If
            Next
        End Sub

    End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics
    Partial Public NotInheritable Class PDFLayers

        Friend Sub AssignIDToImagesAndFontsObjects(ByVal objID As Integer)
            For i As Integer = 0 To Me.Count - 1
                Me.Item(i).Canvas.AssignIDToImagesAndFontsObjects(objID)
                Me.Item(i).Canvas.Layers.AssignIDToImagesAndFontsObjects(objID)
            Next
        End Sub

    End Class
End Namespace
