' Orders markup annotations so that an annotation comes before its own popup, and annotations
' without a popup come before those with one. Anything that is not a markup annotation sorts ahead
' of markup annotations.
Imports System.Collections
Imports GARSALIX.Components.PDF4NET.Annotations

Namespace PdfMarkup
	Friend Class PdfMarkupComparer
		Implements IComparer

		#Region "IComparer Members"

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			Dim fst As PDFBaseMarkupAnnotation = TryCast(x, PDFBaseMarkupAnnotation)
			Dim snd As PDFBaseMarkupAnnotation = TryCast(y, PDFBaseMarkupAnnotation)

			If Not fst Is Nothing AndAlso Not snd Is Nothing Then
				If fst.Popup Is Nothing AndAlso snd.Popup Is Nothing Then
					Return 0
				ElseIf fst.Popup Is Nothing Then
					Return -1
				ElseIf snd.Popup Is Nothing Then
					Return 1
				Else
					' Pairs with popups that are not linked to each other compare as equal, so
					' they keep no defined order.
					If fst.Popup Is snd.Popup Then
						Return 0
					ElseIf fst Is snd.Popup Then
						Return -1
					ElseIf fst.Popup Is snd Then
						Return 1
					Else
						Return 0
					End If
				End If
			ElseIf fst Is Nothing AndAlso snd Is Nothing Then
				Return 0
			ElseIf fst Is Nothing Then
				Return -1
			Else
				Return 1
			End If
		End Function

		#End Region
	End Class
End Namespace
