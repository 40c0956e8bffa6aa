' Models an exponential interpolation function (FunctionType 2): for a single input x, output j is
' C0(j) + x^N * (C1(j) - C0(j)). FromPDFObject reads C0, C1 and N from a dictionary or a stream's
' dictionary, defaulting to C0 [0], C1 [1] and N 1, which gives f(x) = x^N. WriteObjectToStream
' and SaveObject emit the same dictionary-only object with no stream section, and toPDFObject
' builds the matching dictionary in memory. An exponent of -1 marks N as unset, and the writers
' then leave /N out.
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Functions

    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDFType2Function
        Inherits PDFFunction

        ' Fields
        Protected m_c0 As Single()
        Protected m_c1 As Single()
        Private _exponent As Single = -1

        ' Methods
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets one input on [0 1] and four outputs, each on [0 1], with N 1 and C0 as four zeros.
        ''' C1 is not set here, and Evaluate reads it for every output.
        ''' </summary>
        Friend Sub New(ByVal cmykInit As Boolean)
            m_domain = New Single() {0.0F, 1.0F}
            m_range = New Single() {0.0F, 1.0F, 0.0F, 1.0F, 0.0F, 1.0F, 0.0F, 1.0F}
            _exponent = 1
            m_c0 = New Single(3) {}
        End Sub

        ''' <summary>
        ''' initializes a new instance of <c>PDFType2Function</c>
        ''' </summary>
        ''' <param name="c0">c0 array (see PDF Standard, table 3.23)</param>
        ''' <param name="c1">c1 array (see PDF Standard, table 3.23)</param>
        ''' <param name="n">exponent (see PDF Standard, table 3.23)</param>
        Public Sub New(ByVal c0 As Single(), ByVal c1 As Single(), ByVal n As Integer)
            ' The arrays are stored as given rather than copied, so later changes the caller makes
            ' to them show through.
            Me.m_c0 = c0
            Me.m_c1 = c1
            Me._exponent = n
        End Sub

        ' Properties
        Public Overloads Property C0() As Single()
            Get
                Return m_c0
            End Get
            Set(ByVal value As Single())
                m_c0 = value
            End Set
        End Property

        Public Overloads Property C1() As Single()
            Get
                Return m_c1
            End Get
            Set(ByVal value As Single())
                m_c1 = value
            End Set
        End Property

        Public Overloads Property Exponent() As Single
            Get
                Return _exponent
            End Get
            Set(ByVal value As Single)
                _exponent = value
            End Set
        End Property

        Friend Overrides Sub WriteObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef position As Integer)
            ' Same per-stream guard as the type 0 writer: a second write into the same stream does
            ' nothing.
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Return
            End If

            isObjectSaved = True
            lastSaveObjectStream = pdfStream

            MyBase.WriteObjectToStream(pdfStream, position)

            Dim st As New System.Text.StringBuilder()
            st.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 2" & ControlChars.Lf, objectID)
            If m_domain IsNot Nothing Then
                st.Append("/Domain [")
                For i As Integer = 0 To m_domain.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_domain(i))
                Next i
                st.Append("]" & ControlChars.Lf)
            End If

            If m_range IsNot Nothing Then
                st.Append("/Range [")
                For j As Integer = 0 To m_range.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_range(j))
                Next
                st.Append("]" & ControlChars.Lf)
            End If

            If m_c0 IsNot Nothing Then
                st.Append("/C0 [")
                For k As Integer = 0 To m_c0.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_c0(k))
                Next k
                st.Append("]" & ControlChars.Lf)
            End If

            If m_c1 IsNot Nothing Then
                st.Append("/C1 [")
                For l As Integer = 0 To m_c1.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_c1(l))
                Next l
                st.Append("]" & ControlChars.Lf)
            End If

            If _exponent <> -1 Then
                ' N uses 0.### with the invariant culture, so 2.5 is written as 2.5 and 1/3 as
                ' 0.333.
                st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/N {0:0.###}" & ControlChars.Lf, _exponent)
            End If

            ' The dictionary is closed and the object ended in one string, because type 2 has no
            ' stream body.
            st.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            writeStringToStream(pdfStream, st.ToString())
        End Sub

        Friend Overrides Sub WriteXrefToStream(ByVal pdfStream As System.IO.Stream)
            If isXrefSaved AndAlso lastSaveXrefStream Is pdfStream Then
                Return
            End If

            isXrefSaved = True
            lastSaveXrefStream = pdfStream

            MyBase.WriteXrefToStream(pdfStream)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Skips an object already saved in this document's current save session.
            If Me.IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim builder As New StringBuilder()
            builder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 2" & ControlChars.Lf, objectID)

            If m_domain IsNot Nothing Then
                builder.Append("/Domain [")
                For i As Integer = 0 To m_domain.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_domain(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            If m_range IsNot Nothing Then
                builder.Append("/Range [")
                For i As Integer = 0 To m_range.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_range(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            If m_c0 IsNot Nothing Then
                builder.Append("/C0 [")
                For i As Integer = 0 To m_c0.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_c0(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            If m_c1 IsNot Nothing Then
                builder.Append("/C1 [")
                For i As Integer = 0 To m_c1.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_c1(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            If _exponent <> -1 Then
                builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/N {0:0.###}" & ControlChars.Lf, _exponent)
            End If
            builder.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            ' Measures only the text written by the next call and records that length in the
            ' cross-reference list under objectID.
            Dim objectPosition As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, builder)

            Dim objectEnd As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, objectEnd - objectPosition)
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim function1 As PDFType2Function = TryCast(obj, PDFType2Function)

            If function1 Is Nothing Then
                Return False
            End If

            Dim isEqual As Boolean
            ' The base compares Domain and Range; C0, C1 and the exponent are compared here, the
            ' exponent by exact Single equality.
            isEqual = MyBase.Equals(obj)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(m_c0, function1.C0)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(m_c1, function1.C1)
            If isEqual = False Then
                Return False
            End If

            If _exponent <> function1.Exponent Then
                Return False
            End If

            Return True
        End Function

        Friend Shared Shadows Function FromPDFObject(ByVal pdfElement As PDFItem) As PDFFunction
            ' Accepts either a bare dictionary or a stream, in which case the stream's dictionary
            ' is used.
            Dim fnDictionary As PDFDictionary = TryCast(pdfElement, PDFDictionary)
            If fnDictionary Is Nothing Then
                Dim streamElement As PDFStream = TryCast(pdfElement, PDFStream)
                If streamElement IsNot Nothing Then
                    fnDictionary = streamElement.Dictionary
                End If
            End If

            Dim n As Single
            ' N is read as text and parsed with the invariant culture; if parsing fails, the
            ' exponent falls back to 1, the same as when /N is absent.
            If Not Single.TryParse(fnDictionary.GetStringValue("/N", "1"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) Then n = 1

            Dim c0 As Single() = Nothing
            If fnDictionary("/C0") IsNot Nothing Then
                c0 = (TryCast(fnDictionary("/C0"), PDFArray)).ToFloatArray()
            Else
                ' A missing /C0 becomes [0] and a missing /C1 becomes [1], one output each.
                c0 = New Single(0) {}
                c0(0) = 0.0F
            End If

            Dim c1 As Single() = Nothing
            If fnDictionary("/C1") IsNot Nothing Then
                c1 = (TryCast(fnDictionary("/C1"), PDFArray)).ToFloatArray()
            Else
                c1 = New Single(0) {}
                c1(0) = 1.0F
            End If

            ' The constructor takes an Integer exponent, so the parsed Single is assigned
            ' afterwards to keep fractions such as 0.5.
            Dim fn As New PDFType2Function(c0, c1, 1)
            fn.Exponent = n
            Return fn
        End Function

        ''' <summary>
        ''' Uses only arr(0) and does not clamp it to Domain. There is one output per Range pair,
        ''' or per C0 entry when Range is absent, and C1 needs as many entries. Example: C0 [0],
        ''' C1 [1], N 2 and x 0.5 give 0.25. A negative x with a fractional N gives NaN from
        ''' Math.Pow.
        ''' </summary>
        Friend Overrides Function CalculateOutputs(ByVal inputs As Single()) As Single()
            Return Evaluate(inputs)
        End Function

        Friend Overridable Function Evaluate(ByVal arr As Single()) As Single()
            ' The output count comes from the Range pairs when Range is set, and otherwise from
            ' the length of C0; Range [0 1 0 1 0 1] gives three outputs.
            Dim rangeCount As Integer = If(Range IsNot Nothing, Range.Length \ 2, m_c0.Length)
            Dim result As Single() = New Single(rangeCount - 1) {}

            For j As Integer = 0 To rangeCount - 1
                ' Math.Pow works in Double and its result is cast back to Single, and outputs are
                ' not clamped to Range. Example: C0 [1], C1 [0], N 1 and x 0.25 give 1 + 0.25 * (0
                ' - 1) = 0.75.
                result(j) = m_c0(j) + CSng(Math.Pow(arr(0), _exponent)) * (m_c1(j) - m_c0(j))
            Next j
            Return result
        End Function

        ''' <summary>
        ''' Builds a dictionary-only PDFStream with no contents. Entries that are Nothing and an
        ''' exponent of -1 are left out, and N is stored with SetReal.
        ''' </summary>
        Friend Overridable Function toPDFObject() As PDFStream
            Dim result As New PDFStream()
            result.Dictionary.SetInt("/FunctionType", 2)
            If m_domain IsNot Nothing Then
                result.Dictionary.SetValue("/Domain", m_domain)
            End If

            If m_range IsNot Nothing Then
                result.Dictionary.SetValue("/Range", m_range)
            End If

            If m_c0 IsNot Nothing Then
                result.Dictionary.SetValue("/C0", m_c0)
            End If

            If m_c1 IsNot Nothing Then
                result.Dictionary.SetValue("/C1", m_c1)
            End If

            If _exponent <> -1 Then
                result.Dictionary.SetReal("/N", _exponent)
            End If

            Return result
        End Function
    End Class

End Namespace
