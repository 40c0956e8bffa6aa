' Flattens a tree of form fields into a new collection that holds only the leaves.
' GetTerminalFields passes each top-level field to the recursive AddTerminalFields, which follows
' Kids down to fields without children. Each leaf becomes a new field whose Name is the dotted
' path from the root. The original tree is left unchanged.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Forms.Common

Namespace PdfFormImport

''' <summary>
''' Renames the fields of a form
''' </summary>
Friend Class FdfFieldImport
	Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

    ''' <summary>
    ''' Form fields
    ''' </summary>
    ''' <returns></returns>
    Public Property Fields() As GARSALIX.Components.PDF4NET.Forms.FDFFieldCollection
    Public Property Annotations() As ArrayList
	Public Property FileSpecification() As Global.PdfCore.PdfFileSpecification

    ''' <summary>
    ''' Returns the terminal fields, each named with its fully qualified name
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetTerminalFields() As GARSALIX.Components.PDF4NET.Forms.FDFFieldCollection
        Dim result As New GARSALIX.Components.PDF4NET.Forms.FDFFieldCollection()
		' When Fields is Nothing, the result is an empty collection.
		If Not Fields Is Nothing Then
			Dim i As Integer
			For i = 0 To Fields.Count - 1

				Dim field As GARSALIX.Components.PDF4NET.Forms.FDFField = Fields(i)
				' The top-level name starts the dotted path.
				AddTerminalFields(result, field.Name, field)
			Next
		End If
        Return result
    End Function
    Private Sub AddTerminalFields(ByVal target As GARSALIX.Components.PDF4NET.Forms.FDFFieldCollection, ByVal fullName As String, ByVal field As GARSALIX.Components.PDF4NET.Forms.FDFField)
        ' An empty Kids collection counts as a leaf, just like Nothing.
        If Not field.Kids Is Nothing AndAlso field.Kids.Count > 0 Then
			Dim i As Integer = 0
			Do While i < field.Kids.Count
				Dim kid As GARSALIX.Components.PDF4NET.Forms.FDFField = field.Kids(i)
				' For example, "addr" with kid "city" gives "addr.city", and its kid "zip" gives
				' "addr.city.zip".
				AddTerminalFields(target, fullName & "." & kid.Name, kid)
				i += 1
			Loop

		Else
			' Only leaves are added, so values set on parent fields do not appear in the result.
			Dim copy As New GARSALIX.Components.PDF4NET.Forms.FDFField()
			copy.Name = fullName
			copy.Value = field.Value
			copy.Options = field.Options
			copy.RichValue = field.RichValue
			copy.FieldFlags = field.FieldFlags
			copy.SetFieldFlags = field.SetFieldFlags
			copy.ClearFieldFlags = field.ClearFieldFlags
			copy.WidgetFlags = field.WidgetFlags
			copy.Action = field.Action


			' Leaves are added depth-first, in the order of the kids.
			target.Add(copy)
		End If
    End Sub
End Class
End Namespace
