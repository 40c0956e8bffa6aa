Namespace GARSALIX.Components.PDF4NET.Forms.XFA
	''' <summary>
	''' Represents a collection of XFAListItem objects.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public NotInheritable Class XFAListItemCollection
		Inherits PDFObject
		Implements IEnumerator, IEnumerable

        ''' <summary>
        ''' Each item sits at the same index as in the matching AcroForm list field, so inserts and
        ''' removals by index are repeated there.
        ''' </summary>
        Private owner As XFAChoiceListField
        Private currentIndex As Integer = -1
        Private items As New ArrayList()

        Friend Sub New(ByVal choiceListField As XFAChoiceListField)
            Me.owner = choiceListField
        End Sub

		''' <summary>
		''' Returns the number of elements contained in the collection.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.items.Count
			End Get
		End Property

		''' <summary>
		''' Returns the item at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index of the element to get.</param>
		''' <returns>Returns the item at the specified index.</returns>
		Default Public ReadOnly Property Item(ByVal index As Integer) As XFAListItem
			Get
				If index < 0 OrElse index >= Me.items.Count Then
					Throw New ArgumentOutOfRangeException("Index", index, "The index is out of range.")
				End If

				Return CType(Me.items(index), XFAListItem)
			End Get
		End Property

#Region "IEnumerable support"
		''' <summary>
		''' Returns a node object from the node set.
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				' Before the first MoveNext, and after the end, the index is -1 and the ArrayList
				' lookup throws.
				Return Me.items(Me.currentIndex)
			End Get
		End Property

		''' <summary>
		''' Moves to the next node in the node set.
		''' </summary>
		''' <returns>False if the next node does not exist; true otherwise.</returns>
		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			' Running past the end resets the index to -1 so the next enumeration through these
			' members starts again from the first item.
			Me.currentIndex += 1

			If Me.currentIndex >= Me.items.Count Then
				Me.Reset()

				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' Resets the Enumerator.
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			Me.currentIndex = -1
		End Sub

		''' <summary>
		''' Returns the IEnumerator for this enumerable node set.
		''' </summary>
		''' <returns>The IEnumerator for this enumerable node set.</returns>
		Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return Me.items.ToArray().GetEnumerator()
		End Function
#End Region

		''' <summary>
		''' Adds an item to the end of the container collection.
		''' </summary>
		''' <param name="item">The item to add.</param>
		Public Sub Add(ByVal item As XFAListItem)
			Insert(Me.items.Count, item)
		End Sub

		''' <summary>
		''' Inserts an item at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index at which item should be inserted.</param>
		''' <param name="item">The item to be inserted.</param>
		Public Sub Insert(ByVal index As Integer, ByVal item As XFAListItem)
			'insert item into XFAListItem collection
			Me.items.Insert(index, item)

            'insert item into acroform field items
            If Me.owner.OwnerForm IsNot Nothing AndAlso Not Me.owner.IsUpdateInProgress Then
                ' The AcroForm list is changed only when the owner has an owner element and is not
                ' qualified. The AcroForm field is found by qualified name, and a missing or
                ' non-list field leaves only this collection changed. An out-of-range index has
                ' already thrown in the ArrayList above, so neither list is touched then.
                Dim acroField As PDFField = Me.owner.OwnerForm.AcroForm.Fields(Me.owner.FullPath)
                If acroField IsNot Nothing AndAlso TypeOf acroField Is PDFListField Then
                    Dim acroListField As PDFListField = CType(acroField, PDFListField)
                    Dim pdfItem As New PDFListItem(item.Name, item.Value)

                    ' The flag is raised only for the duration of this one list change.
                    acroListField.UpdateInProgress = True
                    acroListField.Items.Insert(index, pdfItem)
                    acroListField.UpdateInProgress = False
                End If
            End If
        End Sub

		''' <summary>
		''' Returns the zero-based index of the specified item.
		''' </summary>
		''' <param name="item">The item to locate.</param>
		''' <returns>The zero-based index of the item, or -1 if it is not found.</returns>
		Public Function IndexOf(ByVal item As XFAListItem) As Integer
			Return Me.items.IndexOf(item)
		End Function

		''' <summary>
		''' Removes the specified item from the collection.
		''' </summary>
		''' <param name="item">The item to remove.</param>
		Public Sub Remove(ByVal item As XFAListItem)
			Dim index As Integer = IndexOf(item)
			If index <> -1 Then
				Me.RemoveAt(index)
			End If
		End Sub

		''' <summary>
		''' Removes the item from the specified index.
		''' </summary>
		''' <param name="index">The index of the item to remove.</param>
		Public Sub RemoveAt(ByVal index As Integer)
			Me.items.RemoveAt(index)

			'remove item from acroform field items
			If Me.owner.OwnerForm IsNot Nothing AndAlso Not Me.owner.IsUpdateInProgress Then
				' The AcroForm item is removed at the same index as here, which relies on both
				' lists still lining up item for item. As in Insert, a removal that the AcroForm
				' list itself passed on is not sent back to it.
				Dim acroField As PDFField = Me.owner.OwnerForm.AcroForm.Fields(Me.owner.FullPath)
				If acroField IsNot Nothing AndAlso TypeOf acroField Is PDFListField Then
					Dim acroListField As PDFListField = CType(acroField, PDFListField)

					acroListField.UpdateInProgress = True
					CType(acroField, PDFListField).Items.RemoveAt(index)
					acroListField.UpdateInProgress = False
				End If
			End If
		End Sub
	End Class
End Namespace
