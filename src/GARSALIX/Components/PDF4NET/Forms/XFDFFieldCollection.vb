Imports System.Collections.Generic
Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents a collection of XFDF fields.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class XFDFFieldCollection
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable
        ''' <summary>
        ''' Position used when the collection itself is driven as an enumerator; GetEnumerator
        ''' returns a separate enumerator, so each For Each keeps its own position.
        ''' </summary>
        Private index As Integer = -1
        Private list As New System.Collections.ArrayList()

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Gets the number of fields in this collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets an XFDF field at the specified index.
        ''' </summary>
        ''' <param name="index">Index for a desired field.</param>
        ''' <returns>The field at the specified index.</returns>
        Default Public ReadOnly Property Item(ByVal index As Integer) As XFDFField
            Get
                ' The index must be in 0 to Count - 1.
                If index < 0 OrElse index >= list.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
                End If
                Return CType(list(index), XFDFField)
            End Get
        End Property

        ''' <summary>
        ''' Finds the first field with the specified name.
        ''' </summary>
        ''' <param name="name">Name for a desired field.</param>
        ''' <returns>The first found field with the specified name or null if the specified name is not found in the collection.</returns>
        Default Public ReadOnly Property Item(ByVal name As String) As XFDFField
            Get
                ' Linear search: with duplicate names only the first field is found, and an
                ' unknown name gives Nothing rather than an exception.
                For i As Integer = 0 To list.Count - 1
                    If Me.Item(i).Name = name Then
                        Return Me.Item(i)
                    End If
                Next
                Return Nothing
            End Get
        End Property

#Region "IEnumerator Members"

        ''' <summary>
        ''' Gets the current element in the collection.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Only valid after MoveNext returned True. At -1 the ArrayList indexer throws.
                Return list(index)
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next element in the collection.
        ''' </summary>
        ''' <returns>True when the move succeeds, false otherwise.</returns>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            index += 1
            ' Resetting at the end lets the next enumeration through these members start again
            ' from the first element.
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

#End Region

#Region "IEnumerable Members"

        ''' <summary>
        ''' Returns an enumerator that can iterate through the collection.
        ''' </summary>
        ''' <returns>The enumerator that can iterate through the collection.</returns>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function

#End Region

        Friend Sub Clear()
            list.Clear()
        End Sub

        Friend Sub Add(ByVal field As XFDFField)
            list.Add(field)
        End Sub

        ''' <summary>
        ''' Adds the fields of another collection to this collection.
        ''' </summary>
        ''' <param name="fields">The fields to be added.</param>
        Friend Sub AddRange(ByVal fields As XFDFFieldCollection)
            ' Only references are appended. The fields stay in the source collection as well.
            For i As Integer = 0 To fields.Count - 1
                list.Add(fields.Item(i))
            Next
        End Sub

        ''' <summary>
        ''' Gets the index of a given XFDFField.
        ''' </summary>
        Public Function IndexOf([field] As XFDFField) As Integer
            Return list.IndexOf([field])
        End Function
    End Class
End Namespace
