Namespace XFAUtilities
    ''' <summary>
    ''' The path of a value in the XFA data, from the data root down to the value: each item is
    ''' a node name with its index among its same-named siblings, and the last one holds the
    ''' value.
    ''' </summary>
    Friend Class XFADataPath
        Inherits CollectionBase

        Default Friend ReadOnly Property Item(ByVal index As Integer) As XFADataPathItem
            Get
                Return CType(List(index), XFADataPathItem)
            End Get
        End Property

        Friend Sub Insert(ByVal index As Integer, ByVal item As XFADataPathItem)
            List.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' One node of a data path.
    ''' </summary>
    Friend Class XFADataPathItem
        Friend Property Name() As String = ""
        Friend Property Index() As Integer
        ''' <summary>
        ''' True for the last item, the node holding the value.
        ''' </summary>
        Friend Property IsLeaf() As Boolean
        Friend Property Value() As String
    End Class
End Namespace
