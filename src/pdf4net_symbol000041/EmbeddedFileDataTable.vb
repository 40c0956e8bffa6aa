' Wraps a Hashtable of string keys to byte arrays; the indexer casts on read and adds or replaces
' on write.
Namespace pdf4net_symbol000041
Friend Class EmbeddedFileDataTable

    Private m_items As Hashtable

    Public Sub New()
        m_items = New Hashtable
    End Sub

    Public ReadOnly Property Items() As Hashtable
        Get
            Return m_items
        End Get
    End Property

    Default Public Property Item(ByVal key As String) As Byte()
        Get
            ' A missing key returns Nothing.
            Return CType(m_items.Item(key), Byte())
        End Get
        Set(ByVal Value As Byte())
            m_items.Item(key) = Value
        End Set
    End Property
End Class
End Namespace
