Imports System.IO
Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Security
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser
Imports PDFDictionary = pdf4net_symbol000041.pdf4net_symbol00005

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' One object copied from a source PDF file: its value as written there (a dictionary, an
    ''' array or any other value) and, for a stream, its data as stored, still encoded. Every
    ''' object it refers to is copied with it; a reference to a page of the source file becomes a
    ''' reference to the imported page when that page is in the document, else null. When saved,
    ''' it takes a new number and writes itself with the references renumbered, then the objects
    ''' it refers to. A stream made here (Load not called) writes its Contents with Filter.
    ''' </summary>
    Friend Class PDFImportedStream
        Inherits PDFImportedObject

        Private m_file As PDFFile
        Private m_body As Byte()
        Private m_contents As Byte()
        Private m_filter As String = ""
        Private m_streamLength As Integer = -1

        ' The copies of the objects this one refers to, by their number in the source file, and
        ' the source numbers of the pages it refers to.
        Private m_children As New Dictionary(Of Integer, PDFImportedObject)
        Private m_pages As New List(Of Integer)
        ' Entries set after loading (key with slash -> object), written before the copied ones.
        Private m_extraEntries As New Dictionary(Of String, PDFImportedObject)

        Private m_numberedSession As Integer = 0
        Private m_numberedMode As Integer = -1

        Friend Sub New()
            MyBase.New()
        End Sub

#Region " Properties "

        ''' <summary>
        ''' The stream data as stored, still encoded by Filter; Nothing when the object is no
        ''' stream.
        ''' </summary>
        Public Property Contents() As Byte()
            Get
                Return m_contents
            End Get
            Set(ByVal value As Byte())
                m_contents = value
            End Set
        End Property

        ''' <summary>
        ''' The /Filter of the stream, as "/FlateDecode" or "[/A85 /Fl]"; "" for none.
        ''' </summary>
        Friend Property Filter() As String
            Get
                Return m_filter
            End Get
            Set(ByVal value As String)
                m_filter = value
            End Set
        End Property

        ''' <summary>
        ''' The length of the data once decoded, written as /Length1 by a stream made here (the
        ''' length a font file stream declares); -1 when not known.
        ''' </summary>
        Friend Property StreamLength() As Integer
            Get
                Return m_streamLength
            End Get
            Set(ByVal value As Integer)
                m_streamLength = value
            End Set
        End Property

        ''' <summary>
        ''' The bytes this object keeps: the stream data, or the value of an object without one.
        ''' </summary>
        Public ReadOnly Property Length() As Integer
            Get
                If m_contents IsNot Nothing Then Return m_contents.Length
                If m_body IsNot Nothing Then Return m_body.Length
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' The dictionary of the object as the source file has it; Nothing for other values.
        ''' </summary>
        Friend ReadOnly Property Dictionary() As PDFDictionary
            Get
                If m_body Is Nothing OrElse PDFParser.GetTokenType(m_body) <> Global.pdf4net_symbol00006.PdfTokenType.Dictionary Then Return Nothing
                Return PDFParser.ParseDictionary(m_body, Nothing)
            End Get
        End Property

        Friend ReadOnly Property Body() As Byte()
            Get
                Return m_body
            End Get
        End Property

        ''' <summary>
        ''' The copied object /Parent refers to (the field or outline item above this one), or
        ''' Nothing.
        ''' </summary>
        Friend ReadOnly Property Parent() As PDFImportedStream
            Get
                Return TryCast(Me.GetChild("/Parent"), PDFImportedStream)
            End Get
        End Property

        Friend ReadOnly Property SourceFile() As PDFFile
            Get
                Return m_file
            End Get
        End Property

#End Region

#Region " Loading "

        ''' <summary>
        ''' Takes the value (and stream data) of a source object and copies the objects it refers
        ''' to. number is the object's number in the file, -1 for a direct value.
        ''' </summary>
        Friend Overridable Sub Load(ByVal file As PDFFile, ByVal number As Integer, ByVal value As Byte(), ByVal streamData As Byte())
            m_file = file
            SourceObjectNumber = number
            m_body = value
            m_contents = streamData
            If streamData IsNot Nothing Then
                Dim filter As Byte() = Me.GetEntry("/Filter")
                If filter IsNot Nothing Then m_filter = Encoding.ASCII.GetString(filter).Trim()
            End If

            For Each reference As Integer In FindReferences(value)
                If m_children.ContainsKey(reference) OrElse m_pages.Contains(reference) Then Continue For
                If file.IsPage(reference) Then
                    m_pages.Add(reference)
                ElseIf Not file.IsPageTreeNode(reference) Then
                    Dim child As PDFImportedStream = file.ImportObject(reference, GetType(PDFImportedStream))
                    If child IsNot Nothing Then m_children(reference) = child
                End If
            Next
        End Sub

        ''' <summary>
        ''' The numbers of the objects a value refers to ("12 0 R" gives 12), in order.
        ''' </summary>
        Friend Shared Function FindReferences(ByVal value As Byte()) As List(Of Integer)
            Dim result As New List(Of Integer)
            If value Is Nothing Then Return result
            Dim numbers As New List(Of Integer)
            Dim pos As Integer = 0
            Do
                Dim start As Integer
                Dim [end] As Integer = PDFFile.NextToken(value, pos, start)
                If [end] = start Then Exit Do
                If PDFFile.IsNumberToken(value, start, [end]) Then
                    numbers.Add(Integer.Parse(Encoding.ASCII.GetString(value, start, [end] - start), CultureInfo.InvariantCulture))
                ElseIf [end] - start = 1 AndAlso value(start) = Asc("R"c) AndAlso numbers.Count >= 2 Then
                    result.Add(numbers(numbers.Count - 2))
                    numbers.Clear()
                Else
                    numbers.Clear()
                End If
                pos = [end]
            Loop
            Return result
        End Function

        ''' <summary>
        ''' The raw value of a key of the object's dictionary, followed through a reference when
        ''' the source file is at hand; Nothing when absent.
        ''' </summary>
        Friend Function GetEntry(ByVal key As String) As Byte()
            Dim entries As PDFDictionary = Me.Dictionary
            If entries Is Nothing Then Return Nothing
            Dim value As Byte() = entries(key)
            If m_file IsNot Nothing Then value = m_file.ResolveValue(value)
            Return value
        End Function

        ''' <summary>
        ''' A name entry as text ("/TrueType"), or "" when absent.
        ''' </summary>
        Friend Function GetName(ByVal key As String) As String
            Dim value As Byte() = GetEntry(key)
            If value Is Nothing Then Return ""
            Return Encoding.ASCII.GetString(value).Trim()
        End Function

        ''' <summary>
        ''' The copied object a key of the dictionary refers to, or the one set for it; Nothing
        ''' when the key holds a direct value or is absent.
        ''' </summary>
        Friend Function GetChild(ByVal key As String) As PDFImportedObject
            Dim extra As PDFImportedObject = Nothing
            If m_extraEntries.TryGetValue(key, extra) Then Return extra
            Dim entries As PDFDictionary = Me.Dictionary
            If entries Is Nothing OrElse entries(key) Is Nothing OrElse Not PDFParser.IsIndirectReference(entries(key)) Then Return Nothing
            Dim number As Integer, generation As Integer
            PDFParser.ParseReference(entries(key), number, generation)
            Dim child As PDFImportedObject = Nothing
            m_children.TryGetValue(number, child)
            Return child
        End Function

        ''' <summary>
        ''' Makes a key of the dictionary refer to another object; the key's old value is left
        ''' out when writing.
        ''' </summary>
        Friend Sub SetChild(ByVal key As String, ByVal value As PDFImportedObject)
            m_extraEntries(key) = value
        End Sub

        ''' <summary>
        ''' The raw value of an element of the object's array (0 is the first), followed through
        ''' a reference when the source file is at hand; Nothing when there is no such element.
        ''' </summary>
        Friend Function GetElement(ByVal index As Integer) As Byte()
            If m_body Is Nothing OrElse PDFParser.GetTokenType(m_body) <> Global.pdf4net_symbol00006.PdfTokenType.Array Then Return Nothing
            Dim elements As ArrayList = PDFParser.ParseArray(m_body)
            If index < 0 OrElse index >= elements.Count Then Return Nothing
            Dim value As Byte() = CType(elements(index), Byte())
            If m_file IsNot Nothing Then value = m_file.ResolveValue(value)
            Return value
        End Function

        ''' <summary>
        ''' The copied object an element of the object's array refers to; Nothing for a direct
        ''' value.
        ''' </summary>
        Friend Function GetElementChild(ByVal index As Integer) As PDFImportedObject
            If m_body Is Nothing OrElse PDFParser.GetTokenType(m_body) <> Global.pdf4net_symbol00006.PdfTokenType.Array Then Return Nothing
            Dim elements As ArrayList = PDFParser.ParseArray(m_body)
            If index < 0 OrElse index >= elements.Count OrElse Not PDFParser.IsIndirectReference(CType(elements(index), Byte())) Then Return Nothing
            Dim number As Integer, generation As Integer
            PDFParser.ParseReference(CType(elements(index), Byte()), number, generation)
            Dim child As PDFImportedObject = Nothing
            m_children.TryGetValue(number, child)
            Return child
        End Function

        ''' <summary>
        ''' A part of the object for counting its bytes: the object the key refers to, or the
        ''' raw value of the key. Nothing when the key is absent.
        ''' </summary>
        Friend Function GetPart(ByVal key As String) As PDFImportedPart
            If GetChild(key) Is Nothing AndAlso GetEntry(key) Is Nothing Then Return Nothing
            Return New PDFImportedPart(Me, key)
        End Function

#End Region

#Region " Saving "

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            If Me.firstPageID = firstPageID Then Exit Sub
            MyBase.AssignObjectToFirstPage(firstPageID)
            For Each child As PDFImportedObject In Me.Children
                child.AssignObjectToFirstPage(firstPageID)
            Next
        End Sub

        ''' <summary>
        ''' Numbers this object, then the objects it refers to that have no number in this save.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If m_numberedSession = saveSessionID AndAlso m_numberedMode = assignMode Then Exit Sub
            m_numberedSession = saveSessionID
            m_numberedMode = assignMode
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            For Each child As PDFImportedObject In Me.Children
                child.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
        End Sub

        ''' <summary>
        ''' Writes the object once in a save, then the objects it refers to.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub
            MyBase.SaveObject(doc, pdfStream)

            Dim data As Byte() = GetObjectBytes(doc.SecurityManager)
            pdfStream.Write(data, 0, data.Length)
            doc.UpdateCrossRefList(objectID, data.Length)

            For Each child As PDFImportedObject In Me.Children
                child.SaveObject(doc, pdfStream)
            Next
        End Sub

        ''' <summary>
        ''' The stream-order write: the object takes the next number, the objects it refers to
        ''' are written (and numbered) after it, then it is written itself at the present place.
        ''' </summary>
        Friend Overrides Sub saveToStream(ByVal stream As Stream, ByRef objectID As Int32)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is stream Then Exit Sub
            Me.isObjectSaved = True
            Me.lastSaveObjectStream = stream
            Me.objectID = objectID
            objectID += 1
            For Each child As PDFImportedObject In Me.Children
                child.SourceDocument = Me.document
                child.pdf4net_symbol00003(stream, objectID)
                child.SourceDocument = Nothing
            Next
            Me.StreamOffset = CInt(stream.Position)
            Dim securityManager As PDFSecurityManager = Nothing
            If Me.document IsNot Nothing Then securityManager = Me.document.SecurityManager
            Dim data As Byte() = GetObjectBytes(securityManager)
            stream.Write(data, 0, data.Length)
        End Sub

        ''' <summary>
        ''' The cross-reference entries of the stream-order write, in the order of its numbers:
        ''' this object's, then those of the objects it refers to.
        ''' </summary>
        Friend Overrides Sub saveToXrefStream(ByVal stream As Stream)
            If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is stream Then Exit Sub
            MyBase.saveToXrefStream(stream)
            For Each child As PDFImportedObject In Me.Children
                child.pdf4net_symbol00004(stream)
            Next
        End Sub

        Private ReadOnly Property Children() As List(Of PDFImportedObject)
            Get
                Dim result As New List(Of PDFImportedObject)(m_children.Values)
                For Each extra As PDFImportedObject In m_extraEntries.Values
                    If Not result.Contains(extra) Then result.Add(extra)
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' "n 0 obj", the value with its references renumbered, the stream data when there is
        ''' one, and "endobj". With a security manager, strings and stream data are encrypted for
        ''' the new number.
        ''' </summary>
        Friend Function GetObjectBytes(ByVal securityManager As PDFSecurityManager) As Byte()
            Dim output As New MemoryStream()
            WriteText(output, String.Format(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf, objectID))

            Dim body As Byte()
            If m_body Is Nothing Then
                body = Encoding.ASCII.GetBytes("<<>>")
            Else
                body = RewriteValue(m_body, securityManager)
            End If

            Dim data As Byte() = m_contents
            If data IsNot Nothing AndAlso securityManager IsNot Nothing Then
                data = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(securityManager, CInt(objectID), 0, data)
            End If

            Dim entries As New StringBuilder()
            For Each extra As KeyValuePair(Of String, PDFImportedObject) In m_extraEntries
                entries.AppendFormat(CultureInfo.InvariantCulture, "{0} {1} 0 R" & vbLf, extra.Key, extra.Value.ObjectNumber)
            Next
            Dim dropped As New List(Of String)(m_extraEntries.Keys)
            If data IsNot Nothing Then
                entries.AppendFormat(CultureInfo.InvariantCulture, "/Length {0}" & vbLf, data.Length)
                dropped.Add("/Length")
                If m_body Is Nothing Then
                    If m_filter.Length > 0 Then entries.AppendFormat("/Filter {0}" & vbLf, m_filter)
                    If m_streamLength >= 0 Then entries.AppendFormat(CultureInfo.InvariantCulture, "/Length1 {0}" & vbLf, m_streamLength)
                End If
            End If
            If entries.Length > 0 Then body = InsertEntries(body, entries.ToString(), dropped)

            output.Write(body, 0, body.Length)
            If data IsNot Nothing Then
                WriteText(output, vbLf & "stream" & vbLf)
                output.Write(data, 0, data.Length)
                WriteText(output, vbLf & "endstream")
            End If
            WriteText(output, vbLf & "endobj" & vbLf)
            Return output.ToArray()
        End Function

        ''' <summary>
        ''' The value with each reference replaced by the new number of its copy ("12 0 R" may
        ''' become "7 0 R"), or by null when the object is not in the document.
        ''' </summary>
        Private Function RewriteValue(ByVal value As Byte(), ByVal securityManager As PDFSecurityManager) As Byte()
            Dim output As New MemoryStream(value.Length + 16)
            Dim copied As Integer = 0
            Dim numberStarts As New List(Of Integer)
            Dim numbers As New List(Of Integer)
            Dim pos As Integer = 0
            Do
                Dim start As Integer
                Dim [end] As Integer = PDFFile.NextToken(value, pos, start)
                If [end] = start Then Exit Do
                Dim first As Byte = value(start)
                If PDFFile.IsNumberToken(value, start, [end]) Then
                    numberStarts.Add(start)
                    numbers.Add(Integer.Parse(Encoding.ASCII.GetString(value, start, [end] - start), CultureInfo.InvariantCulture))
                ElseIf [end] - start = 1 AndAlso first = Asc("R"c) AndAlso numbers.Count >= 2 Then
                    Dim referenceStart As Integer = numberStarts(numberStarts.Count - 2)
                    output.Write(value, copied, referenceStart - copied)
                    WriteText(output, Me.ReferenceText(numbers(numbers.Count - 2)))
                    copied = [end]
                    numbers.Clear()
                    numberStarts.Clear()
                Else
                    numbers.Clear()
                    numberStarts.Clear()
                    If securityManager IsNot Nothing AndAlso (first = Asc("("c) OrElse (first = Asc("<"c) AndAlso Not PDFFile.IsPair(value, start, [end], Asc("<"c)))) Then
                        ' A string is written again as hex, encrypted for the new number.
                        output.Write(value, copied, start - copied)
                        Dim text As Byte() = Global.PdfCore.PdfUtils.DecodeStringToken(PDFFile.Slice(value, start, [end] - start))
                        WriteText(output, Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(securityManager, CInt(objectID), 0, text))
                        copied = [end]
                    End If
                End If
                pos = [end]
            Loop
            output.Write(value, copied, value.Length - copied)
            Return output.ToArray()
        End Function

        Private Function ReferenceText(ByVal sourceNumber As Integer) As String
            Dim child As PDFImportedObject = Nothing
            If m_children.TryGetValue(sourceNumber, child) Then
                Return String.Format(CultureInfo.InvariantCulture, "{0} 0 R", child.ObjectNumber)
            End If
            If m_file IsNot Nothing AndAlso m_pages.Contains(sourceNumber) Then
                Dim page As PDFImportedPage = m_file.GetImportedPage(sourceNumber)
                If page IsNot Nothing AndAlso page.ObjectNumber > 0 Then
                    Return String.Format(CultureInfo.InvariantCulture, "{0} 0 R", page.ObjectNumber)
                End If
            End If
            Return "null"
        End Function

        ''' <summary>
        ''' Puts entries at the start of a dictionary and leaves out the keys named in dropped
        ''' where the dictionary has them.
        ''' </summary>
        Private Shared Function InsertEntries(ByVal dictionary As Byte(), ByVal entries As String, ByVal dropped As List(Of String)) As Byte()
            Dim output As New MemoryStream(dictionary.Length + entries.Length + 8)
            Dim start As Integer
            Dim pos As Integer = PDFFile.NextToken(dictionary, 0, start)
            If Not PDFFile.IsPair(dictionary, start, pos, Asc("<"c)) Then Return dictionary
            output.Write(dictionary, 0, pos)
            WriteText(output, vbLf & entries)

            Dim copied As Integer = pos
            Do
                Dim keyStart As Integer
                Dim keyEnd As Integer = PDFFile.NextToken(dictionary, pos, keyStart)
                If keyEnd = keyStart OrElse dictionary(keyStart) <> Asc("/"c) Then Exit Do
                Dim valueEnd As Integer = PDFFile.ValueEnd(dictionary, keyEnd)
                Dim key As String = Encoding.ASCII.GetString(dictionary, keyStart, keyEnd - keyStart)
                If dropped.Contains(key) Then
                    output.Write(dictionary, copied, keyStart - copied)
                    copied = valueEnd
                End If
                pos = valueEnd
            Loop
            output.Write(dictionary, copied, dictionary.Length - copied)
            Return output.ToArray()
        End Function

        Private Shared Sub WriteText(ByVal output As Stream, ByVal text As String)
            Dim data As Byte() = Encoding.ASCII.GetBytes(text)
            output.Write(data, 0, data.Length)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A part of an imported object, read for counting its bytes: Buffer is the copied object
    ''' the key refers to (a PDFImportedStream), or the raw bytes of its value.
    ''' </summary>
    Friend Class PDFImportedPart

        Private m_owner As PDFImportedStream
        Private m_key As String
        Private m_index As Integer = -1

        ''' <summary>
        ''' The entry of a dictionary key.
        ''' </summary>
        Friend Sub New(ByVal owner As PDFImportedStream, ByVal key As String)
            m_owner = owner
            m_key = key
        End Sub

        ''' <summary>
        ''' An element of an array (0 is the first).
        ''' </summary>
        Friend Sub New(ByVal owner As PDFImportedStream, ByVal index As Integer)
            m_owner = owner
            m_index = index
        End Sub

        ''' <summary>
        ''' The copied object the part refers to, else the raw bytes of its value. Setting it
        ''' makes a dictionary key refer to the object given.
        ''' </summary>
        Friend Property Buffer() As Object
            Get
                If m_index >= 0 Then
                    Dim element As PDFImportedObject = m_owner.GetElementChild(m_index)
                    If element IsNot Nothing Then Return element
                    Return m_owner.GetElement(m_index)
                End If
                Dim child As PDFImportedObject = m_owner.GetChild(m_key)
                If child IsNot Nothing Then Return child
                Return m_owner.GetEntry(m_key)
            End Get
            Set(ByVal value As Object)
                m_owner.SetChild(m_key, CType(value, PDFImportedObject))
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A content stream of an imported page as stored in the source file, with its dictionary.
    ''' </summary>
    Friend Class PDFImportedContentStream
        Inherits PDFStreamEx

        Private m_infoDict As PDFDictionary

        Friend Property InfoDict() As PDFDictionary
            Get
                Return m_infoDict
            End Get
            Set(ByVal value As PDFDictionary)
                m_infoDict = value
            End Set
        End Property

    End Class

End Namespace
