Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' The resources of imported content as the page reads them.
    ''' </summary>
    Partial Public Class PDFImportedContent

        ''' <summary>
        ''' The resources as the page numbers and writes them: every copied resource object is in
        ''' Objects, wrapped in a PDFReferencedContent; the other lists stay Nothing.
        ''' </summary>
        Friend ReadOnly Property SharedResources() As PDFImportedSharedResources
            Get
                If Me.Resources Is Nothing Then Return Nothing
                Return New PDFImportedSharedResources(Me.Resources)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The resources of imported content as one list of shared objects.
    ''' </summary>
    Friend Class PDFImportedSharedResources

        Private m_objects As New ArrayList()

        Friend Sub New(ByVal resources As PDFImportedResources)
            For Each category As ArrayList In New ArrayList() {resources.FontsReferences, resources.XObjectsReferences, resources.GraphicsStatesReferences, resources.ColorSpacesReferences, resources.PatternsReferences, resources.ShadingsReferences, resources.PropertiesReferences}
                If category Is Nothing Then Continue For
                For Each reference As PDFImportedReference In category
                    m_objects.Add(New PDFReferencedContent(reference.ReferedObject))
                Next
            Next
        End Sub

        Friend ReadOnly Property Objects() As ArrayList
            Get
                Return m_objects
            End Get
        End Property

        Friend ReadOnly Property Images() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property Patterns() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property Shadings() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property Annotations() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property XObjects() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property FormObjects() As ArrayList
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
