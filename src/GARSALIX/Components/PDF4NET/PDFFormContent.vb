Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Content imported from another document and drawn on a canvas as a form; the page that holds
    ''' the canvas numbers and writes the resources the content shares.
    ''' </summary>
    Friend Class PDFFormContent

        Private m_ImportedContent As PDFImportedContent

        Friend Sub New(ByVal importedContent As PDFImportedContent)
            m_ImportedContent = importedContent
        End Sub

        Friend ReadOnly Property ImportedContent() As PDFImportedContent
            Get
                Return m_ImportedContent
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A resource (image, pattern, shading, annotation, XObject or other object) that imported
    ''' content shares with the pages it is drawn on.
    ''' </summary>
    Friend Class PDFReferencedContent

        Private m_Content As Object

        Friend Sub New(ByVal content As Object)
            m_Content = content
        End Sub

        Friend Property Content() As Object
            Get
                Return m_Content
            End Get
            Set(ByVal value As Object)
                m_Content = value
            End Set
        End Property

    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' An annotation that imported content shares with the pages it is drawn on; it is written
    ''' as the imported object it is.
    ''' </summary>
    Friend Class PDFSharedAnnotation
        Inherits PDFImportedObject
    End Class

    ''' <summary>
    ''' An XObject that imported content shares with the pages it is drawn on.
    ''' </summary>
    Friend Class PDFSharedXObject
        Inherits PDFImportedObject
    End Class

    ''' <summary>
    ''' A form XObject that imported content shares with the pages it is drawn on.
    ''' </summary>
    Friend Class PDFSharedFormObject
        Inherits PDFImportedObject
    End Class

    ''' <summary>
    ''' A block of content (a form XObject) the page names in its /XObject resources by Name.
    ''' </summary>
    Friend Class PDFBlockData
        Inherits PDFImportedObject

        Private m_Name As String = ""

        Friend Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
    End Class

End Namespace
