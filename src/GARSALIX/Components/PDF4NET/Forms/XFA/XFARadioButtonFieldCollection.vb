Imports System.Collections.Generic

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Represents a collection of XFA radio button fields.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFARadioButtonFieldCollection
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable

        ''' <summary>
        ''' Back-reference used to link each inserted button to its list and to record its
        ''' selection.
        ''' </summary>
        Private radioButtonListField As XFARadioButtonListField
        ''' <summary>
        ''' Enumeration cursor used when the collection is driven directly as an enumerator; For Each
        ''' gets an enumerator of its own.
        ''' </summary>
        Private index As Integer = -1
        Private items As New ArrayList()

        Friend Sub New(ByVal radioButtonListField As XFARadioButtonListField)
            Me.radioButtonListField = radioButtonListField
        End Sub

        ''' <summary>
        ''' Gets the number of radio buttons in this collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.items.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the radio button at the specified index.
        ''' </summary>
        ''' <param name="index">Index of a radio button.</param>
        ''' <returns>A radio button at the specified index.</returns>
        Default Public ReadOnly Property Item(ByVal index As Integer) As XFARadioButtonField
            Get
                ' The index must be in 0 to Count - 1.
                If index < 0 OrElse index >= Me.items.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
                End If
                Return CType(items(index), XFARadioButtonField)
            End Get
        End Property

        ''' <summary>
        ''' Gets the current element in the collection.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Only valid after MoveNext returned True.
                Return Me.items(index)
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next element in the collection.
        ''' </summary>
        ''' <returns>True when the move succeeds, false otherwise.</returns>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            index += 1
            ' Reset at the end so a later enumeration starts over.
            If index >= Me.items.Count Then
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
            Return Me.items.GetEnumerator()
        End Function

        Friend Sub Add(ByVal radioButton As XFARadioButtonField)
            Me.Insert(Me.items.Count, radioButton)
        End Sub

        Friend Sub Insert(ByVal index As Integer, ByVal radioButton As XFARadioButtonField)
            ' A Nothing button is rejected before anything is changed.
            If radioButton Is Nothing Then
                Throw New ArgumentNullException("item", "The radio button can not be null.")
            End If
            ' The button is inserted before the selection is updated, because SelectedItem looks
            ' it up with IndexOf and would find -1 otherwise.
            Me.items.Insert(index, radioButton)
            radioButton.OwnerListField = radioButtonListField
            ' A button loaded as checked becomes the list's selection. If several are checked, the
            ' last one inserted wins.
            If radioButton.CheckedState = XFACheckButtonState.Checked Then
                radioButtonListField.SelectedItem = radioButton
            End If
        End Sub

        Friend Function IndexOf(ByVal radioButton As XFARadioButtonField) As Integer
            Return Me.items.IndexOf(radioButton)
        End Function

        Friend Sub Remove(ByVal radioButton As XFARadioButtonField)
            Me.items.Remove(radioButton)
        End Sub

        Friend Sub RemoveAt(ByVal index As Integer)
            Me.items.RemoveAt(index)
        End Sub

        Friend Sub Clear()
            Me.items.Clear()
        End Sub
    End Class
End Namespace
