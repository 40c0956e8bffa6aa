Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' The members the canvas reads on an imported page, and those the file sets when it imports
    ''' the page.
    ''' </summary>
    Partial Public Class PDFImportedPage

        ''' <summary>
        ''' The copied /Group of the source page (its transparency group), written with the page.
        ''' </summary>
        Friend pageGroup As PDFImportedStream

        Private m_pageContents As ArrayList
        Private m_pageID As Integer
        Private m_indexInPdfFile As Integer

        ''' <summary>
        ''' The page's own content, decoded, as the streams the canvas puts first in /Contents.
        ''' </summary>
        Friend Property PageContentsArray() As ArrayList
            Get
                Return m_pageContents
            End Get
            Set(ByVal value As ArrayList)
                m_pageContents = value
            End Set
        End Property

        ''' <summary>
        ''' The object number of the page in its source file.
        ''' </summary>
        Friend Property PageID() As Integer
            Get
                Return m_pageID
            End Get
            Set(ByVal value As Integer)
                m_pageID = value
            End Set
        End Property

        ''' <summary>
        ''' The zero-based index of the page in its source file.
        ''' </summary>
        Friend Property IndexInPdfFile() As Integer
            Get
                Return m_indexInPdfFile
            End Get
            Set(ByVal value As Integer)
                m_indexInPdfFile = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the annotations copied from the source page; the page writes them in /Annots.
        ''' </summary>
        Friend Sub SetImportedAnnotations(ByVal annotations As ArrayList)
            rawAnnotations = annotations
        End Sub

    End Class

End Namespace
