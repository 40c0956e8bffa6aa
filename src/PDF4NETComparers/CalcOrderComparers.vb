Imports System
Imports System.Collections

Namespace PDF4NETComparers
    ''' <summary>
    ''' Orders form fields for any sort that takes an IComparer, such as ArrayList.Sort; fields with
    ''' equal CalcOrderIndex compare as 0, so the sort decides their relative order.
    ''' </summary>
    Friend Class CalcOrderComparer
        Implements IComparer

        Public Sub New()
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' CType of Nothing gives Nothing, so a null element passes the cast and fails on the
            ' CalcOrderIndex read instead.
            Dim firstField As GARSALIX.Components.PDF4NET.Forms.PDFField = CType(x, GARSALIX.Components.PDF4NET.Forms.PDFField)
            Dim secondField As GARSALIX.Components.PDF4NET.Forms.PDFField = CType(y, GARSALIX.Components.PDF4NET.Forms.PDFField)
            ' Sorts ascending by CalcOrderIndex: 3 against 5 gives -2, so 3 comes first. Both
            ' arguments must be PDFField, or the cast throws.
            Return firstField.CalcOrderIndex - secondField.CalcOrderIndex
        End Function
    End Class

    ''' <summary>
    ''' Has the same body as CalcOrderComparer, so both give one order, but an edit to one doesn't
    ''' reach the other.
    ''' </summary>
    Friend Class FieldCalcOrderComparer
        Implements IComparer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only the sign matters: 7 against 2 gives 5, and 4 against 4 gives 0.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim firstField As GARSALIX.Components.PDF4NET.Forms.PDFField = CType(x, GARSALIX.Components.PDF4NET.Forms.PDFField)
            Dim secondField As GARSALIX.Components.PDF4NET.Forms.PDFField = CType(y, GARSALIX.Components.PDF4NET.Forms.PDFField)
            ' Same ordering as CalcOrderComparer, by ascending CalcOrderIndex.
            Return firstField.CalcOrderIndex - secondField.CalcOrderIndex
        End Function
    End Class
End Namespace
