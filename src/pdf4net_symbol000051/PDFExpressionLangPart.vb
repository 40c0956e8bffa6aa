' Holds a list of PDFStream items and writes them as a PDF array in square brackets. Items of type
' pdf4net_symbol000051.pdf4net_symbol00008 are written as indirect references in the N 0 R form,
' and the other items write themselves. The GetAs methods and getRectangle read the items as
' pdf4net_symbol00002.pdf4net_symbol00007 numbers. OnEndStreamDetected is forwarded to every item.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol000051
	Friend Class PDFExpressionLangPart
		Inherits Global.pdf4net_symbol00005.TokenLangPart
		Private itemsArray As List(Of Global.pdf4net_symbol00008.PDFStream)
#Region "Constructor"

		Public Sub New()
			itemsArray = New List(Of Global.pdf4net_symbol00008.PDFStream)()
		End Sub

		Public Sub New(ByVal items As List(Of Global.pdf4net_symbol00008.PDFStream))
			' Keeps the caller's List instance, so changes made through either side are seen by
			' both.
			itemsArray = items
		End Sub

		Public Sub New(ByVal values() As Single)
			Me.New()

			Dim i As Integer
			For i = 0 To values.Length - 1
				' Each Single is widened to Double and wrapped as a
				' pdf4net_symbol00002.pdf4net_symbol00007.
				itemsArray.Add(New Global.pdf4net_symbol00002.pdf4net_symbol00007(CDbl(values(i))))
			Next
		End Sub
#End Region

#Region "Properties"

		Public Property Items() As List(Of Global.pdf4net_symbol00008.PDFStream)
			Get
				Return itemsArray
			End Get
			Set(ByVal value As List(Of Global.pdf4net_symbol00008.PDFStream))
				itemsArray = value
			End Set
		End Property
#End Region

#Region "Particular Methods"
		Public Function GetAsInt32Array() As Int32()
			Dim v(itemsArray.Count - 1) As Int32
			Dim i As Integer
			Dim numVal As Global.pdf4net_symbol00002.pdf4net_symbol00007

			For i = 0 To v.Length - 1
				' Every item must be a pdf4net_symbol00002.pdf4net_symbol00007. Any other type
				' makes TryCast return Nothing, and the next line then throws
				' NullReferenceException. An empty list returns an empty array.
				numVal = TryCast(itemsArray(i), Global.pdf4net_symbol00002.pdf4net_symbol00007)
				' Fix truncates toward zero, e.g. 2.7 becomes 2 and -2.7 becomes -2.
				v(i) = CInt(Fix(numVal.pdf4net_symbol00002()))
			Next
			Return v
		End Function

		Public Function GetAsSingleArray() As Single()
			Dim v(itemsArray.Count - 1) As Single
			Dim i As Integer
			Dim numVal As Global.pdf4net_symbol00002.pdf4net_symbol00007

			For i = 0 To v.Length - 1
				numVal = TryCast(itemsArray(i), Global.pdf4net_symbol00002.pdf4net_symbol00007)
				v(i) = CType(numVal.pdf4net_symbol00002(), Global.System.Single)
			Next

			Return v
		End Function

		Public Function GetAsDoubleArray() As Double()
			Dim v(itemsArray.Count - 1) As Double
			Dim i As Integer
			Dim numVal As Global.pdf4net_symbol00002.pdf4net_symbol00007

			For i = 0 To v.Length - 1
				numVal = TryCast(itemsArray(i), Global.pdf4net_symbol00002.pdf4net_symbol00007)
				v(i) = numVal.pdf4net_symbol00002()
			Next

			Return v
		End Function

		Public Overrides Function ToString() As String
			Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
			sb.Append("[")
			Dim i As Integer

			' Each entry is followed by a space, so items printing as 1 and 2 give "[1 2 ]".
			For i = 0 To itemsArray.Count - 1
				Dim vi = TryCast(itemsArray(i), Global.pdf4net_symbol000051.pdf4net_symbol00008)
				If (vi IsNot Nothing) Then
					sb.AppendFormat("{0} 0 R ", vi.pdf4net_symbol00006())
				Else
					sb.AppendFormat("{0} ", itemsArray(i).ToString())
				End If
			Next
			sb.Append("]")

			Return sb.ToString()
		End Function

		Public Function getRectangle() As Global.pdf4net_symbol000041.pdf4net_symbol00008
			Dim rect As Global.pdf4net_symbol000041.pdf4net_symbol00008 = Nothing
			' Returns Nothing unless there are exactly four items.
			If (itemsArray.Count = 4) Then
				Dim x0, y0, x1, y1 As Single

				x0 = CType(TryCast(itemsArray(0), Global.pdf4net_symbol00002.pdf4net_symbol00007).pdf4net_symbol00002(), Single)
				y0 = CType(TryCast(itemsArray(1), Global.pdf4net_symbol00002.pdf4net_symbol00007).pdf4net_symbol00002(), Single)
				x1 = CType(TryCast(itemsArray(2), Global.pdf4net_symbol00002.pdf4net_symbol00007).pdf4net_symbol00002(), Single)
				y1 = CType(TryCast(itemsArray(3), Global.pdf4net_symbol00002.pdf4net_symbol00007).pdf4net_symbol00002(), Single)

				Dim swp As Single

				' The corners are normalised so that x0 <= x1 and y0 <= y1, e.g. [10 50 0 20]
				' yields 0, 20, 10, 50.
				If (x1 < x0) Then
					swp = x0
					x0 = x1
					x1 = swp
				End If

				If (y1 < y0) Then
					swp = y0
					y0 = y1
					y1 = swp
				End If

				rect = New Global.pdf4net_symbol000041.pdf4net_symbol00008(x0, y0, x1, y1)
			End If

			Return rect
		End Function

#End Region

#Region "Overriden Methods"
		Public Overrides Sub WriteObject(ByVal npos As Integer, ByVal security As PDFSecurityManager, ByVal s As Stream, ByVal length As Int64)
			writeStringToStream(s, "[")
			Dim i As Integer
			For i = 0 To itemsArray.Count - 1
				' Items of this type are written as references. Every other item writes its own
				' content, followed by a space separator.
				Dim val = TryCast(itemsArray(i), Global.pdf4net_symbol000051.pdf4net_symbol00008)
				If (val IsNot Nothing) Then
					writeStringToStream(s, String.Format("{0} 0 R ", val.pdf4net_symbol00006()))
				Else
					itemsArray(i).WriteObject(npos, security, s, length)
					writeStringToStream(s, " ")
				End If
			Next
			writeStringToStream(s, "]")
		End Sub

		Public Overrides Sub OnEndStreamDetected()
			Dim i As Integer
			For i = 0 To itemsArray.Count - 1
				itemsArray(i).OnEndStreamDetected()
			Next
		End Sub
#End Region
	End Class
End Namespace
