' Growable array of Single values used both as a stack (Push, Pop and Last work at top) and as a
' queue (Deque works at bottom), with Shift rotating the topmost items. The live items sit between
' bottom and top, so count is top - bottom + 1 and Item indexes from bottom. Whenever Pop or Deque
' empties it, both ends are reset, so slots already consumed from the bottom become reusable.
Namespace pdf4net_symbol00003
	Friend Class PDFFastSingleStack
		Private itemsArray() As Global.System.Single
		Private top As Global.System.Int32
		Private bottom As Global.System.Int32
		''' <summary>
		''' When True, Pop and Last return 0 on an empty stack instead of throwing. Deque ignores
		''' this flag and always throws.
		''' </summary>
		Private _ignoreStackUnderflowExceptions As Global.System.Boolean

		Public Sub New()
			Me.New(128)
		End Sub

		Public Sub New(ByVal capacity As Global.System.Int32)
			Me.New(capacity, False)
		End Sub

		Public Sub New(ByVal capacity As Global.System.Int32, ByVal ignoreUnderflow As Global.System.Boolean)
			ReDim itemsArray(capacity - 1)
			top = -1
			bottom = 0
			_ignoreStackUnderflowExceptions = ignoreUnderflow
		End Sub

		Public ReadOnly Property count() As Global.System.Int32
			Get
				Return (top - bottom + 1)
			End Get
		End Property

		Public Sub Push(ByVal val As Global.System.Single)
			If (top + 1 >= itemsArray.Length) Then
				' Grows by a fixed 128 slots, e.g. from 128 to 256 on the 129th push with the
				' default capacity.
				Dim newArray(itemsArray.Length + 128 - 1) As Global.System.Single
				System.Array.Copy(itemsArray, newArray, itemsArray.Length)
				itemsArray = newArray
			End If

			top += 1
			itemsArray(top) = val
		End Sub

		Public Function Last() As Global.System.Single
			If (count = 0) Then
				If (_ignoreStackUnderflowExceptions = True) Then
					Return 0
				Else
					Throw New System.InvalidOperationException("Invalid pop operation. Stack is empty.")
				End If
			End If

			' Reads the top item without removing it.
			Return itemsArray(top)
		End Function

		Public Function Pop() As Global.System.Single
			If (count = 0) Then
				If (_ignoreStackUnderflowExceptions = True) Then
					Return 0
				Else
					Throw New System.InvalidOperationException("Invalid pop operation. Stack is empty.")
				End If
			End If

			Dim result As Single = itemsArray(top)
			top -= 1
			If (count = 0) Then
				Clear()
			End If

			Return result
		End Function

		Public Function Deque() As Global.System.Single
			If (count = 0) Then
				Throw New System.InvalidOperationException("Invalid pop operation. Stack is empty.")
			End If

			Dim result As Single = itemsArray(bottom)
			bottom += 1
			If (count = 0) Then
				Clear()
			End If

			Return result
		End Function

		Public Sub Clear()
			top = -1
			bottom = 0
		End Sub

		Default Public ReadOnly Property Item(ByVal index As Global.System.Int32) As Global.System.Single
			Get
				Return itemsArray(index + bottom)
			End Get
		End Property

		''' <summary>
		''' Circularly shifts the items on the stack.
		''' </summary>
		Public Sub Shift(ByVal shiftSize As Global.System.Int32, ByVal moves As Global.System.Int32)
			' Rotates the top shiftSize items by moves places. A zero size, zero moves or a
			' multiple of the size leaves the order unchanged. VB Mod keeps the sign of moves,
			' e.g. -4 Mod 3 is -1. At least shiftSize items are expected above bottom.
			If (shiftSize = 0 OrElse moves = 0 OrElse moves Mod shiftSize = 0) Then
				Return
			End If

			moves = moves Mod shiftSize

			'We'll use auxiliary stack
			Dim aux(shiftSize - 1) As Single
			Dim i As Int32
			' Positive case: with a b c on top and moves 1, aux becomes c a b, so the top item
			' drops to the deepest slot. The negative branch with moves -1 gives b c a.
			If (moves > 0) Then
				i = moves
				For j As Integer = 0 To shiftSize - 1
					aux(i) = itemsArray(top - shiftSize + 1 + j)
					i += 1
					If (i >= aux.Length) Then
						i = 0
					End If
				Next
			Else
				i = aux.Length + moves - 1
				For j As Integer = shiftSize - 1 To 0 Step -1
					aux(i) = itemsArray(top - (shiftSize - 1 - j))
					i -= 1
					If (i < 0) Then
						i = aux.Length - 1
					End If
				Next
			End If

			' Writes the rotated block back over the same top shiftSize slots, so count is
			' unchanged.
			Array.Copy(aux, 0, itemsArray, top - aux.Length + 1, aux.Length)
		End Sub
	End Class
End Namespace
