Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Defines a collection that stores <see cref="XFAArea"/> objects.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFAAreaCollection
        Implements IEnumerator, IEnumerable

#Region "Private Variables"

        ''' <summary>
        ''' Position used when the collection itself is driven as an enumerator; GetEnumerator
        ''' returns a separate enumerator, so each For Each keeps its own position.
        ''' </summary>
        Private index As Integer = -1

        Private items As ArrayList = New ArrayList()

#End Region

        Friend Sub New()
        End Sub

#Region "Public Properties"

        ''' <summary>
        ''' Gets the number of elements contained in the <see cref="XFAAreaCollection"/>.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Count() As Integer
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the element at the specified index.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Default ReadOnly Property Item(ByVal index As Integer) As XFAArea
            Get
                ' Checked here so an out-of-range index reports the area message.
                If index < 0 OrElse index >= items.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The area index is out of range.")
                End If
                Return CType(items(index), XFAArea)
            End Get
        End Property

        ''' <summary>
        ''' Gets the element by its name.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Default ReadOnly Property Item(ByVal name As String) As XFAArea
            Get
                ' Linear search that returns the first area with this name, or Nothing when none
                ' matches.
                For i As Integer = 0 To Count - 1
                    If Me.Item(i).Name = name Then
                        Return Me.Item(i)
                    End If
                Next
                Return Nothing
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Gets the current element of the enumeration.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                ' Valid only after MoveNext has returned True; at -1 the ArrayList lookup throws.
                Return Me.items(Me.index)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Me.index = Me.index + 1

            ' Resets on reaching the end, so a finished enumeration can start over without calling
            ' Reset.
            If Me.index >= Me.items.Count Then
                Me.Reset()
                Return False

            End If

            Return True
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            Me.index = -1

        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.items.ToArray().GetEnumerator()
        End Function

#End Region

#Region "Friend Methods"

        ''' <summary>
        ''' Adds the element to the end of the collection.
        ''' </summary>
        ''' <param name="item">The element to add to the collection.</param>
        ''' <remarks></remarks>
        Friend Sub Add(ByVal item As XFAArea)
            ' Inserting at Count appends.
            Insert(items.Count, item)
        End Sub

        ''' <summary>
        ''' Inserts the element to the collection.
        ''' </summary>
        ''' <param name="index">The index to insert object at.</param>
        ''' <param name="item">The element to add to the collection.</param>
        ''' <remarks></remarks>
        Friend Sub Insert(ByVal index As Integer, ByVal item As XFAArea)
            items.Insert(index, item)


        End Sub
        ''' <summary>
        ''' Removes the element from the collection.
        ''' </summary>
        ''' <param name="index">The index of element to remove.</param>
        ''' <remarks></remarks>
        Friend Sub RemoveAt(ByVal index As Integer)
            ' An out-of-range index throws ArgumentOutOfRangeException from the ArrayList.
            items.RemoveAt(index)


        End Sub
        ''' <summary>
        ''' Removes specified element from the collection.
        ''' </summary>
        ''' <param name="item">The element to remove.</param>
        ''' <remarks></remarks>
        Friend Sub Remove(ByVal item As XFAArea)
            ' Does nothing when the area is not in the collection.
            items.Remove(item)
        End Sub
        ''' <summary>
        ''' Clears the collection.
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub Clear()
            items.Clear()
        End Sub

        ''' <summary>
        ''' Determines the index of specified element in the collection
        ''' </summary>
        ''' <param name="item"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function IndexOf(ByVal item As XFAArea) As Integer
            ' Returns -1 when the area is not in the collection.
            Return items.IndexOf(item)
        End Function

#End Region

    End Class

End Namespace
