' Writes five kinds of dictionary objects from an existing PDF back out as indirect objects: a
' software identifier, a sound stream, a JBIG2 globals stream, a decode-parameters dictionary and
' a timespan. Each class holds its entries as plain properties. A marker value of -1, -2, 0 or an
' empty string means an entry is absent, and only entries that differ from their marker are
' written. Every class has two writers. The inline override pdf4net_symbol00003 writes straight to
' a stream and takes the security manager from the document field. SaveObject takes the document
' as a parameter and reports the byte count it wrote back to that document. PDFImportedDecodeParms
' owns an optional PDFImportedJBIG2Globals and passes ID assignment, first-page assignment,
' counting and saving on to it; ID assignment and saving reach the nested object before this one,
' so the globals object has its ID and its bytes before the reference to it is written.
Imports System.Text

Namespace pdf4net_symbol00003
    ''' <summary>
    ''' Holds the entries of a /Type /SoftwareIdentifier dictionary and writes them as one indirect
    ''' object with no stream section. Every string entry starts empty and is left out of the output
    ''' while it stays empty, so an object with nothing set produces only the object header, the
    ''' /Type line and the closing text.
    ''' </summary>
    Friend Class PDFImportedSoftwareIdentifier
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        '-----------------------------------------------------------------------------------------------------
        ' SoftwareIdentifier constructor
        '-----------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' U field
        '-----------------------------------------------------------------------------------------------------
        Private _url As String = ""
        ''' <summary>
        ''' Written as /U after its ASCII bytes pass through pdf4net_symbol00009.dwd. Encoding.ASCII
        ''' turns any character outside ASCII into '?' before that step, so such characters cannot
        ''' survive into /U.
        ''' </summary>
        Public Property Url() As String
            Get
                Return _url
            End Get
            Set(ByVal value As String)
                _url = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' L field
        '-----------------------------------------------------------------------------------------------------
        Private _lowVersion As String = ""
        ''' <summary>
        ''' Written after /L exactly as stored, with no quoting or escaping, so the caller must hold
        ''' text that is already valid PDF syntax. The same holds for LowInclusive, HighVersion and
        ''' HighInclusive.
        ''' </summary>
        Public Property LowVersion() As String
            Get
                Return _lowVersion
            End Get
            Set(ByVal value As String)
                _lowVersion = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' LI field
        '-----------------------------------------------------------------------------------------------------
        Private _lowInclusive As String = ""
        ''' <summary>
        ''' Kept as a string rather than a Boolean, so whatever text it holds, such as true or
        ''' false, is copied into /LI unchanged; an empty string leaves /LI out.
        ''' </summary>
        Public Property LowInclusive() As String
            Get
                Return _lowInclusive
            End Get
            Set(ByVal value As String)
                _lowInclusive = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' H field
        '-----------------------------------------------------------------------------------------------------
        Private _highVersion As String = ""
        Public Property HighVersion() As String
            Get
                Return _highVersion
            End Get
            Set(ByVal value As String)
                _highVersion = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' HI field
        '-----------------------------------------------------------------------------------------------------
        Private _highInclusive As String = ""
        Public Property HighInclusive() As String
            Get
                Return _highInclusive
            End Get
            Set(ByVal value As String)
                _highInclusive = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' OS field
        '-----------------------------------------------------------------------------------------------------
        Private _operatingSystems As ArrayList
        ''' <summary>
        ''' Each item must be a String, because both writers DirectCast every element; any other
        ''' item type throws InvalidCastException partway through a save. Nothing and an empty list
        ''' both leave /OS out.
        ''' </summary>
        Public Property OperatingSystems() As ArrayList
            Get
                Return _operatingSystems
            End Get
            Set(ByVal value As ArrayList)
                _operatingSystems = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Save inline object
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectIndex As Integer)
            ' If the object is saved return immediately
            If (isObjectSaved AndAlso lastSaveObjectStream Is stream) Then
                ' Returns early only when the earlier save went to this same stream instance,
                ' compared by reference with Is. The same object given a different stream is
                ' written again in full.
                Return
            End If
            ' The base override runs before any text is built. This class reads isObjectSaved and
            ' lastSaveObjectStream but never sets them, so the early return above depends on what
            ' the base class records.
            MyBase.pdf4net_symbol00003(stream, objectIndex)
            ' The whole dictionary is built in memory and written with a single
            ' writeStringToStream call at the end. If an entry throws midway, for example a
            ' non-string /OS item, nothing from this object reaches the stream.
            Dim sb As New StringBuilder
            Dim encodedValue As String = ""
            ' Begin SoftwareIdentifier dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /SoftwareIdentifier" & vbLf, objectID)
            ' Write U field
            If (_url <> "") Then
                ' CInt(objectID) throws OverflowException if the ID exceeds Integer.MaxValue. The
                ' text after /U is exactly what dwd returns, given the security manager, the
                ' object ID, a 0 and the bytes. No delimiters are added here, so any delimiters
                ' must already be part of dwd's result.
                encodedValue = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_url))
                sb.AppendFormat("/U {0}" & vbLf, encodedValue)
            End If
            ' Write L field
            If (_lowVersion <> "") Then
                ' L, LI, H and HI are copied as stored. For example, a LowVersion of "[1 0]"
                ' produces the line "/L [1 0]".
                sb.AppendFormat("/L {0}" & vbLf, _lowVersion)
            End If
            ' Write LI field
            If (_lowInclusive <> "") Then
                sb.AppendFormat("/LI {0}" & vbLf, _lowInclusive)
            End If
            ' Write H field
            If (_highVersion <> "") Then
                sb.AppendFormat("/H {0}" & vbLf, _highVersion)
            End If
            ' Write HI field
            If (_highInclusive <> "") Then
                sb.AppendFormat("/HI {0}" & vbLf, _highInclusive)
            End If
            ' Write OS field
            If (_operatingSystems IsNot Nothing AndAlso _operatingSystems.Count > 0) Then
                ' Each item passes through pdf4net_symbol00009.pdf4net_symbol00001 and then dwd,
                ' and a space follows it. With two items whose results are a and b, the line reads
                ' "/OS [a b ]", with a space before the closing bracket.
                sb.Append("/OS [")
                For i As Integer = 0 To _operatingSystems.Count - 1
                    encodedValue = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(DirectCast(_operatingSystems(i), String)))
                    sb.AppendFormat("{0} ", encodedValue)
                Next
                sb.Append("]" & vbLf)
            End If
            ' Close SoftwareIdentifier dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' Write text to stream
            writeStringToStream(stream, sb.ToString)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Save document
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' If the object is already saved to the current stream, just exit
            If (IsSaved(doc.pdf4net_symbol00001)) Then
                ' IsSaved is checked against doc.pdf4net_symbol00001 rather than against
                ' pdfStream. This path therefore decides to skip from a value held by the
                ' document, while the inline path compares stream instances.
                Return
            End If
            ' The base SaveObject runs before this object's text is built and before startPos is
            ' read. Any bytes the base call writes therefore fall outside the length reported at
            ' the end.
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder
            Dim encodedValue As String = ""
            ' Begin SoftwareIdentifier dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /SoftwareIdentifier" & vbLf, objectID)
            ' Write U field
            If (_url <> "") Then
                ' Uses the same encoding as the inline path, but takes the security manager from
                ' the doc parameter, so this path does not depend on the document field.
                encodedValue = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_url))
                sb.AppendFormat("/U {0}" & vbLf, encodedValue)
            End If
            ' Write L field
            If (_lowVersion <> "") Then
                sb.AppendFormat("/L {0}" & vbLf, _lowVersion)
            End If
            ' Write LI field
            If (_lowInclusive <> "") Then
                sb.AppendFormat("/LI {0}" & vbLf, _lowInclusive)
            End If
            ' Write H field
            If (_highVersion <> "") Then
                sb.AppendFormat("/H {0}" & vbLf, _highVersion)
            End If
            ' Write HI field
            If (_highInclusive <> "") Then
                sb.AppendFormat("/HI {0}" & vbLf, _highInclusive)
            End If
            ' Write OS field
            Dim i As Integer
            If (_operatingSystems IsNot Nothing AndAlso _operatingSystems.Count > 0) Then
                sb.Append("/OS [")
                For i = 0 To _operatingSystems.Count - 1
                    encodedValue = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(DirectCast(_operatingSystems(i), String)))
                    sb.AppendFormat("{0} ", encodedValue)
                Next
                sb.Append("]" & vbLf)
            End If
            ' Close SoftwareIdentifier dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Store the objects starting position
            Dim startPos As Long = pdfStream.Position

            ' Write the object to the stream
            WriteObjectToStream(pdfStream, sb)

            ' endPos minus startPos is the number of bytes from the single WriteObjectToStream
            ' call, because the text was fully built before startPos was read. For example, if
            ' Position moves from 5000 to 5120, the document receives objectID and 120. Reading
            ' Position needs a stream that supports it; streams that cannot seek typically throw
            ' NotSupportedException.
            Dim endPos As Long = pdfStream.Position

            ' Save offset information
            doc.pdf4net_symbol00001(objectID, endPos - startPos)
        End Sub
    End Class
End Namespace

Namespace pdf4net_symbol00009
    ''' <summary>
    ''' Holds a /Type /Sound stream object: a byte payload plus the dictionary entries R, C, B, E,
    ''' CO and Filter. Numeric entries use -1 and string entries use an empty string to mean absent,
    ''' so a real value of -1 can never be written.
    ''' </summary>
    Friend Class PDFImportedSound
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        '-----------------------------------------------------------------------------------------------------
        ' Sound constructor
        '-----------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Stream data
        '-----------------------------------------------------------------------------------------------------
        Private _data As Byte()
        ''' <summary>
        ''' The payload is written after the stream keyword exactly as
        ''' pdf4net_symbol00009.pdf4net_symbol00001 returns it. Nothing in this class compresses it,
        ''' so Filter must already describe the bytes held here.
        ''' </summary>
        Public Property Data() As Byte()
            Get
                Return _data
            End Get
            Set(ByVal value As Byte())
                _data = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Filter field
        '-----------------------------------------------------------------------------------------------------
        Private _filter As String = ""
        ''' <summary>
        ''' Copied verbatim after /Filter, for example "/FlateDecode" or a bracketed array of names,
        ''' so it must be valid PDF syntax including the leading slash.
        ''' </summary>
        Public Property Filter() As String
            Get
                Return _filter
            End Get
            Set(ByVal value As String)
                _filter = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' R field
        '-----------------------------------------------------------------------------------------------------
        Private _samplingRate As Single = -1.0F
        ''' <summary>
        ''' -1.0F means absent. The writers compare exactly against -1.0F, so every other value is
        ''' written as /R, including 0 and -0.5.
        ''' </summary>
        Public Property SamplingRate() As Single
            Get
                Return _samplingRate
            End Get
            Set(ByVal value As Single)
                _samplingRate = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' C field
        '-----------------------------------------------------------------------------------------------------
        Private _channels As Integer = -1
        ''' <summary>
        ''' -1 means absent; 0 and every other value are written as /C. BitsPerSample follows the
        ''' same rule for /B.
        ''' </summary>
        Public Property Channels() As Integer
            Get
                Return _channels
            End Get
            Set(ByVal value As Integer)
                _channels = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' B field
        '-----------------------------------------------------------------------------------------------------
        Private _bitsPerSample As Integer = -1
        Public Property BitsPerSample() As Integer
            Get
                Return _bitsPerSample
            End Get
            Set(ByVal value As Integer)
                _bitsPerSample = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' E field
        '-----------------------------------------------------------------------------------------------------
        Private _soundEncoding As String = ""
        ''' <summary>
        ''' E and CO are copied verbatim after their keys, so each needs its own leading slash, for
        ''' example "/Signed".
        ''' </summary>
        Public Property SoundEncoding() As String
            Get
                Return _soundEncoding
            End Get
            Set(ByVal value As String)
                _soundEncoding = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' CO field
        '-----------------------------------------------------------------------------------------------------
        Private _compression As String = ""
        Public Property Compression() As String
            Get
                Return _compression
            End Get
            Set(ByVal value As String)
                _compression = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Save inline object
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectIndex As Integer)
            ' If the object is saved return immediately
            If (isObjectSaved AndAlso lastSaveObjectStream Is stream) Then
                Return
            End If
            MyBase.pdf4net_symbol00003(stream, objectIndex)
            ' Stream data
            Dim streamData As Byte() = _data
            ' Only the local streamData takes the transformed bytes; _data is never reassigned.
            ' Saving again therefore starts from the same original bytes each time.
            If (streamData IsNot Nothing) Then
                streamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(document.SecurityManager, CInt(objectID), 0, streamData)
            End If
            Dim sb As New StringBuilder()
            ' Write stream dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<</Type /Sound" & vbLf, objectID)
            If (_samplingRate <> -1.0F) Then
                ' The rate is written with three decimals, so 22050 becomes "/R 22050.000".
                ' AppendFormat is given the invariant culture here, so the decimal separator is
                ' always a period.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/R {0:0.000}" & vbLf, _samplingRate)
            End If
            If (_channels <> -1) Then
                sb.AppendFormat("/C {0}" & vbLf, _channels)
            End If
            If (_bitsPerSample <> -1) Then
                sb.AppendFormat("/B {0}" & vbLf, _bitsPerSample)
            End If
            If (_soundEncoding <> "") Then
                sb.AppendFormat("/E {0}" & vbLf, _soundEncoding)
            End If
            If (_compression <> "") Then
                sb.AppendFormat("/CO {0}" & vbLf, _compression)
            End If
            If (_filter <> "") Then
                sb.AppendFormat("/Filter {0}" & vbLf, _filter)
            End If
            If (streamData IsNot Nothing) Then
                ' /Length comes from the transformed array, so it matches the bytes actually
                ' written. If the call returns 1,024 bytes, the dictionary reads /Length 1024 and
                ' exactly those 1,024 bytes follow. With no data, the entry is left out.
                sb.AppendFormat("/Length {0}" & vbLf, streamData.Length)
            End If
            ' The text up to and including the stream keyword and its line feed is written in one
            ' string write. The payload must start right after that line feed.
            sb.Append(">>" & vbLf & "stream" & vbLf)

            ' Write the dictionary text to the stream
            writeStringToStream(stream, sb.ToString)

            ' Write the stream data to the stream
            If (streamData IsNot Nothing) Then
                ' The payload goes through stream.Write directly instead of the string writer, so
                ' no text encoding is applied to it. The line feed before endstream is written
                ' afterwards, so the last payload byte is followed by vbLf.
                stream.Write(streamData, 0, streamData.Length)
            End If
            writeStringToStream(stream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Save document
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' If the object is already saved to the current stream, just exit
            If (IsSaved(doc.pdf4net_symbol00001)) Then
                Return
            End If
            MyBase.SaveObject(doc, pdfStream)
            ' Stream data
            Dim streamData As Byte() = _data
            If (streamData IsNot Nothing) Then
                ' Same transform as the inline path, but with the security manager taken from doc.
                ' Its result again feeds both /Length and the bytes written.
                streamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(doc.SecurityManager, CInt(objectID), 0, streamData)
            End If
            Dim sb As New StringBuilder()
            ' Write stream dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<</Type /Sound" & vbLf, objectID)
            If (_samplingRate <> -1.0F) Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/R {0:0.000}" & vbLf, _samplingRate)
            End If
            If (_channels <> -1) Then
                sb.AppendFormat("/C {0}" & vbLf, _channels)
            End If
            If (_bitsPerSample <> -1) Then
                sb.AppendFormat("/B {0}" & vbLf, _bitsPerSample)
            End If
            If (_soundEncoding <> "") Then
                sb.AppendFormat("/E {0}" & vbLf, _soundEncoding)
            End If
            If (_compression <> "") Then
                sb.AppendFormat("/CO {0}" & vbLf, _compression)
            End If
            If (_filter <> "") Then
                sb.AppendFormat("/Filter {0}" & vbLf, _filter)
            End If
            If (streamData IsNot Nothing) Then
                sb.AppendFormat("/Length {0}" & vbLf, streamData.Length)
            End If
            sb.Append(">>" & vbLf & "stream" & vbLf)

            ' startPos is read before the dictionary is written, so the reported size spans three
            ' writes: dictionary text, payload and closing text. The closing string is 18
            ' characters. If each character takes one byte, a 40-byte dictionary with 1,024
            ' payload bytes reports 1082.
            Dim startPos As Long = pdfStream.Position

            ' Write the dictionary text to the stream
            WriteObjectToStream(pdfStream, sb)

            ' Write the stream data to the stream
            If (streamData IsNot Nothing) Then
                ' pdfStream.Write bypasses WriteObjectToStream, so the payload bytes go out
                ' unchanged between the two text writes.
                pdfStream.Write(streamData, 0, streamData.Length)
            End If
            WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

            Dim endPos As Long = pdfStream.Position

            ' Save offset information
            doc.pdf4net_symbol00001(objectID, endPos - startPos)
        End Sub
    End Class
End Namespace

Namespace pdf4net_symbol00008
    ''' <summary>
    ''' Holds a stream object with Filter, DecodeParms and Type entries and a byte payload;
    ''' PDFImportedDecodeParms refers to it as /JBIG2Globals. Unlike the sound stream, it always
    ''' writes a /Length entry, using 0 when there is no payload.
    ''' </summary>
    Friend Class PDFImportedJBIG2Globals
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        '-----------------------------------------------------------------------------------------------------
        ' JBIG2Globals constructor
        '-----------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Stream data
        '-----------------------------------------------------------------------------------------------------
        Private _data As Byte()
        Public Property Data() As Byte()
            Get
                Return _data
            End Get
            Set(ByVal value As Byte())
                _data = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Filter field
        '-----------------------------------------------------------------------------------------------------
        Private _filter As String = ""
        Public Property Filter() As String
            Get
                Return _filter
            End Get
            Set(ByVal value As String)
                _filter = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' DecodeParms field
        '-----------------------------------------------------------------------------------------------------
        Private _decodeParms As String = ""
        ''' <summary>
        ''' Copied verbatim after /DecodeParms, so it must already be a complete dictionary or
        ''' reference in PDF syntax. It is a plain string, not a PDFImportedDecodeParms object.
        ''' </summary>
        Public Property DecodeParms() As String
            Get
                Return _decodeParms
            End Get
            Set(ByVal value As String)
                _decodeParms = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Type field
        '-----------------------------------------------------------------------------------------------------
        Private _type As String = ""
        ''' <summary>
        ''' Written verbatim after /Type, except when it is empty or equals the exact text
        ''' "CloseLayer"; in those two cases no /Type entry appears.
        ''' </summary>
        Public Property ObjectType() As String
            Get
                Return _type
            End Get
            Set(ByVal value As String)
                _type = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Save inline object
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectIndex As Integer)
            ' If the object is saved return immediately
            If (isObjectSaved AndAlso lastSaveObjectStream Is stream) Then
                Return
            End If
            MyBase.pdf4net_symbol00003(stream, objectIndex)
            ' Stream data
            Dim streamData As Byte() = _data
            If (streamData IsNot Nothing) Then
                ' The local streamData takes the transformed bytes and _data keeps the original,
                ' as in the sound object. /Length and the written payload both come from the local
                ' copy.
                streamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(document.SecurityManager, CInt(objectID), 0, streamData)
            End If
            Dim sb As New StringBuilder()
            ' Write stream dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If (_filter <> "") Then
                sb.AppendFormat("/Filter {0}" & vbLf, _filter)
            End If
            If (_decodeParms <> "") Then
                sb.AppendFormat("/DecodeParms {0}" & vbLf, _decodeParms)
            End If
            ' Both conditions must hold for /Type to appear. A value of "CloseLayer" is treated
            ' the same as an empty one, while any other non-empty text is written after /Type.
            If (_type <> "" AndAlso _type <> "CloseLayer") Then
                sb.AppendFormat("/Type {0}" & vbLf, _type)
            End If
            If (streamData IsNot Nothing) Then
                sb.AppendFormat("/Length {0}" & vbLf, streamData.Length)
            Else
                ' With no payload, the dictionary still declares /Length 0 and an empty stream
                ' section follows. A reader then sees the stream keyword and a line feed, then
                ' another line feed and endstream.
                sb.Append("/Length 0" & vbLf)
            End If
            sb.Append(">>" & vbLf & "stream" & vbLf)

            ' Write the dictionary text to the stream
            writeStringToStream(stream, sb.ToString)

            ' Write the stream data to the stream
            If (streamData IsNot Nothing) Then
                stream.Write(streamData, 0, streamData.Length)
            End If
            writeStringToStream(stream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Save document
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' If the object is already saved to the current stream, just exit
            If (IsSaved(doc.pdf4net_symbol00001)) Then
                Return
            End If
            MyBase.SaveObject(doc, pdfStream)
            ' Stream data
            Dim streamData As Byte() = _data
            If (streamData IsNot Nothing) Then
                streamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(doc.SecurityManager, CInt(objectID), 0, streamData)
            End If
            Dim sb As New StringBuilder()
            ' Write stream dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If (_filter <> "") Then
                sb.AppendFormat("/Filter {0}" & vbLf, _filter)
            End If
            If (_decodeParms <> "") Then
                sb.AppendFormat("/DecodeParms {0}" & vbLf, _decodeParms)
            End If
            If (_type <> "" AndAlso _type <> "CloseLayer") Then
                sb.AppendFormat("/Type {0}" & vbLf, _type)
            End If
            If (streamData IsNot Nothing) Then
                sb.AppendFormat("/Length {0}" & vbLf, streamData.Length)
            Else
                sb.Append("/Length 0" & vbLf)
            End If
            sb.Append(">>" & vbLf & "stream" & vbLf)

            ' As in the sound writer, the measured span covers dictionary text, payload and
            ' closing text. Only the bytes written after the base call are counted.
            Dim startPos As Long = pdfStream.Position

            ' Write the dictionary text to the stream
            WriteObjectToStream(pdfStream, sb)

            ' Write the stream data to the stream
            If (streamData IsNot Nothing) Then
                pdfStream.Write(streamData, 0, streamData.Length)
            End If
            WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

            Dim endPos As Long = pdfStream.Position

            ' Save offset information
            doc.pdf4net_symbol00001(objectID, endPos - startPos)
        End Sub
    End Class
End Namespace

Namespace pdf4net_symbol000041
    ''' <summary>
    ''' Holds the decode-parameter entries for a stream filter and writes them as an indirect
    ''' dictionary. The entries cover predictor, LZW, CCITT, JBIG2 globals and color-transform
    ''' settings. Integer entries use -1 to mean absent, except K, whose marker is -2. Boolean
    ''' entries are kept as strings and copied verbatim. GetDecodeParameters turns the same entries
    ''' into a pdf4net_symbol00001.pdf4net_symbol00002 for decoding.
    ''' </summary>
    Friend Class PDFImportedDecodeParms
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        '-----------------------------------------------------------------------------------------------------
        ' DecodeParms constructor
        '-----------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Predictor field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _predictor As Integer = -1
        Public Property Predictor() As Integer
            Get
                Return _predictor
            End Get
            Set(ByVal value As Integer)
                _predictor = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Colors field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _colors As Integer = -1
        Public Property Colors() As Integer
            Get
                Return _colors
            End Get
            Set(ByVal value As Integer)
                _colors = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' BitsPerComponent field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _bitsPerComponent As Integer = -1
        Public Property BitsPerComponent() As Integer
            Get
                Return _bitsPerComponent
            End Get
            Set(ByVal value As Integer)
                _bitsPerComponent = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Columns field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _columns As Integer = -1
        Public Property Columns() As Integer
            Get
                Return _columns
            End Get
            Set(ByVal value As Integer)
                _columns = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' EarlyChange field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _earlyChange As Integer = -1
        Public Property EarlyChange() As Integer
            Get
                Return _earlyChange
            End Get
            Set(ByVal value As Integer)
                _earlyChange = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' K field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _k As Integer = -2
        ''' <summary>
        ''' -2 marks an absent K. This lets K = -1, which CCITTFax parameters allow for pure
        ''' two-dimensional encoding, still be written, while K = -2 itself can never be emitted.
        ''' </summary>
        Public Property K() As Integer
            Get
                Return _k
            End Get
            Set(ByVal value As Integer)
                _k = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' EndOfLine field (boolean)
        '-----------------------------------------------------------------------------------------------------
        Private _endOfLine As String = ""
        ''' <summary>
        ''' Boolean entries like this one are held as text. The writers copy the text verbatim, and
        ''' GetDecodeParameters treats only the exact string "true" as True.
        ''' </summary>
        Public Property EndOfLine() As String
            Get
                Return _endOfLine
            End Get
            Set(ByVal value As String)
                _endOfLine = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' EncodedByteAlign field (boolean)
        '-----------------------------------------------------------------------------------------------------
        Private _encodedByteAlign As String = ""
        Public Property EncodedByteAlign() As String
            Get
                Return _encodedByteAlign
            End Get
            Set(ByVal value As String)
                _encodedByteAlign = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Rows field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _rows As Integer = -1
        Public Property Rows() As Integer
            Get
                Return _rows
            End Get
            Set(ByVal value As Integer)
                _rows = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' EndOfBlock field (boolean)
        '-----------------------------------------------------------------------------------------------------
        Private _endOfBlock As String = ""
        Public Property EndOfBlock() As String
            Get
                Return _endOfBlock
            End Get
            Set(ByVal value As String)
                _endOfBlock = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' BlackIs1 field (boolean)
        '-----------------------------------------------------------------------------------------------------
        Private _blackIs1 As String = ""
        Public Property BlackIs1() As String
            Get
                Return _blackIs1
            End Get
            Set(ByVal value As String)
                _blackIs1 = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' DamagedRowsBeforeError field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _damagedRowsBeforeError As Integer = -1
        Public Property DamagedRowsBeforeError() As Integer
            Get
                Return _damagedRowsBeforeError
            End Get
            Set(ByVal value As Integer)
                _damagedRowsBeforeError = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' JBIG2Globals field (reference)
        '-----------------------------------------------------------------------------------------------------
        Private _jbig2Globals As Global.pdf4net_symbol00008.PDFImportedJBIG2Globals
        ''' <summary>
        ''' When set, this object writes a reference to the globals object and drives its ID
        ''' assignment, counting, first-page assignment and saving. The globals stream itself is
        ''' never embedded in this dictionary.
        ''' </summary>
        Public Property JBIG2Globals() As Global.pdf4net_symbol00008.PDFImportedJBIG2Globals
            Get
                Return _jbig2Globals
            End Get
            Set(ByVal value As Global.pdf4net_symbol00008.PDFImportedJBIG2Globals)
                _jbig2Globals = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' ColorTransform field (integer)
        '-----------------------------------------------------------------------------------------------------
        Private _colorTransform As Integer = -1
        Public Property ColorTransform() As Integer
            Get
                Return _colorTransform
            End Get
            Set(ByVal value As Integer)
                _colorTransform = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Save inline object
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectIndex As Integer)
            ' If the object is saved return immediately
            If (isObjectSaved AndAlso lastSaveObjectStream Is stream) Then
                Return
            End If
            ' The nested stream object is written before this dictionary, which only refers to it
            ' by ID. For that call, it is given this object's document through
            ' pdf4net_symbol00006, and the JBIG2Globals inline writer reads
            ' document.SecurityManager during the call. The field is then set to Nothing, so the
            ' globals object holds no document afterwards, even if it held one before.
            If (_jbig2Globals IsNot Nothing) Then
                ' Assign document
                _jbig2Globals.pdf4net_symbol00006 = document
                ' Save the inline object
                _jbig2Globals.pdf4net_symbol00003(stream, objectIndex)
                ' Unassign document back
                CType(_jbig2Globals, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
            End If
            ' The base call follows the nested save, so the globals object's text comes earlier in
            ' the stream than this dictionary.
            MyBase.pdf4net_symbol00003(stream, objectIndex)
            Dim sb As New StringBuilder

            ' Begin DecodeParms dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

            ' Write Predictor field
            If (_predictor <> -1) Then
                sb.AppendFormat("/Predictor {0}" & vbLf, _predictor)
            End If
            ' Write Colors field
            If (_colors <> -1) Then
                sb.AppendFormat("/Colors {0}" & vbLf, _colors)
            End If
            ' Write BitsPerComponent field
            If (_bitsPerComponent <> -1) Then
                sb.AppendFormat("/BitsPerComponent {0}" & vbLf, _bitsPerComponent)
            End If
            ' Write Columns field
            If (_columns <> -1) Then
                sb.AppendFormat("/Columns {0}" & vbLf, _columns)
            End If
            ' Write EarlyChange field
            If (_earlyChange <> -1) Then
                sb.AppendFormat("/EarlyChange {0}" & vbLf, _earlyChange)
            End If
            ' Write K field
            If (_k <> -2) Then
                sb.AppendFormat("/K {0}" & vbLf, _k)
            End If
            ' Write EndOfLine field
            If (_endOfLine <> "") Then
                sb.AppendFormat("/EndOfLine {0}" & vbLf, _endOfLine)
            End If
            ' Write EncodedByteAlign field
            If (_encodedByteAlign <> "") Then
                sb.AppendFormat("/EncodedByteAlign {0}" & vbLf, _encodedByteAlign)
            End If
            ' Write Rows field
            If (_rows <> -1) Then
                sb.AppendFormat("/Rows {0}" & vbLf, _rows)
            End If
            ' Write EndOfBlock field
            If (_endOfBlock <> "") Then
                sb.AppendFormat("/EndOfBlock {0}" & vbLf, _endOfBlock)
            End If
            ' Write BlackIs1 field
            If (_blackIs1 <> "") Then
                sb.AppendFormat("/BlackIs1 {0}" & vbLf, _blackIs1)
            End If
            ' Write DamagedRowsBeforeError field
            If (_damagedRowsBeforeError <> -1) Then
                sb.AppendFormat("/DamagedRowsBeforeError {0}" & vbLf, _damagedRowsBeforeError)
            End If
            ' Write JBIG2Globals field
            If (_jbig2Globals IsNot Nothing) Then
                ' The number in the reference is pdf4net_symbol00001, read through the
                ' PDFBaseObject base. If that value is 12, the line reads "/JBIG2Globals 12 0 R".
                ' AssignObjectID gives the globals object its number before this object's own.
                sb.AppendFormat("/JBIG2Globals {0} 0 R" & vbLf, CType(_jbig2Globals, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001)
            End If
            ' Write ColorTransform field
            If (_colorTransform <> -1) Then
                sb.AppendFormat("/ColorTransform {0}" & vbLf, _colorTransform)
            End If
            ' Close DecodeParms dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Write strings to stream
            writeStringToStream(stream, sb.ToString)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Write nested objects first
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
            ' The nested object's pdf4net_symbol00004 runs before the base one, keeping the same
            ' nested-first order as the writers.
            If (_jbig2Globals IsNot Nothing) Then
                _jbig2Globals.pdf4net_symbol00004(stream)
            End If
            MyBase.pdf4net_symbol00004(stream)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Count nested PDF objects
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Function pdf4net_symbol00005(ByVal countSession As System.Guid) As Integer
            ' Counts 1 for the globals object plus whatever it reports for its own nested objects,
            ' but only when dua returns False for this countSession. With no globals object, or
            ' when dua returns True, the result is 0. If the globals object's own count returns 0,
            ' the total is 1.
            Dim count As Integer = 0

            ' First count objects from this object
            If (_jbig2Globals IsNot Nothing AndAlso Not _jbig2Globals.dua(countSession)) Then
                count += 1
                ' Count indirect objects
                count += _jbig2Globals.pdf4net_symbol00005(countSession)
            End If

            ' Mark as counted
            isObjectCounted = True

            ' isObjectCounted is set before returning even when the result is 0.
            Return count
        End Function
        '-----------------------------------------------------------------------------------------------------
        ' Check if all fields have their default values
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Function pdf4net_symbol00002() As Boolean
            ' True only when every entry still holds its absent marker, including K at -2 and no
            ' globals object; a dictionary with only /K -1 set returns False. The markers tested
            ' here must match the ones the writers test, or an entry could be written while this
            ' reports the dictionary as empty.
            Return ((_predictor = -1) AndAlso _
                    (_colors = -1) AndAlso _
                    (_bitsPerComponent = -1) AndAlso _
                    (_columns = -1) AndAlso _
                    (_earlyChange = -1) AndAlso _
                    (_k = -2) AndAlso _
                    (_endOfLine = "") AndAlso _
                    (_encodedByteAlign = "") AndAlso _
                    (_rows = -1) AndAlso _
                    (_endOfBlock = "") AndAlso _
                    (_blackIs1 = "") AndAlso _
                    (_damagedRowsBeforeError = -1) AndAlso _
                    (_jbig2Globals Is Nothing) AndAlso _
                    (_colorTransform = -1))
        End Function
        '-----------------------------------------------------------------------------------------------------
        ' Assign first page
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As System.Int32)
            ' The base call runs first, then the nested globals object is given the same
            ' firstPageID.
            MyBase.AssignObjectToFirstPage(firstPageID)
            If (_jbig2Globals IsNot Nothing) Then
                _jbig2Globals.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Assign object IDs, nested object first
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Int32, ByRef pdfObjectID As Int64, ByVal assignMode As Integer)
            ' Nested first. Because pdfObjectID is passed ByRef, any ID the globals object takes
            ' is already reflected when the base call assigns this object's ID, so the reference
            ' written later points at a number distinct from this object's own.
            If (_jbig2Globals IsNot Nothing) Then
                _jbig2Globals.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Save document
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' If the object is already saved to the current stream, just exit
            If (IsSaved(doc.pdf4net_symbol00001)) Then
                Return
            End If
            ' The globals object is saved through the same doc and pdfStream before this object.
            ' Its bytes fall outside this object's measured span, because startPos is read later.
            If (_jbig2Globals IsNot Nothing) Then
                ' Save the nested object
                _jbig2Globals.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder
            ' Begin DecodeParms dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

            ' Write Predictor field
            If (_predictor <> -1) Then
                sb.AppendFormat("/Predictor {0}" & vbLf, _predictor)
            End If
            ' Write Colors field
            If (_colors <> -1) Then
                sb.AppendFormat("/Colors {0}" & vbLf, _colors)
            End If
            ' Write BitsPerComponent field
            If (_bitsPerComponent <> -1) Then
                sb.AppendFormat("/BitsPerComponent {0}" & vbLf, _bitsPerComponent)
            End If
            ' Write Columns field
            If (_columns <> -1) Then
                sb.AppendFormat("/Columns {0}" & vbLf, _columns)
            End If
            ' Write EarlyChange field
            If (_earlyChange <> -1) Then
                sb.AppendFormat("/EarlyChange {0}" & vbLf, _earlyChange)
            End If
            ' Write K field
            If (_k <> -2) Then
                sb.AppendFormat("/K {0}" & vbLf, _k)
            End If
            ' Write EndOfLine field
            If (_endOfLine <> "") Then
                sb.AppendFormat("/EndOfLine {0}" & vbLf, _endOfLine)
            End If
            ' Write EncodedByteAlign field
            If (_encodedByteAlign <> "") Then
                sb.AppendFormat("/EncodedByteAlign {0}" & vbLf, _encodedByteAlign)
            End If
            ' Write Rows field
            If (_rows <> -1) Then
                sb.AppendFormat("/Rows {0}" & vbLf, _rows)
            End If
            ' Write EndOfBlock field
            If (_endOfBlock <> "") Then
                sb.AppendFormat("/EndOfBlock {0}" & vbLf, _endOfBlock)
            End If
            ' Write BlackIs1 field
            If (_blackIs1 <> "") Then
                sb.AppendFormat("/BlackIs1 {0}" & vbLf, _blackIs1)
            End If
            ' Write DamagedRowsBeforeError field
            If (_damagedRowsBeforeError <> -1) Then
                sb.AppendFormat("/DamagedRowsBeforeError {0}" & vbLf, _damagedRowsBeforeError)
            End If
            ' Write JBIG2Globals field
            If (_jbig2Globals IsNot Nothing) Then
                sb.AppendFormat("/JBIG2Globals {0} 0 R" & vbLf, CType(_jbig2Globals, GARSALIX.Components.PDF4NET.PDFBaseObject).pdf4net_symbol00001)
            End If
            ' Write ColorTransform field
            If (_colorTransform <> -1) Then
                sb.AppendFormat("/ColorTransform {0}" & vbLf, _colorTransform)
            End If
            ' Close DecodeParms dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Store the objects starting position
            Dim startPos As Long = pdfStream.Position

            ' Write the object to the stream
            WriteObjectToStream(pdfStream, sb)

            ' The span covers only this dictionary's text. The globals object's bytes were written
            ' and reported in its own SaveObject.
            Dim endPos As Long = pdfStream.Position

            ' Save offset information
            doc.pdf4net_symbol00001(objectID, endPos - startPos)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Fill-in the decoder parameters from the dictionary items.
        '-----------------------------------------------------------------------------------------------------
        Friend Function GetDecodeParameters() As Global.pdf4net_symbol00001.pdf4net_symbol00002
            ' Adds the same entries as the writers, with keys that keep their leading slash:
            ' integers go through ebt and booleans through ebx. JBIG2Globals is not added here, so
            ' whatever uses this result gets no globals data from this method.
            Dim decodeParameters As New Global.pdf4net_symbol00001.pdf4net_symbol00002

            ' Write Predictor field
            If (_predictor <> -1) Then
                decodeParameters.ebt("/Predictor", _predictor)
            End If
            ' Write Colors field
            If (_colors <> -1) Then
                decodeParameters.ebt("/Colors", _colors)
            End If
            ' Write BitsPerComponent field
            If (_bitsPerComponent <> -1) Then
                decodeParameters.ebt("/BitsPerComponent", _bitsPerComponent)
            End If
            ' Write Columns field
            If (_columns <> -1) Then
                decodeParameters.ebt("/Columns", _columns)
            End If
            ' Write EarlyChange field
            If (_earlyChange <> -1) Then
                decodeParameters.ebt("/EarlyChange", _earlyChange)
            End If
            ' Write K field
            If (_k <> -2) Then
                decodeParameters.ebt("/K", _k)
            End If
            ' Write EndOfLine field
            If (_endOfLine <> "") Then
                ' Only the exact text "true", under the default binary string comparison, gives
                ' True. "false", "True" or any other non-empty text gives False, while an empty
                ' string leaves the key out entirely.
                decodeParameters.ebx("/EndOfLine", (_endOfLine = "true"))
            End If
            ' Write EncodedByteAlign field
            If (_encodedByteAlign <> "") Then
                decodeParameters.ebx("/EncodedByteAlign", (_encodedByteAlign = "true"))
            End If
            ' Write Rows field
            If (_rows <> -1) Then
                decodeParameters.ebt("/Rows", _rows)
            End If
            ' Write EndOfBlock field
            If (_endOfBlock <> "") Then
                decodeParameters.ebx("/EndOfBlock", (_endOfBlock = "true"))
            End If
            ' Write BlackIs1 field
            If (_blackIs1 <> "") Then
                decodeParameters.ebx("/BlackIs1", (_blackIs1 = "true"))
            End If
            ' Write DamagedRowsBeforeError field
            If (_damagedRowsBeforeError <> -1) Then
                decodeParameters.ebt("/DamagedRowsBeforeError", _damagedRowsBeforeError)
            End If

            ' Write ColorTransform field
            If (_colorTransform <> -1) Then
                ' ColorTransform is added like the other integers, and -1 leaves it out. It is the
                ' last entry added before the filled object is returned.
                decodeParameters.ebt("/ColorTransform", _colorTransform)
            End If

            Return decodeParameters
        End Function
    End Class
End Namespace

Namespace pdf4net_symbol00005
    ''' <summary>
    ''' Holds a /Type /Timespan dictionary with a subtype S and a numeric value V, written as an
    ''' indirect object without a stream section. V's default of 0 also serves as its absent marker,
    ''' so a timespan of exactly zero is never written.
    ''' </summary>
    Friend Class PDFImportedTimespan
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        '-----------------------------------------------------------------------------------------------------
        ' Timespan constructor
        '-----------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' S field
        '-----------------------------------------------------------------------------------------------------
        Private _subType As String = ""
        Public Property SubType() As String
            Get
                Return _subType
            End Get
            Set(ByVal value As String)
                _subType = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' V field
        '-----------------------------------------------------------------------------------------------------
        Private _value As Single
        ''' <summary>
        ''' Single-precision value, written with three decimals in the invariant culture and only
        ''' when it is not 0.
        ''' </summary>
        Public Property Value() As Single
            Get
                Return _value
            End Get
            Set(ByVal value As Single)
                _value = value
            End Set
        End Property
        '-----------------------------------------------------------------------------------------------------
        ' Save inline object
        '-----------------------------------------------------------------------------------------------------
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectIndex As Integer)
            ' If the object is saved return immediately
            If (isObjectSaved AndAlso lastSaveObjectStream Is stream) Then
                Return
            End If
            MyBase.pdf4net_symbol00003(stream, objectIndex)
            Dim sb As New StringBuilder
            ' Begin Timespan dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Timespan" & vbLf, objectID)
            ' Write S field
            If (_subType <> "") Then
                ' S is copied verbatim after its key, so it needs its own leading slash.
                sb.AppendFormat("/S {0}" & vbLf, _subType)
            End If
            ' Write V field
            If (_value <> 0.0F) Then
                ' Only a non-zero value is written, with three decimals. For example, 2.5 gives
                ' "/V 2.500", while 0.0004 passes the check and is written as "/V 0.000". The
                ' decimal separator is always a period.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/V {0:0.000}" & vbLf, _value)
            End If
            ' Close Timespan dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' Write text to stream
            writeStringToStream(stream, sb.ToString)
        End Sub
        '-----------------------------------------------------------------------------------------------------
        ' Save document
        '-----------------------------------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' If the object is already saved to the current stream, just exit
            If (IsSaved(doc.pdf4net_symbol00001)) Then
                Return
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder
            ' Begin Timespan dictionary
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Timespan" & vbLf, objectID)

            ' Write S field
            If (_subType <> "") Then
                sb.AppendFormat("/S {0}" & vbLf, _subType)
            End If
            ' Write V field
            If (_value <> 0.0F) Then
                ' Same non-zero rule and three-decimal invariant format as the inline writer, so
                ' both paths produce identical /V text for the same value.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/V {0:0.000}" & vbLf, _value)
            End If
            ' Close Timespan dictionary
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Store the objects starting position
            Dim startPos As Long = pdfStream.Position

            ' Write the object to the stream
            WriteObjectToStream(pdfStream, sb)

            ' Measured after the full text was built, so the reported size covers only this
            ' object's single write.
            Dim endPos As Long = pdfStream.Position

            ' Save offset information
            doc.pdf4net_symbol00001(objectID, endPos - startPos)
        End Sub
    End Class
End Namespace
