' Models a sampled function (FunctionType 0): a grid of samples packed at BitsPerSample bits each.
' Size gives the number of grid points per input, Encode maps inputs onto grid coordinates and
' Decode maps raw samples onto output values. FromPDFObject reads these entries from a PDF stream,
' filling in Encode from Size and Decode from Range when they are missing. Evaluate clamps and
' encodes each input, picks one grid point, turns it into a bit offset, and reads one sample per
' output with GetSampleValue before decoding it and clamping it to Range. WriteObjectToStream and
' SaveObject emit the same dictionary followed by the sample stream, and toPDFObject builds the
' equivalent PDFStream in memory.
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Functions

    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDFType0Function
        Inherits PDFFunction

        ' Fields
        Protected m_size As Integer()

        ''' <summary>
        ''' _encode holds one min/max pair per input and _decode one min/max pair per output.
        ''' </summary>
        Private _encode As Single()
        Private _decode As Single()
        ''' <summary>
        ''' -1 marks an unset value that the writers leave out; the writers check the same sentinel
        ''' for the interpolation mode.
        ''' </summary>
        Private _bitsPerSample As Integer = -1
        Private _interpolationMode As InterpolationMode = GARSALIX.Components.PDF4NET.Functions.InterpolationMode.Linear

        ' Methods
        Public Sub New()
        End Sub

        Public Sub New(ByVal size As Integer(), ByVal bitsPerSample As Integer, ByVal order As Integer, ByVal encode As Single(), ByVal decode As Single(), ByVal samples As Byte())
            Me.m_size = size
            Me._bitsPerSample = bitsPerSample
            ' The /Order number is cast to the enum as it is, without checking that it names a
            ' defined member.
            Me._interpolationMode = CType(order, InterpolationMode)
            Me._encode = encode
            Me._decode = decode
            ' The samples go into the shared m_stream field, which GetSampleValue reads and the
            ' writers emit.
            Me.m_stream = samples
        End Sub

        ' Properties
        Public Overloads Property Stream() As Byte()
            Get
                Return m_stream
            End Get
            Set(ByVal value As Byte())
                m_stream = value
            End Set
        End Property

        Public Overloads Property Size() As Integer()
            Get
                Return m_size
            End Get
            Set(ByVal value As Integer())
                m_size = value
            End Set
        End Property

        Public Overloads Property Encode() As Single()
            Get
                Return _encode
            End Get
            Set(ByVal value As Single())
                _encode = value
            End Set
        End Property

        Public Overloads Property Decode() As Single()
            Get
                Return _decode
            End Get
            Set(ByVal value As Single())
                _decode = value
            End Set
        End Property

        Public Property BitsPerSample() As Integer
            Get
                Return _bitsPerSample
            End Get
            Set(ByVal value As Integer)
                _bitsPerSample = value
            End Set
        End Property

        Public Property InterpolationMode() As InterpolationMode
            Get
                Return _interpolationMode
            End Get
            Set(ByVal value As InterpolationMode)
                _interpolationMode = value
            End Set
        End Property

        ''' <summary>
        ''' compares this function with @obj
        ''' </summary>
        ''' <param name="obj">object to be compared with this function</param>
        ''' <returns>true if (and only if) @obj is PDFType0Function
        ''' which has equal components with this function</returns>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim function1 As PDFType0Function = TryCast(obj, PDFType0Function)

            If function1 Is Nothing Then
                Return False
            End If

            Dim isEqual As Boolean

            ' The base call checks Domain and Range; the checks below cover the samples, grid and
            ' mappings, then the two scalar settings.
            isEqual = MyBase.Equals(obj)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(m_stream, function1.Stream)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(m_size, function1.Size)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(_encode, function1.Encode)
            If isEqual = False Then
                Return False
            End If

            isEqual = Utils.Equals(_decode, function1.Decode)
            If isEqual = False Then
                Return False
            End If

            If _bitsPerSample <> function1.BitsPerSample Then
                Return False
            End If

            If _interpolationMode <> function1.InterpolationMode Then
                Return False
            End If

            Return True
        End Function

        Friend Overrides Sub WriteObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef position As Integer)
            ' A second write of this function into the same stream does nothing; a write into a
            ' different stream starts again.
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Return
            End If

            isObjectSaved = True
            lastSaveObjectStream = pdfStream

            MyBase.WriteObjectToStream(pdfStream, position)

            Dim st As New System.Text.StringBuilder()
            st.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 0" & ControlChars.Lf, objectID)
            Dim i As Integer
            If m_domain IsNot Nothing Then
                st.Append("/Domain [")
                For i = 0 To m_domain.Length - 1
                    ' Numbers use the invariant culture and the format 0.###, so 0.33333 is
                    ' written as 0.333 with a dot separator in any locale.
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_domain(i))
                Next i
                st.Append("]" & ControlChars.Lf)
            End If
            Dim j As Integer
            If m_range IsNot Nothing Then
                st.Append("/Range [")
                For j = 0 To m_range.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", m_range(j))
                Next j
                st.Append("]" & ControlChars.Lf)
            End If
            Dim sizeIndex As Integer
            If m_size IsNot Nothing Then
                st.Append("/Size [")
                For sizeIndex = 0 To m_size.Length - 1
                    ' Size entries are integers, so they are formatted without a culture.
                    st.AppendFormat("{0} ", m_size(sizeIndex))
                Next sizeIndex
                st.Append("]" & ControlChars.Lf)
            End If
            If _bitsPerSample <> -1 Then
                st.AppendFormat("/BitsPerSample {0}" & ControlChars.Lf, _bitsPerSample)
            End If
            ' The default mode is Linear, so /Order is written unless the mode was set to -1.
            If _interpolationMode <> CType(-1, InterpolationMode) Then
                st.AppendFormat("/Order {0}" & ControlChars.Lf, CInt(_interpolationMode))
            End If
            Dim encodeIndex As Integer
            If _encode IsNot Nothing Then
                st.Append("/Encode [")
                For encodeIndex = 0 To _encode.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", _encode(encodeIndex))
                Next encodeIndex
                st.Append("]" & ControlChars.Lf)
            End If
            Dim decodeIndex As Integer
            If _decode IsNot Nothing Then
                st.Append("/Decode [")
                For decodeIndex = 0 To _decode.Length - 1
                    st.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", _decode(decodeIndex))
                Next decodeIndex
                st.Append("]" & ControlChars.Lf)
            End If
            ' The bytes come from the document's SecurityManager and this object's number, so
            ' document must be set before writing.
            Dim bstream As Byte() = Utils.GetStreamBytes(Me.m_stream, document.SecurityManager, CInt(Me.objectID))
            ' /Length declares the size of the bytes returned by GetStreamBytes, which are the
            ' bytes written after "stream", so the two stay in step.
            If bstream IsNot Nothing Then
                st.Append("/Filter /FlateDecode" & ControlChars.Lf)
                st.AppendFormat("/Length {0}" & ControlChars.Lf, bstream.Length)
            End If
            st.Append(">>" & ControlChars.Lf)
            writeStringToStream(pdfStream, st.ToString())
            ' The stream section follows the dictionary's closing >> and comes before endobj.
            If Me.m_stream IsNot Nothing Then
                writeStringToStream(pdfStream, "stream" & ControlChars.Lf)
                pdfStream.Write(bstream, 0, bstream.Length)
                writeStringToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf)
            End If
            writeStringToStream(pdfStream, "endobj" & ControlChars.Lf)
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
            ' An object already saved in the document's current save session is not written again.
            If Me.IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim builder As New StringBuilder()
            builder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</FunctionType 0" & ControlChars.Lf, objectID)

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

            If m_size IsNot Nothing Then
                builder.Append("/Size [")
                For i As Integer = 0 To m_size.Length - 1
                    builder.AppendFormat("{0} ", m_size(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            If _bitsPerSample <> -1 Then
                builder.AppendFormat("/BitsPerSample {0}" & ControlChars.Lf, _bitsPerSample)
            End If
            If _interpolationMode <> CType(-1, InterpolationMode) Then
                builder.AppendFormat("/Order {0}" & ControlChars.Lf, CInt(_interpolationMode))
            End If

            If _encode IsNot Nothing Then
                builder.Append("/Encode [")
                For i As Integer = 0 To _encode.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", _encode(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If
            If _decode IsNot Nothing Then
                builder.Append("/Decode [")
                For i As Integer = 0 To _decode.Length - 1
                    builder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", _decode(i))
                Next i
                builder.Append("]" & ControlChars.Lf)
            End If

            ' Uses doc, the document being saved, rather than the stored document field.
            Dim bstream As Byte() = Utils.GetStreamBytes(m_stream, doc.SecurityManager, CInt(objectID))
            If bstream IsNot Nothing Then
                builder.Append("/Filter /FlateDecode" & ControlChars.Lf)
                builder.AppendFormat("/Length {0}" & ControlChars.Lf, bstream.Length)
            End If
            builder.Append(">>" & ControlChars.Lf)

            ' The start offset is taken after the base SaveObject call, so the measured length
            ' covers only what this method writes from here on.
            Dim objectPosition As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, builder)

            If m_stream IsNot Nothing Then
                WriteObjectToStream(pdfStream, "stream" & ControlChars.Lf)
                pdfStream.Write(bstream, 0, bstream.Length)
                WriteObjectToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf)
            End If

            WriteObjectToStream(pdfStream, "endobj" & ControlChars.Lf)

            Dim objectEnd As Long = pdfStream.Position
            ' The byte length from the "obj" header through "endobj" goes into the document's
            ' cross-reference list under this object number.
            doc.UpdateCrossRefList(objectID, objectEnd - objectPosition)

        End Sub

        ''' <summary>
        ''' translates Pdf0ObjectType to @PDFFunction
        ''' </summary>
        ''' <param name="pdfElement">element which represents a PDF type 0 function</param>
        ''' <returns>new PDFType0Function object 
        ''' of function or null if pdfElement
        ''' does not represent a type 0 PDF function</returns>
        Friend Shared Shadows Function FromPDFObject(ByVal pdfElement As PDFItem) As PDFFunction
            ' Type 0 samples live in the stream contents, so the element is expected to be a
            ' PDFStream.
            Dim pdfStream As PDFStream = TryCast(pdfElement, PDFStream)
            ' The /Filter name, empty when absent, goes with the raw contents to
            ' Utils.GetStreamBytes, and the result becomes the sample bytes that GetSampleValue
            ' reads.
            Dim uncompStream As Byte() = Utils.GetStreamBytes(pdfStream.contents, pdfStream.Dictionary.GetStringValue("/Filter", ""))
            Dim size As Integer() = (TryCast(pdfStream.Dictionary("/Size"), PDFArray)).ToInt32Array()
            ' A missing /BitsPerSample falls back to 1, and a missing /Order also falls back to 1.
            Dim bitsPerSample As Integer = pdfStream.Dictionary.GetIntValue("/BitsPerSample", 1)
            Dim order As Integer = pdfStream.Dictionary.GetIntValue("/Order", 1)

            Dim encode As Single() = Nothing
            Dim k As Integer
            If pdfStream.Dictionary("/Encode") IsNot Nothing Then
                encode = (TryCast(pdfStream.Dictionary("/Encode"), PDFArray)).ToFloatArray()
            Else
                ' Without /Encode, each input gets the pair [0, Size(k) - 1], so Size [4 8] gives [0 3
                ' 0 7].
                encode = New Single(size.Length * 2 - 1) {}
                For k = 0 To size.Length - 1
                    encode(2 * k + 1) = size(k) - 1
                Next k
            End If
            Dim decode As Single() = Nothing
            If pdfStream.Dictionary("/Decode") IsNot Nothing Then
                decode = (TryCast(pdfStream.Dictionary("/Decode"), PDFArray)).ToFloatArray()
            ElseIf pdfStream.Dictionary("/Range") IsNot Nothing Then
                decode = (TryCast(pdfStream.Dictionary("/Range"), PDFArray)).ToFloatArray()
            End If

            Dim function1 As New PDFType0Function(size, bitsPerSample, order, encode, decode, uncompStream)
            Return function1
        End Function

        Friend Overrides Function CalculateOutputs(ByVal inputs As Single()) As Single()
            Return Evaluate(inputs)
        End Function

        Friend Overridable Function Evaluate(ByVal arr As Single()) As Single()
            ' Domain and Range must be set, and each pair is one input or one output, so Domain [0
            ' 1 0 1] gives two inputs.
            Dim domainCount As Integer = Domain.Length \ 2
            Dim rangeCount As Integer = Range.Length \ 2
            Dim e As Single() = New Single(domainCount - 1) {}
            Dim r As Single() = New Single(rangeCount - 1) {}
            Dim result As Single() = New Single(rangeCount - 1) {}

            ' BitsPerSample is capped at 32 because a sample is read into a UInt32. The array
            ' checks require one Size entry and one Encode pair per input, and one Decode pair per
            ' output.
            If _bitsPerSample < 1 OrElse _bitsPerSample > 32 _
                OrElse arr Is Nothing OrElse arr.Length < domainCount _
                OrElse m_size Is Nothing OrElse m_size.Length < domainCount _
                OrElse _encode Is Nothing OrElse _encode.Length < 2 * domainCount _
                OrElse _decode Is Nothing OrElse _decode.Length < 2 * rangeCount Then
                Throw New System.ArgumentException("The sampled function is malformed.")
            End If

            Dim i As Integer
            ' For each input, step (1) clamps it to its Domain pair and writes the clamped value
            ' back into the caller's array. Step (2) maps it linearly from the Domain pair onto
            ' the Encode pair, and step (3) clamps that to 0..Size-1. Example: Domain [0 1],
            ' Encode [0 3], Size 4 and input 0.5 give 1.5.
            For i = 0 To domainCount - 1
                ' A size below 1 would make the upper bound of step (3) negative.
                If m_size(i) < 1 Then
                    Throw New System.ArgumentException("The sampled function is malformed.")
                End If
                ' (1)
                arr(i) = Math.Min(Math.Max(arr(i), Domain(2 * i)), Domain(2 * i + 1))
                ' (2)
                e(i) = InterpolateLinear(arr(i), Domain(2 * i), Domain(2 * i + 1), _encode(2 * i), _encode(2 * i + 1))
                ' (3)
                e(i) = Math.Min(Math.Max(e(i), 0.0F), CSng(m_size(i) - 1))
            Next i

            ' index is a bit offset into the sample bytes, not a sample number.
            Dim index As Integer = 0

            Dim j As Integer = rangeCount
            ' The stride for input k is rangeCount times the product of the earlier sizes, because
            ' each grid point holds rangeCount samples and input 0 varies fastest. Step (4) rounds
            ' e with CInt (to nearest, halves to even, so 1.5 and 2.5 both become 2) and scales it
            ' to bits. Example: Size [4 8], three outputs, 8 bits and e [2 5] give 3*2*8 + 12*5*8
            ' = 528 bits, which is byte 66.
            For iDomain As Integer = 0 To domainCount - 1
                If iDomain = 0 Then
                    j = rangeCount
                Else
                    j *= m_size(iDomain - 1)
                End If

                ' (4)
                index += j * CInt(e(iDomain)) * _bitsPerSample
            Next iDomain

            ' GetSampleValue takes index ByRef and advances it by BitsPerSample, so consecutive
            ' outputs read consecutive samples of the chosen grid point. Step (5) maps 0..2^bits-1
            ' onto the Decode pair, using 1L so that 32 bits does not overflow Int32, and step (6)
            ' clamps to Range. Example: 8 bits, sample 255 and Decode [0 1] give 1.
            For iRange As Integer = 0 To rangeCount - 1
                r(iRange) = CSng(GetSampleValue(index))

                ' (5)
                r(iRange) = InterpolateLinear(r(iRange), 0.0F, CSng((1L << _bitsPerSample) - 1), _decode(2 * iRange), _decode(2 * iRange + 1))
                ' (6)
                result(iRange) = Math.Min(Math.Max(r(iRange), Range(2 * iRange)), Range(2 * iRange + 1))
            Next iRange
            Return result
        End Function

        Private Function InterpolateLinear(ByVal x As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single) As Single
            ' Computes the slope and intercept of the line through (xmin, ymin) and (xmax, ymax).
            ' Example: x 0.5 on [0 1] mapped to [0 3] gives slope 3, intercept 0 and result 1.5.
            ' Equal xmin and xmax divide by zero, which for Single yields an infinity or NaN
            ' rather than an exception.
            Dim num0 As Single = (ymax - ymin) / (xmax - xmin)
            Dim num1 As Single = ymax - num0 * xmax
            Return num0 * x + num1
        End Function

        Private Function GetSampleValue(ByRef offset As Integer) As UInt32
            Dim result As UInt32 = 0
            Dim strBits As String = ""
            Dim sampleByte As Byte = 0
            ' offset is a bit position. index is the 1-based byte that holds its first bit, and
            ' shift is the bit within that byte, counted from the most significant bit. Example:
            ' offset 20 gives index 3 and shift 4.
            Dim index As Integer = offset \ 8 + 1

            Dim shift As Integer = offset - (index - 1) * 8

            Dim k As Integer
            ' Reads BitsPerSample \ 8 + 1 bytes and spells them out as "0" and "1" characters,
            ' most significant bit first; bytes past the end of the data, or with no data at all,
            ' count as zero.
            For k = 0 To _bitsPerSample \ 8
                If m_stream IsNot Nothing AndAlso index + k - 1 >= 0 AndAlso index + k - 1 < m_stream.Length Then
                    sampleByte = m_stream(index + k - 1)
                Else
                    sampleByte = 0
                End If
                strBits += (If((sampleByte And &H80) = &H80, "1", "0"))
                strBits += (If((sampleByte And &H40) = &H40, "1", "0"))
                strBits += (If((sampleByte And &H20) = &H20, "1", "0"))
                strBits += (If((sampleByte And &H10) = &H10, "1", "0"))
                strBits += (If((sampleByte And &H8) = &H8, "1", "0"))
                strBits += (If((sampleByte And &H4) = &H4, "1", "0"))
                strBits += (If((sampleByte And &H2) = &H2, "1", "0"))
                strBits += (If((sampleByte And &H1) = &H1, "1", "0"))
            Next k
            ' The first bit read carries weight 2^(BitsPerSample-1), which halves at each step, so
            ' samples are big-endian: the bits 1010 at 4 bits give 8 + 2 = 10.
            Dim shiftValue As UInt32 = CUInt(Int32.Parse("1")) << (_bitsPerSample - 1)
            Dim bitsRead As Integer
            For bitsRead = shift To shift + _bitsPerSample - 1
                If strBits(bitsRead) = "1"c Then
                    result += shiftValue
                End If

                shiftValue >>= 1
            Next bitsRead

            ' Advancing the caller's offset is what lets Evaluate read the next output's sample.
            offset += _bitsPerSample

            Return result
        End Function

        ''' <summary>
        ''' Builds the in-memory dictionary with the same entries and -1 sentinels as the writers,
        ''' but without /Filter or /Length, and with the raw sample bytes as contents.
        ''' </summary>
        Friend Overridable Function toPDFObject() As PDFStream
            ' initialize (empty) dictionary having this fields

            Dim result As New PDFStream()
            result.Dictionary.SetInt("/FunctionType", 0)
            If m_domain IsNot Nothing Then
                result.Dictionary.SetValue("/Domain", m_domain)
            End If

            If m_range IsNot Nothing Then
                result.Dictionary.SetValue("/Range", m_range)
            End If

            If m_size IsNot Nothing Then
                ' Size goes in as a PDFArray of PDFNumber items built from the Integer values,
                ' while the Single arrays go in through SetValue.
                Dim sizeArray As New PDFArray()

                For i As Integer = 0 To m_size.Length - 1
                    sizeArray.Items.Add(New PDFNumber(CDbl(m_size(i))))
                Next i

                result.Dictionary("/Size") = sizeArray
            End If

            If _bitsPerSample <> -1 Then
                result.Dictionary.SetInt("/BitsPerSample", _bitsPerSample)
            End If

            If _interpolationMode <> CType(-1, InterpolationMode) Then
                result.Dictionary.SetInt("/Order", CInt(_interpolationMode))
            End If

            If _encode IsNot Nothing Then
                result.Dictionary.SetValue("/Encode", _encode)
            End If

            If _decode IsNot Nothing Then
                result.Dictionary.SetValue("/Decode", _decode)
            End If

            result.contents = m_stream
            Return result
        End Function
    End Class

End Namespace
