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

        ''' <summary>
        ''' The name the template element is matched against (Name).
        ''' </summary>
        Friend ReadOnly Property StaticName() As String
            Get
                Return Name
            End Get
        End Property

        ''' <summary>
        ''' True when the item is matched to a field by its index: the value node.
        ''' </summary>
        Friend ReadOnly Property ContainsIndex() As Boolean
            Get
                Return IsLeaf
            End Get
        End Property

        ''' <summary>
        ''' The value in its canonical form (Value).
        ''' </summary>
        Friend ReadOnly Property CanonicalValue() As String
            Get
                Return Value
            End Get
        End Property
    End Class
End Namespace
