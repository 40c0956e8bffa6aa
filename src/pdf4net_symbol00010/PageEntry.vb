' A page record that pairs an integer number with a Single width and a string label.
Namespace pdf4net_symbol00010
	Friend Structure PageEntry
		Public Number As Integer
		Public Width As Single
		Public Label As String
	End Structure
End Namespace
