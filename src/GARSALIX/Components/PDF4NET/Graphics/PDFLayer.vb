#Region "Imports"

Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Runtime.InteropServices

#End Region

Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' The class is exposed to COM, so its public members (Canvas, Visible and Name) are part of
    ''' that interface as well as the .NET one.
    ''' </summary>
    <ComVisible(True)> _
    Public Class PDFLayer
        Inherits PDFObject
#Region "Fields"
        ''' <summary>
        ''' Canvas object
        ''' </summary>
        Protected _canvas As PDFCanvas

        ''' <summary>
        ''' Properties of the layer (visibility, name).
        ''' </summary>
        Dim _objProperties As pdf4net_symbol00005.pdf4net_symbol000021
    #End Region

#Region "Constructor"
        ''' <summary>
        ''' Layers are only created inside the library. Each layer owns one canvas tied to the given
        ''' page, and the properties object gets a back reference to this layer.
        ''' </summary>
        Friend Sub New(ByVal page As PDFPage)

            MyBase.New()
            _canvas = New PDFCanvas(page)
            _canvas.LayerCanvas = True
            _canvas.CurrentLayer = Me

            ' Visible and Name are stored in this properties object, not in fields of the layer.
            ' They reach the file only when this object is numbered and saved at the end of each
            ' pass below.
            _objProperties = New pdf4net_symbol00005.pdf4net_symbol000021(Me)

        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Gets canvas of layer.
        ''' </summary>
        Public ReadOnly Property Canvas() As PDFCanvas
            Get
                ' This returns the layer's own canvas each time, so drawing done through it goes
                ' straight into this layer.
                Return _canvas
            End Get
        End Property
        ''' <summary>
        ''' Internal function that returns the specific properties of the layer.
        ''' </summary>
        Friend Function ContentGroup() As pdf4net_symbol00005.pdf4net_symbol000021
            Return _objProperties
        End Function

        ''' <summary>
        ''' Gets or sets if layer is visible
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                ' Visibility is read from the properties object, so it reflects whatever state
                ' that object will write when saved.
                Return _objProperties.Visible
            End Get
            Set(ByVal value As Boolean)
                _objProperties.Visible = value
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets name of the layer
        ''' </summary>
        Public Property Name() As String
            Get
                Return _objProperties.Name
            End Get
            Set(ByVal value As String)
                ' The setter uses the String overload while the getter uses pdf4net_symbol00002.
                ' Overload choice here depends on the argument type, so changing the type of value
                ' changes which member is called.
                _objProperties.Name = value
            End Set
        End Property

#End Region

#Region "Object management functions :  in case of resources this functions are overriden"

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

            'We will process sublayers now
            Dim i As Integer
            ' This walks sub-layers depth first before this layer's own resources. Resources of
            ' nested layers therefore get their first-page mark before those of the parent layer.
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).AssignObjectToFirstPage(firstPageID)
            Next

            'We will search now the collection of fonts and acroforms used on the page
            For Each itm As DictionaryEntry In _canvas.Fonts

                'Cast the item to font object 
                Dim font As PDFFontResource = TryCast(itm.Value, PDFFontResource)
                ' The fonts are the values of the dictionary entries; the keys are not used here.
                font.AssignObjectToFirstPage(firstPageID)

            Next
            For j As Integer = 0 To _canvas.Images.Count - 1
                Dim acroForm As PDFImageData = TryCast(_canvas.Images(j), PDFImageData)
                acroForm.AssignObjectToFirstPage(firstPageID)
            Next

            'Soft masks
            For s As Integer = 0 To _canvas.Patterns.Count - 1
                Dim soft As PDFCustomBrush = CType(_canvas.Patterns(s), PDFCustomBrush)
                ' The brush is not marked itself. The mark goes on the object it returns, which is
                ' the same object the save and numbering passes use for soft masks.
                soft.Pattern.AssignObjectToFirstPage(firstPageID)
            Next

            'Now we can process shadings
            For sh As Integer = 0 To _canvas.Shadings.Count - 1
                Dim shading As PDFObject = CType(_canvas.Shadings(sh), PDFObject)
                shading.AssignObjectToFirstPage(firstPageID)
            Next
            'Color spaces
            For j As Integer = 0 To _canvas.ColorSpaces.Count - 1
                Dim colorSpace As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace = CType(_canvas.ColorSpaces(j), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)

                'Check if color space is imported
                Dim imported As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace = TryCast(colorSpace, GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace)

                ' Is and = have equal precedence and evaluate left to right, so this reads as
                ' (imported Is Nothing) = False, meaning an imported separation color space.
                If (imported Is Nothing = False) Then

                    'Assign object
                    imported.ImportedObject.AssignObjectToFirstPage(firstPageID)

                Else

                    'Assign object
                    colorSpace.AssignObjectToFirstPage(firstPageID)

                End If
            Next

            'Resource management
            _objProperties.AssignObjectToFirstPage(firstPageID)

        End Sub

        ''' <summary>
        ''' This is the essence of the object management. Tiny bit change here can breake system
        ''' </summary>
        Friend Overloads Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal mode As PDFSaveMode)

            'We will process sublayers now
            Dim i As Integer
            ' saveSessionID is passed by value, so every call in this method receives the same number from
            ' the caller. Only pdfObjectID is ByRef and carries changes back. It threads
            ' through the sub-layers first, then the fonts, acro forms, soft masks, shadings and
            ' color spaces in that order, and finally the properties object. Reordering these
            ' loops changes the offset each later call sees.
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode, mode)
            Next

            'We will search now the collection of fonts and acroforms used on the page
            For Each itm As DictionaryEntry In _canvas.Fonts

                'Cast the item to font object 
                Dim font As PDFFontResource = CType(itm.Value, PDFFontResource)

                'Check if font fas already been saved and if not
                If CType(font, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    ' The mode check above keeps a font that several layers share from being
                    ' numbered again in the same pass.
                    font.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                End If

            Next
            For j As Integer = 0 To _canvas.Images.Count - 1
                Dim acroForm As PDFImageData = TryCast(_canvas.Images(j), PDFImageData)
                'Check if acro form has already been saved and if not
                If CType(acroForm, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    acroForm.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                End If
            Next
            'Soft masks
            For s As Integer = 0 To _canvas.Patterns.Count - 1
                Dim soft As PDFCustomBrush = CType(_canvas.Patterns(s), PDFCustomBrush)
                'Check if soft mask has already been saved and if not
                If CType(soft.Pattern, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    ' The saved check is made on the soft mask object returned by the brush, not
                    ' on the brush, because that object is the one that is numbered.
                    soft.Pattern.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                End If
            Next
            'Now we can process shadings
            For sh As Integer = 0 To _canvas.Shadings.Count - 1
                Dim shading As PDFObject = CType(_canvas.Shadings(sh), PDFObject)
                'Check if shading has already been saved and if not
                If CType(shading, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    shading.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                End If
            Next
            'Color spaces
            For j As Integer = 0 To _canvas.ColorSpaces.Count - 1
                Dim colorSpace As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace = CType(_canvas.ColorSpaces(j), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)

                'Check if color space is imported
                Dim imported As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace = TryCast(colorSpace, GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace)

                If (imported Is Nothing = False) Then

                    'Check if color space fas already been saved and if not
                    If CType(imported, PDFBaseObject).MatchesSaveMode(mode) = True Then

                        ' The saved check is made on the wrapper, but the inner object is what
                        ' gets the number. Code that looks at the wrapper's state to decide on
                        ' saving relies on the two staying in step.
                        imported.ImportedObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If

                Else

                    'Check if color space fas already been saved and if not
                    If CType(colorSpace, PDFBaseObject).MatchesSaveMode(mode) = True Then

                        colorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                    End If

                End If
            Next

            'Resource management
            _objProperties.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

        End Sub
#End Region

#Region "Imports object ResourceManagement"
        'Marks all the imported in first page object to be represented in page annotations
        Protected Friend Sub AssignImportedResourceObjectsToFirstPage(ByVal firstPageID As Integer)

            'We will process sublayers now
            Dim i As Integer
            ' Sub-layers are handled first, as in the other passes. Each layer marks only the
            ' imported content held by its own canvas.
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).AssignImportedResourceObjectsToFirstPage(firstPageID)
            Next

            'Imported resources
            i = 0
            ' Unlike the For loops, Do While reads Count again on every iteration, so entries
            ' added to the list during the loop are still visited.
            Do While i < Me._canvas.ImportedLayers.Count

                Dim imp As PDFImportedContentLayer = CType(Me._canvas.ImportedLayers(i), PDFImportedContentLayer)

                ' Each entry holds an imported content whose resources are grouped by kind: fonts,
                ' shadings, color spaces, annotations, group XObjects, image XObjects and other
                ' XObjects. A kind with no list is Nothing and is skipped.
                Dim ip As PDFImportedContent = imp.Layer

                'Fonts
                If (ip.Resources.FontsReferences Is Nothing = False) Then

                    ' Unlike the numbering and save passes, this pass has no mode check. Every
                    ' imported object is marked with firstPageID, even one already marked through
                    ' another layer.
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.FontsReferences.Count - 1

                        info = CType(ip.Resources.FontsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        o.AssignObjectToFirstPage(firstPageID)
                    Next

                End If

                'Shadings
                If (ip.Resources.XObjectsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.XObjectsReferences.Count - 1

                        info = CType(ip.Resources.XObjectsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        o.AssignObjectToFirstPage(firstPageID)
                    Next

                End If

                'Color spaces
                If (ip.Resources.GraphicsStatesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.GraphicsStatesReferences.Count - 1
                        info = CType(ip.Resources.GraphicsStatesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)


                        o.AssignObjectToFirstPage(firstPageID)

                    Next

                End If

                'Annotations
                If (ip.Resources.ColorSpacesReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ColorSpacesReferences.Count - 1

                        info = CType(ip.Resources.ColorSpacesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        ' Imported annotations are marked here together with the page resources,
                        ' so they follow the same first-page assignment as fonts and XObjects.
                        o.AssignObjectToFirstPage(firstPageID)

                    Next

                End If

                'Group XObject
                If (ip.Resources.PatternsReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PatternsReferences.Count - 1

                        info = CType(ip.Resources.PatternsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        o.AssignObjectToFirstPage(firstPageID)

                    Next
                End If

                'Image XObject
                If (ip.Resources.ShadingsReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ShadingsReferences.Count - 1

                        info = CType(ip.Resources.ShadingsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        o.AssignObjectToFirstPage(firstPageID)

                    Next

                End If

                'Unknown XObjects
                If (ip.Resources.PropertiesReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PropertiesReferences.Count - 1

                        info = CType(ip.Resources.PropertiesReferences(j), PDFImportedReference)
                        ' Objects of unrecognized XObject kinds are kept as plain imported objects
                        ' and are marked without a cast.
                        Dim o As PDFImportedObject = info.ReferedObject

                        o.AssignObjectToFirstPage(firstPageID)

                    Next

                End If


                i += 1
            Loop


        End Sub
#End Region

#Region "Save functions : in case of Resource manager classes are overriden"

        ''' <summary>
        ''' This writes the layer's own resources: sub-layers first, then fonts, acro forms, soft
        ''' masks, shadings, color spaces, and the properties object last. Imported content is
        ''' written separately by SaveObjectAndResources.
        ''' </summary>
        Friend Overloads Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal stream As System.IO.Stream, ByVal mode As PDFSaveMode)

            'Check if layer has alrady been saved
            If IsSaved(doc.GetSaveSessionID()) Then
                ' Once the layer counts as saved for this document state, the whole subtree is
                ' skipped, including its sub-layers and the properties object. A layer reached
                ' twice is written only once.
                Return
            End If

            'We will process sublayers now
            Dim i As Integer
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).SaveObject(doc, stream, mode)
            Next


            'We will search now the collection of fonts and acroforms used on the page
            For Each itm As DictionaryEntry In _canvas.Fonts

                'Cast the item to font object 
                Dim font As PDFFontResource = TryCast(itm.Value, PDFFontResource)

                'Check if font fas already been saved and if not
                If CType(font, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    ' The same mode check as in AssignObjectID decides what is written. An object
                    ' numbered in that pass is therefore also written in this one, as long as the
                    ' mode is the same.
                    font.SaveObject(doc, stream)

                End If

            Next
            For j As Integer = 0 To _canvas.Images.Count - 1
                Dim acroForm As PDFImageData = TryCast(_canvas.Images(j), PDFImageData)

                'Check if acro form has already been saved and if not
                If CType(acroForm, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    acroForm.SaveObject(doc, stream)

                End If
            Next
            'Soft masks
            For s As Integer = 0 To _canvas.Patterns.Count - 1
                Dim soft As PDFCustomBrush = CType(_canvas.Patterns(s), PDFCustomBrush)

                'Check if soft mask has already been saved and if not
                If CType(soft.Pattern, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    ' The object written is the one returned by the brush, which is the same
                    ' object that was numbered.
                    soft.Pattern.SaveObject(doc, stream)

                End If
            Next
            'Now we can process shadings
            For sh As Integer = 0 To _canvas.Shadings.Count - 1
                Dim shading As PDFObject = CType(_canvas.Shadings(sh), PDFObject)

                'Check if shading has already been saved and if not
                If CType(shading, PDFBaseObject).MatchesSaveMode(mode) = True Then

                    shading.SaveObject(doc, stream)

                End If
            Next
            'Color spaces
            For j As Integer = 0 To _canvas.ColorSpaces.Count - 1
                Dim colorSpace As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace = CType(_canvas.ColorSpaces(j), GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFColorSpace)

                'Check if color space is imported
                Dim imported As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace = TryCast(colorSpace, GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace)

                If (imported Is Nothing = False) Then

                    'Check if color space fas already been saved and if not
                    If CType(imported, PDFBaseObject).MatchesSaveMode(mode) = True Then

                        ' Only the inner object of an imported separation color space is written,
                        ' while the saved check looks at the wrapper.
                        imported.ImportedObject.SaveObject(doc, stream)

                    End If

                Else

                    'Check if color space fas already been saved and if not
                    If CType(colorSpace, PDFBaseObject).MatchesSaveMode(mode) = True Then

                        colorSpace.SaveObject(doc, stream)

                    End If

                End If
            Next

            'We will save resources now
            _objProperties.SaveObject(doc, stream)

        End Sub

        ''' <summary>
        ''' This is the essence of the object management. Tiny bit change here can breake system
        ''' </summary>
        Friend Overloads Sub SaveObjectAndResources(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal stream As System.IO.Stream, ByVal mode As PDFSaveMode)

            'We will process sublayers now
            Dim i As Integer
            ' This method has no IsSaved check of its own. Repeat calls depend on the per-object
            ' mode checks below to avoid writing anything twice.
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).SaveObjectAndResources(doc, stream, mode)
            Next

            'Imported resources
            i = 0
            ' Count is read again on each iteration, as in
            ' AssignImportedResourceObjectsToFirstPage.
            Do While i < Me._canvas.ImportedLayers.Count

                Dim imp As PDFImportedContentLayer = CType(Me._canvas.ImportedLayers(i), PDFImportedContentLayer)

                ' The categories below follow the same order as in
                ' AssignImportedContentResourceManager, which numbers the same objects before they
                ' are written here.
                Dim ip As PDFImportedContent = imp.Layer

                'Fonts
                If (ip.Resources.FontsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.FontsReferences.Count - 1

                        info = CType(ip.Resources.FontsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        ' A font used by several imported contents or layers passes this check
                        ' only while it still needs to be written in this mode.
                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) = True Then

                            o.SaveObject(doc, stream)
                        End If
                    Next

                End If
                'Shadings
                If (ip.Resources.XObjectsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.XObjectsReferences.Count - 1

                        info = CType(ip.Resources.XObjectsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        ' Shadings are checked directly, not through a PDFBaseObject cast as the
                        ' other categories are.
                        If o.MatchesSaveMode(mode) = True Then

                            o.SaveObject(doc, stream)

                        End If
                    Next

                End If

                'Color spaces
                If (ip.Resources.GraphicsStatesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.GraphicsStatesReferences.Count - 1
                        info = CType(ip.Resources.GraphicsStatesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)


                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) = True Then

                            o.SaveObject(doc, stream)

                        End If
                    Next

                End If

                'Annotations
                If (ip.Resources.ColorSpacesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ColorSpacesReferences.Count - 1

                        info = CType(ip.Resources.ColorSpacesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.SaveObject(doc, stream)

                        End If
                    Next
                End If

                'Group XObject
                If (ip.Resources.PatternsReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PatternsReferences.Count - 1

                        info = CType(ip.Resources.PatternsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.SaveObject(doc, stream)

                        End If
                    Next

                End If

                'Image XObject
                If (ip.Resources.ShadingsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ShadingsReferences.Count - 1

                        info = CType(ip.Resources.ShadingsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.SaveObject(doc, stream)

                        End If
                    Next

                End If

                'Unknown XObjects
                If (ip.Resources.PropertiesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PropertiesReferences.Count - 1

                        info = CType(ip.Resources.PropertiesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = info.ReferedObject
                        ' Unrecognized XObjects are written as plain imported objects, using the
                        ' same mode check as the typed categories.
                        If o.MatchesSaveMode(mode) = True Then

                            o.SaveObject(doc, stream)

                        End If
                    Next
                End If
                i += 1
            Loop

        End Sub
#End Region

#Region "Imports object ResourceManagement"

        ''' <summary>
        ''' This is the essence of the object management. Tiny bit change here can breake system
        ''' </summary>
        Friend Overloads Sub AssignImportedContentResourceManager(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal mode As PDFSaveMode)

            'We will process sublayers now
            Dim i As Integer
            ' This numbers the imported content resources that SaveObjectAndResources writes. It
            ' walks the same sub-layer order and the same category order, and it uses the same
            ' mode checks.
            For i = 0 To Me._canvas.Layers.Count - 1
                _canvas.Layers(i).AssignImportedContentResourceManager(saveSessionID, pdfObjectID, assignMode, mode)
            Next

            'Imported resources
            i = 0
            ' Count is read again on each iteration, so imported content added while numbering is
            ' still handled.
            Do While i < Me._canvas.ImportedLayers.Count

                Dim imp As PDFImportedContentLayer = CType(Me._canvas.ImportedLayers(i), PDFImportedContentLayer)

                Dim ip As PDFImportedContent = imp.Layer

                'Fonts
                If (ip.Resources.FontsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.FontsReferences.Count - 1

                        info = CType(ip.Resources.FontsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) = True Then

                            ' The parentheses make saveSessionID an expression. If the callee's parameter
                            ' is ByRef, any change it makes is not passed back here.
                            ' pdfObjectID is passed bare, so its updates do flow to later
                            ' calls.
                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)
                        End If
                    Next

                End If
                'Shadings
                If (ip.Resources.XObjectsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.XObjectsReferences.Count - 1

                        info = CType(ip.Resources.XObjectsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        ' Shadings are checked without the PDFBaseObject cast, as in
                        ' SaveObjectAndResources.
                        If o.MatchesSaveMode(mode) = True Then

                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)

                        End If
                    Next

                End If

                'Color spaces
                If (ip.Resources.GraphicsStatesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.GraphicsStatesReferences.Count - 1
                        info = CType(ip.Resources.GraphicsStatesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)


                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) = True Then

                            ' saveSessionID is passed without parentheses here. It is still ByVal in this
                            ' method, so the caller's variable is unaffected either way.
                            o.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                        End If
                    Next

                End If

                'Annotations
                If (ip.Resources.ColorSpacesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ColorSpacesReferences.Count - 1

                        info = CType(ip.Resources.ColorSpacesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)

                        End If
                    Next
                End If

                'Group XObject
                If (ip.Resources.PatternsReferences Is Nothing = False) Then
                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PatternsReferences.Count - 1

                        info = CType(ip.Resources.PatternsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)

                        End If
                    Next

                End If

                'Image XObject
                If (ip.Resources.ShadingsReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.ShadingsReferences.Count - 1

                        info = CType(ip.Resources.ShadingsReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = CType(info.ReferedObject, PDFImportedObject)

                        If CType(o, PDFBaseObject).MatchesSaveMode(mode) Then

                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)

                        End If
                    Next

                End If

                'Unknown XObjects
                If (ip.Resources.PropertiesReferences Is Nothing = False) Then

                    Dim j As Integer
                    Dim info As PDFImportedReference = Nothing
                    For j = 0 To ip.Resources.PropertiesReferences.Count - 1

                        info = CType(ip.Resources.PropertiesReferences(j), PDFImportedReference)
                        Dim o As PDFImportedObject = info.ReferedObject
                        ' Only unrecognized XObjects that still need numbering in this mode get an
                        ' ID, which matches the check used when they are written.
                        If o.MatchesSaveMode(mode) = True Then

                            o.AssignObjectID((saveSessionID), pdfObjectID, assignMode)

                        End If
                    Next
                End If
                i += 1
            Loop


        End Sub

#End Region
    End Class
End Namespace
