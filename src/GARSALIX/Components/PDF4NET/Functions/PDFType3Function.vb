Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Functions
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFType3Function
		Inherits PDFFunction
		''' <summary>
		''' Child functions, one per subdomain, in subdomain order. The collection starts empty, so
		''' the writers and CalculateOutputs can read Count without a null check.
		''' </summary>
		Protected functions_Renamed As PDFFunctions = New PDFFunctions()

		Public Sub New()
		End Sub

		Public ReadOnly Property Functions() As PDFFunctions
			Get
				Return Me.functions_Renamed
			End Get
		End Property

		''' <summary>
		''' Replaces the whole child collection. The public Functions property only exposes the
		''' current collection and cannot swap it.
		''' </summary>
		Friend Sub SetFunctions(ByVal newFunctions As PDFFunctions)
			Me.functions_Renamed = newFunctions
		End Sub

		''' <summary>
		''' Split points between neighbouring subdomains, read from the start in ascending order by
		''' CalculateOutputs. With n children, n-1 entries separate them, and any entry past those
		''' can only serve as an upper end.
		''' </summary>
		Protected bounds_Renamed() As Single
		Public Property Bounds() As Single()
			Get
				Return Me.bounds_Renamed
			End Get
			Set(ByVal Value As Single())
				Me.bounds_Renamed = Value
			End Set
		End Property

		''' <summary>
		''' Two numbers per child, in child order. Pair k is the interval that child k's input is
		''' mapped onto. A null or too short array makes CalculateOutputs fall back to 0 and 1 for
		''' that child.
		''' </summary>
		Private _encode() As Single
		Public Property Encode() As Single()
			Get
				Return Me._encode
			End Get
			Set(ByVal Value As Single())
				Me._encode = Value
			End Set
		End Property

		''' <summary>
		''' Skips the work when this object was already written to this same stream, so a child
		''' shared by several parents is emitted once. Children go out first, each given this
		''' object's document, and are then referenced below by their ObjectNumber.
		''' </summary>
		Friend Overrides Sub WriteObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef lenObj As Integer)
			If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Return
			isObjectSaved = True
			lastSaveObjectStream = pdfStream
			Dim i As Integer
			For i = 0 To Me.functions_Renamed.Count - 1
				Me.functions_Renamed(i).PDFDocument = Me.document
				Me.functions_Renamed(i).WriteObjectToStream(pdfStream, lenObj)
			Next

			MyBase.WriteObjectToStream(pdfStream, lenObj)

			Dim sb As New System.Text.StringBuilder
			' The dictionary is only assembled here. It reaches the stream in one write after all
			' optional keys are appended, and each key is written only when its array is set.
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 3" & ControlChars.Lf, Me.objectID)
			If MyBase.domain IsNot Nothing Then
				sb.Append("/Domain [")
				For i = 0 To MyBase.domain.Length - 1
					' Uses the invariant culture with at most three decimals, so 0.33333 is
					' written as 0.333 and 1 as 1, whatever the machine's decimal separator.
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.domain(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			If MyBase.range IsNot Nothing Then
				sb.Append("/Range [")
				For i = 0 To MyBase.range.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.range(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me.functions_Renamed.Count > 0 Then
				sb.Append("/Functions [")
				For i = 0 To Me.functions_Renamed.Count - 1
					' Each child becomes an indirect reference of the form "n 0 R", with the
					' generation always 0.
					sb.AppendFormat("{0} 0 R ", Me.functions_Renamed(i).ObjectNumber)
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me._encode IsNot Nothing Then
				sb.Append("/Encode [")
				For i = 0 To Me._encode.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me._encode(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me.bounds_Renamed IsNot Nothing Then
				sb.Append("/Bounds [")
				For i = 0 To Me.bounds_Renamed.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me.bounds_Renamed(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

			WriteStringToStream(pdfStream, sb.ToString())
		End Sub

		''' <summary>
		''' Writes the children's entries before this object's own, matching the order in which
		''' WriteObjectToStream emits the objects.
		''' </summary>
		Friend Overrides Sub WriteXrefToStream(ByVal pdfStream As System.IO.Stream)
			If isXrefSaved AndAlso lastSaveXrefStream Is pdfStream Then Return
			isXrefSaved = True
			lastSaveXrefStream = pdfStream
			For i As Integer = 0 To Me.functions_Renamed.Count - 1
				Me.functions_Renamed(i).WriteXrefToStream(pdfStream)
			Next
			MyBase.WriteXrefToStream(pdfStream)
		End Sub

		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)
			For i As Integer = 0 To Me.functions_Renamed.Count - 1
				Me.functions_Renamed(i).AssignObjectToFirstPage(firstPageID)
			Next
		End Sub

		''' <summary>
		''' Numbers the children before this object. pdfObjectID is passed by reference, so each
		''' call can move it on before the parent takes its own number.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			For i As Integer = 0 To Me.functions_Renamed.Count - 1
				Me.functions_Renamed(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			' Returns at once when this object is already saved in the document's current save
			' session. Children are then saved before the parent dictionary that refers to them.
			If IsSaved(doc.GetSaveSessionID()) Then Return
			For i As Integer = 0 To Me.functions_Renamed.Count - 1
				Me.functions_Renamed(i).SaveObject(doc, pdfStream)
			Next
			MyBase.SaveObject(doc, pdfStream)
			Dim sb As System.Text.StringBuilder = New StringBuilder
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 3" & ControlChars.Lf, Me.objectID)
			If MyBase.domain IsNot Nothing Then
				sb.Append("/Domain [")
				For i As Integer = 0 To MyBase.domain.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.domain(i))
				Next i
				sb.Append("]" & ControlChars.Lf)
			End If
			If MyBase.range IsNot Nothing Then
				sb.Append("/Range [")
				For i As Integer = 0 To MyBase.range.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.range(i))
				Next i
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me.functions_Renamed.Count > 0 Then
				sb.Append("/Functions [")
				For i As Integer = 0 To Me.functions_Renamed.Count - 1
					sb.AppendFormat("{0} 0 R ", Me.functions_Renamed(i).ObjectNumber)
				Next i
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me._encode IsNot Nothing Then
				sb.Append("/Encode [")
				For i As Integer = 0 To Me._encode.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me._encode(i))
				Next i
				sb.Append("]" & ControlChars.Lf)
			End If
			If Me.bounds_Renamed IsNot Nothing Then
				sb.Append("/Bounds [")
				For i As Integer = 0 To Me.bounds_Renamed.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me.bounds_Renamed(i))
				Next i
				sb.Append("]" & ControlChars.Lf)
			End If
			sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
			' The bytes written between startPos and endPos are the size recorded for this object
			' in the document's cross-reference list.
			Dim startPos As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, sb)
			Dim endPos As Long = pdfStream.Position
			doc.UpdateCrossRefList(objectID, endPos - startPos)
		End Sub

		''' <summary>
		''' The stitching: the input (clipped to the domain) selects the function of its
		''' subdomain by Bounds, is mapped by Encode onto that function's domain, and that function
		''' gives the outputs.
		''' </summary>
		Friend Overrides Function CalculateOutputs(ByVal inputs As Single()) As Single()
			' With no children there is nothing to evaluate, and the result is an empty array.
			If Me.functions_Renamed.Count = 0 Then Return New Single() {}
			Dim d0 As Single = 0
			Dim d1 As Single = 1
			If Me.Domain IsNot Nothing AndAlso Me.Domain.Length >= 2 Then
				d0 = Me.Domain(0)
				d1 = Me.Domain(1)
			End If
			' Only the first input is used, clamped into the domain. With a domain of 0 to 1, an
			' input of 1.4 becomes 1.
			Dim x As Single = Math.Min(Math.Max(inputs(0), d0), d1)
			Dim k As Integer = 0
			If Me.bounds_Renamed IsNot Nothing Then
				' Counts how many bounds are at or below x. An x equal to a bound therefore picks
				' the subdomain above it.
				While k < Me.bounds_Renamed.Length AndAlso x >= Me.bounds_Renamed(k)
					k += 1
				End While
			End If
			' Keeps k a valid child index even when Bounds has as many entries as there are
			' children, or more.
			k = Math.Min(k, Me.functions_Renamed.Count - 1)
			Dim low As Single = If(k = 0, d0, Me.bounds_Renamed(k - 1))
			' The selected subdomain runs from the previous bound, or the domain start, up to the
			' next bound, or the domain end.
			Dim high As Single = If(Me.bounds_Renamed Is Nothing OrElse k >= Me.bounds_Renamed.Length, d1, Me.bounds_Renamed(k))
			Dim e0 As Single = 0
			Dim e1 As Single = 1
			If Me._encode IsNot Nothing AndAlso Me._encode.Length >= 2 * k + 2 Then
				e0 = Me._encode(2 * k)
				e1 = Me._encode(2 * k + 1)
			End If
			' Linear map of x from the subdomain onto the encode pair. Take Domain 0 to 1, Bounds
			' [0.5], Encode [0 1 1 0] and x = 0.75. Then k = 1, low = 0.5, high = 1, e0 = 1 and e1
			' = 0, so mapped = 1 + 0.25 * -1 / 0.5 = 0.5. A zero-width subdomain returns e0 and
			' avoids a division by zero.
			Dim mapped As Single = If(high = low, e0, e0 + (x - low) * (e1 - e0) / (high - low))
			Return Me.functions_Renamed(k).CalculateOutputs(New Single() {mapped})
		End Function

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim other As PDFType3Function = TryCast(obj, PDFType3Function)
			If other Is Nothing Then Return False
			' Requires equal base data, Bounds and Encode, then the same number of children with
			' each pair equal in order.
			Dim ret As Boolean = MyBase.Equals(obj)
			If Not ret Then Return False
			ret = Utils.Equals(Me.bounds_Renamed, other.Bounds)
			If Not ret Then Return False
			ret = Utils.Equals(Me._encode, other.Encode)
			If Not ret Then Return False
			If Me.functions_Renamed.Count <> other.Functions.Count Then Return False
			For i As Integer = 0 To Me.functions_Renamed.Count - 1
				If Not Me.functions_Renamed(i).Equals(other.Functions(i)) Then Return False
			Next
			Return True
		End Function

	End Class
End Namespace
