' Serializes three kinds of imported PDF objects as indirect objects: an empty dictionary, a
' /Rendition dictionary, and a rendition criteria dictionary holding one /C reference. Each type
' has two save paths. SaveObjectToStream writes straight to a stream and lends this object's
' document to each child through OwnerDocument only for the length of the child's call. SaveObject
' works within a PDFDocument save session and records each object's byte length with
' SetObjectLength. On both paths every child is saved before the parent builds its own dictionary,
' which refers to the children by ObjectNumber, while CountPDFObjects, AssignObjectID,
' AssignObjectToFirstPage and WriteProperties walk the same set of children recursively.
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET
Imports System.Text

Namespace pdf4net_symbol000021

    ''' <summary>
    ''' Saved as an indirect object whose body is the empty dictionary &lt;&lt; &gt;&gt;.
    ''' </summary>
    Friend Class PDFEmptyDictionary
        Inherits PDFImportedObject

        Private _value As String = ""

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Friend Overrides Sub SaveObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef objectIndex As Integer)
            ' Only a repeat write to the same stream is skipped, so a save to a different stream
            ' goes ahead even after an earlier save.
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If
            MyBase.SaveObjectToStream(pdfStream, objectIndex)
            Dim sb As New System.Text.StringBuilder
            ' With objectID 12 this yields "12 0 obj", "<< >>" and "endobj", each ended by a line
            ' feed, and the generation number is always 0.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<< >>" & vbLf & "endobj" & vbLf, Me.objectID)
            Me.writeStringToStream(pdfStream, sb.ToString)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
            ' The check takes doc.CurrentSaveSession, so skipping depends on the save session
            ' rather than on the target stream as in SaveObjectToStream.
            If Me.IsSaved(doc.CurrentSaveSession) Then
                Exit Sub
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<< >>" & vbLf & "endobj" & vbLf, Me.objectID)
            ' The length passed to SetObjectLength is the stream position difference around
            ' WriteObjectToStream, so pdfStream must support Position; a non-seekable .NET stream
            ' throws NotSupportedException.
            Dim startPosition As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim endPosition As Long = pdfStream.Position
            doc.SetObjectLength(Me.objectID, endPosition - startPosition)
        End Sub

    End Class

End Namespace

Namespace pdf4net_symbol00003

    ''' <summary>
    ''' Holds the entries of a /Rendition dictionary and saves its child objects ahead of its own
    ''' body, which refers to each of them as "n 0 R".
    ''' </summary>
    Friend Class PDFRenditionObject
        Inherits PDFImportedObject

        Private _mustHonor As Global.pdf4net_symbol000031.PDFRenditionCriteria
        Private _bestEffort As Global.pdf4net_symbol000031.PDFRenditionCriteria
        Private _mediaClip As Global.pdf4net_symbol00007.PDFMediaClipObject
        Private _playParameters As Global.pdf4net_symbol000011.PDFMediaPlayParameters
        Private _screenParameters As Global.pdf4net_symbol000051.PDFMediaScreenParameters
        ''' <summary>
        ''' Nested renditions: every walk below casts each entry to PDFRenditionObject, so the list
        ''' must hold only that type.
        ''' </summary>
        Private _renditions As ArrayList
        ''' <summary>
        ''' Written verbatim after /S and omitted when empty, so it must already be a complete PDF
        ''' token, such as a name with its leading slash.
        ''' </summary>
        Private _renditionType As String = ""
        ''' <summary>
        ''' Written as /N after encoding with the document's security manager, and omitted when
        ''' empty.
        ''' </summary>
        Private _renditionName As String = ""

        Public Property RenditionType() As String
            Get
                Return _renditionType
            End Get
            Set(ByVal value As String)
                _renditionType = value
            End Set
        End Property

        Public Property RenditionName() As String
            Get
                Return _renditionName
            End Get
            Set(ByVal value As String)
                _renditionName = value
            End Set
        End Property

        Public Property MustHonor() As Global.pdf4net_symbol000031.PDFRenditionCriteria
            Get
                Return _mustHonor
            End Get
            Set(ByVal value As Global.pdf4net_symbol000031.PDFRenditionCriteria)
                _mustHonor = value
            End Set
        End Property

        Public Property BestEffort() As Global.pdf4net_symbol000031.PDFRenditionCriteria
            Get
                Return _bestEffort
            End Get
            Set(ByVal value As Global.pdf4net_symbol000031.PDFRenditionCriteria)
                _bestEffort = value
            End Set
        End Property

        Public Property MediaClip() As Global.pdf4net_symbol00007.PDFMediaClipObject
            Get
                Return _mediaClip
            End Get
            Set(ByVal value As Global.pdf4net_symbol00007.PDFMediaClipObject)
                _mediaClip = value
            End Set
        End Property

        Public Property PlayParameters() As Global.pdf4net_symbol000011.PDFMediaPlayParameters
            Get
                Return _playParameters
            End Get
            Set(ByVal value As Global.pdf4net_symbol000011.PDFMediaPlayParameters)
                _playParameters = value
            End Set
        End Property

        Public Property ScreenParameters() As Global.pdf4net_symbol000051.PDFMediaScreenParameters
            Get
                Return _screenParameters
            End Get
            Set(ByVal value As Global.pdf4net_symbol000051.PDFMediaScreenParameters)
                _screenParameters = value
            End Set
        End Property

        Public Property Renditions() As ArrayList
            Get
                Return _renditions
            End Get
            Set(ByVal value As ArrayList)
                _renditions = value
            End Set
        End Property

        Friend Overrides Sub SaveObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef objectIndex As Integer)
            ' Uses the same guard as the other types, so only a repeat write to the same stream is
            ' skipped.
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            ' Each child borrows this object's document only while it saves itself, and
            ' OwnerDocument is reset to Nothing afterwards so the child is not left tied to this
            ' document between saves.
            If Not Me._mustHonor Is Nothing Then
                Me._mustHonor.OwnerDocument = Me.document
                Me._mustHonor.SaveObjectToStream(pdfStream, objectIndex)
                Me._mustHonor.OwnerDocument = Nothing
            End If

            If Not Me._bestEffort Is Nothing Then
                Me._bestEffort.OwnerDocument = Me.document
                Me._bestEffort.SaveObjectToStream(pdfStream, objectIndex)
                Me._bestEffort.OwnerDocument = Nothing
            End If

            If Not Me._mediaClip Is Nothing Then
                Me._mediaClip.OwnerDocument = Me.document
                Me._mediaClip.SaveObjectToStream(pdfStream, objectIndex)
                Me._mediaClip.OwnerDocument = Nothing
            End If

            If Not Me._playParameters Is Nothing Then
                Me._playParameters.OwnerDocument = Me.document
                Me._playParameters.SaveObjectToStream(pdfStream, objectIndex)
                Me._playParameters.OwnerDocument = Nothing
            End If

            If Not Me._screenParameters Is Nothing Then
                Me._screenParameters.OwnerDocument = Me.document
                Me._screenParameters.SaveObjectToStream(pdfStream, objectIndex)
                Me._screenParameters.OwnerDocument = Nothing
            End If

            Dim i As Integer
            Dim v As PDFRenditionObject
            ' Nested renditions recurse through this same method, so their own children reach the
            ' stream before they do.
            If Not Me._renditions Is Nothing Then
                i = 0
                While i < Me._renditions.Count
                    v = CType(Me._renditions(i), PDFRenditionObject)
                    v.OwnerDocument = Me.document
                    v.SaveObjectToStream(pdfStream, objectIndex)
                    v.OwnerDocument = Nothing
                    i += 1
                End While
            End If

            ' The base call comes after every child, so all referenced objects precede this
            ' dictionary in the stream.
            MyBase.SaveObjectToStream(pdfStream, objectIndex)
            Dim sb As New System.Text.StringBuilder
            Dim encryptedName As String = ""
            ' For objectID 7 and RenditionType "/MR" the buffer starts with "7 0 obj", "<<",
            ' "/Type /Rendition" and "/S /MR", each on its own line.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Rendition" & vbLf, Me.objectID)
            If Me._renditionType <> "" Then
                sb.AppendFormat("/S {0}" & vbLf, Me._renditionType)
            End If
            If Me._renditionName <> "" Then
                ' Encoding.ASCII turns each non-ASCII character into '?', so only ASCII names
                ' survive. The object number and generation 0 are passed to the encoder along with
                ' the bytes.
                encryptedName = Global.pdf4net_symbol00001.PDFStringEncoder.EncryptString(Me.document.SecurityManager, CInt(Me.objectID), 0, System.Text.Encoding.ASCII.GetBytes(Me._renditionName))
                sb.AppendFormat("/N {0}" & vbLf, encryptedName)
            End If

            ' The references read each child's ObjectNumber after that child was saved above, and
            ' a child that is Nothing simply drops its key.
            If Not Me._mustHonor Is Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, Me._mustHonor.ObjectNumber)
            End If
            If Not Me._bestEffort Is Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, Me._bestEffort.ObjectNumber)
            End If
            If Not Me._mediaClip Is Nothing Then
                sb.AppendFormat("/C {0} 0 R" & vbLf, Me._mediaClip.ObjectNumber)
            End If

            If Not Me._playParameters Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me._playParameters.ObjectNumber)
            End If
            If Not Me._screenParameters Is Nothing Then
                sb.AppendFormat("/SP {0} 0 R" & vbLf, Me._screenParameters.ObjectNumber)
            End If

            ' A list that is not Nothing always yields the /R key, even when empty as "/R []".
            ' With numbers 9 and 10 it writes "/R [9 0 R 10 0 R ]", with a space after each
            ' reference.
            If Not Me._renditions Is Nothing Then
                sb.Append("/R [")
                Dim j As Integer = 0
                While j < Me._renditions.Count
                    Dim r As PDFRenditionObject
                    r = CType(Me._renditions(j), PDFRenditionObject)
                    sb.AppendFormat("{0} 0 R ", r.ObjectNumber)
                    j += 1
                End While
                sb.Append("]" & vbLf)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)
            Me.writeStringToStream(pdfStream, sb.ToString)
        End Sub

        ''' <summary>
        ''' Children and nested renditions write first and the base class last, the same order the
        ''' save paths use.
        ''' </summary>
        Friend Overrides Sub WriteProperties(ByVal pdfStream As System.IO.Stream)
            If Not Me._mustHonor Is Nothing Then Me._mustHonor.WriteProperties(pdfStream)
            If Not Me._bestEffort Is Nothing Then Me._bestEffort.WriteProperties(pdfStream)
            If Not Me._mediaClip Is Nothing Then Me._mediaClip.WriteProperties(pdfStream)
            If Not Me._playParameters Is Nothing Then Me._playParameters.WriteProperties(pdfStream)
            If Not Me._screenParameters Is Nothing Then Me._screenParameters.WriteProperties(pdfStream)

            If Not Me._renditions Is Nothing Then
                Dim i As Integer = 0
                While i < Me._renditions.Count
                    Dim v As PDFRenditionObject
                    v = CType(Me._renditions(i), PDFRenditionObject)
                    v.WriteProperties(pdfStream)
                    i += 1
                End While
            End If
            MyBase.WriteProperties(pdfStream)
        End Sub

        ''' <summary>
        ''' The base result is discarded. The returned count covers only descendants and never this
        ''' object itself, because each parent adds 1 for a child on the child's behalf.
        ''' </summary>
        Friend Overrides Function CountPDFObjects(ByVal saveSessionID As System.Guid) As Integer
            MyBase.CountPDFObjects(saveSessionID)
            Dim count As Integer = 0
            ' A child already counted in this session is skipped together with its subtree. For
            ' example, an uncounted MustHonor whose own CountPDFObjects returns 1 adds 1 + 1 = 2.
            If Not Me._mustHonor Is Nothing AndAlso Not Me._mustHonor.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._mustHonor.CountPDFObjects(saveSessionID)
            End If
            If Not Me._bestEffort Is Nothing AndAlso Not Me._bestEffort.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._bestEffort.CountPDFObjects(saveSessionID)
            End If
            If Not Me._mediaClip Is Nothing AndAlso Not Me._mediaClip.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._mediaClip.CountPDFObjects(saveSessionID)
            End If
            If Not Me._playParameters Is Nothing AndAlso Not Me._playParameters.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._playParameters.CountPDFObjects(saveSessionID)
            End If
            If Not Me._screenParameters Is Nothing AndAlso Not Me._screenParameters.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._screenParameters.CountPDFObjects(saveSessionID)
            End If

            If Not Me._renditions Is Nothing Then
                Dim j As Integer = 0
                While j < Me._renditions.Count
                    Dim v As PDFRenditionObject
                    v = CType(Me._renditions(j), PDFRenditionObject)
                    If Not v.IsCountSaved(saveSessionID) Then
                        count += 1
                        count += v.CountPDFObjects(saveSessionID)
                    End If
                    j += 1
                End While
            End If

            ' Marks this object as counted only after its whole subtree has been tallied.
            Me.isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' Here the base call runs first, then each child and each nested rendition receives the
        ''' same firstPageID.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not Me._mustHonor Is Nothing Then Me._mustHonor.AssignObjectToFirstPage(firstPageID)
            If Not Me._bestEffort Is Nothing Then Me._bestEffort.AssignObjectToFirstPage(firstPageID)
            If Not Me._mediaClip Is Nothing Then Me._mediaClip.AssignObjectToFirstPage(firstPageID)
            If Not Me._playParameters Is Nothing Then Me._playParameters.AssignObjectToFirstPage(firstPageID)
            If Not Me._screenParameters Is Nothing Then Me._screenParameters.AssignObjectToFirstPage(firstPageID)

            If Not Me._renditions Is Nothing Then
                Dim i As Integer = 0
                While i < Me._renditions.Count
                    TryCast(Me._renditions(i), PDFRenditionObject).AssignObjectToFirstPage(firstPageID)
                    i += 1
                End While
            End If
        End Sub

        ''' <summary>
        ''' The children run before the base call and share the ByRef pdfObjectID, so this object's
        ''' own base call sees the counter as the children left it.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If Not Me._mustHonor Is Nothing Then Me._mustHonor.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not Me._bestEffort Is Nothing Then Me._bestEffort.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not Me._mediaClip Is Nothing Then Me._mediaClip.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not Me._playParameters Is Nothing Then Me._playParameters.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Not Me._screenParameters Is Nothing Then Me._screenParameters.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

            If Not Me._renditions Is Nothing Then
                Dim i As Integer = 0
                While i < Me._renditions.Count
                    Dim v As PDFRenditionObject
                    v = CType(Me._renditions(i), PDFRenditionObject)
                    v.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    i += 1
                End While
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
            ' An object already saved in the current session skips its whole subtree.
            If Me.IsSaved(doc.CurrentSaveSession) Then
                Exit Sub
            End If

            ' Children and nested renditions are saved before this object's base call and body,
            ' the same order as in SaveObjectToStream.
            If Not Me._mustHonor Is Nothing Then Me._mustHonor.SaveObject(doc, pdfStream)
            If Not Me._bestEffort Is Nothing Then Me._bestEffort.SaveObject(doc, pdfStream)
            If Not Me._mediaClip Is Nothing Then Me._mediaClip.SaveObject(doc, pdfStream)
            If Not Me._playParameters Is Nothing Then Me._playParameters.SaveObject(doc, pdfStream)
            If Not Me._screenParameters Is Nothing Then Me._screenParameters.SaveObject(doc, pdfStream)

            Dim i As Integer
            Dim v As PDFRenditionObject
            If Not Me._renditions Is Nothing Then
                i = 0
                While i < Me._renditions.Count
                    v = CType(Me._renditions(i), PDFRenditionObject)
                    v.SaveObject(doc, pdfStream)
                    i += 1
                End While
            End If

            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Rendition" & vbLf, Me.objectID)
            If Me._renditionType <> "" Then
                sb.AppendFormat("/S {0}" & vbLf, Me._renditionType)
            End If
            Dim encryptedName As String
            If Me._renditionName <> "" Then
                ' Unlike SaveObjectToStream, the encoding here uses doc.SecurityManager from the
                ' save call rather than Me.document.
                encryptedName = Global.pdf4net_symbol00001.PDFStringEncoder.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, System.Text.Encoding.ASCII.GetBytes(Me._renditionName))
                sb.AppendFormat("/N {0}" & vbLf, encryptedName)
            End If

            If Not Me._mustHonor Is Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, Me._mustHonor.ObjectNumber)
            End If
            If Not Me._bestEffort Is Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, Me._bestEffort.ObjectNumber)
            End If
            If Not Me._mediaClip Is Nothing Then
                sb.AppendFormat("/C {0} 0 R" & vbLf, Me._mediaClip.ObjectNumber)
            End If
            If Not Me._playParameters Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me._playParameters.ObjectNumber)
            End If
            If Not Me._screenParameters Is Nothing Then
                sb.AppendFormat("/SP {0} 0 R" & vbLf, Me._screenParameters.ObjectNumber)
            End If

            Dim j As Integer
            Dim r As PDFRenditionObject
            If Not Me._renditions Is Nothing Then
                sb.Append("/R [")
                j = 0
                While j < Me._renditions.Count
                    r = CType(Me._renditions(j), PDFRenditionObject)
                    sb.AppendFormat("{0} 0 R ", r.ObjectNumber)
                    j += 1
                End While
                sb.Append("]" & vbLf)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' Children were written before startPosition, so the recorded length covers only this
            ' object's own text.
            Dim startPosition As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim endPosition As Long = pdfStream.Position
            doc.SetObjectLength(Me.objectID, endPosition - startPosition)
        End Sub

    End Class

End Namespace

Namespace pdf4net_symbol000031

    ''' <summary>
    ''' Wraps one media criteria object and saves it as a dictionary whose only entry is /C,
    ''' pointing at that object.
    ''' </summary>
    Friend Class PDFRenditionCriteria
        Inherits PDFImportedObject

        Private _criteria As Global.pdf4net_symbol000041.PDFMediaCriteria

        Public Property Criteria() As Global.pdf4net_symbol000041.PDFMediaCriteria
            Get
                Return _criteria
            End Get
            Set(ByVal value As Global.pdf4net_symbol000041.PDFMediaCriteria)
                _criteria = value
            End Set
        End Property

        Friend Overrides Sub SaveObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef objectIndex As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            ' The body written below always reads _criteria.ObjectNumber, so Criteria has to be
            ' set before either save path runs.
            If Not Me._criteria Is Nothing Then
                Me._criteria.OwnerDocument = Me.document
                Me._criteria.SaveObjectToStream(pdfStream, objectIndex)
                Me._criteria.OwnerDocument = Nothing
            End If
            MyBase.SaveObjectToStream(pdfStream, objectIndex)
            Dim sb As New System.Text.StringBuilder
            ' For objectID 15 and criteria number 16 this gives "15 0 obj", "<<", "/C 16 0 R",
            ' ">>" and "endobj", each ended by a line feed.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/C {1} 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf, Me.objectID, Me._criteria.ObjectNumber)
            Me.writeStringToStream(pdfStream, sb.ToString)
        End Sub

        Friend Overrides Sub WriteProperties(ByVal pdfStream As System.IO.Stream)
            If Not Me._criteria Is Nothing Then Me._criteria.WriteProperties(pdfStream)

            MyBase.WriteProperties(pdfStream)
        End Sub

        ''' <summary>
        ''' Returns 1 plus the criteria's own count when the criteria is not yet counted in this
        ''' session, otherwise 0.
        ''' </summary>
        Friend Overrides Function CountPDFObjects(ByVal saveSessionID As System.Guid) As Integer
            MyBase.CountPDFObjects(saveSessionID)
            Dim count As Integer = 0
            If Not Me._criteria Is Nothing AndAlso Not Me._criteria.IsCountSaved(saveSessionID) Then
                count += 1
                count += Me._criteria.CountPDFObjects(saveSessionID)
            End If
            Me.isObjectCounted = True
            Return count
        End Function

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            ' The base call comes first and then the criteria, as in PDFRenditionObject.
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not Me._criteria Is Nothing Then Me._criteria.AssignObjectToFirstPage(firstPageID)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' The criteria runs before the base call, sharing the same ByRef counter.
            If Not Me._criteria Is Nothing Then Me._criteria.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
            ' One session check guards both the criteria and this object.
            If Me.IsSaved(doc.CurrentSaveSession) Then
                Exit Sub
            End If

            ' The criteria's bytes land before startPosition, so the length recorded below covers
            ' only this dictionary.
            If Not Me._criteria Is Nothing Then
                Me._criteria.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/C {1} 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf, Me.objectID, Me._criteria.ObjectNumber)
            Dim startPosition As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim endPosition As Long = pdfStream.Position
            doc.SetObjectLength(Me.objectID, endPosition - startPosition)
        End Sub

    End Class

End Namespace
