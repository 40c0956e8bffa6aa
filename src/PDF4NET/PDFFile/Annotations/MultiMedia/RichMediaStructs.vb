' Serializes the media criteria, duration, offset, permissions and player info dictionaries of
' rich-media annotations as PDF indirect objects. Each class holds optional values and child
' objects. An empty string, an integer of -1 or a Nothing reference means that entry is left out
' of the dictionary. Before a save, AssignObjectID numbers the children ahead of the parent, and
' CountObjects tallies the children not yet counted in the session. WriteToStream or SaveObject
' then writes every child first and the parent dictionary after it, pointing at each child with an
' "n 0 R" reference, and ClearSaveState walks the same child tree to reset its save state.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net.PDFFile.Annotations.MultiMedia

    'Media criteria dictionary
    Friend Class MediaCriteria
        Inherits PDFImportedObject

        ''' <summary>
        ''' _position and _duration are written as separate objects and referenced by object number
        ''' under /D and /Z. Nothing leaves the key out.
        ''' </summary>
        Dim _position As MediaPosition
        Dim _duration As MediaTimeRange
        ''' <summary>
        ''' Every item must be a SoftwareIdentifier, because each traversal method casts the items
        ''' to that type. Each item becomes its own object and is listed by reference under /V.
        ''' </summary>
        Dim _alternates As ArrayList
        ''' <summary>
        ''' Items are converted with CStr and written as encrypted strings under /L. Nothing or an
        ''' empty list leaves /L out.
        ''' </summary>
        Dim _order As ArrayList
        ''' <summary>
        ''' The five string fields start empty, which keeps their keys out of the output. A
        ''' non-empty value is inserted verbatim after its key, so it must already be a complete PDF
        ''' token such as a name or a delimited string.
        ''' </summary>
        Dim _asset As String = ""
        Dim _contentType As String = ""
        Dim _language As String = ""
        Dim _platform As String = ""
        ''' <summary>
        ''' -1 is the "not set" sentinel for /R. Any other value, including 0 or a negative number,
        ''' is written as an integer.
        ''' </summary>
        Dim _bandwidth As Integer = -1
        Dim _synchronization As String = ""

        Public Sub New()
        End Sub

        Public Property Asset() As String
            Get
                Return _asset
            End Get
            Set(ByVal value As String)
                _asset = value
            End Set
        End Property

        Public Property ContentType() As String
            Get
                Return _contentType
            End Get
            Set(ByVal value As String)
                _contentType = value
            End Set
        End Property

        Public Property Language() As String
            Get
                Return _language
            End Get
            Set(ByVal value As String)
                _language = value
            End Set
        End Property

        Public Property Platform() As String
            Get
                Return _platform
            End Get
            Set(ByVal value As String)
                _platform = value
            End Set
        End Property

        Public Property Bandwidth() As Integer
            Get
                Return _bandwidth
            End Get
            Set(ByVal value As Integer)
                _bandwidth = value
            End Set
        End Property

        Public Property Position() As MediaPosition
            Get
                Return _position
            End Get
            Set(ByVal value As MediaPosition)
                _position = value
            End Set
        End Property

        Public Property Duration() As MediaTimeRange
            Get
                Return _duration
            End Get
            Set(ByVal value As MediaTimeRange)
                _duration = value
            End Set
        End Property

        Public Property Alternates() As ArrayList
            Get
                Return _alternates
            End Get
            Set(ByVal value As ArrayList)
                _alternates = value
            End Set
        End Property

        Public Property Synchronization() As String
            Get
                Return _synchronization
            End Get
            Set(ByVal value As String)
                _synchronization = value
            End Set
        End Property

        Public Property Order() As ArrayList
            Get
                Return _order
            End Get
            Set(ByVal value As ArrayList)
                _order = value
            End Set
        End Property

        Friend Overrides Sub WriteToStream(ByVal toStream As System.IO.Stream, ByRef fPos As Integer)
            ' An object already written to this same stream is not written again, so a child
            ' shared by several parents appears once in that output.
            If isObjectSaved AndAlso lastSaveObjectStream Is toStream Then Exit Sub
            ' Children are written before the parent dictionary. Each child is given the document
            ' only for its own write and detached afterwards, so it keeps no link to the document
            ' between writes.
            If Not _position Is Nothing Then
                _position.ParentDocument = document
                _position.WriteToStream(toStream, fPos)
                _position.ParentDocument = Nothing
            End If

            If Not _duration Is Nothing Then
                _duration.ParentDocument = document
                _duration.WriteToStream(toStream, fPos)
                _duration.ParentDocument = Nothing
            End If

            If Not _alternates Is Nothing Then
                Dim i As Integer = 0
                ' Each item is cast with CType, so an item of any other type throws
                ' InvalidCastException at this point, before anything of this dictionary is
                ' written.
                Do While i < _alternates.Count
                    Dim identifier As SoftwareIdentifier
                    identifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    identifier.ParentDocument = document
                    identifier.WriteToStream(toStream, fPos)
                    identifier.ParentDocument = Nothing
                    i += 1
                Loop
            End If

            ' Runs only after all the children have been written and before this object's
            ' dictionary text is built.
            MyBase.WriteToStream(toStream, fPos)

            Dim o As New System.Text.StringBuilder()

            Dim enOrder As String = ""
            ' Opens the indirect object with generation 0. For example, objectID 42 yields "42 0
            ' obj", then "<<" and the /Type entry, each on its own line.
            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaCriteria" + vbLf, objectID)
            If _asset <> "" Then
                o.AppendFormat("/A {0}" + vbLf, _asset)
            End If
            If _contentType <> "" Then
                o.AppendFormat("/C {0}" + vbLf, _contentType)
            End If
            If _language <> "" Then
                o.AppendFormat("/O {0}" + vbLf, _language)
            End If
            If _platform <> "" Then
                o.AppendFormat("/S {0}" + vbLf, _platform)
            End If
            If _bandwidth <> -1 Then
                ' A bandwidth of 0 still produces "/R 0". Only the -1 sentinel is dropped.
                o.AppendFormat("/R {0}" + vbLf, _bandwidth)
            End If

            If Not _position Is Nothing Then
                ' References use each child's ObjectNumber, so AssignObjectID must have run before
                ' this call. The children themselves were already written above.
                o.AppendFormat("/D {0} 0 R" + vbLf, _position.ObjectNumber)
            End If
            If Not _duration Is Nothing Then
                o.AppendFormat("/Z {0} 0 R" + vbLf, _duration.ObjectNumber)
            End If
            ' A non-null list always writes /V, so an empty list gives "/V []". Each entry adds "n
            ' 0 R " with a trailing space, so numbers 7 and 8 give "/V [7 0 R 8 0 R ]".
            If Not _alternates Is Nothing Then
                o.Append("/V [")
                For i As Integer = 0 To _alternates.Count - 1
                    Dim identifier As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    o.AppendFormat("{0} 0 R ", identifier.ObjectNumber)
                Next
                o.Append("]" + vbLf)
            End If
            If _synchronization <> "" Then
                o.AppendFormat("/P {0}" + vbLf, _synchronization)
            End If

            ' Unlike /V, /L is written only when the list has at least one item.
            If Not _order Is Nothing AndAlso _order.Count > 0 Then
                o.Append("/L [")
                For i As Integer = 0 To _order.Count - 1
                    ' Each entry is turned into bytes and passed to the crypto handler together
                    ' with this object's number and generation 0, so the object number must be
                    ' final before writing. CInt throws OverflowException if objectID lies outside
                    ' the Integer range.
                    enOrder = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(document.SecurityManager, CInt(objectID), 0, PDFCryptoDocumentHandler.GetBytes(CStr(_order.Item(i))))
                    o.AppendFormat("{0} ", enOrder)
                Next
                o.Append("]" + vbLf)
            End If

            o.Append(">>" + vbLf + "endobj" + vbLf)
            ' The finished text is written through WriteStringToStream. This method makes no
            ' AddCrossRef call itself, unlike SaveObject.
            WriteStringToStream(toStream, o.ToString())
        End Sub

        ''' <summary>
        ''' Resets the save state of the same children that WriteToStream visits, in the same order,
        ''' and then of this object itself.
        ''' </summary>
        Friend Overrides Sub ClearSaveState(ByVal toStream As System.IO.Stream)
            If Not _position Is Nothing Then _position.ClearSaveState(toStream)
            If Not _duration Is Nothing Then _duration.ClearSaveState(toStream)
            If Not _alternates Is Nothing Then
                For i As Integer = 0 To _alternates.Count - 1
                    Dim identifier As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    identifier.ClearSaveState(toStream)
                Next
            End If
            MyBase.ClearSaveState(toStream)
        End Sub

        ''' <summary>
        ''' Returns how many descendants still need counting in this session. Each child not yet
        ''' counted adds 1 for itself plus whatever its own CountObjects returns. For example, an
        ''' uncounted position with no children and two uncounted alternates with none give 3, while
        ''' a child already counted through another parent adds 0.
        ''' </summary>
        Friend Overrides Function CountObjects(ByVal sessionID As Guid) As Integer
            MyBase.CountObjects(sessionID)
            Dim count As Integer = 0
            If Not _position Is Nothing AndAlso Not _position.IsCounted(sessionID) Then
                count += 1
                count += _position.CountObjects(sessionID)
            End If
            If Not _duration Is Nothing AndAlso Not _duration.IsCounted(sessionID) Then
                count += 1
                count += _duration.CountObjects(sessionID)
            End If
            If Not _alternates Is Nothing Then
                For i As Integer = 0 To _alternates.Count - 1
                    Dim identifier As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    If Not identifier.IsCounted(sessionID) Then
                        count += 1
                        count += identifier.CountObjects(sessionID)
                    End If
                Next
            End If
            isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' Passes the first-page id to this object first and then to each child. Every alternate
        ''' must be a SoftwareIdentifier here too, because the TryCast result is used without a
        ''' check.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not _position Is Nothing Then _position.AssignObjectToFirstPage(firstPageID)
            If Not _duration Is Nothing Then _duration.AssignObjectToFirstPage(firstPageID)
            If Not _alternates Is Nothing Then
                For i As Integer = 0 To _alternates.Count - 1
                    TryCast(_alternates.Item(i), SoftwareIdentifier).AssignObjectToFirstPage(firstPageID)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Children draw from the shared pdfObjectID counter before this object does, in the order
        ''' position, duration, alternates. The counter is passed ByRef, so each call continues from
        ''' where the previous one left it.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not _position Is Nothing Then _position.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not _duration Is Nothing Then _duration.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not _alternates Is Nothing Then
                For i As Integer = 0 To _alternates.Count - 1
                    Dim identifier As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    identifier.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        'save object
        Protected Friend Overloads Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Checks against the document's output stream, so an object reached through several
            ' parents is saved only once per output.
            If IsSaved(doc.OutputStream) Then Exit Sub

            ' Children are saved first, in the order position, duration, alternates, so they come
            ' before this dictionary in the output.
            If Not _position Is Nothing Then
                _position.SaveObject(doc, pdfStream)
            End If
            If Not _duration Is Nothing Then
                _duration.SaveObject(doc, pdfStream)
            End If
            If Not _alternates Is Nothing Then
                Dim i As Integer = 0
                Do While i < _alternates.Count
                    Dim obj As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    obj.SaveObject(doc, pdfStream)
                    i += 1
                Loop
            End If

            MyBase.SaveObject(doc, pdfStream)

            ' Builds the same dictionary text as WriteToStream. The only difference is that the /L
            ' entries are encrypted with doc.SecurityManager rather than through the document
            ' field.
            Dim o As New System.Text.StringBuilder()

            Dim enOrder As String = ""
            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaCriteria" + vbLf, objectID)
            If _asset <> "" Then
                o.AppendFormat("/A {0}" + vbLf, _asset)

            End If
            If _contentType <> "" Then
                o.AppendFormat("/C {0}" + vbLf, _contentType)

            End If
            If _language <> "" Then
                o.AppendFormat("/O {0}" + vbLf, _language)

            End If
            If _platform <> "" Then

                o.AppendFormat("/S {0}" + vbLf, _platform)
            End If
            If _bandwidth <> -1 Then
                o.AppendFormat("/R {0}" + vbLf, _bandwidth)
            End If

            If Not _position Is Nothing Then
                o.AppendFormat("/D {0} 0 R" + vbLf, _position.ObjectNumber)
            End If
            If Not _duration Is Nothing Then
                o.AppendFormat("/Z {0} 0 R" + vbLf, _duration.ObjectNumber)
            End If
            If Not _alternates Is Nothing Then
                o.Append("/V [")
                Dim i As Integer = 0
                Do While i < _alternates.Count
                    Dim obj As SoftwareIdentifier = CType(_alternates.Item(i), SoftwareIdentifier)
                    o.AppendFormat("{0} 0 R ", obj.ObjectNumber)
                    i += 1
                Loop
                o.Append("]" + vbLf)
            End If
            If _synchronization <> "" Then
                o.AppendFormat("/P {0}" + vbLf, _synchronization)
            End If

            If Not _order Is Nothing AndAlso _order.Count > 0 Then
                o.Append("/L [")
                For i As Integer = 0 To _order.Count - 1
                    enOrder = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(doc.SecurityManager, CInt(objectID), 0, PDFCryptoDocumentHandler.GetBytes(CStr(_order.Item(i))))
                    o.AppendFormat("{0} ", enOrder)
                Next
                o.Append("]" + vbLf)
            End If

            o.Append(">>" + vbLf + "endobj" + vbLf)

            Dim newStartPos As Long
            Dim newEndPos As Long

            ' Stream positions are taken before and after the write, and their difference goes to
            ' AddCrossRef with objectID. For example, positions 1000 and 1185 record 185.
            newStartPos = pdfStream.Position
            WriteObjectToStream(pdfStream, o)

            newEndPos = pdfStream.Position

            doc.AddCrossRef(objectID, newEndPos - newStartPos)
        End Sub
    End Class

    'Media criteria duration
    Friend Class MediaDuration
        Inherits PDFImportedObject

        ''' <summary>
        ''' An optional clock, written as its own object and referenced under /T. Nothing leaves /T
        ''' out.
        ''' </summary>
        Dim _time As MediaClock
        ''' <summary>
        ''' Written verbatim after /S when non-empty, so it must be a complete PDF token.
        ''' </summary>
        Dim _subtype As String = ""

        Public Sub New()
        End Sub

        Public Property Subtype() As String
            Get
                Return _subtype
            End Get
            Set(ByVal value As String)
                _subtype = value
            End Set
        End Property

        Public Property Time() As MediaClock
            Get
                Return _time
            End Get
            Set(ByVal value As MediaClock)
                _time = value
            End Set
        End Property

        Friend Overrides Sub WriteToStream(ByVal toStream As System.IO.Stream, ByRef fPos As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is toStream Then Exit Sub

            ' The clock is given the document only for its own write and detached afterwards. It
            ' is written before this dictionary, which refers to it by number.
            If Not _time Is Nothing Then

                _time.ParentDocument = document
                _time.WriteToStream(toStream, fPos)
                _time.ParentDocument = Nothing
            End If

            MyBase.WriteToStream(toStream, fPos)

            Dim o As New System.Text.StringBuilder()

            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaDuration" + vbLf, objectID)
            If _subtype <> "" Then
                o.AppendFormat("/S {0}" + vbLf, _subtype)
            End If

            If Not _time Is Nothing Then

                o.AppendFormat("/T {0} 0 R" + vbLf, _time.ObjectNumber)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)
            WriteStringToStream(toStream, o.ToString())

        End Sub

        ''' <summary>
        ''' Resets the clock before this object, mirroring the order of the write.
        ''' </summary>
        Friend Overrides Sub ClearSaveState(ByVal toStream As System.IO.Stream)
            If Not _time Is Nothing Then _time.ClearSaveState(toStream)
            MyBase.ClearSaveState(toStream)
        End Sub

        ''' <summary>
        ''' Returns 1 plus the clock's own count when the clock is set and not yet counted in this
        ''' session, and 0 otherwise.
        ''' </summary>
        Friend Overrides Function CountObjects(ByVal sessionID As Guid) As Integer
            MyBase.CountObjects(sessionID)
            Dim count As Integer = 0
            If Not _time Is Nothing AndAlso Not _time.IsCounted(sessionID) Then
                count += 1
                count += _time.CountObjects(sessionID)
            End If
            isObjectCounted = True
            Return count
        End Function

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not _time Is Nothing Then _time.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' The clock takes its number from the shared counter before this object does, so its
        ''' ObjectNumber is ready for the /T reference.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not _time Is Nothing Then _time.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        'save object
        Protected Friend Overloads Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.OutputStream) Then Exit Sub

            ' The clock is saved before this dictionary, so the /T reference points at an object
            ' that already precedes it in the output.
            If Not _time Is Nothing Then
                _time.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim o As New System.Text.StringBuilder()

            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaDuration" + vbLf, objectID)
            If _subtype <> "" Then
                o.AppendFormat("/S {0}" + vbLf, _subtype)
            End If

            If Not _time Is Nothing Then

                o.AppendFormat("/T {0} 0 R" + vbLf, _time.ObjectNumber)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)

            Dim newStartPos As Long
            Dim newEndPos As Long

            ' The byte length of the written object, end position minus start position, is
            ' recorded with objectID for the cross-reference table.
            newStartPos = pdfStream.Position
            WriteObjectToStream(pdfStream, o)


            newEndPos = pdfStream.Position

            doc.AddCrossRef(objectID, newEndPos - newStartPos)
        End Sub

    End Class

    'Media criteria offset
    Friend Class MediaOffset
        Inherits PDFImportedObject

        Dim _time As MediaClock
        Dim _subtype As String = ""
        ''' <summary>
        ''' -1 means no frame. Any other value, including 0, is written under /F.
        ''' </summary>
        Dim _frame As Integer = -1
        ''' <summary>
        ''' Written under /N as an encrypted string. An empty value leaves /N out.
        ''' </summary>
        Dim _marker As String = ""

        Public Sub New()
        End Sub

        Public Property Subtype() As String
            Get
                Return _subtype
            End Get
            Set(ByVal value As String)
                _subtype = value
            End Set
        End Property

        Public Property Time() As MediaClock
            Get
                Return _time
            End Get
            Set(ByVal value As MediaClock)
                _time = value
            End Set
        End Property

        Public Property Frame() As Integer
            Get
                Return _frame
            End Get
            Set(ByVal value As Integer)
                _frame = value
            End Set
        End Property

        Public Property Marker() As String
            Get
                Return _marker
            End Get
            Set(ByVal value As String)
                _marker = value
            End Set
        End Property

        Friend Overrides Sub WriteToStream(ByVal toStream As System.IO.Stream, ByRef fPos As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is toStream Then Exit Sub

            ' The clock is written first and referenced by number under /T, and the document is
            ' lent to it only for that write.
            If Not _time Is Nothing Then

                _time.ParentDocument = document
                _time.WriteToStream(toStream, fPos)
                _time.ParentDocument = Nothing
            End If

            MyBase.WriteToStream(toStream, fPos)

            Dim o As New System.Text.StringBuilder()
            Dim enMarker As String = ""

            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaOffset" + vbLf, objectID)
            If _subtype <> "" Then
                o.AppendFormat("/S {0}" + vbLf, _subtype)
            End If

            If Not _time Is Nothing Then

                o.AppendFormat("/T {0} 0 R" + vbLf, _time.ObjectNumber)
            End If
            If _frame <> -1 Then
                o.AppendFormat("/F {0}" + vbLf, _frame)
            End If
            If _marker <> "" Then
                ' The marker is encoded as ASCII, so each character outside 7-bit ASCII becomes
                ' '?' before encryption. The resulting token also depends on this object's number,
                ' so the number must be assigned first.
                enMarker = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_marker))
                o.AppendFormat("/N {0}" + vbLf, enMarker)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)
            WriteStringToStream(toStream, o.ToString())

        End Sub

        Friend Overrides Sub ClearSaveState(ByVal toStream As System.IO.Stream)
            If Not _time Is Nothing Then _time.ClearSaveState(toStream)
            MyBase.ClearSaveState(toStream)
        End Sub

        ''' <summary>
        ''' Returns 1 plus the clock's own count when the clock is set and not yet counted, and 0
        ''' otherwise.
        ''' </summary>
        Friend Overrides Function CountObjects(ByVal sessionID As Guid) As Integer
            MyBase.CountObjects(sessionID)
            Dim count As Integer = 0
            If Not _time Is Nothing AndAlso Not _time.IsCounted(sessionID) Then
                count += 1
                count += _time.CountObjects(sessionID)
            End If
            isObjectCounted = True
            Return count
        End Function

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not _time Is Nothing Then _time.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' The clock is numbered before this object, sharing the same ByRef counter.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not _time Is Nothing Then _time.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        'save object
        Protected Friend Overloads Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Repeat guard on the document's output, then the clock is saved ahead of this
            ' dictionary.
            If IsSaved(doc.OutputStream) Then Exit Sub

            If Not _time Is Nothing Then
                _time.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim o As New System.Text.StringBuilder()

            Dim enMarker As String = ""
            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaOffset" + vbLf, objectID)
            If _subtype <> "" Then
                o.AppendFormat("/S {0}" + vbLf, _subtype)
            End If

            If Not _time Is Nothing Then

                o.AppendFormat("/T {0} 0 R" + vbLf, _time.ObjectNumber)
            End If
            If _frame <> -1 Then
                o.AppendFormat("/F {0}" + vbLf, _frame)
            End If
            If _marker <> "" Then
                ' The same ASCII encoding and per-object encryption as in WriteToStream, but done
                ' through doc.SecurityManager.
                enMarker = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_marker))
                o.AppendFormat("/N {0}" + vbLf, enMarker)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)

            Dim newStartPos As Long
            Dim newEndPos As Long

            ' The difference between the two positions is this object's byte length, which is
            ' passed to AddCrossRef.
            newStartPos = pdfStream.Position
            WriteObjectToStream(pdfStream, o)

            newEndPos = pdfStream.Position

            doc.AddCrossRef(objectID, newEndPos - newStartPos)
        End Sub

    End Class

    'Media criteria permissions
    Friend Class MediaPermissions
        Inherits PDFImportedObject

        ''' <summary>
        ''' The only entry of this dictionary. When non-empty, the text is ASCII-encoded, so
        ''' non-ASCII characters become '?', and then encrypted with this object's number under /TF.
        ''' </summary>
        Dim _tempFile As String = ""

        Public Sub New()
        End Sub

        Public Property TempFile() As String
            Get
                Return _tempFile
            End Get
            Set(ByVal value As String)
                _tempFile = value
            End Set
        End Property

        ''' <summary>
        ''' This class has no children, so it goes straight from the repeat guard to the base write
        ''' and its own dictionary. ClearSaveState, CountObjects and the ID assignment are left as
        ''' the base class defines them.
        ''' </summary>
        Friend Overrides Sub WriteToStream(ByVal toStream As System.IO.Stream, ByRef fPos As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is toStream Then Exit Sub

            MyBase.WriteToStream(toStream, fPos)

            Dim o As New System.Text.StringBuilder()
            Dim enTempFile As String = ""

            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaPermissions" + vbLf, objectID)
            If _tempFile <> "" Then
                enTempFile = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_tempFile))
                o.AppendFormat("/TF {0}" + vbLf, enTempFile)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)
            WriteStringToStream(toStream, o.ToString())

        End Sub
        'save object
        Protected Friend Overloads Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' The cross-referenced path: it produces the same text as WriteToStream, encrypts
            ' through doc.SecurityManager and records the byte length.
            If IsSaved(doc.OutputStream) Then Exit Sub

            MyBase.SaveObject(doc, pdfStream)

            Dim o As New System.Text.StringBuilder()

            Dim enTempFile As String = ""
            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaPermissions" + vbLf, objectID)
            If _tempFile <> "" Then
                enTempFile = PDFCryptoDocumentHandler.GetEncryptedStringBuilt(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_tempFile))
                o.AppendFormat("/TF {0}" + vbLf, enTempFile)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)

            Dim newStartPos As Long
            Dim newEndPos As Long

            ' For example, a start position of 500 and an end position of 560 record 60 bytes for
            ' objectID.
            newStartPos = pdfStream.Position
            WriteObjectToStream(pdfStream, o)

            newEndPos = pdfStream.Position

            doc.AddCrossRef(objectID, newEndPos - newStartPos)
        End Sub

    End Class

    'Media player info dictionary
    Friend Class MediaPlayerInfo
        Inherits PDFImportedObject

        ''' <summary>
        ''' _player goes to /PID, _previewResource to /MH and _startupParameters to /BE. Each is a
        ''' reference to a separately written object, and Nothing leaves the key out.
        ''' </summary>
        Dim _previewResource As PlayerRequirements
        Dim _startupParameters As PlayerRequirements
        Dim _player As SoftwareIdentifier

        Public Sub New()
        End Sub

        Public Property PreviewResource() As PlayerRequirements
            Get
                Return _previewResource
            End Get
            Set(ByVal value As PlayerRequirements)
                _previewResource = value
            End Set
        End Property

        Public Property StartupParameters() As PlayerRequirements
            Get
                Return _startupParameters
            End Get
            Set(ByVal value As PlayerRequirements)
                _startupParameters = value
            End Set
        End Property

        Public Property Player() As SoftwareIdentifier
            Get
                Return _player
            End Get
            Set(ByVal value As SoftwareIdentifier)
                _player = value
            End Set
        End Property

        Friend Overrides Sub WriteToStream(ByVal toStream As System.IO.Stream, ByRef fPos As Integer)
            ' Children are written in the order player, preview resource, startup parameters,
            ' which matches the order of their keys below. Each child is given the document only
            ' during its own write.
            If isObjectSaved AndAlso lastSaveObjectStream Is toStream Then Exit Sub

            If Not _player Is Nothing Then
                _player.ParentDocument = document
                _player.WriteToStream(toStream, fPos)
                _player.ParentDocument = Nothing
            End If

            If Not _previewResource Is Nothing Then
                _previewResource.ParentDocument = document
                _previewResource.WriteToStream(toStream, fPos)
                _previewResource.ParentDocument = Nothing
            End If
            If Not _startupParameters Is Nothing Then
                _startupParameters.ParentDocument = document
                _startupParameters.WriteToStream(toStream, fPos)
                _startupParameters.ParentDocument = Nothing
            End If

            MyBase.WriteToStream(toStream, fPos)

            Dim o As New System.Text.StringBuilder()

            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaPlayerInfo" + vbLf, objectID)
            If Not _player Is Nothing Then
                o.AppendFormat("/PID {0} 0 R" + vbLf, _player.ObjectNumber)
            End If
            If Not _previewResource Is Nothing Then
                o.AppendFormat("/MH {0} 0 R" + vbLf, _previewResource.ObjectNumber)
            End If
            If Not _startupParameters Is Nothing Then
                o.AppendFormat("/BE {0} 0 R" + vbLf, _startupParameters.ObjectNumber)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)
            WriteStringToStream(toStream, o.ToString())
        End Sub

        ''' <summary>
        ''' Resets the three children in the write order, then this object.
        ''' </summary>
        Friend Overrides Sub ClearSaveState(ByVal toStream As System.IO.Stream)
            If Not _player Is Nothing Then _player.ClearSaveState(toStream)
            If Not _previewResource Is Nothing Then _previewResource.ClearSaveState(toStream)
            If Not _startupParameters Is Nothing Then _startupParameters.ClearSaveState(toStream)
            MyBase.ClearSaveState(toStream)
        End Sub

        ''' <summary>
        ''' Each set child that is not yet counted adds 1 plus its own count. For example, an
        ''' uncounted player with no children and an already counted preview resource give 1.
        ''' </summary>
        Friend Overrides Function CountObjects(ByVal sessionID As Guid) As Integer
            MyBase.CountObjects(sessionID)
            Dim count As Integer = 0
            If Not _player Is Nothing AndAlso Not _player.IsCounted(sessionID) Then
                count += 1
                count += _player.CountObjects(sessionID)
            End If
            If Not _previewResource Is Nothing AndAlso Not _previewResource.IsCounted(sessionID) Then
                count += 1
                count += _previewResource.CountObjects(sessionID)
            End If
            If Not _startupParameters Is Nothing AndAlso Not _startupParameters.IsCounted(sessionID) Then
                count += 1
                count += _startupParameters.CountObjects(sessionID)
            End If
            isObjectCounted = True
            Return count
        End Function

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not _player Is Nothing Then _player.AssignObjectToFirstPage(firstPageID)
            If Not _previewResource Is Nothing Then _previewResource.AssignObjectToFirstPage(firstPageID)
            If Not _startupParameters Is Nothing Then _startupParameters.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' The three children are numbered before this object from the shared counter, in the same
        ''' order in which they are written.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not _player Is Nothing Then _player.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not _previewResource Is Nothing Then _previewResource.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not _startupParameters Is Nothing Then _startupParameters.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        'save object
        Protected Friend Overloads Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Repeat guard on the output stream, followed by saving the children so they precede
            ' the dictionary that references them.
            If IsSaved(doc.OutputStream) Then Exit Sub

            If Not _player Is Nothing Then
                _player.SaveObject(doc, pdfStream)
            End If
            If Not _previewResource Is Nothing Then
                _previewResource.SaveObject(doc, pdfStream)
            End If
            If Not _startupParameters Is Nothing Then
                _startupParameters.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim o As New System.Text.StringBuilder()
            o.AppendFormat("{0} 0 obj" + vbLf + "<<" + vbLf + "/Type /MediaPlayerInfo" + vbLf, objectID)

            If Not _player Is Nothing Then
                o.AppendFormat("/PID {0} 0 R" + vbLf, _player.ObjectNumber)
            End If
            If Not _previewResource Is Nothing Then
                o.AppendFormat("/MH {0} 0 R" + vbLf, _previewResource.ObjectNumber)
            End If
            If Not _startupParameters Is Nothing Then
                o.AppendFormat("/BE {0} 0 R" + vbLf, _startupParameters.ObjectNumber)
            End If
            o.Append(">>" + vbLf + "endobj" + vbLf)

            Dim newStartPos As Long
            Dim newEndPos As Long

            ' The measured byte length is registered with AddCrossRef under this object's number.
            newStartPos = pdfStream.Position
            WriteObjectToStream(pdfStream, o)

            newEndPos = pdfStream.Position

            doc.AddCrossRef(objectID, newEndPos - newStartPos)
        End Sub

    End Class

End Namespace
