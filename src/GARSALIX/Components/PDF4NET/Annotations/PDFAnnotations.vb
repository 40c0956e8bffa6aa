Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports System.Runtime.InteropServices
Imports System.Collections


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' Holds a collection of <see cref="PDFAnnotation" /> objects in a page. 
''' Implements the IEnumerable interface.
''' </summary>
<ComVisible(True)> _
Public NotInheritable Class PDFAnnotations
	Inherits PDFObject
	Implements IEnumerator, IEnumerable


#Region "Members"


	Private page As PDFPage

	''' <summary>
	''' The collection is its own enumerator, so this cursor is shared: two loops over the same
	''' instance at the same time move one position. -1 means before the first item.
	''' </summary>
	Private index As Integer = -1

	Private arrayAnnots As New ArrayList


#End Region


#Region "Constructor"


	Friend Sub New(ByVal page As PDFPage)
		Me.page = page
	End Sub


#End Region


#Region "Internal properties"


	Friend Property ParentPage() As PDFPage
		Get
			Return page
		End Get
		Set(ByVal value As PDFPage)
			page = value
		End Set
	End Property

	Friend ReadOnly Property AnnotationList() As ArrayList
		Get
			Return arrayAnnots
		End Get
	End Property



#End Region


#Region "Public properties"


	''' <summary>
	''' Returns the number of annotations in this collection.
	''' </summary>
	Public ReadOnly Property Count() As Integer
		Get
			Return arrayAnnots.Count
		End Get
	End Property

	''' <summary>
	''' Returns the annotation at the specified index in the collection.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal index As Integer) As PDFAnnotation
		Get
			If index < 0 OrElse index >= arrayAnnots.Count Then
				Throw New ArgumentOutOfRangeException("index", index, "The annotation index is out of range.")
			End If

			Return DirectCast(arrayAnnots(index), PDFAnnotation)
		End Get
	End Property

#End Region


#Region "IEnumerator interface properties"

	''' <summary>
	''' Current Enumerator
	''' </summary>
	Public ReadOnly Property Current() As Object Implements IEnumerator.Current
		Get
			' Reading Current before MoveNext, or after MoveNext has returned False, uses index
			' -1, and ArrayList throws ArgumentOutOfRangeException.
			Return arrayAnnots(index)
		End Get
	End Property


#End Region


#Region "Public methods"


	''' <summary>
	''' Moves the enumerator to the next element
	''' </summary>
	Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
		index += 1

		If index >= arrayAnnots.Count Then
			' Resetting at the end lets the next For Each start from the first annotation without
			' an explicit Reset call.
			Reset()
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Resets the enumerator
	''' </summary>
	Public Sub Reset() Implements IEnumerator.Reset
		index = -1
	End Sub

	''' <exclude/>
	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Reset()
		Return Me
	End Function

	''' <summary>
	''' Adds an annotation to the collection.
	''' </summary>
	Public Sub Add(ByVal annotation As PDFAnnotation)
		' Add goes through Insert so appended annotations get the same page assignment and poster
		' handling.
		Insert(arrayAnnots.Count, annotation)
	End Sub

	''' <summary>
	''' Inserts an annotation to the collection starting at the specified index.
	''' </summary>
	Public Sub Insert(ByVal index As Integer, ByVal annotation As PDFAnnotation)
		annotation.AssignPage(page)
		arrayAnnots.Insert(index, annotation)

		' A movie poster is registered as a new image in the document's XObject collection and
		' kept by the movie annotation. This needs an owner page that has a document.
		If TypeOf annotation Is PDFMovieAnnotation AndAlso (TryCast(annotation, PDFMovieAnnotation)).Poster IsNot Nothing Then
			Dim poster As PDFImage = (TryCast(annotation, PDFMovieAnnotation)).Poster
			Dim posterImage As PDFImageStream = poster.createImageDefinition()
			posterImage.Document = page.Document
			page.Document.XObjectCollection.Add(posterImage)
			TryCast(annotation, PDFMovieAnnotation).PosterImage = posterImage
		End If
	End Sub

	''' <summary>
	''' Removes the annotation at the specified index.
	''' </summary>
	Public Sub RemoveAt(ByVal index As Integer)
		arrayAnnots.RemoveAt(index)
	End Sub

	''' <summary>
	''' Removes an annotation from the collection.
	''' </summary>
	Public Sub Remove(ByVal annotation As PDFAnnotation)
		arrayAnnots.Remove(annotation)
	End Sub

	''' <summary>
	''' Clears the annotation collection.
	''' </summary>
	Public Sub Clear()
		arrayAnnots.Clear()
	End Sub

#End Region

End Class

End Namespace
