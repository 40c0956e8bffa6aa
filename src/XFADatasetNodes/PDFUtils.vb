' Keeps records that pair a name and stream text with an integer value and a success flag, plus an
' ArrayList-backed collection of them. The collection is also its own enumerator: MoveNext,
' Current and Reset share one position field across all callers, while For Each goes through
' GetEnumerator and gets an independent array snapshot. Add and Insert both end in
' ArrayList.Insert, so list order is insertion order.
Namespace XFADatasetNodes
    ''' <summary>
    ''' Properties store and return their values unchanged, so a new node holds Nothing for both
    ''' strings, 0 for Value and False for Success until set.
    ''' </summary>
    Friend Class XFADatasetNode

        Private nodeName As String

        Private nodeStream As String

        Private nodeValue As Integer

        Private nodeSuccess As Boolean

        Friend Sub New()
        End Sub

        Public Property Name() As String
            Get
                Return nodeName
            End Get
            Set(ByVal value As String)
                nodeName = value
            End Set
        End Property

        Public Property Stream() As String
            Get
                Return nodeStream
            End Get
            Set(ByVal value As String)
                nodeStream = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return nodeValue
            End Get
            Set(ByVal value As Integer)
                nodeValue = value
            End Set
        End Property

        Public Property Success() As Boolean
            Get
                Return nodeSuccess
            End Get
            Set(ByVal value As Boolean)
                nodeSuccess = value
            End Set
        End Property

    End Class

End Namespace

Namespace XFADatasetNodeCollections
    Friend Class XFADatasetNodeCollection
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable

        ''' <summary>
        ''' Starts at -1, before the first node, so Current is only valid after MoveNext has
        ''' returned True.
        ''' </summary>
        Private position As Integer = -1

        Private nodes As ArrayList

        Friend Sub New()
            nodes = New ArrayList()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return nodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Global.XFADatasetNodes.XFADatasetNode
            Get
                ' The explicit range check throws with this message. For example, with 3 nodes,
                ' index 3 or -1 is rejected here before the ArrayList is read.
                If index < 0 OrElse index >= nodes.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The dataset node index is out of range.")
                End If

                Return CType(nodes(index), Global.XFADatasetNodes.XFADatasetNode)
            End Get
        End Property

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return nodes(position)
            End Get
        End Property

        ''' <summary>
        ''' After the last node this resets position to -1 and returns False. With 2 nodes, the
        ''' calls return True, True, False, and a fourth call starts again at the first node.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            position += 1
            If position >= nodes.Count Then
                Reset()
                Return False
            End If
            Return True
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            position = -1
        End Sub

        ''' <summary>
        ''' Returns a separate enumerator over a snapshot of the nodes, so each For Each keeps its
        ''' own position.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return nodes.ToArray().GetEnumerator()
        End Function

        Friend Sub Add(ByVal node As Global.XFADatasetNodes.XFADatasetNode)
            ' Inserting at Count appends the node at the end.
            Insert(nodes.Count, node)
        End Sub

        Friend Sub Insert(ByVal index As Integer, ByVal node As Global.XFADatasetNodes.XFADatasetNode)
            nodes.Insert(index, node)
        End Sub

        Friend Sub RemoveAt(ByVal index As Integer)
            nodes.RemoveAt(index)
        End Sub

        Friend Sub Remove(ByVal node As Global.XFADatasetNodes.XFADatasetNode)
            nodes.Remove(node)
        End Sub

        Friend Sub Clear()
            nodes.Clear()
        End Sub

        Friend Function IndexOf(ByVal node As Global.XFADatasetNodes.XFADatasetNode) As Integer
            ' Returns -1 when the node is absent. Because XFADatasetNode does not override Equals,
            ' nodes are matched by reference.
            Return nodes.IndexOf(node)
        End Function
    End Class

End Namespace
