' A typed list of PdfIndirectObject built on CollectionBase; its inner List does the storing, and
' each member forwards to it with the element type fixed.
Namespace pdf4net_symbol000031
Friend Class PdfIndirectObjectCollection
	Inherits System.Collections.CollectionBase

	Default Public Shadows Property Item(ByVal index As Integer) As Global.pdf4net_symbol000051.PdfIndirectObject
		Get
			Return CType(List.Item(index), Global.pdf4net_symbol000051.PdfIndirectObject)
		End Get
		Set(ByVal value As Global.pdf4net_symbol000051.PdfIndirectObject)
			List.Item(index) = value
		End Set
	End Property
	''' <summary>
	''' Returns the zero-based index where the item was placed. The list accepts the same object
	''' more than once, and IndexOf and Contains find the first match.
	''' </summary>
	Public Function Add(ByVal item As Global.pdf4net_symbol000051.PdfIndirectObject) As Integer
		Return List.Add(item)
	End Function
	Public Function IndexOf(ByVal item As Global.pdf4net_symbol000051.PdfIndirectObject) As Integer
		Return List.IndexOf(item)
	End Function
	Public Sub Insert(ByVal index As Integer, ByVal item As Global.pdf4net_symbol000051.PdfIndirectObject)
		List.Insert(index, item)
	End Sub
	Public Sub Remove(ByVal item As Global.pdf4net_symbol000051.PdfIndirectObject)
		List.Remove(item)
	End Sub
	Public Function Contains(ByVal item As Global.pdf4net_symbol000051.PdfIndirectObject) As Boolean
		Return List.Contains(item)
	End Function

End Class
End Namespace
