#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Imaging

Imports GARSALIX.Components.PDF4NET.PDFFile

#End Region

Namespace GARSALIX.Components.PDF4NET.Forms

#Region " FDFField "

	''' <summary>
	''' Holds one form field's name and value. The Friend constructor means instances are only
	''' created inside this assembly.
	''' </summary>
	<ComVisible(True)>
	Public NotInheritable Class FDFField

		Inherits PDFImportedObject

		Friend Sub New()
		End Sub

		Friend Property dictionary() As FDFDictionarySubsection
		Friend Property dictionaryObjectID() As Integer
		Friend Property Parent() As FDFField
		Friend Property Kids() As FDFFieldCollection
		''' <summary>
		''' Starts as an empty string, so Name is never Nothing unless a caller assigns it.
		''' </summary>
		Friend Property fieldName() As String = ""

		Public ReadOnly Property Name() As String
			Get
				Return fieldName
			End Get
		End Property

		Friend Property fieldValue() As String = ""

		Public ReadOnly Property Value() As String
			Get
				Return fieldValue
			End Get
		End Property

		''' <summary>
		''' Offsets and lengths default to Long.MaxValue until assigned.
		''' </summary>
		Friend Property contentTextOffset() As Int64 = Long.MaxValue
		Friend Property contentTextLength() As Int64 = Long.MaxValue
		Friend Property nameOffset() As Int64 = Long.MaxValue
		Friend Property nameLength() As Int64 = Long.MaxValue
		Friend Property valueOffset() As Int64 = Long.MaxValue
		Friend Property valueLength() As Int64 = Long.MaxValue
		Friend Property widgetsList() As ArrayList
		Friend Property psWidgetObject() As PDFImportedObject
		Friend Property parentDocument() As PDFImportedObject
		Friend Property referencingArray() As PDFImportedObject

		''' <summary>
		''' Depth of the field in the /Fields tree: 0 for a field of the /Fields array, 1 for its
		''' kids, and so on.
		''' </summary>
		Friend Property Level() As Integer

		''' <summary>
		''' The /Ff, /SetFf and /ClrFf entries, and the annotation flags /F, /SetF and /ClrF.
		''' Long.MaxValue marks an entry the field does not hold.
		''' </summary>
		Friend Property FieldFlags() As Long = Long.MaxValue
		Friend Property SetFieldFlags() As Long = Long.MaxValue
		Friend Property ClearFieldFlags() As Long = Long.MaxValue
		Friend Property WidgetFlags() As Long = Long.MaxValue
		Friend Property SetWidgetFlags() As Long = Long.MaxValue
		Friend Property ClearWidgetFlags() As Long = Long.MaxValue

		''' <summary>
		''' The /Opt entries of a choice field, as strings or as [export value, text] lists.
		''' </summary>
		Friend Property Options() As ArrayList
		Friend Property Action() As FDFAction
		Friend Property AdditionalActions() As FDFAdditional

		''' <summary>
		''' The annotation flags of the parent field, Long.MaxValue when there is no parent or it
		''' holds none.
		''' </summary>
		Friend ReadOnly Property ParentWidgetFlags() As Long
			Get
				If Parent Is Nothing Then Return Long.MaxValue
				Return Parent.WidgetFlags
			End Get
		End Property

		''' <summary>
		''' A copy of the field named fullName. Its kids are its widgets (kids without a name),
		''' an empty collection when it has none, as the form fields' Import reads them.
		''' </summary>
		Friend Function Clone(ByVal fullName As String) As FDFField
			Dim copy As FDFField = DirectCast(MemberwiseClone(), FDFField)
			copy.fieldName = fullName
			If copy.Kids Is Nothing Then copy.Kids = New FDFFieldCollection()
			Return copy
		End Function

	End Class

#End Region

#Region " FDFFieldCollection "

	''' <summary>
	''' Contains a collection of fields from a form
	''' </summary>
	<ComVisible(True)>
	Public NotInheritable Class FDFFieldCollection

		Implements IEnumerator
		Implements IEnumerable

		''' <summary>
		''' Position used by the collection's own IEnumerator members. GetEnumerator returns a
		''' separate enumerator, so each For Each keeps its own position.
		''' </summary>
		Private currentEnumeratorIndex As Int32 = -1
		Private fieldList As ArrayList = New ArrayList()

		Friend Sub New()
		End Sub

		''' <summary>
		''' Gets the number of fields in this collection
		''' </summary>
		Public ReadOnly Property Count() As Int32
			Get
				Return fieldList.Count
			End Get
		End Property

		''' <summary>
		''' Gets a field based on its order
		''' </summary>
		''' <remarks>Orders start at index 0.</remarks>
		Default Public ReadOnly Property Item(ByVal index As Int32) As FDFField
			Get
				' Valid indexes are 0 to Count - 1. Any other value throws instead of returning
				' Nothing.
				If index < 0 OrElse index >= fieldList.Count Then
					Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
				End If

				Return CType(fieldList.Item(index), FDFField)
			End Get
		End Property

		''' <summary>
		''' Gets a field based on its name
		''' </summary>
		Default Public ReadOnly Property Item(ByVal name As String) As FDFField
			Get
				' Linear search that returns the first match. A later field with the same name is
				' reachable only by index.
				For i As Integer = 0 To fieldList.Count - 1
					If Me.Item(i).Name = name Then Return Me.Item(i)
				Next
				' Unknown names give Nothing, not an exception.
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' Returns the current FDFField when enumerating objects
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				' Before the first MoveNext or after the end the index is -1, and the ArrayList
				' throws.
				Return fieldList.Item(currentEnumeratorIndex)
			End Get
		End Property


		''' <summary>
		''' Advances the internal enumerator to the next field of the FDFFieldCollection
		''' </summary>
		''' <returns>True if the enumerator was successfully advanced to the next element; False if the enumerator has passed the end of the collection.</returns>
		Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
			currentEnumeratorIndex += 1

			If currentEnumeratorIndex >= fieldList.Count Then
				' Resetting at the end lets the next enumeration through these members start from
				' the first field again.
				Reset()
				Return False
			End If
			Return True
		End Function


		''' <summary>
		''' Sets the enumerator to its initial position, which is before the first element in the collection.
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			currentEnumeratorIndex = -1
		End Sub

		''' <summary>
		''' Returns an enumerator that iterates through the collection.
		''' </summary>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return fieldList.ToArray().GetEnumerator()
		End Function

		Friend Sub clear()
			fieldList.Clear()
		End Sub

		Friend Sub add(ByVal field As FDFField)
			fieldList.Add(field)
		End Sub

		Friend Sub add(ByVal fields As FDFFieldCollection)
			' The loop bound is read once, so passing this same collection appends each field a
			' second time instead of looping forever.
			For fieldIndex As Integer = 0 To fields.Count - 1
				' Copies references, so both collections hold the same FDFField objects.
				fieldList.Add(fields(fieldIndex))
			Next
		End Sub

		Public Function IndexOf(ByVal field As FDFField) As Int32
			Return fieldList.IndexOf(field)
		End Function

	End Class

#End Region

End Namespace
