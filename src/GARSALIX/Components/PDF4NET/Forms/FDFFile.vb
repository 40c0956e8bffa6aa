Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Security
Imports PDFTokenType = pdf4net_symbol00006.PdfTokenType
Imports StringTokenizer = pdf4net_symbol000021.StringTokenizer

Namespace GARSALIX.Components.PDF4NET.Forms

''' <summary>
''' This class is used to represent an FDF file.
''' </summary>
<ComVisible(True)>
Public Class FDFFile

#Region "Properties"
    ''' <summary>
    ''' Parse opens this reader over the source stream and keeps it for the whole parse, because
    ''' GetIndirectValue seeks and reads object bytes from it on demand. Dispose closes it.
    ''' </summary>
    Private PdfReader As BinaryReader
    Private _PDFFileName As String
    ''' <summary>
    ''' Only InitializeFileInfo sets this, once a scan of the whole body has found at least one
    ''' trailer dictionary.
    ''' </summary>
    Private _IsRepaired As Boolean
    Private GenerationVersion As Integer
    ''' <summary>
    ''' Holds the dictionary of the first trailer /Root reference that resolves to a known object.
    ''' Parse takes its /FDF entry.
    ''' </summary>
    Private RootDict As PDFDictionary
    ''' <summary>
    ''' Parse fills this once. Fields and PDFFileName read it, so they need a completed load.
    ''' </summary>
    Private _Subsection As FDFDictionarySubsection
    ''' <summary>
    ''' Starts True so that Dispose does nothing on an instance whose Parse never opened a reader.
    ''' Parse sets it to False.
    ''' </summary>
    Private _IsClosed As Boolean = True
    ''' <summary>
    ''' Parse passes this as the object number of the /FDF subsection. When /FDF is an indirect
    ''' reference, that reference's own number replaces it.
    ''' </summary>
    Private SizeOrPreviousWhithoutDocMdp As Integer = -1

    ''' <summary>
    ''' Keys are object numbers written as invariant text. Each value is an Object(3) whose element
    ''' 0 is the object's start offset in the file and whose element 1 is its generation. The extra
    ''' key "fileOffsets" holds the sorted Integer() of all object and trailer start offsets.
    ''' </summary>
    Private MapObjects As New Hashtable
    ''' <summary>
    ''' Holds the object numbers that the recursive readers (field kids, next actions, popups) are
    ''' currently inside. A reference found here again yields Nothing instead of being read, which
    ''' breaks reference cycles.
    ''' </summary>
    Private ObjectsInProgress As New Hashtable

    Friend Property SourceFileName() As String
        Get
            Return _PDFFileName
        End Get
        Set(ByVal value As String)
            _PDFFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a value that indicates if the original file was damaged but automatically repaired.
    ''' </summary>
    Public ReadOnly Property IsRepaired() As Boolean
        Get
            Return _IsRepaired
        End Get
    End Property

    Friend ReadOnly Property Version() As Integer
        Get
            Return GenerationVersion
        End Get
    End Property

    Friend ReadOnly Property Root() As PDFDictionary
        Get
            Return RootDict
        End Get
    End Property

    Friend ReadOnly Property Subsection() As FDFDictionarySubsection
        Get
            Return _Subsection
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The constructor is protected, so instances come only from FromFile or FromStream, which run
    ''' Parse before returning the object.
    ''' </summary>
    Protected Sub New()
        GenerationVersion = 0
        _PDFFileName = ""
        _IsRepaired = False
    End Sub
#End Region

    ''' <summary>
    ''' Gets the collection of source-document fields.
    ''' </summary>
    Public ReadOnly Property Fields() As FDFFieldCollection
        Get
            ' _Subsection stays Nothing until Parse has run, and also when the root dictionary has
            ' no /FDF entry.
            Return _Subsection.Fields
        End Get
    End Property

    ''' <summary>
    ''' Gets the filename of the source PDF document.
    ''' </summary>
    Public ReadOnly Property PDFFileName() As String
        Get
            ' The name comes from the /F file specification of the /FDF dictionary. Without one,
            ' an empty string is returned.
            If _Subsection.Ff Is Nothing Then
                Return ""
            End If
            Return _Subsection.Ff.F
        End Get
    End Property

    Friend ReadOnly Property Objects() As Hashtable
        Get
            Return MapObjects
        End Get
    End Property

#Region "Shared Methods"

    ''' <summary>
    ''' Loads an FDF document from a disk file.
    ''' </summary>
    ''' <param name="fileName">The full path and name of the FDF file that should be opened.</param>
    ''' <returns>An FDFFile object that is used to describe and handle the loaded FDF document.</returns>
    Public Shared Function FromFile(ByVal fileName As String) As FDFFile
        ' The file is opened read-only with FileShare.Read, so other readers can open it at the
        ' same time. The path is recorded as the source name.
        Dim pdfStream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Return FromStream(fileName, pdfStream)
    End Function

    ''' <summary>
    ''' Loads an FDF document from a stream object.
    ''' </summary>
    ''' <param name="stream">The stream object that links to the FDF source document.</param>
    ''' <returns>An FDFFile object that is used to describe and handle the loaded FDF document.</returns>
    Public Shared Function FromStream(ByVal stream As Stream) As FDFFile
        ' A document read from a caller's stream gets an empty source name.
        Return FromStream("", stream)
    End Function

    Friend Shared Function FromStream(ByVal fileName As String, ByVal pdfstream As Stream) As FDFFile
        ' The current culture is saved because parsing switches the thread to the invariant
        ' culture. This makes the parses that take no culture argument (in GetFloat, GetInt and
        ' GetLong) read "1.5" with a dot on any machine. Finally restores the saved culture even
        ' when Parse throws.
        Dim storedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim PDFDocument As New FDFFile
        PDFDocument.SourceFileName = fileName

        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            PDFDocument.Parse(pdfstream)
        Catch
            'The exception is rethrown to the caller.
            Throw
        Finally
            ' Close is requested whenever a name, even an empty one, was given. Dispose decides
            ' whether anything is released, and it skips instances whose recorded name is empty.
            If Not fileName Is Nothing Then
                PDFDocument.Close()
            End If
            Thread.CurrentThread.CurrentCulture = storedCulture
        End Try
        ' Parse has already read the subsection with all its fields, kids and actions, so the
        ' returned object does not use the reader again for them.
        Return PDFDocument
    End Function

#End Region

    ''' <summary>
    ''' Closes the FDF file and releases all the allocated and cached resources.
    ''' </summary>
    Public Sub Close()
        ' Calling this more than once is harmless, because Dispose checks _IsClosed first.
        Dispose(True)
    End Sub

    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Nothing is released when the instance is already closed, has never been parsed, or has
        ' an empty source name. A reader over a caller's stream loaded without a name is therefore
        ' left open.
        If (_IsClosed OrElse (_PDFFileName = "")) Then
            Return
        End If
        If (disposing) Then
            ' Each Object(3) entry is emptied before the table is dropped. The "fileOffsets" entry
            ' is an Integer(), so the type test skips it.
            For Each de As DictionaryEntry In MapObjects
                If (TypeOf de.Value Is Object()) Then
                    Dim objInfo As Object() = CType(de.Value, Object())
                    For j As Integer = 0 To objInfo.Length - 1
                        objInfo(j) = Nothing
                    Next j
                End If
            Next
            MapObjects.Clear()
            MapObjects = Nothing

            If RootDict IsNot Nothing Then
                RootDict.Entries.Clear()
            End If
            RootDict = Nothing

            ' Closing the BinaryReader also closes the stream it wraps, such as the FileStream
            ' opened by FromFile.
            PdfReader.Close()
            PdfReader = Nothing
        End If
        ' On the finalizer path (disposing False), managed members are left alone and only the
        ' closed flag is set.
        _IsClosed = True
    End Sub

    ''' <summary>
    ''' Handles the garbage collector to release all the resources allocated by the FDFFile object if this was not done previously.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            ' The finalizer passes False, so it does not touch other managed objects, which may
            ' already have been finalized.
            Dispose(False)
        Finally
            MyBase.Finalize()
        End Try
    End Sub

    ''' <summary>
    ''' Loads an FDF document from a stream object.
    ''' </summary>
    ''' <param name="pdfStream">The stream object that links to the FDF source document.</param>
    Protected Sub Parse(ByVal pdfStream As Stream)

        ' The ASCII encoding affects only character reads such as PeekChar in ReadLine. Byte reads
        ' return the raw file bytes.
        PdfReader = New BinaryReader(pdfStream, Encoding.ASCII)
        _IsClosed = False

        'Positions to the start of the file
        PdfReader.BaseStream.Seek(0, SeekOrigin.Begin)

        'Read the file
        Dim InputLine As String = ReadLine(PdfReader)
        ' Only lines starting with % are examined. The first one beginning "%FDF-" succeeds, while
        ' the first line without a leading % or the end of the stream stops the search. For
        ' example, "%abc" followed by "%FDF-1.2" is accepted, but "x" followed by "%FDF-1.2" is
        ' rejected.
        Dim found As Boolean = False
        While (Not InputLine Is Nothing)
            If (InputLine.StartsWith("%")) Then
                If (InputLine.StartsWith("%FDF-")) Then
                    found = True
                    Exit While
                End If
                InputLine = ReadLine(PdfReader)
            Else
                Exit While
            End If
        End While

        If (Not found) Then
            Throw New PDFParserException("The source is not a valid FDF file because it does not start with""%FDF-""")
        End If
        ''Retrieves file offsets of indirect objects, file trailers, etc.
        Dim result As Boolean = InitializeFileInfo()
        ' InitializeFileInfo gives False when no trailer dictionary was found, so such a source is
        ' reported as damaged.
        If (Not result) Then
            Throw New PDFParserException("File """ & _PDFFileName & """ is damaged and it could not be loaded.")
        End If

        ' Object number -1 and generation 0 are used for decrypting subsection strings, unless
        ' /FDF is an indirect reference, in which case its own numbers replace them.
        _Subsection = GetFDFDictionarySubsection(SizeOrPreviousWhithoutDocMdp, 0, RootDict.GetValue("/FDF"))

    End Sub

#Region "FilesStorage"

    ''' <summary>
    ''' Resolves a number that is either direct or an indirect reference. A missing entry or a null
    ''' object gives defaultValue, a number is parsed, and any other token type raises a parser
    ''' exception. The indirect branch passes the invariant culture explicitly, while the direct
    ''' branch relies on the culture FromStream sets on the thread.
    ''' </summary>
    Private Function GetFloat(ByVal oFloatValue As Byte(), ByVal defaultValue As Single) As Single
        If oFloatValue Is Nothing Then
            Return defaultValue
        End If
        Dim result As Single = defaultValue
        If (PDFHelper.IsIndirectReference(oFloatValue)) Then
            Dim oFloatIndirectValue As Byte() = GetIndirectValue(oFloatValue)
            Dim oValue As Byte() = PDFHelper.ReadObjectValue(oFloatIndirectValue)
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.Number Then
                Dim stringValue As String = PDFHelper.ReadTokenString(oValue)
                Return Single.Parse(stringValue, CultureInfo.InvariantCulture)
            Else
                If PDFHelper.GetTypeOfToken(oValue) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid number object.", oFloatIndirectValue, 0)
                End If
            End If
            Return result
        End If
        If PDFHelper.GetTypeOfToken(oFloatValue) = PDFTokenType.Number Then
            result = Single.Parse(Encoding.ASCII.GetString(oFloatValue))
        Else
            If PDFHelper.GetTypeOfToken(oFloatValue) <> PDFTokenType.Null Then
                PDFHelper.ThrowParserException("Invalid number value.", oFloatValue, 0)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Applies the same resolution rules as GetFloat to an Integer. For example, an entry "4 0 R"
    ''' whose object holds the number 12 yields 12, and an entry "null" yields defaultValue.
    ''' </summary>
    Private Function GetInt(ByVal oIntValue As Byte(), ByVal defaultValue As Integer) As Integer
        If oIntValue Is Nothing Then
            Return defaultValue
        End If
        Dim result As Integer = defaultValue
        If (PDFHelper.IsIndirectReference(oIntValue)) Then
            Dim oIntIndirectValue As Byte() = GetIndirectValue(oIntValue)

            Dim oValue As Byte() = PDFHelper.ReadObjectValue(oIntIndirectValue)
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.Number Then
                Dim stringValue As String = PDFHelper.ReadTokenString(oValue)
                Return Integer.Parse(stringValue, CultureInfo.InvariantCulture)
            Else
                If PDFHelper.GetTypeOfToken(oValue) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid number object.", oIntIndirectValue, 0)
                End If
            End If
            Return result
        End If
        If PDFHelper.GetTypeOfToken(oIntValue) = PDFTokenType.Number Then
            ' A value outside the Int32 range throws an OverflowException here, not a parser
            ' exception.
            result = Integer.Parse(Encoding.ASCII.GetString(oIntValue))
        Else
            If PDFHelper.GetTypeOfToken(oIntValue) <> PDFTokenType.Null Then
                PDFHelper.ThrowParserException("Invalid number value.", oIntValue, 0)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Applies the same rules to a Long. The field reader passes Long.MaxValue as the default, so
    ''' an absent flag entry can be told apart from an explicit 0.
    ''' </summary>
    Private Function GetLong(ByVal oLongValue As Byte(), ByVal defaultValue As Long) As Long
        If oLongValue Is Nothing Then
            Return defaultValue
        End If
        Dim result As Long = defaultValue
        If (PDFHelper.IsIndirectReference(oLongValue)) Then

            Dim oLongIndirectValue As Byte() = GetIndirectValue(oLongValue)

            Dim oValue As Byte() = PDFHelper.ReadObjectValue(oLongIndirectValue)
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.Number Then
                Dim stringValue As String = PDFHelper.ReadTokenString(oValue)
                Return Long.Parse(stringValue, CultureInfo.InvariantCulture)
            Else
                If PDFHelper.GetTypeOfToken(oValue) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid number object.", oLongIndirectValue, 0)
                End If
            End If
            Return result
        End If
        If PDFHelper.GetTypeOfToken(oLongValue) = PDFTokenType.Number Then
            result = Long.Parse(Encoding.ASCII.GetString(oLongValue))
        Else
            If PDFHelper.GetTypeOfToken(oLongValue) <> PDFTokenType.Null Then
                PDFHelper.ThrowParserException("Invalid number value.", oLongValue, 0)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the raw bytes of a direct value, or the object value behind an indirect reference,
    ''' without checking the token type. The string overload below builds on it to get the textual
    ''' form of names, numbers and arrays.
    ''' </summary>
    Private Function GetValue(ByVal value As Byte(), ByVal defaultValue As Byte()) As Byte()
        If value Is Nothing Then
            Return defaultValue
        End If
        Dim result As Byte() = value
        If (PDFHelper.IsIndirectReference(value)) Then
            Dim oTempValue As Byte() = GetIndirectValue(value)
            result = PDFHelper.ReadObjectValue(oTempValue)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads a PDF string that is direct or referenced, passes its bytes through DecryptStateInfo
    ''' with the object and generation numbers, then turns them into text with DecodeText. A missing
    ''' entry returns defaultValue, and a token that is neither a string nor null raises a parser
    ''' exception.
    ''' </summary>
    Private Function GetValue(ByVal oStrValue As Byte(), ByVal defaultValue As String, ByVal objectNumber As Integer, ByVal generationNumber As Integer) As String
        If oStrValue Is Nothing Then
            Return defaultValue
        End If
        Dim result As Byte() = Nothing
        If (PDFHelper.IsIndirectReference(oStrValue)) Then
            Dim oTempValue As Byte() = GetIndirectValue(oStrValue)

            Dim oValue As Byte() = PDFHelper.ReadObjectValue(oTempValue)
            ' ParseReference below overwrites the local copies of objectNumber and
            ' generationNumber, so a referenced string is decrypted with its own object's numbers
            ' rather than those the caller passed.
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.String Then
                '' Gets the object and generation numbers of the text.
                PDFHelper.ParseReference(oStrValue, objectNumber, generationNumber)

                ''Gets the string of the text.
                result = PDFHelper.GetString(oValue)
            Else
                ''If is not a string or null.
                If PDFHelper.GetTypeOfToken(oValue) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid string object.", oTempValue, 0)
                End If
            End If
        Else
            If PDFHelper.GetTypeOfToken(oStrValue) = PDFTokenType.String Then
                ' New Byte(n) creates n+1 elements, so the copy holds Length-1 bytes taken from
                ' index 1 onward, skipping the opening delimiter of the direct string.
                result = New Byte(oStrValue.Length - 2) {}
                Array.Copy(oStrValue, 1, result, 0, result.Length)
            Else
                If PDFHelper.GetTypeOfToken(oStrValue) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid string value.", oStrValue, 0)
                End If
            End If
        End If

        'Performs the decryption, if required
        result = Util.PDFUtil.DecryptStateInfo(CType(Nothing, PDFSecurityManager), objectNumber, generationNumber, result)

        'Recodes the string
        Return PdfCore.PdfUtils.DecodeText(result)
    End Function

    ''' <summary>
    ''' Gives the textual form of any value (names keep their slash, arrays keep their brackets) as
    ''' ASCII, with no decryption. An unresolvable reference also returns defaultValue.
    ''' </summary>
    Private Function GetValue(ByVal value As Byte(), ByVal defaultValue As String) As String
        If value Is Nothing Then
            Return defaultValue
        End If
        Dim result As Byte() = GetValue(value, CType(Nothing, Byte()))
        If result Is Nothing Then
            Return defaultValue
        End If

        Return Encoding.ASCII.GetString(result)
    End Function

    ''' <summary>
    ''' Flattens a PDF array into an ArrayList. String elements become decoded text, nested arrays
    ''' become nested ArrayLists through recursion, and elements of any other type are dropped. For
    ''' example, [(a) [(b) (c)] /N] gives {"a", {"b", "c"}}. A missing value gives an empty list.
    ''' </summary>
    Private Function GetValuesInArray(ByVal value As Byte(), ByVal objectNumber As Integer, ByVal generationNumber As Integer) As ArrayList
        Dim result As New ArrayList()
        If value Is Nothing Then
            Return result
        End If
        Dim dContent As Byte() = Nothing
        If (PDFHelper.IsIndirectReference(value)) Then
            Dim oTempValue As Byte() = GetIndirectValue(value)
            Dim oContent As Byte() = PDFHelper.ReadObjectValue(oTempValue)

            If PDFHelper.GetTypeOfToken(oContent) = PDFTokenType.Array Then
                ''Gets the object and generation numbers.
                PDFHelper.ParseReference(value, objectNumber, generationNumber)
                dContent = oContent
            Else
                If PDFHelper.GetTypeOfToken(oContent) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid string array object.", oTempValue, 0)
                End If
            End If
        Else
            If PDFHelper.GetTypeOfToken(value) = PDFTokenType.Array Then
                dContent = value
            Else
                If PDFHelper.GetTypeOfToken(value) <> PDFTokenType.Null Then
                    PDFHelper.ThrowParserException("Invalid string value.", value, 0)
                End If
            End If
        End If

        Dim oObjectsInArray As ArrayList = PDFHelper.SplitValues(dContent)
        Dim i As Integer = 0
        While i < oObjectsInArray.Count

            Dim oValue As Byte() = CType(oObjectsInArray(i), Byte())
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.String Then
                ' Strings inside an indirect array are decrypted with the array object's numbers.
                ' Those in a direct array use the numbers the caller passed in.
                Dim dString As String = GetValue(oValue, "", objectNumber, generationNumber)
                result.Add(dString)
            End If
            If PDFHelper.GetTypeOfToken(oValue) = PDFTokenType.Array Then
                Dim dArray As ArrayList = GetValuesInArray(oValue, objectNumber, generationNumber)
                result.Add(dArray)
            End If
            i += 1
        End While

        Return result
    End Function

    ''' <summary>
    ''' Resolves "n g R" to the raw stored bytes of object n. Only the object number is used, so the
    ''' generation is never compared, and a number defined twice resolves to the later definition
    ''' met by the scan. Input that is not a reference comes back unchanged, and an object missing
    ''' from the map gives Nothing.
    ''' </summary>
    Private Function GetIndirectValue(ByVal value As Byte()) As Byte()
        If PDFHelper.IsIndirectReference(value) Then
            Dim PdfObjNo As Integer = PDFHelper.ParseInteger(value)
            Dim objKey As String = PdfObjNo.ToString(CultureInfo.InvariantCulture)
            Dim objInfo As Object() = CType(MapObjects(CObj(objKey)), Object())

            ''Throws away objects not present in the document.
            If (objInfo Is Nothing) Then
                Return Nothing
            End If
            Dim offset As Integer = CInt(objInfo(0))

            Return GetIndirectValue(offset)
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reads the byte range of the object starting at Offset. A binary search locates Offset in the
    ''' sorted fileOffsets array, the next larger entry marks where the object ends, and the bytes
    ''' in between are read. For offsets {15, 120, 300}, Offset 120 reads the 180 bytes from 120 up
    ''' to 300.
    ''' </summary>
    Private Function GetIndirectValue(ByVal Offset As Integer) As Byte()
        Dim fileOffsets As Integer() = CType(MapObjects(CObj("fileOffsets")), Integer())
        Dim positionInArray As Integer = System.Array.BinarySearch(Of Integer)(fileOffsets, Offset)
        positionInArray += 1
        Dim NextObjSectionStart As Integer = fileOffsets(positionInArray)
        ' Equal neighbouring entries are skipped, so the end offset is strictly greater than the
        ' start.
        While (NextObjSectionStart = Offset)
            positionInArray += 1
            NextObjSectionStart = fileOffsets(positionInArray)
        End While
        ' Every call repositions the shared reader, so no caller can rely on its earlier position.
        PdfReader.BaseStream.Seek(Offset, SeekOrigin.Begin)
        Return PdfReader.ReadBytes(NextObjSectionStart - Offset)
    End Function

    ''' <summary>
    ''' Accepts a direct dictionary or a reference to one. The cache argument is handed unchanged to
    ''' PDFHelper.GetDictionary.
    ''' </summary>
    Private Function GetDictionary(ByVal value As Byte(), ByVal cache As Hashtable) As PDFDictionary
        If (PDFHelper.IsIndirectReference(value)) Then
            Dim oTempValue As Byte() = GetIndirectValue(value)
            value = PDFHelper.ReadObjectValue(oTempValue)
        End If
        Return PDFHelper.GetDictionary(value, cache)
    End Function

    ''' <summary>
    ''' The key is the object number alone, in invariant text, matching the keys of MapObjects and
    ''' ObjectsInProgress. Direct values and Nothing give Nothing.
    ''' </summary>
    Private Function GetReferenceKey(ByVal value As Byte()) As String
        If value Is Nothing OrElse Not PDFHelper.IsIndirectReference(value) Then
            Return Nothing
        End If
        Return PDFHelper.ParseInteger(value).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Direct values are never tracked, so only cycles that pass through indirect references are
    ''' cut.
    ''' </summary>
    Private Function IsObjectInProgress(ByVal value As Byte()) As Boolean
        Dim key As String = GetReferenceKey(value)
        Return key IsNot Nothing AndAlso ObjectsInProgress.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Each reader pairs EnterObject with LeaveObject in Try/Finally, so an exception does not
    ''' leave a number marked.
    ''' </summary>
    Private Sub EnterObject(ByVal value As Byte())
        Dim key As String = GetReferenceKey(value)
        If key IsNot Nothing Then
            ObjectsInProgress(key) = True
        End If
    End Sub

    Private Sub LeaveObject(ByVal value As Byte())
        Dim key As String = GetReferenceKey(value)
        If key IsNot Nothing Then
            ObjectsInProgress.Remove(key)
        End If
    End Sub

    ''' <summary>
    ''' Reads one line byte by byte up to a CR or LF, at most 1024 bytes, and decodes it as
    ''' Windows-1252, treating a CR LF pair as one break. Reaching the end of the stream before a
    ''' break returns Nothing, which ends the header loop in Parse.
    ''' </summary>
    Private Function ReadLine(ByVal reader As BinaryReader) As String
        Dim buffer As Byte() = New Byte(1023) {}
        Dim count As Integer = 0
        Try
            buffer(count) = reader.ReadByte()
            While buffer(count) <> 10 AndAlso buffer(count) <> 13
                count += 1
                ' A line longer than the buffer is cut at 1024 bytes, and the next call returns
                ' the rest.
                If count >= buffer.Length Then
                    Exit While
                End If
                buffer(count) = reader.ReadByte()
            End While
            ' The count test keeps the index in range when the loop stopped because the buffer was
            ' full.
            If count < buffer.Length AndAlso buffer(count) = 13 AndAlso reader.PeekChar() = 10 Then
                reader.ReadByte()
            End If
            Return Encoding.GetEncoding("windows-1252").GetString(buffer, 0, count)
        Catch ex As EndOfStreamException
            Return Nothing
        End Try
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Scans the whole file in memory one line at a time. Each line starting with "n g obj" is
    ''' recorded in MapObjects with its start offset and generation, and each "trailer" followed by
    ''' a dictionary is kept. Both kinds of start offset go into fileOffsets, which GetIndirectValue
    ''' uses to find where each object ends. Tokens that do not begin a line are not seen. Returns
    ''' True and sets IsRepaired once any trailer was found.
    ''' </summary>
    Private Function InitializeFileInfo() As Boolean

        'Parses the entire file and prepares a hashtable containing the offsets of objects within the file.
        PdfReader.BaseStream.Seek(0, SeekOrigin.Begin)
        ' The whole stream is read into one array, so positions in it equal stream positions for
        ' the later seeks.
        Dim FileStream As Byte() = PdfReader.ReadBytes(CInt(PdfReader.BaseStream.Length))
        Dim OffsetsArray As New ArrayList()
        Dim trailerDictsOffsets As New ArrayList()
        Dim repaired As Boolean = False

        Dim objStartOffset As Integer = 0
        Dim Offset As Integer = 0

        Dim objNumber As Integer = 0
        Dim GenerNumber As Integer = 0

        While (Offset < FileStream.Length)

            ''Skips the line breaks.
            While (Offset < FileStream.Length) AndAlso ((FileStream(Offset) = 10) OrElse (FileStream(Offset) = 13))
                Offset += 1
            End While

            ''Position could not start at the end of the file.
            If (Offset < FileStream.Length) Then

                ''Stores the current read position: it will be the object
                ''start offset at a later stage.
                objStartOffset = Offset

                ''Parses the data and gets the lexical type.
                Dim typeResult As PDFTokenType = PDFHelper.GetTypeOfToken(FileStream, Offset, 0)

                ''Objects
                If (typeResult = PDFTokenType.ObjectStart) Then

                    ' Offset is passed as both the start and the output position, so the second
                    ' call reads the generation that follows the object number.
                    objNumber = PDFHelper.ParseInteger(FileStream, Offset, Offset)
                    GenerNumber = PDFHelper.ParseInteger(FileStream, Offset, Offset)

                    Dim ObjectInfo As Object() = New Object(3) {}
                    ' A later object with the same number replaces the earlier entry in the map,
                    ' although both offsets stay in the offsets list.
                    MapObjects(CObj(objNumber.ToString(CultureInfo.InvariantCulture))) = CObj(ObjectInfo)
                    ObjectInfo(0) = objStartOffset
                    ObjectInfo(1) = GenerNumber
                    ' Elements 2 and 3 are left Nothing here, and Dispose clears all four.
                    ObjectInfo(2) = Nothing
                    ObjectInfo(3) = Nothing

                    OffsetsArray.Add(objStartOffset)
                End If

                ''Trailer dictionaries
                If (typeResult = PDFTokenType.Trailer) Then
                    ' The "trailer" keyword is read past so that the next token can be tested for
                    ' a dictionary.
                    PDFHelper.ReadTokenString(FileStream, Offset, Offset)

                    typeResult = PDFHelper.GetTypeOfToken(FileStream, Offset, 0)
                    If (typeResult = PDFTokenType.Dictionary) Then
                        Dim trailerData As Byte() = PDFHelper.ReadDictionary(FileStream, Offset, Offset)

                        ''Stores this trailer dictionary for later
                        trailerDictsOffsets.Add(trailerData)
                        ' The trailer's start offset also marks the end of the object stored just
                        ' before it, in GetIndirectValue.
                        OffsetsArray.Add(objStartOffset)
                    End If
                End If

                ''Moves to the end of the current line.
                While (Offset < FileStream.Length) AndAlso (FileStream(Offset) <> 10) AndAlso (FileStream(Offset) <> 13)
                    Offset += 1
                End While
            End If
        End While

        ''Saves the file offsets array.
        Dim fileOffsets As Integer() = CType(OffsetsArray.ToArray(GetType(Integer)), Integer())
        ' GetIndirectValue relies on this order for its binary search.
        System.Array.Sort(Of Integer)(fileOffsets)
        MapObjects(CObj("fileOffsets")) = CObj(fileOffsets)

        ''Uses the trailer info found searching the whole document body.
        If (trailerDictsOffsets.Count <= 0) Then
            ' No trailer was found, so the stored offsets are kept but the method reports failure.
            Return repaired
        End If

        Offset = 0
        While (Offset < trailerDictsOffsets.Count)
            Dim objTrailerData As Byte() = CType(trailerDictsOffsets(Offset), Byte())
            ' Every trailer is passed on, but InitRootDict assigns only while RootDict is Nothing,
            ' so the first trailer whose /Root resolves wins.
            Dim trailer As PDFDictionary = PDFHelper.GetDictionary(objTrailerData, CType(Nothing, Hashtable))

            InitRootDict(trailer)
            Offset += 1
        End While

        _IsRepaired = True
        Return True
    End Function

    ''' <summary>
    ''' Reads the object named by a trailer's /Root reference into RootDict. It does so only when no
    ''' root has been set yet and the object is in the map, so a later trailer never replaces an
    ''' earlier root.
    ''' </summary>
    Private Sub InitRootDict(ByVal trailerDict As PDFDictionary)
        ''--- Gets Root dictionary offset from the trailer.
        Dim oData As Byte() = trailerDict.GetValue("/Root")
        If Not oData Is Nothing Then

            Dim rootRef As New StringTokenizer(Encoding.ASCII.GetString(oData))
            ''--- Gets Root object from the reference object.
            If RootDict Is Nothing Then
                Dim PdfObjNo As Integer = PDFHelper.ParseInteger(oData)
                Dim objKey As String = PdfObjNo.ToString(CultureInfo.InvariantCulture)
                Dim objInfo As Object() = CType(MapObjects(CObj(objKey)), Object())
                ''Throws away objects not present in the document.
                If (Not objInfo Is Nothing) Then
                    Dim IndiValue As Byte() = GetIndirectValue(CInt(objInfo(0)))
                    Dim directValue As Byte() = PDFHelper.ReadObjectValue(IndiValue)
                    RootDict = PDFHelper.GetDictionary(directValue, CType(Nothing, Hashtable))
                End If
            End If
        End If
    End Sub

#End Region

#Region "FDFDictionarySubsection"

    ''' <summary>
    ''' Builds the subsection from the /FDF dictionary: its /F file specification and its /Fields
    ''' tree. The numbers start from the caller's values and are overwritten by ParseReference when
    ''' /FDF is indirect.
    ''' </summary>
    Private Function GetFDFDictionarySubsection(ByVal objectNumber As Integer, ByVal generationNumber As Integer, ByVal fdfDic As Byte()) As FDFDictionarySubsection

        If fdfDic Is Nothing Then
            Return Nothing
        End If

        Dim op As New FDFDictionarySubsection()

        Dim Dict As PDFDictionary = GetDictionary(fdfDic, CType(Nothing, Hashtable))

        If (PDFHelper.IsIndirectReference(fdfDic)) Then
            PDFHelper.ParseReference(fdfDic, objectNumber, generationNumber)
        End If
        op.Ff = GetFDFFilespec(Dict.GetValue("/F"), objectNumber, generationNumber)
        ' Top-level fields get level 0 and no parent field.
        op.Fields = GetFDFFields(Dict.GetValue("/Fields"), op, Nothing, 0)
        Return op
    End Function

#End Region

#Region "FDFFile"

    ''' <summary>
    ''' Reads an array of field dictionaries, direct or referenced, into a collection, skipping
    ''' entries for which GetFDFField gives Nothing. The array's reference stays marked while its
    ''' entries are read, so the same array reached again through its own kids yields Nothing.
    ''' </summary>
    Private Function GetFDFFields(ByVal objFDFFields As Byte(), ByVal StorDic As FDFDictionarySubsection, ByVal PDFFS As FDFField, ByVal kidsLevel As Integer) As FDFFieldCollection
        If objFDFFields Is Nothing OrElse IsObjectInProgress(objFDFFields) Then
            Return Nothing
        End If
        Dim objIndirectValue As Byte() = objFDFFields
        Dim oValue As Byte()
        If (PDFHelper.IsIndirectReference(objIndirectValue)) Then
            oValue = GetIndirectValue(objFDFFields)
            objIndirectValue = PDFHelper.ReadObjectValue(oValue)
        End If
        Dim result As New FDFFieldCollection()
        Dim arrayObjValue As ArrayList = PDFHelper.SplitValues(objIndirectValue)
        Dim i As Integer = 0
        EnterObject(objFDFFields)
        Try
            While i < arrayObjValue.Count
                Dim arrayValueInCorrectForm As Byte() = CType(arrayObjValue(i), Byte())

                Dim fldFDF As FDFField = GetFDFField(arrayValueInCorrectForm, StorDic, PDFFS, kidsLevel)
                If (fldFDF IsNot Nothing) Then
                    result.Add(fldFDF)
                End If
                i += 1
            End While
        Finally
            LeaveObject(objFDFFields)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds one field: name from /T, value from /V, the six flag entries, /Opt, /A and /AA, and
    ''' finally its kids one level deeper with this field as their parent. A missing value, or a
    ''' reference already being read, gives Nothing.
    ''' </summary>
    Private Function GetFDFField(ByVal value As Byte(), ByVal StorDic As FDFDictionarySubsection, ByVal PDFFS As FDFField, ByVal kidsLevel As Integer) As FDFField
        If value Is Nothing OrElse IsObjectInProgress(value) Then
            Return Nothing
        End If
        Dim Result As New FDFField
        Result.Level = kidsLevel
        Dim FieldDic As PDFDictionary = GetDictionary(value, CType(Nothing, Hashtable))
        ' Every field in the tree points to the same subsection object.
        Result.dictionary = StorDic
        Result.Parent = PDFFS
        Result.fieldName = GetValue(FieldDic.GetValue("/T"), "", 0, 0)
        Dim objV As Byte()
        Dim tokenType As PDFTokenType

        ' A direct string value is decrypted with numbers 0 and 0 and then decoded to text.
        If PDFHelper.GetTypeOfToken(FieldDic.GetValue("/V")) = PDFTokenType.String Then
            Result.fieldValue = GetValue(FieldDic.GetValue("/V"), "", 0, 0)
        Else
            objV = FieldDic.GetValue("/V")

            tokenType = PDFHelper.GetTypeOfToken(objV)
            ' A referenced value is resolved first, so its type can be tested as a direct value.
            If (tokenType = PDFTokenType.IndirectReference) Then
                objV = GetIndirectValue(objV)
                objV = PDFHelper.ReadObjectValue(objV)
            End If
            tokenType = PDFHelper.GetTypeOfToken(objV)
            If (tokenType = PDFTokenType.String) Then
                Result.fieldValue = GetValue(objV, "", 0, 0)
            Else
                ' A value that is not a string keeps its textual form. A name value is then passed
                ' through FromPDFString.
                Result.fieldValue = GetValue(objV, "")
                If (tokenType = PDFTokenType.Name) Then
                    Result.fieldValue = Util.PDFUtil.FromPDFString(Result.fieldValue)
                End If
            End If
        End If
        ' Each flag entry defaults to Long.MaxValue when absent. In a field dictionary, /F is the
        ' widget flag set, not a file specification.
        Result.FieldFlags = GetLong(FieldDic.GetValue("/Ff"), Long.MaxValue)
        Result.SetFieldFlags = GetLong(FieldDic.GetValue("/SetFf"), Long.MaxValue)
        Result.ClearFieldFlags = GetLong(FieldDic.GetValue("/ClrFf"), Long.MaxValue)
        Result.WidgetFlags = GetLong(FieldDic.GetValue("/F"), Long.MaxValue)
        Result.SetWidgetFlags = GetLong(FieldDic.GetValue("/SetF"), Long.MaxValue)
        Result.ClearWidgetFlags = GetLong(FieldDic.GetValue("/ClrF"), Long.MaxValue)

        Dim oFldOpt As Byte() = FieldDic.GetValue("/Opt")

        If (Not oFldOpt Is Nothing) Then
            If (PDFHelper.IsIndirectReference(oFldOpt)) Then
                oFldOpt = GetIndirectValue(oFldOpt)
                oFldOpt = PDFHelper.ReadObjectValue(oFldOpt)
            End If

            ' /Opt is kept only when it is an array. Each option becomes text, and an option pair
            ' written as a nested array becomes a nested list of strings.
            If (PDFHelper.GetTypeOfToken(oFldOpt) = PDFTokenType.Array) Then
                Result.Options = GetValuesInArray(oFldOpt, 0, 0)
            End If
        End If
        ' Actions start with numbers 0 and 0, which a referenced action replaces with its own.
        Result.Action = GetFDFAction(FieldDic.GetValue("/A"), 0, 0)
        Result.AdditionalActions = GetFDFAdditional(FieldDic.GetValue("/AA"))

        ' The field stays marked while its kids are read, so a kid that refers back to this field
        ' yields Nothing.
        EnterObject(value)
        Try
            Result.Kids = GetFDFFields(FieldDic.GetValue("/Kids"), StorDic, Result, kidsLevel + 1)
        Finally
            LeaveObject(value)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Reads an action dictionary: /S, JavaScript, the /Next chain, destination, file target, URI
    ''' and the remaining flat entries. Strings use the action's own object numbers when it is
    ''' indirect, and the numbers passed in otherwise. A missing value, or a reference already being
    ''' read, gives Nothing.
    ''' </summary>
    Private Function GetFDFAction(ByVal objFDFAction As Byte(), ByVal objectNumber As Integer, ByVal generationNumber As Integer) As FDFAction
        If objFDFAction Is Nothing OrElse IsObjectInProgress(objFDFAction) Then
            Return Nothing
        End If
        Dim action As New FDFAction
        If (PDFHelper.IsIndirectReference(objFDFAction)) Then
            PDFHelper.ParseReference(objFDFAction, objectNumber, generationNumber)
        End If
        Dim actionDic As PDFDictionary = GetDictionary(objFDFAction, CType(Nothing, Hashtable))

        action.S = GetValue(actionDic.GetValue("/S"), "")

        Dim entry As Byte() = actionDic.GetValue("/JS")
        If entry IsNot Nothing Then
            ' A /JS reference to a string object becomes decoded text. A reference to any other
            ' object is read as a stream into JavaScriptStream. A direct /JS is decoded as a
            ' string.
            If PDFHelper.GetTypeOfToken(entry) = PDFTokenType.IndirectReference Then
                Dim indirectJS As Byte() = GetIndirectValue(entry)
                If PDFHelper.GetObjectContentType(indirectJS) = PDFTokenType.String Then
                    Dim jsText As Byte() = PDFHelper.ReadObjectValue(indirectJS)
                    jsText = PDFHelper.GetString(jsText)
                    action.JS = GetValue(jsText, "", objectNumber, generationNumber)
                Else
                    action.JavaScriptStream = GetJavaScriptStream(indirectJS)
                End If
            Else
                action.JS = GetValue(entry, "", objectNumber, generationNumber)
            End If
        End If
        ' The action stays marked while /Next is followed, so a chain that loops back to an action
        ' still being read stops there.
        EnterObject(objFDFAction)
        Try
            action.NextActions = GetActionList(actionDic.GetValue("/Next"))
        Finally
            LeaveObject(objFDFAction)
        End Try

        entry = actionDic.GetValue("/D")
        GetValue(actionDic.GetValue("/S"), "")
        ' An array destination is parsed by GetDestination, a string is decrypted to text, and a
        ' name keeps its slash. Other types leave both members unset.
        If entry IsNot Nothing Then
            If PDFHelper.IsIndirectReference(entry) Then
                Dim indirectD As Byte() = GetIndirectValue(entry)
                entry = PDFHelper.ReadObjectValue(indirectD)
            End If
            If PDFHelper.GetTypeOfToken(entry) = PDFTokenType.Array Then
                action.Destination = GetDestination(entry)
            ElseIf PDFHelper.GetTypeOfToken(entry) = PDFTokenType.String Then
                action.D = GetValue(entry, "", objectNumber, generationNumber)
            ElseIf PDFHelper.GetTypeOfToken(entry) = PDFTokenType.Name Then
                action.D = GetValue(entry, "")
            End If
        End If

        entry = actionDic.GetValue("/F")
        If entry IsNot Nothing Then
            ' A reference to a string object gives the text F. A reference to any other object, or
            ' a direct dictionary, gives a full FileSpecification. Any other value is read as a
            ' string.
            If PDFHelper.GetTypeOfToken(entry) = PDFTokenType.IndirectReference Then
                Dim indirectF As Byte() = GetIndirectValue(entry)
                If PDFHelper.GetObjectContentType(indirectF) = PDFTokenType.String Then
                    Dim fileText As Byte() = PDFHelper.ReadObjectValue(indirectF)
                    fileText = PDFHelper.GetString(fileText)
                    action.F = GetValue(fileText, "", objectNumber, generationNumber)
                Else
                    action.FileSpecification = GetFDFFilespec(entry, objectNumber, generationNumber)
                End If
            ElseIf PDFHelper.GetTypeOfToken(entry) = PDFTokenType.Dictionary Then
                action.FileSpecification = GetFDFFilespec(entry, objectNumber, generationNumber)
            Else
                action.F = GetValue(entry, "", objectNumber, generationNumber)
            End If
        End If

        ' NewWindow, IsMap, H and N keep their raw textual form, such as "true" or "/I", while URI
        ' and T are decrypted strings.
        action.NewWindow = GetValue(actionDic.GetValue("/NewWindow"), "")
        action.URI = GetValue(actionDic.GetValue("/URI"), "", objectNumber, generationNumber)
        action.IsMap = GetValue(actionDic.GetValue("/IsMap"), "")
        action.T = GetValue(actionDic.GetValue("/T"), "", objectNumber, generationNumber)
        action.H = GetValue(actionDic.GetValue("/H"), "")
        action.N = GetValue(actionDic.GetValue("/N"), "")
        ' -1 marks an absent /Flags, and likewise an absent /OP below.
        action.Flags = GetInt(actionDic.GetValue("/Flags"), -1)

        entry = actionDic.GetValue("/Fields")
        If entry IsNot Nothing Then
            If PDFHelper.IsIndirectReference(entry) Then
                entry = GetIndirectValue(entry)
                entry = PDFHelper.ReadObjectValue(entry)
            End If
            ' Through GetValuesInArray, only string elements and nested arrays of strings from
            ' /Fields are kept.
            If PDFHelper.GetTypeOfToken(entry) = PDFTokenType.Array Then
                action.Fields = GetValuesInArray(entry, objectNumber, generationNumber)
            End If
        End If
        action.OP = GetInt(actionDic.GetValue("/OP"), -1)
        Return action
    End Function

    ''' <summary>
    ''' Collects every "n g R" reference that appears anywhere in the raw /Next text and reads each
    ''' as an action with numbers -1. A single reference and an array of references are handled the
    ''' same way: "[12 0 R 15 0 R]" reads objects 12 and 15. Text with no reference gives an empty
    ''' list.
    ''' </summary>
    Private Function GetActionList(ByVal value As Byte()) As ArrayList
        If value Is Nothing Then
            Return Nothing
        End If
        Dim result As New ArrayList()
        Dim text As String = Encoding.ASCII.GetString(value)
        Dim options As RegexOptions = RegexOptions.None
        Dim referenceRegex As New Regex("\d+\s+\d+\s+R", options)
        Dim matches As MatchCollection = referenceRegex.Matches(text)
        For i As Integer = 0 To matches.Count - 1
            Dim reference As String = matches(i).Value
            Dim action As FDFAction = GetFDFAction(Encoding.ASCII.GetBytes(reference), -1, -1)
            If action IsNot Nothing Then
                result.Add(action)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reads the additional-actions dictionary. Each of the ten trigger keys becomes an action, or
    ''' Nothing when absent. Cycles are guarded inside GetFDFAction.
    ''' </summary>
    Private Function GetFDFAdditional(ByVal additional As Byte()) As FDFAdditional
        If additional Is Nothing Then
            Return Nothing
        End If

        Dim Addistional As New FDFAdditional
        Dim FacDic As PDFDictionary = GetDictionary(additional, CType(Nothing, Hashtable))

        Addistional.E = GetFDFAction(FacDic.GetValue("/E"), -1, -1)
        Addistional.X = GetFDFAction(FacDic.GetValue("/X"), -1, -1)
        Addistional.D = GetFDFAction(FacDic.GetValue("/D"), -1, -1)
        Addistional.U = GetFDFAction(FacDic.GetValue("/U"), -1, -1)
        Addistional.Fo = GetFDFAction(FacDic.GetValue("/Fo"), -1, -1)
        Addistional.Bl = GetFDFAction(FacDic.GetValue("/Bl"), -1, -1)
        Addistional.K = GetFDFAction(FacDic.GetValue("/K"), -1, -1)
        Addistional.F = GetFDFAction(FacDic.GetValue("/F"), -1, -1)
        Addistional.V = GetFDFAction(FacDic.GetValue("/V"), -1, -1)
        Addistional.C = GetFDFAction(FacDic.GetValue("/C"), -1, -1)
        Return Addistional
    End Function

    ''' <summary>
    ''' Reads a file specification. A dictionary, direct or referenced, supplies /FS, the
    ''' per-platform names and the embedded files. Any other value is read as a string and its text
    ''' after the first byte becomes F. An indirect specification's own numbers are used for
    ''' decrypting its strings.
    ''' </summary>
    Private Function GetFDFFilespec(ByVal objFDFFilespec As Byte(), ByVal objectNumber As Integer, ByVal generationNumber As Integer) As FDFFileSpecification
        If objFDFFilespec Is Nothing Then
            Return Nothing
        End If
        Dim FfileSpec As New FDFFileSpecification
        ' GetIndirectValue hands direct input back unchanged, so one path serves both direct and
        ' referenced specifications.
        Dim ffilespecValue As Byte() = GetIndirectValue(objFDFFilespec)
        Dim ff As Byte() = PDFHelper.ReadObjectValue(ffilespecValue)
        If PDFHelper.GetTypeOfToken(ff) = PDFTokenType.Dictionary Then
            Dim pdfDic As PDFDictionary = PDFHelper.GetDictionary(ff, CType(Nothing, Hashtable))
            If (PDFHelper.IsIndirectReference(objFDFFilespec)) Then
                PDFHelper.ParseReference(objFDFFilespec, objectNumber, generationNumber)
            End If

            FfileSpec.FS = GetValue(pdfDic.GetValue("/FS"), "")
            FfileSpec.F = GetValue(pdfDic.GetValue("/F"), "", objectNumber, generationNumber)
            FfileSpec.DOS = GetValue(pdfDic.GetValue("/DOS"), "", objectNumber, generationNumber)
            FfileSpec.Mac = GetValue(pdfDic.GetValue("/Mac"), "", objectNumber, generationNumber)
            FfileSpec.Unix = GetValue(pdfDic.GetValue("/Unix"), "", objectNumber, generationNumber)
            FfileSpec.Ef = GetEfinPDF(pdfDic.GetValue("/EF"), objectNumber, generationNumber)
        Else
            FfileSpec.F = Encoding.ASCII.GetString(ff, 1, ff.Length - 1)
        End If
        Return FfileSpec
    End Function

    ''' <summary>
    ''' Reads the /EF dictionary. Each of its four platform keys becomes an embedded stream through
    ''' GetFDFStream, or Nothing when absent.
    ''' </summary>
    Private Function GetEfinPDF(ByVal objEfinPDF As Byte(), ByVal objectNumber As Integer, ByVal generationNumber As Integer) As FDFEf
        If objEfinPDF Is Nothing Then
            Return Nothing
        End If
        Dim embeddedFiles As New FDFEf

        Dim efDictionary As PDFDictionary = GetDictionary(objEfinPDF, CType(Nothing, Hashtable))
        embeddedFiles.F = GetFDFStream(efDictionary.GetValue("/F"))
        embeddedFiles.DOS = GetFDFStream(efDictionary.GetValue("/DOS"))
        embeddedFiles.Mac = GetFDFStream(efDictionary.GetValue("/Mac"))
        embeddedFiles.Unix = GetFDFStream(efDictionary.GetValue("/Unix"))
        Return embeddedFiles
    End Function

    ''' <summary>
    ''' Reads an embedded file stream. Its dictionary supplies /Subtype, /DL (-1 when absent),
    ''' /Filter and /Length (0 when absent). The whole object's bytes go to PDFHelper.Decode with
    ''' that length, and the result goes to DecryptStateInfo.
    ''' </summary>
    Private Function GetFDFStream(ByVal objFDFstream As Byte()) As FDFStream
        If objFDFstream Is Nothing Then
            Return Nothing
        End If

        Dim result As New FDFStream
        Dim fstream As Byte() = GetIndirectValue(objFDFstream)
        Dim dObject As Byte() = PDFHelper.ReadObjectValue(fstream)
        Dim sDict As PDFDictionary = PDFHelper.GetDictionary(dObject, CType(Nothing, Hashtable))
        Dim objIntOffset As Integer = -1
        Dim objIntlength As Integer = -1
        ' ParseReference fills objIntOffset and objIntlength from the reference, and they are
        ' handed to DecryptStateInfo as its object and generation arguments.
        PDFHelper.ParseReference(objFDFstream, objIntOffset, objIntlength)
        result.Subtype = GetValue(sDict.GetValue("/Subtype"), "")
        result.DL = GetInt(sDict.GetValue("/DL"), -1)
        Dim DLstream As Integer = GetInt(sDict.GetValue("/Length"), 0)
        result.Filter = GetValue(sDict.GetValue("/Filter"), "")
        result.StreamDecode = Util.PDFUtil.DecryptStateInfo(CType(Nothing, PDFSecurityManager), objIntOffset, objIntlength, PDFHelper.Decode(fstream, DLstream))
        Return result
    End Function

    ''' <summary>
    ''' Parses an explicit destination array from its text. For "[3 0 R /XYZ 100 700 0]", the mode
    ''' is "/XYZ", Left is "100", Top "700" and Zoom "0", the page number is 3, and PageReference
    ''' becomes "3 0 R". A missing value, or text without a slash, gives Nothing.
    ''' </summary>
    Private Function GetDestination(ByVal value As Byte()) As FDFDestination
        If value IsNot Nothing Then
            Dim text As String = Encoding.ASCII.GetString(value)
            Dim slashPos As Integer = text.IndexOf("/")
            If slashPos <> -1 Then
                Dim dest As New FDFDestination
                Dim separators As Char() = New Char() {" "c, "]"c, "["c, "/"c}
                Dim endChars As Char() = New Char(1) {}
                endChars(0) = " "c
                endChars(1) = "]"c
                Dim endPos As Integer = text.IndexOfAny(endChars, slashPos)
                ' The mode runs from the first slash to the next space or closing bracket, so
                ' "/Fit]" gives "/Fit".
                Dim mode As String = text.Substring(slashPos, endPos - slashPos)
                If mode = "/Fit" OrElse mode = "/FitB" Then
                    dest.Mode = If(mode = "/Fit", MagnificationMode.Fit, MagnificationMode.FitB)
                End If
                If mode = "/FitH" OrElse mode = "/FitBH" Then
                    ' Tokenizing starts at endPos, so the mode name is excluded and the first
                    ' token is the first operand after it.
                    Dim tokenizer As New StringTokenizer(text.Substring(endPos), separators)
                    dest.Top = tokenizer.NextToken()
                    dest.Mode = If(mode = "/FitH", MagnificationMode.FitH, MagnificationMode.FitBH)
                End If
                If mode = "/FitV" OrElse mode = "/FitBV" Then
                    Dim tokenizer As New StringTokenizer(text.Substring(endPos), separators)
                    dest.Left = tokenizer.NextToken()
                    dest.Mode = If(mode = "/FitV", MagnificationMode.FitV, MagnificationMode.FitBV)
                End If
                If mode = "/FitR" Then
                    Dim tokenizer As New StringTokenizer(text.Substring(endPos), separators)
                    dest.Left = tokenizer.NextToken()
                    dest.Bottom = tokenizer.NextToken()
                    dest.Right = tokenizer.NextToken()
                    dest.Top = tokenizer.NextToken()
                    dest.Mode = MagnificationMode.FitR
                End If
                If mode = "/XYZ" Then
                    Dim tokenizer As New StringTokenizer(text.Substring(endPos), separators)
                    dest.Left = tokenizer.NextToken()
                    dest.Top = tokenizer.NextToken()
                    dest.Zoom = tokenizer.NextToken()
                    dest.Mode = MagnificationMode.XYZ
                End If
                ' The page number comes from the first token of the whole text, because the
                ' opening bracket is a separator. A token that is not an integer leaves PageNumber
                ' unchanged.
                Dim pageTokenizer As New StringTokenizer(text, separators)
                Try
                    dest.PageNumber = Integer.Parse(pageTokenizer.NextToken())
                Catch
                End Try
                Dim generation As String = pageTokenizer.NextToken()
                ' A reference string is built only when the second token starts with a digit, as
                ' it does when the array opens with "n g R".
                If Char.IsDigit(generation(0)) Then
                    dest.PageReference = dest.PageNumber.ToString(CultureInfo.InvariantCulture) & " " & generation & " R"
                End If
                Return dest
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads a JavaScript stream the same way GetFDFStream reads an embedded file: /Length defaults
    ''' to 0, /Filter is kept as text, and the decoded bytes pass through DecryptStateInfo with the
    ''' reference's numbers.
    ''' </summary>
    Private Function GetJavaScriptStream(ByVal objJavaScript As Byte()) As FDFJavaScriptStream
        If objJavaScript Is Nothing Then
            Return Nothing
        End If

        Dim jsStream As New FDFJavaScriptStream
        Dim dObject As Byte() = GetIndirectValue(objJavaScript)
        Dim Decs As Byte() = PDFHelper.ReadObjectValue(dObject)
        Dim dict As PDFDictionary = PDFHelper.GetDictionary(Decs, CType(Nothing, Hashtable))
        Dim u As Integer
        Dim V As Integer
        PDFHelper.ParseReference(objJavaScript, u, V)
        Dim DLstream As Integer = GetInt(dict.GetValue("/Length"), 0)
        jsStream.Filter = GetValue(dict.GetValue("/Filter"), "")
        jsStream.StreamDecode = Util.PDFUtil.DecryptStateInfo(CType(Nothing, PDFSecurityManager), u, V, PDFHelper.Decode(dObject, DLstream))
        Return jsStream
    End Function

#End Region

#Region "Annotations"

    ''' <summary>
    ''' Collects annotations by finding every "n g R" reference in an array, direct or referenced.
    ''' Each annotation found is followed in the result by its popup, when it has one.
    ''' </summary>
    Private Function GetAnnotations(ByVal value As Byte()) As ArrayList
        If value Is Nothing Then
            Return Nothing
        End If
        Dim text As String
        If PDFHelper.IsIndirectReference(value) Then
            Dim indirectValue As Byte() = GetIndirectValue(value)
            Dim directValue As Byte() = PDFHelper.ReadObjectValue(indirectValue)
            text = Encoding.ASCII.GetString(directValue)
        Else
            text = Encoding.ASCII.GetString(value)
        End If
        Dim result As New ArrayList()
        Dim options As RegexOptions = RegexOptions.None
        Dim referenceRegex As New Regex("\d+\s+\d+\s+R", options)
        Dim matches As MatchCollection = referenceRegex.Matches(text)
        For i As Integer = 0 To matches.Count - 1
            Dim reference As String = matches(i).Value
            ' The parent is Nothing here, so a popup listed directly in the array is rejected and
            ' appears only once, right after its owning annotation.
            Dim annotation As FDFAnnotation = GetFDFAnnotation(Encoding.ASCII.GetBytes(reference), CType(Nothing, FDFAnnotation))
            If annotation IsNot Nothing Then
                result.Add(annotation)
                If annotation.Popup IsNot Nothing Then
                    result.Add(annotation.Popup)
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reads one annotation dictionary, decrypting its strings with the object numbers parsed from
    ''' the reference. A missing value, a reference already being read, or a popup reached without a
    ''' parent gives Nothing.
    ''' </summary>
    Private Function GetFDFAnnotation(ByVal value As Byte(), ByVal parent As FDFAnnotation) As FDFAnnotation
        If value Is Nothing OrElse IsObjectInProgress(value) Then
            Return Nothing
        End If
        Dim annotation As New FDFAnnotation
        Dim annotDic As PDFDictionary = GetDictionary(value, CType(Nothing, Hashtable))
        Dim objectNumber As Integer
        Dim generationNumber As Integer
        PDFHelper.ParseReference(value, objectNumber, generationNumber)
        annotation.Page = GetInt(annotDic.GetValue("/Page"), -1)
        annotation.Subtype = GetValue(annotDic.GetValue("/Subtype"), "")
        ' A popup is accepted only when it is reached through its parent's /Popup entry.
        If annotation.Subtype = "/Popup" AndAlso parent Is Nothing Then
            Return Nothing
        End If
        annotation.Subj = GetValue(annotDic.GetValue("/Subj"), "", objectNumber, generationNumber)
        annotation.Contents = GetValue(annotDic.GetValue("/Contents"), "", objectNumber, generationNumber)
        ' Rect, Border, Color and the other array entries keep their raw text, such as "[0 0 100
        ' 50]".
        annotation.Rect = GetValue(annotDic.GetValue("/Rect"), "")
        annotation.NM = GetValue(annotDic.GetValue("/NM"), "", objectNumber, generationNumber)
        annotation.M = GetValue(annotDic.GetValue("/M"), "", objectNumber, generationNumber)
        annotation.Flags = GetInt(annotDic.GetValue("/F"), -1)
        annotation.BorderStyle = GetBorderStyle(annotDic.GetValue("/BS"))
        annotation.Border = GetValue(annotDic.GetValue("/Border"), "")
        annotation.Color = GetValue(annotDic.GetValue("/C"), "")
        ' -1.0 marks an absent /CA.
        annotation.Opacity = GetFloat(annotDic.GetValue("/CA"), -1.0F)
        annotation.Title = GetValue(annotDic.GetValue("/T"), "", objectNumber, generationNumber)
        ' The annotation stays marked while its popup is read, so a popup whose /Popup points back
        ' here yields Nothing.
        EnterObject(value)
        Try
            annotation.Popup = GetFDFAnnotation(annotDic.GetValue("/Popup"), annotation)
        Finally
            LeaveObject(value)
        End Try
        annotation.Action = GetFDFAction(annotDic.GetValue("/A"), objectNumber, generationNumber)
        annotation.AdditionalActions = GetFDFAdditional(annotDic.GetValue("/AA"))
        annotation.Open = GetValue(annotDic.GetValue("/Open"), "")
        annotation.Name = GetValue(annotDic.GetValue("/Name"), "")
        Dim entry As Byte() = annotDic.GetValue("/Dest")
        If entry IsNot Nothing Then
            ' An array destination is parsed, a string destination is decrypted, and a name
            ' destination keeps its slash. Other types leave all three members unset.
            Dim entryType As PDFTokenType = PDFHelper.GetTypeOfToken(entry)
            If entryType = PDFTokenType.Array Then
                annotation.Destination = GetDestination(entry)
            End If
            If entryType = PDFTokenType.String Then
                annotation.DestinationString = GetValue(entry, "", objectNumber, generationNumber)
            End If
            If entryType = PDFTokenType.Name Then
                annotation.DestinationName = GetValue(entry, "")
            End If
        End If
        annotation.H = GetValue(annotDic.GetValue("/H"), "")
        annotation.PA = GetFDFAction(annotDic.GetValue("/PA"), objectNumber, generationNumber)
        annotation.DA = GetValue(annotDic.GetValue("/DA"), "", objectNumber, generationNumber)
        annotation.Q = GetInt(annotDic.GetValue("/Q"), -1)
        annotation.L = GetValue(annotDic.GetValue("/L"), "")
        annotation.LE = GetValue(annotDic.GetValue("/LE"), "")
        annotation.IC = GetValue(annotDic.GetValue("/IC"), "")
        annotation.QuadPoints = GetValue(annotDic.GetValue("/QuadPoints"), "")
        annotation.InkList = GetValue(annotDic.GetValue("/InkList"), "")
        entry = annotDic.GetValue("/FS")
        If entry IsNot Nothing Then
            ' A string /FS is decrypted text. Any other value is read as a full file
            ' specification.
            If PDFHelper.GetTypeOfToken(entry) = PDFTokenType.String Then
                annotation.FS = GetValue(entry, "", objectNumber, generationNumber)
            Else
                annotation.FileSpecification = GetFDFFilespec(entry, objectNumber, generationNumber)
            End If
        End If
        Return annotation
    End Function

    ''' <summary>
    ''' Reads a border style dictionary. /W defaults to -1.0 when absent, and /S and /D keep their
    ''' raw textual form.
    ''' </summary>
    Private Function GetBorderStyle(ByVal value As Byte()) As FDFBorderStyle
        If value Is Nothing Then
            Return Nothing
        End If
        Dim borderStyle As New FDFBorderStyle
        Dim styleDic As PDFDictionary = GetDictionary(value, CType(Nothing, Hashtable))
        borderStyle.Width = GetFloat(styleDic.GetValue("/W"), -1.0F)
        borderStyle.Style = GetValue(styleDic.GetValue("/S"), "")
        borderStyle.DashPattern = GetValue(styleDic.GetValue("/D"), "")
        Return borderStyle
    End Function

#End Region

End Class
End Namespace
