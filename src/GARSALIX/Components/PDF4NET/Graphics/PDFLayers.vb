' Keeps an ordered list of PDFLayer objects for one PDFPage and walks that list, together with
' every layer's own nested PDFLayers under layer.Canvas.Layers, when page content is written to a
' stream. Layers enter only through Insert (Add appends through it), which builds a PDFLayer from
' the page held at that moment. The writing members come in pairs: one passes a running offset by
' reference to each object it writes, the other takes only the stream. Within each layer they
' handle that layer's own objects and recurse depth-first into its nested layers. The class is
' also its own IEnumerator through one shared cursor, while GetEnumerator returns a separate
' enumerator over the list.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Graphics.Patterns
Imports GARSALIX.Components.PDF4NET.Graphics.Shadings
Imports GARSALIX.Components.PDF4NET.PDFFile
Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' The PDFLayers class contains PDFLayer objects.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFLayers
        Inherits PDFObject
        Implements IEnumerator, IEnumerable
        ''' <summary>
        ''' Page handed to every layer built by Insert; WriteImportedContentsReferences also reads
        ''' its Document. It is set only by the constructor and the Page setter.
        ''' </summary>
        Private m_page As PDFPage
        ''' <summary>
        ''' Stores the page as given, without a null check, so a Nothing page reaches every layer
        ''' created afterwards.
        ''' </summary>
        Friend Sub New(ByVal page As PDFPage)

            Me.m_page = page
        End Sub
        ''' <summary>
        ''' Replacing the page affects only layers inserted later and the document used by
        ''' WriteImportedContentsReferences. Layers built earlier received the old page at
        ''' construction, and this setter does not touch them.
        ''' </summary>
        Friend Property Page() As PDFPage
            Get
                Return m_page
            End Get
            Set(ByVal value As PDFPage)
                m_page = value
            End Set
        End Property
        ''' <summary>
        ''' Holds only PDFLayer instances, because Insert is the only member that adds to it. The
        ''' list order is the order in which every writer below visits the layers.
        ''' </summary>
        Private m_layers As New ArrayList()
        Public ReadOnly Property Count() As Integer
            Get
                Return m_layers.Count
            End Get
        End Property
        ''' <summary>
        ''' Read-only indexer; layers can be replaced only by removing and inserting.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As PDFLayer
            Get
                ' Checks the range here so the exception names "index" and carries a
                ' layer-specific message instead of the one ArrayList would raise. With three
                ' layers, index 3 or -1 throws, while 0 through 2 return a layer.
                If index < 0 OrElse index >= m_layers.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, _
                        "The index for the layer you are trying to access is out of range.")
                End If

                Return DirectCast(m_layers(index), PDFLayer)
            End Get
        End Property

#Region "IEnumerator Members"
        ''' <summary>
        ''' Cursor for the IEnumerator members only; -1 means before the first layer. It is one
        ''' field per collection, so every caller that drives this object directly as an IEnumerator
        ''' moves the same position.
        ''' </summary>
        Private iterator As Integer = -1
        ''' <summary>
        ''' Does not check the cursor, so reading Current before the first MoveNext (cursor -1) or
        ''' after MoveNext has returned False goes outside the list, and ArrayList throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return m_layers(iterator)
            End Get
        End Property

        ''' <summary>
        ''' Advances first and then tests. With two layers, successive calls move the cursor to 0, 1
        ''' and 2 and return True, True, False. Further calls keep raising the cursor and keep
        ''' returning False until Reset puts it back to -1.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            iterator += 1
            If iterator >= Me.m_layers.Count Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Only way to rewind the shared cursor; GetEnumerator does not call it.
        ''' </summary>
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            iterator = -1
        End Sub

#End Region

#Region "IEnumerable Members"

        ''' <summary>
        ''' Returns a new enumerator over the layer list, so every For Each starts from the first
        ''' layer and has its own position. The cursor in iterator is used only when this
        ''' collection is driven directly as an IEnumerator.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' The ArrayList enumerator throws InvalidOperationException on its next MoveNext if
            ' Insert, Remove or RemoveAt changes the list during a For Each.
            Return m_layers.GetEnumerator()
        End Function

#End Region
        ''' <summary>
        ''' Appends by inserting at the current Count. With two layers, the new layer goes to index
        ''' 2 and becomes the last one visited by every writer.
        ''' </summary>
        Public Function Add(ByVal name As String) As PDFLayer

            Return Me.Insert(m_layers.Count, name)
        End Function
        ''' <summary>
        ''' Index must lie between 0 and Count inclusive. Otherwise ArrayList.Insert throws after
        ''' the PDFLayer has been built, and that layer is dropped. The name is not checked, so
        ''' Nothing, empty and duplicate names are all accepted.
        ''' </summary>
        Public Function Insert(ByVal index As Integer, ByVal name As String) As PDFLayer
            ' The new layer gets whatever page m_page holds now.
            Dim layer As New PDFLayer(m_page)
            layer.Name = name
            m_layers.Insert(index, layer)
            Return layer
        End Function
        ''' <summary>
        ''' ArrayList.Remove does nothing when the item is absent, so the IndexOf test is what
        ''' supplies the Boolean result. Matching uses Equals, and only the first match is removed.
        ''' A Nothing or foreign layer returns False.
        ''' </summary>
        Public Function Remove(ByVal layer As PDFLayer) As Boolean

            If m_layers.IndexOf(layer) <> -1 Then
                m_layers.Remove(layer)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' No range check of its own; an index outside 0 to Count-1 makes ArrayList throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer)
            m_layers.RemoveAt(index)
        End Sub
        ''' <summary>
        ''' Returns the position of the first layer equal to the argument, or -1 when it is absent.
        ''' </summary>
        Friend Function IndexOf(ByVal layer As PDFLayer) As Integer

            Return Me.m_layers.IndexOf(layer)
        End Function
        ' Members of another version's layer model (imported canvas objects, link, annotation and template histories, preview content): nothing calls them, so they stay out of the build.
#If False Then
        Friend ReadOnly Property ContentCanvasObjectsCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += (DirectCast(layer.Canvas, PDFBasicCanvas)).ContentCanvasObjectsCount
                    count += layer.Canvas.Layers.ContentCanvasObjectsCount
                Next

                Return count
            End Get
        End Property
        Friend ReadOnly Property CanvasObjectsCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += DirectCast(layer.Canvas, PDFBasicCanvas).CanvasObjectsCount
                    count += layer.Canvas.Layers.CanvasObjectsCount
                Next
                Return count
            End Get
        End Property
        Friend ReadOnly Property VisualCanvasObjectsCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += (DirectCast(layer.Canvas, PDFBasicCanvas)).VisualCanvasObjectsCount
                    count += layer.Canvas.Layers.VisualCanvasObjectsCount
                Next

                Return count

            End Get
        End Property
        Friend ReadOnly Property LinkCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += (DirectCast(layer.Canvas, PDFBasicCanvas)).LinkCount
                    count += layer.Canvas.Layers.LinkCount
                Next

                Return count

            End Get
        End Property

        Friend ReadOnly Property ContentLinkCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += (DirectCast(layer.Canvas, PDFBasicCanvas)).ContentLinks.Count
                    count += layer.Canvas.Layers.ContentLinkCount
                Next

                Return count

            End Get
        End Property

#End If
        ''' <summary>
        ''' Counts color spaces across the whole layer tree by adding, for each layer, its own
        ''' canvas's ColorSpaces.Count and the recursive total of its nested layers. Example: layer
        ''' A holds 2 color spaces and its nested layers hold 1, and layer B holds 0 with no nested
        ''' layers, so the result is 2 + 1 + 0 + 0 = 3. An empty collection returns 0, which ends
        ''' the recursion.
        ''' </summary>
        Friend ReadOnly Property ColorSpacesCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    ' DirectCast throws InvalidCastException if a layer's Canvas is not a
                    ' PDFBasicCanvas; the same cast appears in the pattern, image and color-space
                    ' writers below.
                    count += (DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces.Count
                    count += layer.Canvas.Layers.ColorSpacesCount
                Next

                Return count

            End Get
        End Property

        ' Members of another version's layer model (imported canvas objects, link, annotation and template histories, preview content): nothing calls them, so they stay out of the build.
#If False Then
        Friend ReadOnly Property LayerCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += layer.Canvas.Layers.Count
                    count += layer.Canvas.Layers.LayerCount

                Next

                Return count

            End Get
        End Property

        Friend ReadOnly Property ContentsCount() As Integer
            Get
                Dim count As Integer = 0
                Dim i As Integer
                For i = 0 To Me.m_layers.Count - 1
                    Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                    count += layer.Canvas.Contents.Count
                    count += layer.Canvas.Layers.ContentsCount
                Next

                Return count

            End Get
        End Property
        Friend Function ContentsReferences(ByVal contentOrder As Integer) As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                If contentOrder = 0 AndAlso Not layer.Visible Then
                    buffer.AppendFormat("{0} 0 R ", layer.LayerDictionaryObject.Number)
                End If
                If contentOrder = 1 AndAlso layer.Visible Then
                    buffer.AppendFormat("{0} 0 R ", layer.LayerDictionaryObject.Number)
                End If
                If contentOrder = 2 Then
                    buffer.AppendFormat("{0} 0 R ", layer.LayerDictionaryObject.Number)
                End If
                buffer.Append(layer.Canvas.Layers.ContentsReferences(contentOrder))
            Next

            Return buffer.ToString()
        End Function
        Friend Function Previous() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.Previous())
                buffer.Append(layer.Canvas.Layers.Previous())
                buffer.Append(layer.Canvas.PreviousRotation())
            Next

            Return buffer.ToString()
        End Function
        Friend Function History() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.History())
                buffer.Append(layer.Canvas.Layers.History())

            Next
            Return buffer.ToString()
        End Function
        Friend Function PreviousHistory() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.PreviousHistory())
                buffer.Append(layer.Canvas.Layers.PreviousHistory())

            Next
            Return buffer.ToString()
        End Function
        Friend Function LinksReferences() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.LinksReferences())
                buffer.Append(layer.Canvas.Layers.LinksReferences())


            Next
            Return buffer.ToString()
        End Function
        Friend Function ContentLinksReferences() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.ContentLinksReferences())
                buffer.Append(layer.Canvas.Layers.ContentLinksReferences())


            Next
            Return buffer.ToString()
        End Function
        Friend Function PreviousLinksReferences() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.PreviousLinksReferences())
                buffer.Append(layer.Canvas.Layers.PreviousLinksReferences())
            Next
            Return buffer.ToString()
        End Function
        Friend Function AnnotationsReferences() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.AnnotationsReferences())
                buffer.Append(layer.Canvas.Layers.AnnotationsReferences())
            Next
            Return buffer.ToString()
        End Function
        Friend Function PreviousAnnotationsReferences() As String

            Dim buffer As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                buffer.Append(layer.Canvas.PreviousAnnotationsReferences())
                buffer.Append(layer.Canvas.Layers.PreviousAnnotationsReferences())
            Next
            Return buffer.ToString()
        End Function

        Friend Function TemplatesReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().XObjects Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().XObjects.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().XObjects(i1), CosXReference)
                            Dim obj As PDFXObject = DirectCast(referencedObj.GetBaseDefinition(), PDFXObject)
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.TemplatesReferences())
            Next

            Return xobjects.ToString()
        End Function

        Friend Function PatternsReferences() As String

            Dim patterns As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().Patterns Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().Patterns.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().Patterns(i1), CosXReference)
                            Dim pat As PDFPattern = DirectCast(referencedObj.GetBaseDefinition(), PDFPattern)
                            patterns.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, pat.Number)
                        Next

                    End If
                Next

                patterns.Append(layer.Canvas.Layers.PatternsReferences())
            Next

            Return patterns.ToString()
        End Function

        Friend Function ColorSpacesReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().ColorSpaces Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().ColorSpaces.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().ColorSpaces(i1), CosXReference)
                            Dim obj As PDFImportedColorSpace = DirectCast(referencedObj.GetBaseDefinition(), PDFImportedColorSpace)
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.ColorSpacesReferences())
            Next

            Return xobjects.ToString()
        End Function
        Friend Function ExtGStatesReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().ExtGStates Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().ExtGStates.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().ExtGStates(i1), CosXReference)
                            Dim obj As PDFExtGState = DirectCast(referencedObj.GetBaseDefinition(), PDFExtGState)
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.ExtGStatesReferences())
            Next

            Return xobjects.ToString()
        End Function
        Friend Function FontsReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().Fonts Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().Fonts.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().Fonts(i1), CosXReference)
                            Dim obj As PDFImportedFont = DirectCast(referencedObj.GetBaseDefinition(), PDFImportedFont)
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.FontsReferences())
            Next

            Return xobjects.ToString()
        End Function
        Friend Function PropertiesReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().Properties Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().Properties.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().Properties(i1), CosXReference)
                            Dim obj As PDFImportedProperty = DirectCast(referencedObj.GetBaseDefinition(), PDFImportedProperty)
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.PropertiesReferences())
            Next

            Return xobjects.ToString()
        End Function

        Friend Function ImportedObjectsReferences() As String

            Dim xobjects As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To layer.Canvas.Contents.Count - 1
                    Dim graphicObj As GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject = DirectCast(layer.Canvas.Contents(j), GARSALIX.Components.PDF4NET.Graphics.Objects.PDFImportedCanvasObject)

                    Dim pdfImportedObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedContent = graphicObj.ImportedContent

                    If Not pdfImportedObject.GetDefinition().ImportedObjects Is Nothing Then

                        Dim i1 As Integer
                        For i1 = 0 To pdfImportedObject.GetDefinition().ImportedObjects.Count - 1
                            Dim referencedObj As CosXReference = DirectCast(pdfImportedObject.GetDefinition().ImportedObjects(i1), CosXReference)
                            Dim obj As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject = referencedObj.GetBaseDefinition()
                            xobjects.AppendFormat("{0} {1} 0 R" & vbLf, referencedObj.Number, obj.Number)
                        Next

                    End If
                Next
                xobjects.Append(layer.Canvas.Layers.ImportedObjectsReferences())
            Next

            Return xobjects.ToString()
        End Function
#End If
        ''' <summary>
        ''' Offset-carrying pass over the form contents of every canvas in the tree. offset is
        ''' ByRef, so any change one call makes to it is seen by the next form content, by the
        ''' nested layers and finally by the caller. Within a layer, its own form contents come
        ''' first and its nested layers follow.
        ''' </summary>
        Friend Sub WriteImportedContentsReferences(ByVal stream As Stream, ByRef offset As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                ' Skips the inner loop for canvases without form contents; the recursion below
                ' still runs for those layers.
                If layer.Canvas.FormContents.Count > 0 Then

                    Dim j As Integer
                    For j = 0 To layer.Canvas.FormContents.Count - 1
                        Dim canvasObject As PDFFormContent = DirectCast(layer.Canvas.FormContents(j), PDFFormContent)
                        ' The source document comes from this collection's page, not from the
                        ' layer's canvas. It is attached just before the call and removed right
                        ' after, so it is set only while this content is written.
                        canvasObject.ImportedContent.SourceDocument = Me.m_page.Document
                        canvasObject.ImportedContent.pdf4net_symbol00003(stream, offset)
                        canvasObject.ImportedContent.SourceDocument = Nothing
                    Next
                End If
                ' Recursion happens after the layer's own form contents, so objects come out
                ' depth-first in list order.
                layer.Canvas.Layers.WriteImportedContentsReferences(stream, offset)
            Next
        End Sub

        ''' <summary>
        ''' Stream-only counterpart that visits the same form contents in the same order as the
        ''' offset overload. It does not attach a source document before calling
        ''' pdf4net_symbol00004.
        ''' </summary>
        Friend Sub WriteImportedContentsReferences(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                If layer.Canvas.FormContents.Count > 0 Then

                    Dim j As Integer
                    For j = 0 To layer.Canvas.FormContents.Count - 1
                        Dim canvasObject As PDFFormContent = DirectCast(layer.Canvas.FormContents(j), PDFFormContent)
                        canvasObject.ImportedContent.pdf4net_symbol00004(stream)
                    Next
                End If
                layer.Canvas.Layers.WriteImportedContentsReferences(stream)
            Next

        End Sub
        ''' <summary>
        ''' For each layer, it saves the canvas, then handles the nested layers, then writes the
        ''' canvas's resource references. A layer's nested canvases are therefore written between
        ''' its own canvas and its own resources, and the shared offset passes through all three
        ''' steps.
        ''' </summary>
        Friend Sub WriteCanvasReferences(ByVal stream As Stream, ByRef offset As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.SaveCanvas(stream, offset)
                layer.Canvas.Layers.WriteCanvasReferences(stream, offset)
                layer.Canvas.WriteResourceReferences(stream, offset)
            Next
        End Sub
        ''' <summary>
        ''' Visits the same layers in the same list order, but the steps within a layer differ from
        ''' the offset overload. It writes the resource references first, then the nested layers,
        ''' and the canvas's SaveContentXRef last.
        ''' </summary>
        Friend Sub WriteCanvasReferences(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.WriteResourceReferences(stream)
                layer.Canvas.Layers.WriteCanvasReferences(stream)
                layer.Canvas.SaveContentXRef(stream)
            Next
        End Sub
        ''' <summary>
        ''' Writes each layer's ContentGroup and then recurses into the nested layers, passing the
        ''' same offset by reference. A parent's group therefore always precedes the groups of its
        ''' nested layers.
        ''' </summary>
        Friend Sub WriteReferences(ByVal stream As Stream, ByRef offset As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                ' ContentGroup is read on every layer without a null test, so every layer in the
                ' tree must have one by the time this runs.
                layer.ContentGroup.pdf4net_symbol00003(stream, offset)
                layer.Canvas.Layers.WriteReferences(stream, offset)
            Next
        End Sub
        ''' <summary>
        ''' Overrides PDFObject.SaveXRef to walk the ContentGroups in the same depth-first order as
        ''' WriteReferences, calling pdf4net_symbol00004 on the stream only.
        ''' </summary>
        Protected Friend Overrides Sub SaveXRef(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.ContentGroup.pdf4net_symbol00004(stream)
                layer.Canvas.Layers.SaveXRef(stream)
            Next
        End Sub

        ''' <summary>
        ''' Writes the pattern of every brush stored in each canvas's Patterns list, then recurses
        ''' into the nested layers, carrying the offset by reference.
        ''' </summary>
        Friend Sub PrepareHatchBrushColorSpaceResourcesReferences(ByVal stream As Stream, ByRef offset As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns.Count - 1
                    ' Entries are split into two kinds only: PDFHatchBrush, and everything else,
                    ' which is cast to PDFGradientBrush. An entry of any other type throws
                    ' InvalidCastException.
                    If TypeOf (DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns(j) Is PDFHatchBrush Then
                        Dim Brush As PDFHatchBrush = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns(j), PDFHatchBrush)

                        ' The document comes from the canvas's own Page here, unlike
                        ' WriteImportedContentsReferences, which uses this collection's page. It
                        ' is attached only for the duration of the write at the next line.
                        Brush.Pattern.pdf4net_symbol00001(DirectCast(layer.Canvas, PDFBasicCanvas).Page.Document)
                        Brush.Pattern.pdf4net_symbol00003(stream, offset)
                        Brush.Pattern.pdf4net_symbol00001(CType(Nothing, PDFDocument))
                    Else
                        ' Same attach, write, detach sequence as the hatch branch, run on the
                        ' gradient brush's pattern.
                        Dim Brush As PDFGradientBrush = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns(j), PDFGradientBrush)

                        Brush.Pattern.pdf4net_symbol00001(DirectCast(layer.Canvas, PDFBasicCanvas).Page.Document)
                        Brush.Pattern.pdf4net_symbol00003(stream, offset)
                        Brush.Pattern.pdf4net_symbol00001(CType(Nothing, PDFDocument))
                    End If
                Next
                ' Nested layers come after all of this layer's patterns, matching the order of the
                ' stream-only overload.
                layer.Canvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(stream, offset)
            Next
        End Sub

        ''' <summary>
        ''' Stream-only counterpart that visits the same Patterns entries in the same order. It
        ''' casts every entry to PDFCustomBrush instead of splitting by kind and attaches no
        ''' document.
        ''' </summary>
        Friend Sub PrepareHatchBrushColorSpaceResourcesReferences(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns.Count - 1

                    ' Any entry that is not a PDFCustomBrush throws InvalidCastException here.
                    Dim brush As PDFCustomBrush = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).Patterns(j), PDFCustomBrush)

                    brush.Pattern.pdf4net_symbol00004(stream)

                Next

                layer.Canvas.Layers.PrepareHatchBrushColorSpaceResourcesReferences(stream)
            Next
        End Sub
        ''' <summary>
        ''' Saves every PDFImageData in each canvas's Images list, then recurses into the nested
        ''' layers. offset is passed by reference to each SaveObject call, so any change it makes is
        ''' visible to the following images and to the caller.
        ''' </summary>
        Friend Sub WritePenBrushImagesReferences(ByVal stream As Stream, ByRef offset As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).Images.Count - 1
                    Dim image As PDFImageData = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).Images(j), PDFImageData)
                    ' Images are written in their list order, one call per entry, including
                    ' repeated entries.
                    image.SaveObject(stream, offset)

                Next
                layer.Canvas.Layers.WritePenBrushImagesReferences(stream, offset)

            Next
        End Sub
        ''' <summary>
        ''' Same walk as the offset overload, calling SaveXRefStream on each image, so both passes
        ''' meet the images in one sequence.
        ''' </summary>
        Friend Sub WritePenBrushImagesReferences(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).Images.Count - 1
                    Dim image As PDFImageData = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).Images(j), PDFImageData)
                    image.SaveXRefStream(stream)

                Next
                layer.Canvas.Layers.WritePenBrushImagesReferences(stream)
            Next
        End Sub

        ''' <summary>
        ''' Writes every color space in each canvas's ColorSpaces list except
        ''' PDFImportedSeparationColorSpace entries, then recurses into the nested layers with the
        ''' shared offset.
        ''' </summary>
        Friend Sub WriteContentColorSpaceResourcesReferences(ByVal stream As Stream, ByRef offset As Integer)
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)

                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces.Count - 1
                    ' PDFImportedSeparationColorSpace entries are skipped in both overloads. Every
                    ' other entry must be a PDFColorSpace, or the DirectCast below throws
                    ' InvalidCastException.
                    If Not (TypeOf (DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces(j) Is PDFImportedSeparationColorSpace) Then
                        Dim color As ColorSpaces.PDFColorSpace = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces(j), ColorSpaces.PDFColorSpace)
                        color.pdf4net_symbol00003(stream, offset)
                    End If
                Next
                layer.Canvas.Layers.WriteContentColorSpaceResourcesReferences(stream, offset)
            Next
        End Sub

        ''' <summary>
        ''' Stream-only counterpart that applies the same skip rule and visits the color spaces in
        ''' the same order as the offset overload.
        ''' </summary>
        Friend Sub WriteContentColorSpaceResourcesReferences(ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                Dim j As Integer
                For j = 0 To (DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces.Count - 1
                    If Not (TypeOf (DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces(j) Is PDFImportedSeparationColorSpace) Then
                        Dim color As ColorSpaces.PDFColorSpace = DirectCast((DirectCast(layer.Canvas, PDFBasicCanvas)).ColorSpaces(j), ColorSpaces.PDFColorSpace)
                        color.pdf4net_symbol00004(stream)
                    End If
                Next
                layer.Canvas.Layers.WriteContentColorSpaceResourcesReferences(stream)
            Next
        End Sub

        ' Members of another version's layer model (imported canvas objects, link, annotation and template histories, preview content): nothing calls them, so they stay out of the build.
#If False Then

        Friend Sub RemoveImportedObjectStreamData()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.Layers.RemoveImportedObjectStreamData()
                layer.Canvas.RemoveImportedObjectStreamData()

            Next
            Me.m_layers.Clear()
        End Sub

        Friend Sub CloseImportedObjectStreams()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.CloseAllImported()
                layer.Canvas.Layers.CloseImportedObjectStreams()
                layer.Canvas.CloseAllContentImported()

            Next
        End Sub

        Friend Sub AddContentsImportedObjects(ByVal id As Integer)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.AddImportedObjects(id)
                layer.Canvas.Layers.AddContentsImportedObjects(id)

            Next
        End Sub

        Friend Sub WriteAddedPageContentsReferences(ByVal id As Integer, ByRef offset As Long, ByVal contentIndex As Integer)
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.WriteAddedContentsReferences(id, offset, contentIndex)
                layer.Canvas.Layers.WriteAddedPageContentsReferences(id, offset, contentIndex)
                layer.Canvas.WriteAddedSoftMaskXObjectsReferences(id, offset, contentIndex)

            Next
        End Sub
        Friend Function LayerCommandsReferences() As String


            Dim sb As New StringBuilder()
            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                sb.Append(layer.Canvas.BeginMarkedContentSequence())
                sb.Append(layer.Canvas.Layers.LayerCommandsReferences())
                sb.Append(layer.Canvas.EndMarkedContentSequence())
            Next

            Return sb.ToString()
        End Function
        Friend Sub Save(ByVal document As PDFDocument, ByVal stream As Stream)

            Dim i As Integer
            For i = 0 To Me.m_layers.Count - 1
                Dim layer As PDFLayer = DirectCast(Me.m_layers(i), PDFLayer)
                layer.Canvas.SerializeContent(document, stream)
                layer.Canvas.Layers.Save(document, stream)
                layer.Canvas.SerializePreviewContent(document, stream)
            Next
        End Sub
#End If
    End Class
End Namespace
