' Collects the graphics, links and imported content drawn on one PDF page and turns them into the
' page's content streams, resource dictionary text and cross-reference entries. Every drawing call
' goes through SaveGraphics, which files each item as a graphic, a link or an imported layer and
' registers its fonts, images, patterns and form XObjects with the page and the document. Output
' follows one of two routes that share the streams list. CreateContentStream builds PDFStream
' objects that AssignStreamID numbers and SaveStreams writes, while SaveCanvas and SaveEnd write
' straight to the output and record arrays of object number, offset and kind that the string and
' xref helpers read back. Both routes begin by clearing streams, so each helper must run after its
' own route and before the other one.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET

<Runtime.InteropServices.ComVisible(True)> _
Partial Public NotInheritable Class PDFCanvas
    Inherits PDFBasicCanvas

#Region "Variables Declaration"
    'save if has this page overlay elements from template 
    Private isTemplateOverlay As Boolean
    ''' <summary>
    ''' True when this canvas draws a layer's content. Its output is then wrapped in a
    ''' marked-content block tagged with CurrentLayer's resource name, and the page background and
    ''' the imported-page prefix are skipped.
    ''' </summary>
    Private isLayer As Boolean

    ''' <summary>
    ''' Layer whose ContentGroup.ResourceName goes into the opening BDC operator when isLayer is
    ''' set. It must be assigned before the streams are built, or that step fails on Nothing.
    ''' </summary>
    Private layer As PDFLayer
    ''' <summary>
    ''' Links are kept apart from other graphics because they become annotation objects, not content
    ''' operators. Two object numbers are reserved in the document for each link added here.
    ''' </summary>
    Private linkList As ArrayList
    ''' <summary>
    ''' Layers owned by this page. The constructor creates them and FinalizeCanvas releases them.
    ''' </summary>
    Private _layers As PDFLayers
    ''' <summary>
    ''' Imported content layers whose resources must appear in the page resource dictionary.
    ''' SaveGraphics fills it for drawn imported content and for form XObjects that carry imported
    ''' content.
    ''' </summary>
    Private contentLayers As ArrayList

    ''' <summary>
    ''' Holds PDFStream objects after CreateContentStream. After SaveCanvas and SaveEnd it holds
    ''' Integer arrays of object number, byte offset and kind (0 for content, 1 for end). Each
    ''' reader casts to the type its own route produces.
    ''' </summary>
    Private streams As ArrayList = New ArrayList
#End Region

#Region "Class Constructors"
    ''' <summary>
    ''' The logical unit comes from the page, so coordinate conversions match the page this canvas
    ''' draws on.
    ''' </summary>
    Friend Sub New(ByVal page As PDFPage)
        Me.ownerPage = page
        Me.lub = page.LogicalUnit
        ' Eight is only the starting capacity; the list grows as links are added.
        linkList = New ArrayList(8)
        contentLayers = New ArrayList
        isTemplateOverlay = False
        isLayer = False
        Me._layers = New PDFLayers(page)
    End Sub
#End Region

#Region "Public Properties"
    Friend ReadOnly Property ContentStreams() As ArrayList
        Get
            Return streams
        End Get
    End Property

    ''' <summary>
    ''' Set for a canvas that carries template overlay content. On an imported page, such a canvas
    ''' skips the imported-page prefix but still draws the page background.
    ''' </summary>
    Friend Property TemplateOverlay() As Boolean
        Get
            Return isTemplateOverlay
        End Get
        Set(ByVal value As Boolean)
            isTemplateOverlay = value
        End Set
    End Property

    ''' <summary>
    ''' Marks a layer canvas; isLayer describes how this changes stream generation.
    ''' </summary>
    Friend Property LayerCanvas() As Boolean
        Get
            Return isLayer
        End Get
        Set(ByVal value As Boolean)
            isLayer = value
        End Set
    End Property

    Friend Property CurrentLayer() As PDFLayer
        Get
            Return layer
        End Get
        Set(ByVal value As PDFLayer)
            layer = value
        End Set
    End Property

    Friend ReadOnly Property LinkAnnotations() As ArrayList
        Get
            Return linkList
        End Get
    End Property

    Public ReadOnly Property Layers() As PDFLayers
        Get
            Return Me._layers
        End Get
    End Property

    ''' <summary>
    ''' Same list as contentLayers; BuildPageResourcesStr walks it to gather imported resources.
    ''' </summary>
    Friend ReadOnly Property ImportedLayers() As ArrayList
        Get
            Return contentLayers
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Releases the layer collections before the base canvas. After this call contentLayers and
    ''' _layers are Nothing, so BuildPageResourcesStr, BuildLayerResources and the stream builders
    ''' that read _layers.Count can no longer run; this must come last.
    ''' </summary>
    Friend Overrides Sub FinalizeCanvas()
        contentLayers.Clear()
        contentLayers = Nothing
        Me._layers.FinalizeObject()
        Me._layers = Nothing
        Call MyBase.FinalizeCanvas()
    End Sub

    Friend Function BuildLayerResources() As System.Text.StringBuilder
        Dim sb As New StringBuilder("")

        ' Emits one name-to-object entry per layer. For example, resource name OC1 with object 15
        ' gives the line /OC1 15 0 R. With no layers the builder stays empty, and the caller
        ' supplies the surrounding dictionary brackets.
        For n1 As Integer = 0 To _layers.Count - 1 ' name dictionary
            sb.AppendFormat("/{0} {1} 0 R{2}", _layers(n1).ContentGroup.ResourceName, _layers(n1).ContentGroup.ObjectID, ControlChars.Lf)
        Next n1

        Return sb
    End Function

    ''' <summary>
    ''' Builds the page's seven resource sub-dictionaries as text: Font, XObject, ExtGState,
    ''' ColorSpace, Pattern, Shading and Properties. Each is opened here, filled first from imported
    ''' content layers and then with the page layers' own entries, and closed at the end. Every
    ''' dictionary is therefore written even when empty, as /Font &lt;&lt; followed by &gt;&gt;.
    ''' </summary>
    Friend Function BuildPageResourcesStr() As String
        Dim sb As New StringBuilder
        sb.Append("/Font <<" & ControlChars.Lf)
        Dim sb1 As New StringBuilder
        sb1.Append("/XObject <<" & ControlChars.Lf)
        Dim sb2 As New StringBuilder
        sb2.Append("/ExtGState <<" & ControlChars.Lf)
        Dim sbCS As New StringBuilder
        sbCS.Append("/ColorSpace <<" & ControlChars.Lf)
        Dim sbPT As New StringBuilder
        sbPT.Append("/Pattern <<" & ControlChars.Lf)
        Dim sbSH As New StringBuilder
        sbSH.Append("/Shading <<" & ControlChars.Lf)
        Dim sbPR As New StringBuilder
        sbPR.Append("/Properties <<" & ControlChars.Lf)

        ' For each imported layer, every reference list that exists is copied as key plus indirect
        ' reference. Lists that are Nothing are skipped. Entries are appended in list order, with
        ' no check for the same key appearing in another layer.
        For n1 As Integer = 0 To contentLayers.Count - 1
            Dim importedLayer As PDFImportedContentLayer = CType(contentLayers(n1), PDFImportedContentLayer)
            Dim importedContent As PDFImportedContent = importedLayer.Layer

            If importedContent.Resources IsNot Nothing Then

                If importedContent.Resources.FontsReferences IsNot Nothing Then
                    Dim n2 As Integer = 0
                    Do While n2 < importedContent.Resources.FontsReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.FontsReferences(n2), PDFImportedReference)
                        Dim pdfFont As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        ' ResourceKey supplies the dictionary key. The value is an indirect
                        ' reference with generation 0, so object 12 gives a line ending in 12 0 R.
                        sb.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfFont.ObjectID)
                        n2 = n2 + 1
                    Loop
                End If
                If importedContent.Resources.XObjectsReferences IsNot Nothing Then
                    Dim n3 As Integer = 0
                    Do While n3 < importedContent.Resources.XObjectsReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.XObjectsReferences(n3), PDFImportedReference)
                        Dim pdfXObject As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sb1.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfXObject.ObjectID)
                        n3 = n3 + 1
                    Loop
                End If
                If importedContent.Resources.GraphicsStatesReferences IsNot Nothing Then
                    Dim n4 As Integer = 0
                    Do While n4 < importedContent.Resources.GraphicsStatesReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.GraphicsStatesReferences(n4), PDFImportedReference)
                        Dim pdfExtGState As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sb2.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfExtGState.ObjectID)
                        n4 = n4 + 1
                    Loop
                End If
                If importedContent.Resources.ColorSpacesReferences IsNot Nothing Then
                    Dim n5 As Integer = 0
                    Do While n5 < importedContent.Resources.ColorSpacesReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.ColorSpacesReferences(n5), PDFImportedReference)
                        Dim pdfColorSpace As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sbCS.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfColorSpace.ObjectID)
                        n5 = n5 + 1
                    Loop
                End If
                If importedContent.Resources.PatternsReferences IsNot Nothing Then
                    Dim n6 As Integer = 0
                    Do While n6 < importedContent.Resources.PatternsReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.PatternsReferences(n6), PDFImportedReference)
                        Dim pdfPattern As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sbPT.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfPattern.ObjectID)
                        n6 = n6 + 1
                    Loop
                End If
                If importedContent.Resources.ShadingsReferences IsNot Nothing Then
                    Dim n7 As Integer = 0
                    Do While n7 < importedContent.Resources.ShadingsReferences.Count
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.ShadingsReferences(n7), PDFImportedReference)
                        Dim pdfShading As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sbSH.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), pdfShading.ObjectID)
                        n7 = n7 + 1
                    Loop
                End If
                If importedContent.Resources.PropertiesReferences IsNot Nothing Then
                    For n8 As Integer = 0 To importedContent.Resources.PropertiesReferences.Count - 1
                        Dim pdfDictionaryEntry As PDFImportedReference = CType(importedContent.Resources.PropertiesReferences(n8), PDFImportedReference)
                        Dim obj As PDFImportedObject = pdfDictionaryEntry.ReferedObject
                        sbPR.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, ResourceKey(pdfDictionaryEntry), obj.ObjectID)
                    Next n8
                End If
            End If
        Next n1

        ' Layer entries go after the imported ones but before the closing brackets, so they land
        ' inside the same dictionaries.
        sb1.Append(_layers.strXObject())
        sb.Append(_layers.strFont())
        sb2.Append(_layers.strExtGState())
        sbCS.Append(_layers.strColorSpace())
        sbPT.Append(_layers.strPattern())
        sbSH.Append(_layers.strShading())
        sbPR.Append(_layers.strProperties())

        sb.Append(">>" & ControlChars.Lf)
        sb1.Append(">>" & ControlChars.Lf)
        sb2.Append(">>" & ControlChars.Lf)
        sbCS.Append(">>" & ControlChars.Lf)
        sbPT.Append(">>" & ControlChars.Lf)
        sbSH.Append(">>" & ControlChars.Lf)
        sbPR.Append(">>" & ControlChars.Lf)
        ' The concatenation order fixes the order of the sub-dictionaries in the output; each part
        ' already ends with a line feed.
        Dim ret As String = sb.ToString & sb1.ToString & sb2.ToString & sbCS.ToString & sbPT.ToString & sbSH.ToString & sbPR.ToString

        Return ret
    End Function

    ''' <summary>
    ''' Links a font used on this page to a shared font resource so the same font is written once.
    ''' The document cache is updated first. If the font's resource name is new to this page,
    ''' built-in fonts are matched by BaseFont, and TrueType or PostScript fonts by subtype and by
    ''' BaseFont without its subset tag. If the name is already used, the font is simply linked to
    ''' the stored resource.
    ''' </summary>
    Protected Friend Overrides Sub CacheFont(ByVal cachedFont As PDFFont)
        Page.Document.CacheFont(cachedFont)
        Dim cacheFontAdded As Boolean

        If usedFonts(cachedFont.pdfFont.Name) Is Nothing Then
            ' Fonts that are neither TrueType, PostScript nor CJK get width tables and are matched
            ' by BaseFont against built-in resources. CJK fonts skip the matching and are only
            ' registered under their name.
            If Not TypeOf cachedFont Is TrueTypeFont AndAlso _
            Not TypeOf cachedFont Is PostScriptFont Then

                If Not TypeOf cachedFont Is CJKFont Then
                    cachedFont.CreateFontWidths()
                    cacheFontAdded = False

                    ' The loop does not stop at a match, so when several built-in resources share
                    ' the BaseFont, the last one enumerated is linked.
                    For Each current As DictionaryEntry In usedFonts
                        Dim pdfFont As PDFFontResource = TryCast(current.Value, PDFFontResource)
                        If pdfFont.Subtype = "BuiltIn" AndAlso _
                        pdfFont.BaseFont = cachedFont.pdfFont.BaseFont Then
                            cachedFont.SetCacheFont(pdfFont)
                            cacheFontAdded = True
                        End If
                    Next current

                    ' The document-wide font table is searched only when this page has no matching
                    ' built-in resource. This lets pages share one resource for the same standard
                    ' font.
                    If Not cacheFontAdded Then
                        For Each fontEntry As DictionaryEntry In ownerPage.Document.fontsTable
                            Dim pdfFont As PDFFontResource = TryCast(fontEntry.Value, PDFFontResource)
                            If pdfFont.Subtype = "BuiltIn" AndAlso _
                            pdfFont.BaseFont = cachedFont.pdfFont.BaseFont Then
                                cachedFont.SetCacheFont(pdfFont)
                            End If
                        Next fontEntry
                    End If
                End If
                ' Registration by name happens whether or not a shared resource was found, so the
                ' next use of this name takes the already-used branch.
                usedFonts(cachedFont.pdfFont.Name) = cachedFont.pdfFont

            Else 'If TypeOf cachedFont is TrueTypeFont or PostScriptFont

                Dim isTrueTypeCached As Boolean = False
                Dim pdfFont As PDFFontResource = cachedFont.pdfFont
                Dim cFont As PDFFontResource = Nothing
                Dim fontName As String
                Dim currentFontName As String
                ' Looks for a resource of the same subtype whose base name matches once any subset
                ' tag is dropped. The first match ends the search, and cFont keeps that resource.
                For Each current As DictionaryEntry In usedFonts
                    cFont = TryCast(current.Value, PDFFontResource)
                    If cFont IsNot Nothing AndAlso _
                    cFont.Subtype = pdfFont.Subtype Then
                        fontName = cFont.BaseFont
                        currentFontName = pdfFont.BaseFont
                        ' A PDF subset tag is six letters plus '+', which Substring(7) removes, so
                        ' ABCDEF+Arial compares as Arial. The cut is always seven characters
                        ' whenever a '+' appears anywhere in the name.
                        If fontName.IndexOf("+") <> -1 Then fontName = fontName.Substring(7)
                        If currentFontName.IndexOf("+") <> -1 Then currentFontName = currentFontName.Substring(7)

                        If fontName = currentFontName Then
                            isTrueTypeCached = True
                            Exit For
                        End If
                    End If
                Next current

                ' With no match, this font's own resource becomes the page's entry for its name.
                If Not isTrueTypeCached Then
                    usedFonts(cachedFont.pdfFont.Name) = cachedFont.pdfFont

                Else 'font is already cached - need link with font and update used glyphs dictionary

                    If TypeOf cachedFont Is TrueTypeFont Then

                        Dim ttFont As TrueTypeFont = TryCast(cachedFont, TrueTypeFont)

                        ' When a different resource object is already cached, this font's glyph
                        ' map is merged into it so the shared resource covers the glyphs of both
                        ' uses. A glyph key present in both takes this font's value.
                        If pdfFont IsNot cFont Then
                            'update used glyphs 
                            Dim ht As Hashtable = pdfFont.pdfFontDescriptor.DifferentGlyphs
                            If ht IsNot Nothing Then
                                Dim cht As Hashtable = cFont.pdfFontDescriptor.DifferentGlyphs
                                For Each glyph As DictionaryEntry In ht
                                    Dim value As Integer = CInt(glyph.Key)
                                    cht(value) = CInt(glyph.Value)
                                Next glyph
                            End If

                            ' A TrueType font that is not a subset sets SaveFullFont to False on
                            ' the shared font stream, when that descriptor and stream exist.
                            If ttFont.IsSubset = False AndAlso cFont.pdfFontDescriptor IsNot Nothing AndAlso cFont.pdfFontDescriptor.pdfFontStream IsNot Nothing Then cFont.pdfFontDescriptor.pdfFontStream.SaveFullFont = False
                        End If

                    End If

                    ' Both TrueType and PostScript matches end up linked to the resource found, so
                    ' drawing uses the shared one.
                    cachedFont.SetCacheFont(cFont)
                End If 'cached font
            End If 'If TypeOf cachedFont is TrueTypeFont or PostScriptFont
        Else 'cachedFont already used in page

            ' The name is already registered on this page, so the font is linked to the stored
            ' resource. The same SaveFullFont rule applies for a non-subset TrueType font.
            Dim cFont As PDFFontResource = TryCast(usedFonts(cachedFont.pdfFont.Name), PDFFontResource)
            cachedFont.SetCacheFont(cFont)
            Dim ttFont As TrueTypeFont = TryCast(cachedFont, TrueTypeFont)
            If ttFont IsNot Nothing AndAlso ttFont.IsSubset = False AndAlso cFont.pdfFontDescriptor IsNot Nothing AndAlso cFont.pdfFontDescriptor.pdfFontStream IsNot Nothing Then cFont.pdfFontDescriptor.pdfFontStream.SaveFullFont = False
        End If
    End Sub

    ''' <summary>
    ''' Lists every unmarked stream before every marked one. This puts the closing EMC stream from
    ''' CreateEndCanvasStream after the drawing streams.
    ''' </summary>
    Friend Function BuildContentsStr() As String
        Return Me.ContentBegin() & Me.ContentEnd()
    End Function

    Friend Function ContentBegin() As String
        Dim sb As New StringBuilder
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)
            ' An empty Marker means a drawing stream. For streams numbered 5 and 6 this returns '5
            ' 0 R 6 0 R ', with a trailing space.
            If pdfStream.Marker.Length = 0 Then
                sb.AppendFormat("{0} 0 R ", pdfStream.ObjectID)
            End If
        Next n1
        Return sb.ToString
    End Function

    Friend Function ContentEnd() As String
        Dim sb As New StringBuilder
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)
            ' Only marked streams, such as the CloseLayer stream, are listed here.
            If pdfStream.Marker.Length > 0 Then
                sb.AppendFormat("{0} 0 R ", pdfStream.ObjectID)
            End If
        Next n1
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads each link's ObjectID as it stands, so the result reflects whatever numbering was done
    ''' before the call.
    ''' </summary>
    Friend Function LinkAnnotationsStr() As String
        Dim sb As New StringBuilder
        For n1 As Integer = 0 To linkList.Count - 1
            Dim pdfLink As PDFLink = TryCast(linkList(n1), PDFLink)
            sb.AppendFormat("{0} 0 R ", pdfLink.ObjectID)
        Next n1
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Passes the id to every stream regardless of marker. Entries must be PDFStream, so this
    ''' belongs to the CreateContentStream route.
    ''' </summary>
    Friend Sub AssignStreamToFirstPage(ByVal id As Integer)
        For n1 As Integer = 0 To streams.Count - 1
            Dim stream As PDFStream = TryCast(streams(n1), PDFStream)
            stream.AssignObjectToFirstPage(id)
        Next n1
    End Sub

    ''' <summary>
    ''' Numbers unmarked streams before marked ones, the same order ContentBegin, ContentEnd and
    ''' SaveStreams use.
    ''' </summary>
    Friend Sub AssignStreamID(ByVal id As Integer, ByRef objectID As Long, ByVal gen As Integer)
        AssignContentsIDToStream(id, objectID, gen)
        AssignContentsEndIDToStream(id, objectID, gen)
    End Sub

    ''' <summary>
    ''' objectID is passed by reference through the loop, so any advance made while numbering one
    ''' stream is seen by the next.
    ''' </summary>
    Friend Sub AssignContentsIDToStream(ByVal id As Integer, ByRef objectID As Long, ByVal gen As Integer)
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)
            If pdfStream.Marker.Length = 0 Then
                pdfStream.AssignObjectID(id, objectID, gen)
            End If
        Next n1
    End Sub

    Friend Sub AssignContentsEndIDToStream(ByVal id As Integer, ByRef objectID As Long, ByVal gen As Integer)
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)
            If pdfStream.Marker.Length > 0 Then
                pdfStream.AssignObjectID(id, objectID, gen)
            End If
        Next n1
    End Sub

    ''' <summary>
    ''' Writes drawing streams first and closing streams second, the same order used when numbering
    ''' them.
    ''' </summary>
    Friend Sub SaveStreams(ByVal document As PDFDocument, ByVal stream As Stream)
        SaveStreamToObject(document, stream)
        SaveStreamEndToObject(document, stream)
    End Sub

    Friend Sub SaveStreamToObject(ByVal document As PDFDocument, ByVal stream As Stream)
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)

            If pdfStream.Marker.Length = 0 Then
                ' Compresses only streams that have no filter yet, hold more than 16 bytes and
                ' belong to a document with compression enabled. A 10-byte stream, or one that
                ' already has a filter, is written as it is. The filter name is set along with the
                ' new bytes so the written dictionary describes them.
                If pdfStream.Filter.Length = 0 AndAlso pdfStream.contents IsNot Nothing AndAlso _
                pdfStream.contents.Length > 16 AndAlso document.UseCompression Then
                    pdfStream.contents = PDFDocument.Compress(pdfStream.contents)
                    pdfStream.Filter = "/FlateDecode"
                End If
                pdfStream.SaveObject(document, stream)
            End If
        Next n1
    End Sub

    Friend Sub SaveStreamEndToObject(ByVal document As PDFDocument, ByVal stream As Stream)
        For n1 As Integer = 0 To streams.Count - 1
            Dim pdfStream As PDFStream = TryCast(streams(n1), PDFStream)

            If pdfStream.Marker.Length > 0 Then
                ' Same compression rule as for drawing streams.
                If pdfStream.Filter.Length = 0 AndAlso pdfStream.contents IsNot Nothing AndAlso _
                      pdfStream.contents.Length > 16 AndAlso document.UseCompression Then
                    pdfStream.contents = PDFDocument.Compress(pdfStream.contents)
                    pdfStream.Filter = "/FlateDecode"
                End If
                pdfStream.SaveObject(document, stream)
            End If
        Next n1
    End Sub

    ''' <summary>
    ''' Builds this canvas's content as PDFStream objects in streams, to be numbered and written
    ''' later. For the main canvas of an imported page it first adds a short prefix stream and the
    ''' page's own content streams, then the generated streams. Imported content layers split the
    ''' generated output so their streams sit where they were drawn.
    ''' </summary>
    Friend Sub CreateContentStream()
        streams.Clear()
        ' Only the ordinary canvas of an imported page reuses the page's existing content. Under
        ' canvases, template overlays and layer canvases skip this.
        If TypeOf ownerPage Is PDFImportedPage AndAlso Not IsUnderCanvas() AndAlso Not isTemplateOverlay AndAlso Not isLayer Then

            Dim importedPage As PDFImportedPage = DirectCast(ownerPage, PDFImportedPage)
            If importedPage.PageContentsArray Is Nothing Then
                importedPage.PageContentsArray = New ArrayList
            End If

            ' Prefix stream of 32 bytes, all spaces except the one byte set below. It goes before
            ' the imported page's streams, and the generated stream that follows opens with ' Q ',
            ' so the two must be changed together.
            Dim contentStream As New PDFStream
            Dim streamBytes As Byte() _
            = New Byte() {Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
            Asc(" "), Asc(" "), Asc(" "), Asc(" ")}

            streamBytes(1) = 113
            contentStream.contents = streamBytes

            ' Order matters: the prefix, then the page's original streams, then this canvas's
            ' drawing.
            streams.Add(contentStream)

            ' add the imported page's content streams
            For n1 As Integer = 0 To importedPage.PageContentsArray.Count - 1
                Dim stream As PDFStream = CType(importedPage.PageContentsArray(n1), PDFStream)
                streams.Add(stream)
            Next n1
        End If

        Dim streamContents As New MemoryStream
        Dim content As New StringBuilder(32)

        ' Same condition as above, so ' Q ' is written only when the prefix stream was added.
        If TypeOf ownerPage Is PDFImportedPage AndAlso Not IsUnderCanvas() AndAlso Not isTemplateOverlay AndAlso Not isLayer Then
            content.Append(" Q " & ControlChars.Lf)
        End If

        ' A layer canvas opens a marked-content block tagged with the layer's resource name. The
        ' matching EMC comes later in this method or from CreateEndCanvasStream.
        If isLayer Then
            content.AppendFormat("/OC /{0} BDC" & ControlChars.Lf, layer.ContentGroup.ResourceName)
        End If

        ' The builder is flushed and then emptied, so its text is not written twice.
        WriteObjectToStream(streamContents, content)
        content.Remove(0, content.Length)

        ' In VB, AndAlso binds tighter than OrElse, so this reads: any graphics, or a background
        ' on a non-layer canvas. A layer canvas with graphics still enters; one with only a
        ' background does not.
        If graphics.Count > 0 OrElse (ownerPage.Background IsNot Nothing) AndAlso Not isLayer Then
            ' The drawing is wrapped in q and Q so the coordinate change below does not leak into
            ' the streams that follow.
            content.Append(" q " & ControlChars.Lf)

            If TypeOf ownerPage Is PDFImportedPage Then
                Dim ipage As PDFImportedPage = CType(ownerPage, PDFImportedPage)

                ' With no rotation the origin moves to the media box top, so a box of 0 0 612 792
                ' writes 1 0 0 1 0 792 cm. The 0.#### format drops trailing zeros, and the
                ' invariant culture keeps a dot as the decimal separator.
                If ipage.RotationDegree = 0 Then
                    Dim posTop As Single = ipage.MediaBox.URY
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & ControlChars.Lf, posTop)
                End If
                ' A half turn rotates the axes by 180 degrees and then shifts x by the negative
                ' media box width, so a width of 612 gives 1 0 0 1 -612 0 cm.
                If ipage.RotationDegree = 180 OrElse ipage.RotationDegree = -180 Then
                    content.Append("-1 0 0 -1 0 0 cm" & ControlChars.Lf)
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0} 0 cm" & ControlChars.Lf, -(ipage.MediaBox.URX - ipage.MediaBox.LLX))
                End If
                ' A quarter turn swaps the axes with no translation.
                If ipage.RotationDegree = 90 Then
                    content.Append("0 1 -1 0 0 0 cm" & ControlChars.Lf)
                End If
                ' A three-quarter turn shifts by width and height, then rotates the other way. A
                ' 612 by 792 box gives 1 0 0 1 612 792 cm, then 0 -1 1 0 0 0 cm. The carriage
                ' return ending the line is valid PDF whitespace.
                If ipage.RotationDegree = -90 OrElse ipage.RotationDegree = 270 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & ControlChars.Lf, ipage.MediaBox.URX - ipage.MediaBox.LLX, ipage.MediaBox.URY - ipage.MediaBox.LLY)
                    content.Append("0 -1 1 0 0 0 cm" & ControlChars.Cr)
                End If
            Else
                ' Pages that are not imported move the origin by the page height converted to PDF
                ' units, written with four decimals.
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.0000} cm" & ControlChars.Lf, ownerPage.LogicalUnit.ToPDFUnitY(Page.Height))
            End If

            ' Color indexes and line width are reset to fixed starting values before any graphic
            ' is written.
            Me.StrokeColorIndex = 1
            Me.FillColorIndex = -1

            MyBase.SetLineWidth(0)

            ' PageHeight uses the same conversion as the translation above, so graphics saved next
            ' see the same height.
            Me.PageHeight = Page.LogicalUnit.ToPDFUnitY(Page.Height)

            WriteObjectToStream(streamContents, content)

            ' The background is drawn on generated pages and on template overlays. It is not drawn
            ' on the main canvas of an imported page, whose original streams were added above.
            If ownerPage.Background IsNot Nothing AndAlso Not isLayer Then
                Dim isBackground As Boolean = True
                If TypeOf ownerPage Is PDFImportedPage AndAlso Not isTemplateOverlay Then
                    isBackground = False
                End If
                If isBackground Then
                    WriteObjectToStream(streamContents, " q " & ControlChars.Lf)
                    ' Below full opacity a named graphics state is applied, and it is added to the
                    ' canvas graphics states only once so the page resources list it.
                    If ownerPage.Background.Opacity < 100 Then
                        WriteObjectToStream(streamContents, String.Format("/{0} gs" & ControlChars.Lf, ownerPage.Background.GraphicsState.Name))
                        If graphicStates.IndexOf(ownerPage.Background.GraphicsState) = -1 Then graphicStates.Add(ownerPage.Background.GraphicsState)
                    End If
                    Dim loc As RectangleF = ownerPage.Background.Location

                    ' An empty location stretches the background over the whole page.
                    If loc.IsEmpty Then
                        loc = New RectangleF(0, 0, ownerPage.Width, ownerPage.Height)
                    End If

                    Dim form As PDFFormXObject = ownerPage.Background.pdfXObject

                    form.Left = loc.Left
                    form.Top = loc.Top

                    ' Only forms without imported content take the page size; forms with imported
                    ' content keep their own size.
                    If form.XObject.ImportedContent Is Nothing Then
                        form.Width = ownerPage.Width
                        form.Height = ownerPage.Height
                    End If

                    form.DisplayWidth = loc.Width
                    form.DisplayHeight = loc.Height

                    ' The form is attached to this canvas before it saves into the buffer, and the
                    ' background sits in its own q and Q pair.
                    form.attachCanvas(Me)
                    form.SaveObject(streamContents, 0)
                    WriteObjectToStream(streamContents, " Q " & ControlChars.Lf)
                End If
            End If

            ' DrawColor is reset to a fixed brush before the graphics loop.
            Me.DrawColor = New PDFBrush(New PDFColor(231, 116, 62))

            For n1 As Integer = 0 To graphics.Count - 1
                ' An imported content layer splits the output. The drawing so far, plus the
                ' layer's opening part, becomes a stream; the imported content's streams follow
                ' unchanged; and a new buffer starts with the layer's closing part. This keeps
                ' imported content in drawing order.
                If TypeOf graphics(n1) Is PDFImportedContentLayer Then
                    Dim layer As PDFImportedContentLayer = CType(graphics(n1), PDFImportedContentLayer)

                    layer.SaveLayer(Nothing, streamContents)
                    Dim stream As PDFStream = New PDFStream
                    stream.contents = streamContents.ToArray
                    streams.Add(stream)
                    streamContents.Close()
                    streamContents = Nothing

                    If layer.Layer.ContentStreams IsNot Nothing Then
                        ' add the imported content's streams
                        For n2 As Integer = 0 To layer.Layer.ContentStreams.Count - 1
                            stream = PDFStream.FromImported(layer.Layer.ContentStreams(n2))
                            streams.Add(stream)
                        Next n2
                    End If

                    streamContents = New MemoryStream
                    ' The cached stroke and fill color space names are cleared so they are not
                    ' assumed to carry over past the imported streams.
                    strokeColorspace = String.Empty
                    fillColorspace = String.Empty
                    layer.SaveEnd(Nothing, streamContents)
                Else
                    ' Every other graphic writes its operators into the current buffer. obj starts
                    ' at 0 and is not read afterwards.
                    Dim obj As Integer = 0
                    CType(graphics(n1), PDFGraphic).SaveObject(streamContents, obj)
                End If
            Next n1

            ' Closes the q that was opened before the coordinate change.
            WriteObjectToStream(streamContents, String.Format(ControlChars.Lf & " Q "))
        End If

        ' A layer canvas with no layers of its own closes its marked-content block here. With
        ' layers, the closing EMC comes from the separate marked stream built by
        ' CreateEndCanvasStream.
        If isLayer AndAlso _layers.Count = 0 Then
            WriteObjectToStream(streamContents, ControlChars.Lf & "EMC")
        End If

        ' Only a non-empty buffer becomes a stream, so an empty canvas adds none.
        If streamContents.Length > 0 Then
            Dim stream As New PDFStream
            stream.contents = streamContents.ToArray
            streams.Add(stream)
        End If
        streamContents.Close()
        streamContents = Nothing
    End Sub

    ''' <summary>
    ''' Adds one marked stream holding only EMC when the page has layers; a page without layers gets
    ''' nothing. ContentEnd and SaveStreamEndToObject pick this stream up through its non-empty
    ''' Marker.
    ''' </summary>
    Friend Sub CreateEndCanvasStream()
        If _layers.Count = 0 Then
            Return
        End If
        Dim stream As PDFStream = New PDFStream()
        stream.Marker = "CloseLayer"
        stream.contents = Encoding.ASCII.GetBytes(ControlChars.Lf & "EMC")
        Me.streams.Add(stream)
    End Sub

    ''' <summary>
    ''' Writes this canvas's content straight to the output with the same layout as
    ''' CreateContentStream. gen advances for each object written, and each stream is recorded as
    ''' object number, byte offset and kind 0. ContentsStreamStr and InsertContentsStreamToXrefTable
    ''' read these records back later.
    ''' </summary>
    Friend Overrides Sub SaveCanvas(ByVal outputStream As Stream, ByRef gen As Integer)
        streams.Clear()
        If TypeOf ownerPage Is PDFImportedPage AndAlso Not IsUnderCanvas() AndAlso Not isTemplateOverlay AndAlso Not isLayer Then

            Dim importedPage As PDFImportedPage = DirectCast(ownerPage, PDFImportedPage)
            If importedPage.PageContentsArray Is Nothing Then
                importedPage.PageContentsArray = New ArrayList
            End If

            ' On this route the prefix is written only when the canvas has graphics. The opening '
            ' Q ' below has the same graphics.Count condition, which keeps the pair balanced.
            If graphics.Count > 0 Then
                ' The entry is recorded before the write, so its position is the offset where the
                ' object begins.
                Dim newContentStreamID() As Integer = New Integer(2) {}
                newContentStreamID(0) = gen
                newContentStreamID(1) = CInt(outputStream.Position)
                newContentStreamID(2) = 0
                streams.Add(newContentStreamID)

                Dim contentStream As New PDFStream()
                Dim streamBytes As Byte() = New Byte() {Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" "), _
                Asc(" "), Asc(" "), Asc(" "), Asc(" ")}

                streamBytes(1) = 113
                contentStream.contents = streamBytes
                contentStream.Document = ownerPage.Document
                contentStream.SaveObject(outputStream, gen)
                contentStream.Document = Nothing
            End If

            ' Each of the imported page's original streams gets a new entry and is written with
            ' the document attached for the duration of the write.
            For n1 As Integer = 0 To importedPage.PageContentsArray.Count - 1
                Dim newContentStreamID() As Integer = New Integer(2) {}
                newContentStreamID(0) = gen
                newContentStreamID(1) = CInt(outputStream.Position)
                newContentStreamID(2) = 0
                streams.Add(newContentStreamID)
                Dim stream As PDFStream = CType(importedPage.PageContentsArray(n1), PDFStream)
                stream.Document = ownerPage.Document
                stream.SaveObject(outputStream, gen)
                stream.Document = Nothing
            Next n1

        End If

        Dim streamContents As New MemoryStream
        Dim content As New StringBuilder(32)

        ' Unlike CreateContentStream, this also requires graphics, matching the condition under
        ' which the prefix was written.
        If TypeOf ownerPage Is PDFImportedPage AndAlso Not IsUnderCanvas() AndAlso graphics.Count > 0 AndAlso Not isTemplateOverlay AndAlso Not isLayer Then
            content.Append(" Q " & ControlChars.Lf)
        End If

        If isLayer Then
            content.AppendFormat("/OC /{0} BDC" & ControlChars.Lf, layer.ContentGroup.ResourceName)
        End If

        writeStringToStream(streamContents, content.ToString)
        content.Remove(0, content.Length)

        If graphics.Count > 0 OrElse (ownerPage.Background IsNot Nothing) AndAlso Not isLayer Then

            content.Append(" q " & ControlChars.Lf)

            If TypeOf ownerPage Is PDFImportedPage Then
                Dim iPage As PDFImportedPage = CType(ownerPage, PDFImportedPage)

                If iPage.RotationDegree = 0 Then
                    Dim posTop As Single = iPage.MediaBox.URY
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & ControlChars.Lf, posTop)
                End If
                ' After the half turn, this route shifts by the negative upper-right x and
                ' lower-left y. A box of 0 0 612 792 gives 1 0 0 1 -612 0 cm.
                If iPage.RotationDegree = 180 OrElse iPage.RotationDegree = -180 Then
                    content.Append("-1 0 0 -1 0 0 cm" & ControlChars.Lf)
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & ControlChars.Lf, -iPage.MediaBox.URX, -iPage.MediaBox.LLY)
                End If
                If iPage.RotationDegree = 90 Then
                    content.Append("0 1 -1 0 0 0 cm" & ControlChars.Lf)
                    ' For a quarter turn with a media box not at the origin, an extra shift by LLY
                    ' and minus LLX follows. A box starting at 10 20 gives 1 0 0 1 20 -10 cm.
                    If iPage.MediaBox.LLX <> 0 OrElse iPage.MediaBox.LLY <> 0 Then
                        content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & ControlChars.Lf, iPage.MediaBox.LLY, -iPage.MediaBox.LLX)
                    End If
                End If
                ' Uses the upper-right corner directly, where CreateContentStream uses width and
                ' height.
                If iPage.RotationDegree = -90 OrElse iPage.RotationDegree = 270 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & ControlChars.Lf, iPage.MediaBox.URX, iPage.MediaBox.URY)
                    content.Append("0 -1 1 0 0 0 cm" & ControlChars.Cr)
                End If
            Else
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.#####} cm" & ControlChars.Lf, ownerPage.LogicalUnit.ToPDFUnitY(Page.Height))
            End If

            Me.StrokeColorIndex = 1
            Me.FillColorIndex = -1

            MyBase.SetLineWidth(0)

            Me.PageHeight = Page.LogicalUnit.ToPDFUnitY(Page.Height)

            writeStringToStream(streamContents, content.ToString)

            If ownerPage.Background IsNot Nothing AndAlso Not isLayer Then
                Dim isBackground As Boolean = True
                If TypeOf ownerPage Is PDFImportedPage AndAlso Not isTemplateOverlay Then
                    isBackground = False
                End If
                If isBackground Then
                    writeStringToStream(streamContents, " q " & ControlChars.Lf)
                    If ownerPage.Background.Opacity < 100 Then
                        writeStringToStream(streamContents, String.Format("/{0} gs" & ControlChars.Lf, ownerPage.Background.GraphicsState.Name))
                        If graphicStates.IndexOf(ownerPage.Background.GraphicsState) = -1 Then graphicStates.Add(ownerPage.Background.GraphicsState)
                    End If
                    Dim loc As RectangleF = ownerPage.Background.Location
                    If loc.IsEmpty Then
                        loc = New RectangleF(0, 0, ownerPage.Width, ownerPage.Height)
                    End If
                    Dim form As PDFFormXObject = ownerPage.Background.pdfXObject
                    form.Left = loc.Left
                    form.Top = loc.Top

                    If form.XObject.ImportedContent Is Nothing Then
                        form.Width = ownerPage.Width
                        form.Height = ownerPage.Height
                    End If

                    form.DisplayWidth = loc.Width
                    form.DisplayHeight = loc.Height

                    form.attachCanvas(Me)
                    form.SaveObject(streamContents, gen)
                    writeStringToStream(streamContents, " Q " & ControlChars.Lf)
                End If
            End If

            Me.DrawColor = New PDFBrush(New PDFColor(231, 116, 62))

            ' Color space names are cleared before the loop here, as well as after each imported
            ' layer.
            strokeColorspace = String.Empty
            fillColorspace = String.Empty

            For n1 As Integer = 0 To graphics.Count - 1
                If TypeOf graphics(n1) Is PDFImportedContentLayer Then
                    Dim layer As PDFImportedContentLayer = CType(graphics(n1), PDFImportedContentLayer)
                    ' For an imported layer, the buffer so far plus the layer's opening part is
                    ' saved as its own kind 0 object, and gen moves on for the next object.
                    layer.SaveLayer(streamContents, gen)

                    Dim newContentStreamID() As Integer = New Integer(2) {}
                    newContentStreamID(0) = gen
                    newContentStreamID(1) = CInt(outputStream.Position)
                    newContentStreamID(2) = 0
                    ownerPage.Document.SaveStream(streamContents, outputStream, gen)
                    streams.Add(newContentStreamID)
                    gen = gen + 1

                    If layer.Layer.ContentStreams IsNot Nothing Then
                        ' add the imported content's streams
                        For n2 As Integer = 0 To layer.Layer.ContentStreams.Count - 1
                            ' Each imported stream first gets a provisional entry with the next
                            ' number and the current offset.
                            newContentStreamID = New Integer(2) {}
                            newContentStreamID(0) = gen
                            newContentStreamID(1) = CInt(outputStream.Position)
                            newContentStreamID(2) = 0
                            streams.Add(newContentStreamID)
                            Dim stream As PDFStream = PDFStream.FromImported(layer.Layer.ContentStreams(n2))
                            stream.Document = ownerPage.Document
                            Dim tmpids As Integer = gen
                            stream.SaveObject(outputStream, gen)
                            stream.Document = Nothing
                            ' If gen did not move, the entry is rewritten to the stream's own
                            ' ObjectID and ObjectOffset instead of the provisional values.
                            If tmpids = gen Then
                                newContentStreamID(0) = CInt(stream.ObjectID)
                                newContentStreamID(1) = stream.ObjectOffset
                                newContentStreamID(2) = 0
                            End If
                        Next n2
                    End If

                    ' A fresh buffer starts after the imported streams and receives the layer's
                    ' closing part first.
                    streamContents = New MemoryStream
                    strokeColorspace = String.Empty
                    fillColorspace = String.Empty
                    layer.SaveEnd(streamContents, gen)
                Else
                    CType(graphics(n1), PDFGraphic).SaveObject(streamContents, gen)
                End If
            Next n1

            writeStringToStream(streamContents, String.Format(ControlChars.Lf & " Q "))

        End If

        ' The entry for the final stream is recorded before EMC is appended and before the write.
        ' Its offset is the current output position, where SaveStream then begins.
        If streamContents.Length > 0 Then
            Dim newContentStreamID() As Integer = New Integer(2) {}
            newContentStreamID(0) = gen
            newContentStreamID(1) = CInt(outputStream.Position)
            newContentStreamID(2) = 0
            streams.Add(newContentStreamID)

        End If

        If isLayer AndAlso _layers.Count = 0 Then
            writeStringToStream(streamContents, ControlChars.Lf & "EMC")
        End If

        ' Written only when non-empty; gen then advances past the new object.
        If streamContents.Length > 0 Then
            ownerPage.Document.SaveStream(streamContents, outputStream, gen)
            gen = gen + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the closing EMC as its own object when the page has layers. It is recorded with kind
    ''' 1, so ContentsEndStr and InsertContentsEndStreamToXrefTable list it apart from drawing
    ''' streams. It must run after SaveCanvas, which clears streams.
    ''' </summary>
    Friend Sub SaveEnd(ByVal outputStream As Stream, ByRef gen As Integer)
        If _layers.Count = 0 Then
            Return
        End If
        Dim newStreamID() As Integer = New Integer(2) {}
        newStreamID(0) = gen
        newStreamID(1) = CInt(outputStream.Position)
        newStreamID(2) = 1
        Me.streams.Add(newStreamID)

        Dim streamContents As New MemoryStream()
        writeStringToStream(streamContents, ControlChars.Lf & "EMC")
        ownerPage.Document.SaveStream(streamContents, outputStream, gen)
        gen = gen + 1
    End Sub

    ''' <summary>
    ''' Each link renders its own objects, with gen passed along by reference.
    ''' </summary>
    Friend Sub SaveLinkAnnotations(ByVal outputStream As Stream, ByRef gen As Integer)
        For n1 As Integer = 0 To linkList.Count - 1
            Dim pdfLink As PDFLink = CType(linkList(n1), PDFLink)
            pdfLink.RenderLinkObject(outputStream, gen)
        Next n1
    End Sub

    ''' <summary>
    ''' Reads the records left by SaveCanvas: an entry of 14, offset, 0 contributes '14 0 R '. It
    ''' must follow SaveCanvas, because after CreateContentStream the list holds PDFStream objects
    ''' and the cast fails.
    ''' </summary>
    Friend Function ContentsStreamStr() As String
        Dim sb As New StringBuilder("")
        For n1 As Integer = 0 To streams.Count - 1
            Dim docObj As Integer() = CType(streams(n1), Integer())
            If docObj(2) = 0 Then
                sb.AppendFormat("{0} 0 R ", docObj(0))
            End If
        Next n1
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Same as above for the kind 1 entries written by SaveEnd.
    ''' </summary>
    Friend Function ContentsEndStr() As String
        Dim sb As New StringBuilder("")
        For n1 As Integer = 0 To streams.Count - 1
            Dim docObj As Integer() = CType(streams(n1), Integer())
            If docObj(2) = 1 Then
                sb.AppendFormat("{0} 0 R ", docObj(0))
            End If
        Next n1
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Predicts link object numbers without writing anything. Each link takes two numbers, matching
    ''' the two SaveGraphics reserves per link. Starting at 40 with three links gives '40 0 R 42 0 R
    ''' 44 0 R ' and leaves nextObjectID at 46.
    ''' </summary>
    Friend Function LinkAnnotationsStr(ByRef nextObjectID As Long) As StringBuilder
        Dim sb As New StringBuilder("")
        Dim n1 As Integer = 0
        Do While n1 < linkList.Count
            ' write link reference
            sb.AppendFormat("{0} 0 R ", nextObjectID)
            ' increase offset
            nextObjectID = nextObjectID + 2
            n1 = n1 + 1
        Loop
        ' Template links are numbered from the document's NextObjectID in a local copy, so the
        ' document counter does not move here.
        If ownerPage.ApplyTemplate AndAlso ownerPage.Template IsNot Nothing Then
            Dim templateStartCapacity As Long = Page.Document.NextObjectID
            n1 = 0
            Do While n1 < ownerPage.Template.Canvas.LinkAnnotations.Count
                ' write link reference
                sb.AppendFormat("{0} 0 R ", templateStartCapacity)
                ' increase offset
                templateStartCapacity = templateStartCapacity + 2
                n1 = n1 + 1
            Loop
        End If
        Return sb
    End Function

    ''' <summary>
    ''' Writes one xref line per content stream: a 10-digit offset, generation 00000 and n, so
    ''' offset 1234 gives '0000001234 00000 n '. Entries whose number is not above the last one
    ''' written are skipped, which drops reused streams and keeps numbers rising. Numbers 10, 11, 7,
    ''' 12 produce lines for 10, 11 and 12.
    ''' </summary>
    Friend Sub InsertContentsStreamToXrefTable(ByVal stream As Stream)
        Dim sb As New StringBuilder
        Dim lastObjectNumber As Integer = -1
        For n1 As Integer = 0 To streams.Count - 1
            Dim docObj As Integer() = CType(streams(n1), Integer())
            If docObj(2) = 0 AndAlso docObj(0) > lastObjectNumber Then
                sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, docObj(1))
                lastObjectNumber = docObj(0)
            End If
        Next n1
        writeStringToStream(stream, sb.ToString)
    End Sub

    ''' <summary>
    ''' End streams are listed without the ordering check used for content streams.
    ''' </summary>
    Friend Sub InsertContentsEndStreamToXrefTable(ByVal stream As Stream)
        Dim sb As New StringBuilder
        For n1 As Integer = 0 To streams.Count - 1
            Dim docObj As Integer() = CType(streams(n1), Integer())
            If docObj(2) = 1 Then
                sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, docObj(1))
            End If
        Next n1
        writeStringToStream(stream, sb.ToString)
    End Sub

    ''' <summary>
    ''' Each link writes its own offset entry.
    ''' </summary>
    Friend Sub InsertLinkAnnotationsToXrefTable(ByVal stream As Stream)
        For n1 As Integer = 0 To linkList.Count - 1
            Dim pdfLink As PDFLink = CType(linkList(n1), PDFLink)
            pdfLink.WriteObjectOffset(stream)
        Next n1
    End Sub


    ''' <summary>
    ''' Turns on overprint for the parts of the graphic that ask for it, adds the graphic, then
    ''' turns overprint off so later graphics do not inherit it. When both pen and brush ask, the
    ''' one-argument form is used. Otherwise the two-argument form gets the pen flag first and the
    ''' brush flag second.
    ''' </summary>
    Friend Overrides Sub SaveGraphics(ByVal graphic As PDFGraphic)
        Dim needPenOverprint As Boolean = (graphic.Pen IsNot Nothing AndAlso graphic.Pen.UseOverprint)
        Dim needBrushOverprint As Boolean = (graphic.Brush IsNot Nothing AndAlso graphic.Brush.UseOverprint)

        If needPenOverprint OrElse needBrushOverprint Then
            If needPenOverprint AndAlso needBrushOverprint Then
                SetOverprint(True)
            Else
                If needPenOverprint Then
                    SetOverprint(True, False)
                Else
                    SetOverprint(False, True)
                End If
            End If
        End If

        ' New graphics go at the end; the position passed is the current count.
        SaveGraphics(graphics.Count, graphic)

        If needPenOverprint OrElse needBrushOverprint Then SetOverprint(False)
    End Sub

    ''' <summary>
    ''' Central registration for every drawn item. It records the owner canvas, files the item as a
    ''' graphic or a link, and registers the resources it needs. GetType.Equals checks match only
    ''' the exact class named, while the link and form checks use TypeOf and match subclasses too.
    ''' </summary>
    Friend Overloads Sub SaveGraphics(ByVal pos As Integer, ByVal graphic As PDFGraphic)
        'mark owner canvas for object
        graphic.Canvas = Me
        If Not TypeOf graphic Is PDFLink Then
            graphics.Add(graphic)
        Else
            linkList.Add(graphic)
            Dim doc As PDFDocument = Page.Document
            ' Two object numbers are reserved for each link; LinkAnnotationsStr relies on this
            ' step of two.
            doc.NextObjectID = doc.NextObjectID + 2
        End If

        CachePattern(graphic)
        MyBase.RegisterGraphic(graphic)

        ' Images have their mask and image streams registered with the document now, before
        ' saving.
        If graphic.GetType.Equals(GetType(PDFImage)) = True Then SaveGraphics_PDFImage(TryCast(graphic, PDFImage))

        If TypeOf graphic Is PDFFormXObject Then
            Dim form As PDFFormXObject = DirectCast(graphic, PDFFormXObject)
            ' A form carrying imported content gets a new layer wrapper in contentLayers, so its
            ' resources reach the page resource dictionary.
            If form.XObject.ImportedContent IsNot Nothing Then
                contentLayers.Add(New PDFImportedContentLayer(form.XObject.ImportedContent))
            End If
            SaveGraphics_PDFFormXObject_Inner(form)
        End If

        ' Imported content layers register their separation info with the page and join
        ' contentLayers for the resource dictionary.
        If graphic.GetType.Equals(GetType(PDFImportedContentLayer)) Then
            Dim lay As PDFImportedContentLayer = DirectCast(graphic, PDFImportedContentLayer)
            If lay.Layer.SeparationInfo IsNot Nothing Then
                ownerPage.RegisterSeparation(lay.Layer.SeparationInfo)
            End If
            contentLayers.Add(graphic)
        End If

        ' Text graphics cache every font they use, so font sharing and page resources are set up
        ' before saving.
        If graphic.GetType.Equals(GetType(PDFText)) = True Then CacheFont(CType(graphic, PDFText).Font)
        If graphic.GetType.Equals(GetType(PDFTextBox)) = True Then CacheFont(CType(graphic, PDFTextBox).Font)
        If graphic.GetType.Equals(GetType(PDFHTMLText)) = True Then
            For Each font As PDFFont In CType(graphic, PDFHTMLText).GetFonts()
                CacheFont(font)
            Next font
        End If
        If graphic.GetType.Equals(GetType(PDFHTMLTextBox)) Then
            For Each font As PDFFont In CType(graphic, PDFHTMLTextBox).Fonts
                CacheFont(font)
            Next font
        End If
        'Save Clip Regions
        If graphic.GetType.Equals(GetType(PDFClippingRegion)) Then
            Dim pdfClip As PDFClippingRegion = CType(graphic, PDFClippingRegion)
            'Mark owner canvas of clip graphic
            If pdfClip.ClipGraphic IsNot Nothing Then pdfClip.ClipGraphic.Canvas = Me
        End If

        ' Text links also draw their Line graphic. It is added through Add, so it passes through
        ' the same registration as any other graphic.
        If graphic.GetType.Equals(GetType(PDFTextWebLink)) Then
            Add(CType(graphic, PDFTextWebLink).Line)
        End If
        If graphic.GetType().Equals(GetType(PDFTextDocLink)) Then
            Add(CType(graphic, PDFTextDocLink).Line)
        End If
        If graphic.GetType().Equals(GetType(PDFTextRemoteDocLink)) Then
            Add(CType(graphic, PDFTextRemoteDocLink).Line)
        End If
        If graphic.GetType().Equals(GetType(PDFTextFileLink)) Then
            Add(CType(graphic, PDFTextFileLink).Line)
        End If
    End Sub

    ''' <summary>
    ''' Merges a form XObject's resources into the page and document. Fonts are swapped for the
    ''' document's registered resources, images are registered, and patterns and graphics states are
    ''' added once each.
    ''' </summary>
    Friend Sub SaveGraphics_PDFFormXObject(ByVal form As PDFFormXObject)
        Dim tempDic As New Hashtable

        'Register the form's fonts with the document
        For Each pdfElement As DictionaryEntry In form.Canvas.FontTable
            Dim pdfObject As PDFFontResource = TryCast(pdfElement.Value, PDFFontResource)
            Dim res As PDFFontResource = ownerPage.Document.RegisterFont(pdfObject)

            If res IsNot Nothing Then tempDic(pdfElement.Key) = res
        Next pdfElement

        'Replace the form's fonts by the registered ones
        For Each pdfElement As DictionaryEntry In tempDic
            ' Replacements are applied in a second loop because a Hashtable cannot be changed
            ' while it is being enumerated. Fonts for which RegisterFont returns Nothing keep
            ' their original entry.
            form.Canvas.FontTable(pdfElement.Key) = pdfElement.Value
        Next pdfElement

        ' Mark owner canvas of images
        For i As Integer = 0 To form.Canvas.FormContentList.Count - 1
            'register page canvas for inline image
            form.Canvas.Page = ownerPage
            ' The form canvas's page is set to this page, once per pass, before any image in the
            ' form is registered.
            If TypeOf form.Canvas.FormContentList(i) Is PDFImage Then
                SaveGraphics_PDFImage(TryCast(form.Canvas.FormContentList(i), PDFImage))
            End If
        Next i

        'Register form xObject's patterns
        For i As Integer = 0 To form.Canvas.PatternList.Count - 1
            ' Patterns and graphics states from the form are added only if not already present, so
            ' repeated forms do not duplicate page resources.
            If patterns.IndexOf(form.Canvas.PatternList(i)) = -1 Then patterns.Add(form.Canvas.PatternList(i))
        Next i

        'Register form xObject's graphic states
        For i As Integer = 0 To form.Canvas.GraphicStateList.Count - 1
            If graphicStates.IndexOf(form.Canvas.GraphicStateList(i)) = -1 Then graphicStates.Add(form.Canvas.GraphicStateList(i))
        Next i
    End Sub

    ''' <summary>
    ''' Walks nested forms depth first, registering inner forms before the outer one. Each form's
    ''' XObject is added once to the document's form list, with its Document set, and once to the
    ''' page's XObject list. Then its resources are merged.
    ''' </summary>
    Friend Sub SaveGraphics_PDFFormXObject_Inner(ByVal form As PDFFormXObject)
        'Save Form XObjects from inner Form XObjects
        For i As Integer = 0 To form.Canvas.FormContentList.Count - 1
            Dim innerForm As PDFFormXObject = TryCast(form.Canvas.FormContentList(i), PDFFormXObject)
            If innerForm IsNot Nothing Then
                SaveGraphics_PDFFormXObject_Inner(innerForm)
            End If
        Next i

        If Page.Document.pdfFormObjects.IndexOf(form.XObject) = -1 Then
            form.XObject.Document = Page.Document
            Page.Document.pdfFormObjects.Add(form.XObject)
        End If

        If Page.pdfXObjects.IndexOf(form.XObject) = -1 Then Page.pdfXObjects.Add(form.XObject)

        SaveGraphics_PDFFormXObject(form)
    End Sub

    ''' <summary>
    ''' Registers the image's mask and image streams with the document, reusing a stream that
    ''' RegisterPDFXObject finds and creating one otherwise.
    ''' </summary>
    Private Sub SaveGraphics_PDFImage(ByVal image As PDFImage)
        Dim pdfStreamMask As PDFImageStream = Nothing
        Dim maskName As String = ""
        ' Only PDFImageMask masks get a stream. A new mask stream uses frame 0, quality 100 and
        ' IsMask, and is added to both the document streams and this canvas's images.
        If image.Mask IsNot Nothing AndAlso TypeOf image.Mask Is PDFImageMask Then
            Dim pdfMask As PDFImageMask = DirectCast(image.Mask, PDFImageMask)
            pdfStreamMask = Page.Document.RegisterPDFXObject(maskName, pdfMask.FileName, pdfMask.Stream, pdfMask.Image, 0)
            If pdfStreamMask Is Nothing Then
                pdfStreamMask = New PDFImageStream(Page.Document, pdfMask.FileName, pdfMask.Stream, pdfMask.Image, Nothing, Nothing, Nothing, Nothing)
                pdfStreamMask.ActiveFrame = 0
                pdfStreamMask.ImageQuality = 100
                pdfStreamMask.IsMask = True
                Page.Document.pdfStreams.Add(pdfStreamMask)
                images.Add(pdfStreamMask)
            End If
            ' HasAlpha is set on found and new mask streams alike, from whether the mask is an
            ' alpha-channel mask. The mask then keeps a reference to its stream.
            pdfStreamMask.HasAlpha = (TypeOf image.Mask Is PDFAlphaChannelMask)
            pdfMask.ImageRef = pdfStreamMask
        End If

        maskName = ""
        Dim pdfStream As PDFImageStream = Page.Document.RegisterPDFXObject(maskName, image.FileName, image.Stream, image.bitmap, image.ActiveFrame)

        ' A found image stream is reused only if it carries the same mask object. The same picture
        ' drawn with a different mask gets a separate stream.
        If pdfStream Is Nothing OrElse pdfStream.Mask IsNot image.Mask Then
            pdfStream = image.createImageDefinition()
            pdfStream.Document = Page.Document
            pdfStream.InvertedCMYK = image.InvertedCMYK
            pdfStream.ActiveFrame = image.ActiveFrame
            pdfStream.ImageQuality = image.ImageQuality
            pdfStream.IsMask = False
            pdfStream.ColorSpace = image.ColorSpace
            pdfStream.Mask = image.Mask
            pdfStream.HasAlpha = image.UseEmbeddedAlphaChannel
            pdfStream.Interpolate = image.Interpolate
            pdfStream.ColorSpace = image.ColorSpace
            Page.Document.pdfStreams.Add(pdfStream)
            images.Add(pdfStream)
        End If
        ' Compression is set on reused streams too, so the latest image to use a shared stream
        ' decides it.
        pdfStream.Compression = image.Compression
        'assign XObject to pdf image
        image.imageDefinition = pdfStream
    End Sub

#Region "public Canvas Methods"

    ''' <summary>
    ''' Draw PDF graphic in canvas
    ''' </summary>
    ''' <param name="graphic">Graphic to draw</param>
    Public Sub Add(ByVal graphic As PDFGraphic)
        ' Every public drawing call ends in SaveGraphics.
        SaveGraphics(graphic)
    End Sub

    Public Sub DrawImportedContent(ByVal importedContent As PDFImportedContent, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
        ' Orientation 0 is used when none is given.
        DrawImportedContent(importedContent, left, top, width, height, 0)
    End Sub

    Public Sub DrawImportedContent(ByVal importedContent As PDFImportedContent, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
        ' Wraps the content in a layer graphic placed in the given box. SaveGraphics adds it to
        ' contentLayers for the resource dictionary, and the stream builders split their output
        ' around it.
        Dim layer As New PDFImportedContentLayer(importedContent)
        layer.Left = left
        layer.Top = top
        layer.Width = width
        layer.Height = height
        layer.Orientation = orientation
        If importedContent.SeparationInfo IsNot Nothing Then Page.RegisterSeparation(importedContent.SeparationInfo)
        SaveGraphics(layer)
    End Sub

#Region "Draw WebLink (Area)"
    Public Sub DrawAreaWebLink(ByVal url As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        Dim pdfAreaWebLink As New PDFAreaWebLink(url, left, top, width, height, borderPen)
        SaveGraphics(pdfAreaWebLink)
    End Sub
    Public Sub DrawAreaWebLink(ByVal url As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        Dim pdfAreaWebLink As New PDFAreaWebLink(url, rect, borderPen)
        SaveGraphics(pdfAreaWebLink)
    End Sub
#End Region
#Region "Draw WebLink (Text)"

    Public Sub DrawTextWebLink(ByVal url As String, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
        ' A missing font returns silently, drawing nothing and adding no link.
        If font Is Nothing Then Return
        Dim pdfTextWebLink As New PDFTextWebLink(url, text, font, pen, brush, x, y, align, borderPen)
        SaveGraphics(pdfTextWebLink)
    End Sub

#End Region
#Region "Draw DocLink (Area) - Link to destination page"
    Public Sub DrawAreaDocLink(ByVal destinationPage As PDFPage, ByVal topDestination As Single, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        Dim pdfAreaDocLink As New PDFAreaDocLink(destinationPage, topDestination, left, top, width, height, borderPen)
        SaveGraphics(pdfAreaDocLink)
    End Sub

    Public Sub DrawAreaDocLink(ByVal destinationPage As PDFPage, ByVal topDestination As Single, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        Dim pdfAreaDocLink As New PDFAreaDocLink(destinationPage, topDestination, rect, borderPen)
        SaveGraphics(pdfAreaDocLink)
    End Sub

#End Region
#Region "Draw DocLink (Text) - Link to destination page"
    Public Sub DrawTextDocLink(ByVal destinationPage As PDFPage, ByVal topDestination As Single, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
        If font Is Nothing Then Return
        Dim pdfTextDocLink As New PDFTextDocLink(destinationPage, topDestination, text, font, pen, brush, x, y, align, borderPen)
        SaveGraphics(pdfTextDocLink)
    End Sub
#End Region
#Region "Draw RemoteDocLink (Area) - Link to PDF document"
    Public Sub DrawAreaRemoteDocLink(ByVal documentPath As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        Dim pdfAreaRemoteDocLink As New PDFAreaRemoteDocLink(documentPath, left, top, width, height, borderPen)
        SaveGraphics(pdfAreaRemoteDocLink)
    End Sub

    ''' <summary>
    ''' Window and page settings are applied before registration, so the link goes into linkList
    ''' already configured.
    ''' </summary>
    Public Sub DrawAreaRemoteDocLink(ByVal documentPath As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen, ByVal openInNewWindow As Boolean)
        Dim pdfAreaRemoteDocLink As New PDFAreaRemoteDocLink(documentPath, left, top, width, height, borderPen)
        pdfAreaRemoteDocLink.OpenInNewWindow = openInNewWindow
        SaveGraphics(pdfAreaRemoteDocLink)
    End Sub

    Public Sub DrawAreaRemoteDocLink(ByVal documentPath As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen, ByVal openInNewWindow As Boolean, ByVal pageNumber As Integer)
        Dim pdfAreaRemoteDocLink As New PDFAreaRemoteDocLink(documentPath, left, top, width, height, borderPen)
        pdfAreaRemoteDocLink.OpenInNewWindow = openInNewWindow
        pdfAreaRemoteDocLink.PageNumber = pageNumber
        SaveGraphics(pdfAreaRemoteDocLink)
    End Sub

    Public Sub DrawAreaRemoteDocLink(ByVal documentPath As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        Dim pdfAreaRemoteDocLink As New PDFAreaRemoteDocLink(documentPath, rect, borderPen)
        SaveGraphics(pdfAreaRemoteDocLink)
    End Sub

    Public Sub DrawAreaRemoteDocLink(ByVal documentPath As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen, ByVal openInNewWindow As Boolean, ByVal pageNumber As Integer)
        Dim pdfAreaRemoteDocLink As New PDFAreaRemoteDocLink(documentPath, rect, borderPen)
        pdfAreaRemoteDocLink.OpenInNewWindow = openInNewWindow
        pdfAreaRemoteDocLink.PageNumber = pageNumber
        SaveGraphics(pdfAreaRemoteDocLink)
    End Sub
#End Region
#Region "DrawTextRemoteDocLink (Text) - Link to PDF document"
    Public Sub DrawTextRemoteDocLink(ByVal documentPath As String, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
        If font Is Nothing Then Return
        Dim pdfTextRemoteDocLink As New PDFTextRemoteDocLink(documentPath, text, font, pen, brush, x, y, align, borderPen)
        SaveGraphics(pdfTextRemoteDocLink)
    End Sub

    Public Sub DrawTextRemoteDocLink(ByVal documentPath As String, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen, ByVal openInNewWindow As Boolean, ByVal pageNumber As Integer)
        If font Is Nothing Then Return
        Dim pdfTextRemoteDocLink As New PDFTextRemoteDocLink(documentPath, text, font, pen, brush, x, y, align, borderPen)
        pdfTextRemoteDocLink.OpenInNewWindow = openInNewWindow
        pdfTextRemoteDocLink.PageNumber = pageNumber
        SaveGraphics(pdfTextRemoteDocLink)
    End Sub
#End Region
#Region "Draw AreaFileLink (Area) - Link to external file"
    Public Sub DrawAreaFileLink(ByVal filePath As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        Dim pdfAreaFileLink As New PDFAreaFileLink(filePath, left, top, width, height, borderPen)
        SaveGraphics(pdfAreaFileLink)
    End Sub

    Public Sub DrawAreaFileLink(ByVal filePath As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        Dim pdfAreaFileLink As New PDFAreaFileLink(filePath, rect, borderPen)
        SaveGraphics(pdfAreaFileLink)
    End Sub
#End Region
#Region "Draw TextFileLink (Text) - Link to external file"
    Public Sub DrawTextFileLink(ByVal filePath As String, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
        If font Is Nothing Then Return
        Dim pdfTextFileLink As New PDFTextFileLink(filePath, text, font, pen, brush, x, y, align, borderPen)
        SaveGraphics(pdfTextFileLink)
    End Sub
#End Region

    ''' <summary>
    ''' The source metafile gets this document if it has none. Position and size are then set on a
    ''' new PDFMetafile built from it, not on the source object.
    ''' </summary>
    Public Sub DrawMetafile(ByVal metafile As PDFMetafile, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
        If metafile.Document Is Nothing Then
            metafile.Document = ownerPage.Document
        End If

        Dim pdfMetafile As New PDFMetafile(metafile)
        pdfMetafile.Left = left
        pdfMetafile.Top = top
        pdfMetafile.DisplayWidth = width
        pdfMetafile.DisplayHeight = height
        SaveGraphics(pdfMetafile)
    End Sub

    Public Sub DrawMetafile(ByVal metafile As PDFMetafile, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single)
        If metafile.Document Is Nothing Then
            metafile.Document = ownerPage.Document
        End If

        Dim pdfMetafile As New PDFMetafile(metafile)
        pdfMetafile.Left = left
        pdfMetafile.Top = top
        pdfMetafile.DisplayWidth = width
        pdfMetafile.DisplayHeight = height
        pdfMetafile.Orientation = orientation
        SaveGraphics(pdfMetafile)
    End Sub

    Public Sub DrawMetafile(ByVal metafile As PDFMetafile, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal orientation As Single, ByVal keepAspectRatio As KeepAspectRatio)
        If metafile.Document Is Nothing Then
            metafile.Document = ownerPage.Document
        End If

        ' The ratio is the source's width over its height. KeepWidth derives the height,
        ' KeepHeight derives the width, and KeepBoth fits the result inside the box. A 400 by 200
        ' metafile in a 300 by 100 box gives a height of 150 from the width; that is too tall, so
        ' the result becomes 200 by 100. Any other mode keeps the given size.
        Dim ratio As Single = metafile.Width / metafile.Height
        Dim newWidth As Single = width
        Dim newHeight As Single = height

        If keepAspectRatio = KeepAspectRatio.KeepWidth Then newHeight = width / ratio
        If keepAspectRatio = KeepAspectRatio.KeepHeight Then newWidth = height * ratio

        If keepAspectRatio = KeepAspectRatio.KeepBoth Then
            newHeight = width / ratio

            If newHeight > height Then
                newWidth = height * ratio
                newHeight = height
            End If
        End If

        Dim pdfMetafile As New PDFMetafile(metafile)
        pdfMetafile.Left = left
        pdfMetafile.Top = top
        pdfMetafile.DisplayWidth = newWidth
        pdfMetafile.DisplayHeight = newHeight
        pdfMetafile.Orientation = orientation
        SaveGraphics(pdfMetafile)
    End Sub


#End Region

End Class
End Namespace
