Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' The resource dictionary of an imported page or content: one list of PDFImportedReference
    ''' (name and copied object) per category. A list left Nothing means the page has no such
    ''' category.
    ''' </summary>
    Friend Class PDFImportedResources

        Private m_fonts As ArrayList
        Private m_xObjects As ArrayList
        Private m_graphicsStates As ArrayList
        Private m_colorSpaces As ArrayList
        Private m_patterns As ArrayList
        Private m_shadings As ArrayList
        Private m_properties As ArrayList

        Friend Sub New()
        End Sub

#Region " Categories "

        Friend Property FontsReferences() As ArrayList
            Get
                Return m_fonts
            End Get
            Set(ByVal value As ArrayList)
                m_fonts = value
            End Set
        End Property

        Friend Property XObjectsReferences() As ArrayList
            Get
                Return m_xObjects
            End Get
            Set(ByVal value As ArrayList)
                m_xObjects = value
            End Set
        End Property

        Friend Property GraphicsStatesReferences() As ArrayList
            Get
                Return m_graphicsStates
            End Get
            Set(ByVal value As ArrayList)
                m_graphicsStates = value
            End Set
        End Property

        Friend Property ColorSpacesReferences() As ArrayList
            Get
                Return m_colorSpaces
            End Get
            Set(ByVal value As ArrayList)
                m_colorSpaces = value
            End Set
        End Property

        Friend Property PatternsReferences() As ArrayList
            Get
                Return m_patterns
            End Get
            Set(ByVal value As ArrayList)
                m_patterns = value
            End Set
        End Property

        Friend Property ShadingsReferences() As ArrayList
            Get
                Return m_shadings
            End Get
            Set(ByVal value As ArrayList)
                m_shadings = value
            End Set
        End Property

        Friend Property PropertiesReferences() As ArrayList
            Get
                Return m_properties
            End Get
            Set(ByVal value As ArrayList)
                m_properties = value
            End Set
        End Property

#End Region

#Region " Stream-order write "

        Private m_document As PDFDocument

        ''' <summary>
        ''' The document the resource objects are written for; Nothing once the write is done.
        ''' </summary>
        Friend Sub SetDocument(ByVal document As PDFDocument)
            m_document = document
        End Sub

        ''' <summary>
        ''' Writes the objects of every category in the stream-order write, numbering from
        ''' objectID on.
        ''' </summary>
        Friend Sub PreparePDF(ByVal stream As System.IO.Stream, ByRef objectID As Integer)
            For Each reference As PDFImportedReference In Me.AllReferences()
                reference.ReferedObject.SourceDocument = m_document
                reference.ReferedObject.pdf4net_symbol00003(stream, objectID)
                reference.ReferedObject.SourceDocument = Nothing
            Next
        End Sub

        ''' <summary>
        ''' The cross-reference entries of what PreparePDF wrote, in the same order.
        ''' </summary>
        Friend Sub WritePDF(ByVal stream As System.IO.Stream)
            For Each reference As PDFImportedReference In Me.AllReferences()
                reference.ReferedObject.pdf4net_symbol00004(stream)
            Next
        End Sub

        Private Function AllReferences() As ArrayList
            Dim result As New ArrayList()
            For Each category As ArrayList In New ArrayList() {m_fonts, m_xObjects, m_graphicsStates, m_colorSpaces, m_patterns, m_shadings, m_properties}
                If category IsNot Nothing Then result.AddRange(category)
            Next
            Return result
        End Function

#End Region

#Region " Images "

        ''' <summary>
        ''' Puts a new image in place of the image XObject of that name ("Im1", without slash).
        ''' </summary>
        Friend Sub ReplaceXObject(ByVal imageID As String, ByVal image As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFImage, ByVal colorSpace As ColorSpace)
            If m_xObjects IsNot Nothing Then
                For i As Integer = 0 To m_xObjects.Count - 1
                    If CType(m_xObjects(i), PDFImportedReference).ReferenceName = "/" & imageID Then
                        ReplaceXObject(i, image, colorSpace)
                        Exit Sub
                    End If
                Next
            End If
            Throw New ArgumentOutOfRangeException("imageID", imageID, "Image can not be found in resources dictionary.")
        End Sub

        ''' <summary>
        ''' Puts a new image in place of the XObject at that index of the list.
        ''' </summary>
        Friend Sub ReplaceXObject(ByVal imageIndex As Integer, ByVal image As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFImage, ByVal colorSpace As ColorSpace)
            If m_xObjects Is Nothing OrElse imageIndex < 0 OrElse imageIndex >= m_xObjects.Count Then
                Throw New ArgumentOutOfRangeException("imageIndex", imageIndex, "Image index is out of range.")
            End If
            Dim reference As PDFImportedReference = CType(m_xObjects(imageIndex), PDFImportedReference)
            Dim replacement As New PDFXObjectStream()
            replacement.LoadImage(image, colorSpace)
            reference.ReferedObject = replacement
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The resources of an imported page, as PDFImportedContent and PDFImportedPageInfo hold
    ''' them.
    ''' </summary>
    Friend Class PDFPageResources
        Inherits PDFImportedResources
    End Class

    ''' <summary>
    ''' The resources of an imported page as the page keeps them.
    ''' </summary>
    Friend Class PDFImportedPageResources
        Inherits PDFImportedResources
    End Class

End Namespace
