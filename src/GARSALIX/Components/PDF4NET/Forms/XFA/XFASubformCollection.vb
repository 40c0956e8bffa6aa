Imports System.Collections.Generic

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Represents a collection of XFA subforms.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFASubformCollection
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable

        ''' <summary>
        ''' Enumeration cursor used when the collection itself is used as an enumerator.
        ''' </summary>
        Private index As Integer = -1
        Private list As New System.Collections.ArrayList()

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Gets the number of subforms in this collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the subform at the specified index.
        ''' </summary>
        ''' <param name="index">Index for a desired subform.</param>
        Default Public ReadOnly Property Item(ByVal index As Integer) As XFASubform
            Get
                ' The index must be in 0 to Count - 1.
                If index < 0 OrElse index >= list.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The subform index is out of range.")
                End If
                Return CType(list(index), XFASubform)
            End Get
        End Property

        ''' <summary>
        ''' Gets the first subform in this collection with the specified name.
        ''' </summary>
        ''' <param name="name">Name of a subform.</param>
        Default Public ReadOnly Property Item(ByVal name As String) As XFASubform
            Get
                ' Linear search: the first subform with that name wins, and no match gives
                ' Nothing.
                For i As Integer = 0 To Count - 1
                    If Me.Item(i).Name = name Then
                        Return Me.Item(i)
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gets the current subform in the collection.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Only valid after MoveNext returned True.
                Return list(index)
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next subform in the collection.
        ''' </summary>
        ''' <returns>True when the move succeeds, false otherwise.</returns>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            index += 1
            ' Reset at the end so a later enumeration starts over.
            If index >= list.Count Then
                Me.Reset()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Resets the index in the collection.
        ''' </summary>
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            index = -1
        End Sub

        ''' <summary>
        ''' Returns an enumerator that can iterate through the collection.
        ''' </summary>
        ''' <returns>The enumerator that can iterate through the collection.</returns>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function

        Friend Sub Add(ByVal subform As XFASubform)
            Me.Insert(list.Count, subform)
        End Sub

        Friend Sub Insert(ByVal index As Integer, ByVal subform As XFASubform)
            list.Insert(index, subform)
        End Sub

        Friend Sub RemoveAt(ByVal index As Integer)
            list.RemoveAt(index)
        End Sub

        Friend Sub Remove(ByVal subform As XFASubform)
            list.Remove(subform)
        End Sub

        Friend Sub Clear()
            list.Clear()
        End Sub

        Friend Function IndexOf(ByVal subform As XFASubform) As Integer
            Return list.IndexOf(subform)
        End Function
    End Class
End Namespace
