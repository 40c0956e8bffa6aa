' Keeps an ordered, index-checked list of PDFFunction objects in an ArrayList and lets callers
' loop over it with For Each. The collection is its own enumerator: GetEnumerator returns Me, and
' a single position field, starting at -1, is the cursor for every loop over this instance.
' MoveNext resets that cursor when it runs past the end, so a finished loop leaves the collection
' ready for the next one. Add, Insert, RemoveAt, Remove and Clear go straight to the ArrayList.
Namespace GARSALIX.Components.PDF4NET.Functions

    <System.Runtime.InteropServices.ComVisible(True)> Public NotInheritable Class PDFFunctions
        Inherits PDFObject
        Implements IEnumerator
        Implements IEnumerable

        ' Fields
        Private position As Integer = -1
        ''' <summary>
        ''' Untyped list; the indexer casts entries back with DirectCast, and Insert accepts Nothing
        ''' as an entry.
        ''' </summary>
        Private _functions As New ArrayList()

        ' Methods
        Friend Sub New()
        End Sub

        ' Properties
        Public ReadOnly Property Count() As Integer
            Get
                Return _functions.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As PDFFunction
            Get
                ' Valid indexes are 0 to Count - 1; with three functions, index 3 throws here
                ' rather than inside the ArrayList.
                If index < 0 OrElse index >= _functions.Count Then
                    Throw New System.ArgumentOutOfRangeException("Index", index, "The function index is out of range.")
                End If

                Return DirectCast(_functions(index), PDFFunction)
            End Get
            Set(ByVal value As PDFFunction)
                If index < 0 OrElse index >= _functions.Count Then
                    Throw New System.ArgumentOutOfRangeException("Index", index, "The function index is out of range.")
                End If

                _functions(index) = value
            End Set
        End Property

        ' Methods
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Meaningful only after MoveNext has returned True; at position -1 the ArrayList
                ' lookup throws ArgumentOutOfRangeException.
                Return _functions(position)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            position += 1
            If position >= _functions.Count Then
                ' Resetting on the way out means that a For Each started after a completed one
                ' begins again at the first function.
                Reset()

                Return False
            End If

            Return True
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            position = -1
        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me
        End Function

        ''' <summary>
        ''' adds <paramref name="function"/>
        ''' </summary>
        Public Sub Add(ByVal [function] As PDFFunction)
            ' Inserting at Count appends, so Add and Insert share one path.
            Insert(_functions.Count, [function])
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal [function] As PDFFunction)
            ' ArrayList.Insert allows indexes 0 to Count and throws ArgumentOutOfRangeException
            ' outside that range.
            _functions.Insert(index, [function])
        End Sub

        ''' <summary>
        ''' removes function at specified index
        ''' </summary>
        ''' <param name="index">index identifying function to be deleted</param>
        Public Sub RemoveAt(ByVal index As Integer)
            _functions.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' removes specified function
        ''' </summary>
        ''' <param name="function">function to be removed</param>
        Public Sub Remove(ByVal [function] As PDFFunction)
            ' ArrayList.Remove finds the first entry whose Equals returns True, and the function
            ' classes override Equals to compare contents. An equal but different instance can
            ' therefore be the one removed; nothing happens if no entry matches.
            _functions.Remove([function])
        End Sub

        ''' <summary>
        ''' Removes every function
        ''' </summary>
        Public Sub Clear()
            _functions.Clear()
        End Sub

    End Class

End Namespace
