' Keeps an ordered list of 3D views on top of CollectionBase, with typed members that forward each
' call to the inner List. Writes through Add, Insert and the indexer setter pass through
' OnValidate first, which admits only objects whose runtime type is exactly PDF3DView; the insert,
' remove and set hooks add nothing beyond that.
Imports System.Runtime.InteropServices


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' A collection holding <see cref="PDF3DView">PDF3DViews</see>. 
''' </summary>
<ComVisible(True)> _
Public Class PDF3DViewCollection
	Inherits CollectionBase

#Region "Indexer"


	''' <summary>
	''' Indexer to the collection.
	''' </summary>
	Default Public Property Item(ByVal index As Integer) As PDF3DView
		Get
			' The cast cannot fail for stored items because every write is validated; an index
			' outside 0 to Count-1 makes the list throw ArgumentOutOfRangeException.
			Return DirectCast(List(index), PDF3DView)
		End Get
		Set(ByVal value As PDF3DView)
			List(index) = value
		End Set
	End Property


#End Region


#Region "Methods"


	''' <exclude/>
	Public Function Add(ByVal value As PDF3DView) As Integer
		' Returns the zero-based position at which the view was appended.
		Return List.Add(value)
	End Function

	''' <exclude/>
	Public Function IndexOf(ByVal value As PDF3DView) As Integer
		Return List.IndexOf(value)
	End Function

	''' <exclude/>
	Public Sub Insert(ByVal index As Integer, ByVal value As PDF3DView)
		List.Insert(index, value)
	End Sub

	''' <exclude/>
	Public Sub Remove(ByVal value As PDF3DView)
		List.Remove(value)
	End Sub

	''' <exclude/>
	Public Function Contains(ByVal value As PDF3DView) As Boolean
		Return List.Contains(value)
	End Function

#End Region


#Region "Event protocols"


	''' <exclude/>
	Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
	End Sub

	''' <exclude/>
	Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
	End Sub

	''' <exclude/>
	Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
	End Sub

	''' <exclude/>
	Protected Overrides Sub OnValidate(ByVal value As Object)
		' The test compares exact types, so an instance of a class derived from PDF3DView is
		' rejected just like an unrelated object; since CollectionBase validates before changing
		' the list, a rejected value leaves the collection unchanged.
		If value.GetType() IsNot GetType(PDF3DView) Then
			Throw New ArgumentException("value must be of type PDF3DView.", "value")
		End If
	End Sub


#End Region

End Class

End Namespace
