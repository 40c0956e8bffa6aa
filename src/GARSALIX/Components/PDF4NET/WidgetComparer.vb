' Two IComparer implementations for sorting PDFWidgetAnnotation objects. WidgetComparer orders
' widgets by page position, then by CalcOrderIndex. WidgetTabOrderComparer orders them by TabOrder
' alone.
Imports GARSALIX.Components.PDF4NET.Forms
Imports System.Collections

Namespace GARSALIX.Components.PDF4NET
	Friend Class WidgetComparer
		Implements IComparer
		#Region "IComparer Members"

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			Dim widgetA As PDFWidgetAnnotation = DirectCast(x, PDFWidgetAnnotation)
			Dim widgetB As PDFWidgetAnnotation = DirectCast(y, PDFWidgetAnnotation)
			Dim indexA As Integer = -1
			Dim indexB As Integer = -1
			' If either widget's page has no document, both indices stay -1 and only
			' CalcOrderIndex decides. A page that is missing from the Pages list also gives -1 and
			' sorts first.
			If widgetA.ParentPage.Document IsNot Nothing AndAlso widgetB.ParentPage.Document IsNot Nothing Then
				indexA = widgetA.ParentPage.Document.Pages.IndexOf(widgetA.ParentPage)
				indexB = widgetB.ParentPage.Document.Pages.IndexOf(widgetB.ParentPage)
			End If

			If indexA <> indexB Then
				' Both values are page indices, so the subtraction stays small. For example, page
				' 2 against page 5 gives -3.
				Return indexA - indexB
			End If

			Return widgetA.CalcOrderIndex - widgetB.CalcOrderIndex
		End Function

		#End Region
	End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET
	''' <summary>
	''' Orders widgets by their tab order index.
	''' </summary>
	Friend Class WidgetTabOrderComparer
		Implements IComparer

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			Return DirectCast(x, PDFWidgetAnnotation).TabOrder.CompareTo(DirectCast(y, PDFWidgetAnnotation).TabOrder)
		End Function
	End Class
End Namespace
