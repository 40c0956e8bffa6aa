Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' One named entry of an imported resource dictionary: the name the page content uses
    ''' ("/F1", with its slash) and the imported object it stands for.
    ''' </summary>
    Friend Class PDFImportedReference

        Private m_referenceName As String = ""
        Private m_referedObject As PDFImportedObject

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal referenceName As String, ByVal referedObject As PDFImportedObject)
            m_referenceName = referenceName
            m_referedObject = referedObject
        End Sub

        Friend Property ReferenceName() As String
            Get
                Return m_referenceName
            End Get
            Set(ByVal value As String)
                m_referenceName = value
            End Set
        End Property

        Friend Property ReferedObject() As PDFImportedObject
            Get
                Return m_referedObject
            End Get
            Set(ByVal value As PDFImportedObject)
                m_referedObject = value
            End Set
        End Property

    End Class

End Namespace
