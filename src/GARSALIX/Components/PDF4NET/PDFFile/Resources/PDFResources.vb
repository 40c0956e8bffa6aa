Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.PDFFile.Resources
	''' <summary>
	''' Represents an imported color spaces collection
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFImportedColorSpacesCollection
		Implements IEnumerable, IEnumerator

		''' <summary>
		''' Enumeration position; -1 means before the first item, so the first MoveNext lands on 0.
		''' </summary>
		Private i_Index As Integer
		Private cs_Colorspaces As ArrayList

		Friend Sub New()
			i_Index = -1
			cs_Colorspaces = New ArrayList()
		End Sub

		''' <summary>
		''' Return the number of colorspace objects currently in this collection.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return cs_Colorspaces.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As PDFColorSpace
			Get
				' Valid indices run from 0 to Count-1, so an empty collection rejects every index.
				If index < 0 OrElse index >= cs_Colorspaces.Count Then
					Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
				End If

				Return DirectCast(cs_Colorspaces(index), PDFColorSpace)
			End Get
		End Property

		''' <summary>
		''' Get current color space
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				' Valid only after MoveNext returned True. At -1 or past the end, the ArrayList
				' indexer throws ArgumentOutOfRangeException.
				Return cs_Colorspaces(i_Index)
			End Get
		End Property

		''' <summary>
		''' Move to the next object.
		''' </summary>
		''' <returns>returns false when we reached the end of the collection</returns>
		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			i_Index += 1
			' The index keeps growing on later calls, and each of them returns False.
			Return i_Index < cs_Colorspaces.Count
		End Function

		''' <summary>
		''' Reset the enumerator to its initial condition
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			i_Index = -1
		End Sub

		''' <summary>
		''' Used to create the enumerator
		''' </summary>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return cs_Colorspaces.GetEnumerator()
		End Function

		''' <summary>
		''' There is no check for Nothing or duplicates. The same colour space may be added twice,
		''' and Item then returns it at both indices.
		''' </summary>
		Friend Sub AddColorSpace(ByVal cspace As PDFColorSpace)
			cs_Colorspaces.Add(cspace)
		End Sub

	End Class

	''' <summary>
	''' Represents the resource manager of a page
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFResourceManager
		Private m_ColorSpaces As PDFImportedColorSpacesCollection

		Friend Sub New()
			' Created once here, so ColorSpaces never returns Nothing and always returns the same
			' instance.
			Me.m_ColorSpaces = New PDFImportedColorSpacesCollection()
		End Sub

		''' <summary>
		''' Get the collection of colorspaces associated with the page resource manager
		''' </summary>
		''' <returns>the collection of colorspaces associated with the page resource manager</returns>
		Public ReadOnly Property ColorSpaces() As PDFImportedColorSpacesCollection
			Get
				Return Me.m_ColorSpaces
			End Get
		End Property
	End Class
End Namespace
