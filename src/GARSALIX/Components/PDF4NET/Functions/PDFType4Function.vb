Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Functions
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFType4Function
		Inherits PDFFunction
		Public Sub New()

		End Sub

		''' <summary>
		''' Takes the PostScript calculator program as raw bytes. CalculateOutputs parses and runs
		''' these bytes on every call, so nothing is precompiled.
		''' </summary>
		Public Sub New(ByVal code() As Byte)
			MyBase.m_stream = code
		End Sub

		Public Property Stream() As Byte()
			Get
				Return m_stream
			End Get
			Set(ByVal Value() As Byte)
				m_stream = Value
			End Set
		End Property

		''' <summary>
		''' Guards against a second write to the same stream, like the other function writers, and
		''' emits the dictionary, then the stream data, then endobj.
		''' </summary>
		Friend Overrides Sub WriteObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef lenObj As Integer)
			If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Return
			isObjectSaved = True
			lastSaveObjectStream = pdfStream
			MyBase.WriteObjectToStream(pdfStream, lenObj)

			Dim sb As New System.Text.StringBuilder
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 4" & ControlChars.Lf, Me.objectID)
			If MyBase.domain IsNot Nothing Then
				sb.Append("/Domain [")
				For i As Integer = 0 To MyBase.domain.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.domain(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If
			If MyBase.range IsNot Nothing Then
				sb.Append("/Range [")
				For i As Integer = 0 To MyBase.range.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", MyBase.range(i))
				Next
				sb.Append("]" & ControlChars.Lf)
			End If

			' The data is passed through the document's security manager with this object's
			' number. The Length key must describe these bytes, not the raw program.
			Dim encodedData As Byte() = Util.PDFUtil.EncryptBytes(Me.m_stream, Me.document.SecurityManager, CInt(Me.objectID))
			' /Filter and /Length are written only when EncryptBytes returns data. The stream body
			' below is keyed on m_stream instead.
			If encodedData IsNot Nothing Then
				sb.Append("/Filter /FlateDecode" & ControlChars.Lf)
				sb.AppendFormat("/Length {0}" & ControlChars.Lf, encodedData.Length)
			End If
			sb.Append(">>" & ControlChars.Lf)
			WriteStringToStream(pdfStream, sb.ToString())

			If Me.m_stream IsNot Nothing Then
				WriteStringToStream(pdfStream, "stream" & ControlChars.Lf)
				pdfStream.Write(encodedData, 0, encodedData.Length)
				WriteStringToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf)
			End If
			WriteStringToStream(pdfStream, "endobj" & ControlChars.Lf)
		End Sub

		Friend Overrides Sub WriteXrefToStream(ByVal pdfStream As System.IO.Stream)
			If isXrefSaved AndAlso lastSaveXrefStream Is pdfStream Then Return
			isXrefSaved = True
			lastSaveXrefStream = pdfStream
			MyBase.WriteXrefToStream(pdfStream)
		End Sub

		''' <summary>
		''' Builds the same object as WriteObjectToStream, but takes the security manager from the
		''' document passed in. It returns early when the current save session already saved this
		''' object.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
			If IsSaved(doc.GetSaveSessionID()) Then Return
			MyBase.SaveObject(doc, pdfStream)
			Dim sb As StringBuilder = New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 4" & ControlChars.Lf, Me.objectID)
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

			Dim encodedData As Byte() = Util.PDFUtil.EncryptBytes(Me.m_stream, doc.SecurityManager, CInt(Me.objectID))
			If encodedData IsNot Nothing Then
				sb.Append("/Filter /FlateDecode" & ControlChars.Lf)
				sb.AppendFormat("/Length {0}" & ControlChars.Lf, encodedData.Length)
			End If
			sb.Append(">>" & ControlChars.Lf)
			' Everything from the dictionary to endobj counts toward the size recorded in the
			' cross-reference list.
			Dim startPos As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, sb)
			If Me.m_stream IsNot Nothing Then
				WriteObjectToStream(pdfStream, "stream" & ControlChars.Lf)
				pdfStream.Write(encodedData, 0, encodedData.Length)
				WriteObjectToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf)
			End If
			WriteObjectToStream(pdfStream, "endobj" & ControlChars.Lf)
			Dim endPos As Long = pdfStream.Position
			doc.UpdateCrossRefList(objectID, endPos - startPos)
		End Sub

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim other As PDFType4Function = TryCast(obj, PDFType4Function)
			If other Is Nothing Then Return False
			Dim ret As Boolean = MyBase.Equals(obj)
			If Not ret Then Return False
			' Two type 4 functions are equal only when their base data and their program bytes
			' match.
			ret = Utils.Equals(Me.m_stream, other.Stream)
			If Not ret Then Return False
			Return True
		End Function

		Friend Shared Shadows Function FromPDFObject(ByVal pdfElement As PDFItem) As PDFFunction
			' The program is the decoded data of the function stream.
			Dim pdfStream As PDFStream = TryCast(pdfElement, PDFStream)
			' Anything other than a stream yields Nothing.
			If pdfStream Is Nothing Then Return Nothing
			' Decodes the stream contents with the filter named in its dictionary, with an empty
			' name when none is given. Only these bytes are passed to the new function.
			Dim cont As Byte() = Utils.GetStreamBytes(pdfStream.contents, pdfStream.Dictionary.GetStringValue("/Filter", ""))
			Return New PDFType4Function(cont)
		End Function

		Friend Overrides Function CalculateOutputs(ByVal inputs() As Single) As Single()
			' Domain and Range must both be set here, because their lengths are read without a
			' null check. Range.Length \ 2 is the number of outputs popped at the end.
			Dim inputsLen As Integer = Me.Domain.Length \ 2
			Dim outputsLen As Integer = Me.Range.Length \ 2
			Dim engine As FunctionStack = New FunctionStack(128, True)
			Dim bufNew() As Single = New Single(outputsLen - 1) {}
			Dim i As Integer = 0
			' Inputs are pushed in order, so the first input sits deepest and the last is on top
			' when the program starts.
			While i < inputs.Length
				engine.Push(inputs(i))
				i = i + 1
			End While
			Dim cont() As Byte = Me.m_stream
			Dim offset As Integer = 0
			'skip ws and {
			While offset < cont.Length AndAlso IsWhiteSpace(cont(offset))
				offset += 1
			End While
			If offset < cont.Length Then
				If cont(offset) = 123 Then
					offset += 1
				End If
				Me.Execute(cont, offset, engine)
			End If
			'return outputs
			i = 0
			While i < outputsLen
				' Pops in reverse so the outputs keep stack order. A final stack of a b with two
				' outputs gives {a, b}.
				bufNew(outputsLen - 1 - i) = engine.PopNumber()
				i += 1
			End While
			Return bufNew
		End Function

		'Simple PostScript calculator parser
		Private Sub Execute(ByVal buf() As Byte, ByVal o As Integer, ByVal engine As FunctionStack)
			' Holds the text of each braced procedure read so far at this nesting level, in order
			' of appearance. if and ifelse consume it.
			Dim procedures As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection()
			'booleans are held as 1 and 0; whether the top operand is one, so not turns it logically
			Dim topIsBoolean As Boolean = False
			' ReadToken splits only on white space, so braces must stand apart. For example, "{1"
			' would be read as a single unknown token.
			Dim token As String = ReadToken(buf, o)
			While token.Length > 0
				'collect not executed code for if and ifelse
				If token = "{" Then
					' Reads up to the matching closing brace and keeps nested braces as text. An
					' inner procedure is therefore collected again when the outer body runs
					' through the recursive Execute.
					Dim braces As Integer = 1
					Dim sb As New System.Text.StringBuilder()
					While braces > 0
						token = ReadToken(buf, o)
						If token.Length = 0 Then
							braces = 0
						ElseIf token = "{" Then
							braces += 1
						ElseIf token = "}" Then
							braces -= 1
							If braces = 0 Then
								' Blanking the outer closing brace keeps it out of the stored
								' body. It also lets this token fall through the operator chain
								' below without effect.
								token = ""
							End If
						End If
						sb.Append(token & " ")
					End While
					procedures.Add(sb.ToString())
				End If
				'execute
				Dim i1 As Single, i2 As Single, i As Integer
				'add
				If token = "add" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(i2 + i1)
					'sub
				ElseIf token = "sub" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(i2 - i1)
					'mul
				ElseIf token = "mul" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(i2 * i1)
					'div
				ElseIf token = "div" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(i2 / i1)
					'idiv
				ElseIf token = "idiv" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					' Both operands are truncated toward zero before integer division. 7.9 2 idiv
					' gives 3.
					engine.Push(CSng(CInt(Fix(i2)) \ CInt(Fix(i1))))
					'mod
				ElseIf token = "mod" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					' VB Mod keeps the sign of the dividend, so -7 2 mod gives -1.
					engine.Push(CSng(CInt(Fix(i2)) Mod CInt(Fix(i1))))
					'neg
				ElseIf token = "neg" Then
					i1 = engine.PopNumber()
					engine.Push(-i1)
					'abs
				ElseIf token = "abs" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Abs(i1)))
					'ceiling
				ElseIf token = "ceiling" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Ceiling(i1)))
					'floor
				ElseIf token = "floor" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Floor(i1)))
					'round
				ElseIf token = "round" Then
					i1 = engine.PopNumber()
					' Math.Round without a mode rounds halves to even, so 2.5 becomes 2 and 3.5
					' becomes 4. cvi below behaves the same way.
					engine.Push(CSng(Math.Round(i1)))
					'truncate
				ElseIf token = "truncate" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Truncate(i1)))
					'sqrt
				ElseIf token = "sqrt" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Sqrt(i1)))
					'sin
				ElseIf token = "sin" Then
					' Angles are in degrees, so 90 sin gives 1 up to float precision.
					i1 = CSng(engine.PopNumber() * Math.PI / 180)
					engine.Push(CSng(Math.Sin(i1)))
					'cos
				ElseIf token = "cos" Then
					i1 = CSng(engine.PopNumber() * Math.PI / 180)
					engine.Push(CSng(Math.Cos(i1)))
					'atan
				ElseIf token = "atan" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					' Takes the rise first and the run on top, and returns degrees in 0 to 360. 1
					' 0 atan gives 90 and -1 0 atan gives 270.
					engine.Push(CSng((Math.Atan2(i2, i1) * 180 / Math.PI + 360) Mod 360))
					'exp
				ElseIf token = "exp" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					' The base is the deeper operand, so 2 3 exp gives 8.
					engine.Push(CSng(Math.Pow(i2, i1)))
					'ln
				ElseIf token = "ln" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Log(i1)))
					'log
				ElseIf token = "log" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Log10(i1)))
					'cvi
				ElseIf token = "cvi" Then
					i1 = engine.PopNumber()
					engine.Push(CSng(Math.Round(i1)))
					'cvr
				ElseIf token = "cvr" Then
					i1 = engine.PopNumber()
					engine.Push(i1)
					'eq
				ElseIf token = "eq" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 = i1, 1, 0))
					'ne
				ElseIf token = "ne" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 = i1, 0, 1))
					'gt
				ElseIf token = "gt" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 > i1, 1, 0))
					'ge
				ElseIf token = "ge" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 >= i1, 1, 0))
					'lt
				ElseIf token = "lt" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 < i1, 1, 0))
					'le
				ElseIf token = "le" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(If(i2 <= i1, 1, 0))
					'and
				ElseIf token = "and" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(CSng(CInt(Fix(i2)) And CInt(Fix(i1))))
					'or
				ElseIf token = "or" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(CSng(CInt(Fix(i2)) Or CInt(Fix(i1))))
					'xor
				ElseIf token = "xor" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(CSng(CInt(Fix(i2)) Xor CInt(Fix(i1))))
					'not
				ElseIf token = "not" Then
					i1 = engine.PopNumber()
					' After a comparison, true or false, the value is flipped logically, so 1 2 lt
					' not gives 0. Otherwise it is a bitwise complement, so 5 not gives -6.
					engine.Push(If(topIsBoolean, 1 - i1, CSng(Not CInt(Fix(i1)))))
					'bitshift
				ElseIf token = "bitshift" Then
					Dim s As Integer = CInt(Fix(engine.PopNumber()))
					Dim number As Integer = CInt(Fix(engine.PopNumber()))
					If s > 0 Then
						' A positive shift moves left and any other moves right. 1 3 bitshift
						' gives 8 and 16 -2 bitshift gives 4.
						engine.Push(CSng(number << s))
					Else
						engine.Push(CSng(number >> -s))
					End If
					'true
				ElseIf token = "true" Then
					engine.Push(1)
					'false
				ElseIf token = "false" Then
					engine.Push(CSng(0))
					'if
				ElseIf token = "if" Then
					i = CInt(Fix(engine.PopNumber()))
					' Runs the first stored procedure only when the condition is exactly 1. The
					' stored list is cleared either way.
					If i = 1 AndAlso procedures.Count > 0 Then
						Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(procedures.Item(0))
						Me.Execute(bytes, 0, engine)
					End If
					procedures.Clear()
					'ifelse
				ElseIf token = "ifelse" Then
					i = CInt(Fix(engine.PopNumber()))
					' Needs two stored procedures, picking the first for 1 and the second
					' otherwise. With fewer than two, the condition is popped, nothing runs and
					' the list is kept.
					If procedures.Count > 1 Then
						Dim bytes() As Byte = Nothing
						If i = 1 Then
							bytes = System.Text.Encoding.ASCII.GetBytes(procedures.Item(0))
						Else
							bytes = System.Text.Encoding.ASCII.GetBytes(procedures.Item(1))
						End If
						Me.Execute(bytes, 0, engine)
						procedures.Clear()
					End If
					'pop
				ElseIf token = "pop" Then
					engine.PopNumber()
					'exch
				ElseIf token = "exch" Then
					i1 = engine.PopNumber()
					i2 = engine.PopNumber()
					engine.Push(i1)
					engine.Push(i2)
					'dup
				ElseIf token = "dup" Then
					i1 = engine.PeekOperand()
					engine.Push(i1)
					'copy
				ElseIf token = "copy" Then
					i = CInt(Fix(engine.PopNumber()))
					If i >= 0 AndAlso i <= engine.Size() Then
						' j is the position of the first of the top i operands. Pushing onto the
						' top leaves positions j to j + i - 1 unchanged, so [a b c] 2 copy gives
						' [a b c b c].
						Dim j As Integer = engine.Size() - i
						Dim k As Integer = 0
						While k < i
							engine.Push(engine.GetOperand(j + k))
							k += 1
						End While
					End If
					'index
				ElseIf token = "index" Then
					i = CInt(Fix(engine.PopNumber()))
					If i >= 0 AndAlso i < engine.Size() Then
						' 0 index duplicates the top operand and 1 index the one below it. An
						' out-of-range count pops the count and pushes nothing.
						engine.Push(engine.GetOperand(engine.Size() - i - 1))
					End If
					'roll
				ElseIf token = "roll" Then
					Dim j As Integer = CInt(Fix(engine.PopNumber()))
					i = CInt(Fix(engine.PopNumber()))
					' The top value, the shift amount, is popped before the count beneath it, then
					' both are handed to Roll as count and amount.
					engine.Roll(i, j)
				Else
					'float?
					Dim parsed As Double = 0
					' Any token that is neither an operator nor an invariant-culture number, such
					' as a stray "}", is ignored.
					If [Double].TryParse(token, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, parsed) Then
						engine.Push(CSng(parsed))
					End If
				End If
				' Reflects only the token just handled. A logical operator keeps the flag only
				' when its operand was already flagged, and any other token clears it.
				topIsBoolean = token = "eq" OrElse token = "ne" OrElse token = "gt" OrElse token = "ge" OrElse token = "lt" OrElse token = "le" OrElse token = "true" OrElse token = "false" OrElse _
					(topIsBoolean AndAlso (token = "and" OrElse token = "or" OrElse token = "xor" OrElse token = "not"))
				token = ReadToken(buf, o)
			End While
		End Sub

		''' <summary>
		''' Advances o past leading white space and then one run of non-white bytes, returning that
		''' run as ASCII. At the end of the buffer it returns an empty string, which ends Execute's
		''' loop.
		''' </summary>
		Private Function ReadToken(ByVal buf() As Byte, ByRef o As Integer) As String
			While o < buf.Length AndAlso IsWhiteSpace(buf(o))
				o = o + 1
			End While
			If o >= buf.Length Then
				Return ""
			End If
			Dim o1 As Integer = o
			While o < buf.Length AndAlso Not IsWhiteSpace(buf(o))
				o = o + 1
			End While
			Return System.Text.Encoding.ASCII.GetString(buf, o1, o - o1)
		End Function

		''' <summary>
		''' PostScript white space: space, tab, CR, LF, form feed and NUL.
		''' </summary>
		Private Shared Function IsWhiteSpace(ByVal b As Byte) As Boolean
			Return b = 32 OrElse b = 9 OrElse b = 10 OrElse b = 13 OrElse b = 12 OrElse b = 0
		End Function
	End Class
End Namespace
