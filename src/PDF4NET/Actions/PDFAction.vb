' Represents a PDF action dictionary and writes it, with the objects it refers to, into an output
' PDF. Each property maps to one dictionary key and is written only when it differs from its
' empty-string or -1 default, or when its referenced object is set. One save path writes text to a
' stream and passes a shared object index ByRef; it turns a page destination into a named entry in
' the document's names dictionary. The other saves within a PDFDocument save session, writes a
' direct page specification and records the byte length of the written object. Counting,
' first-page assignment, ID assignment, finishing and both saves all forward to the chained next
' actions and to the script, file specification, sound, annotation and fields-state children.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net.Actions

    ''' <summary>
    ''' String properties use "" and numeric ones use -1 to mean unset, and an unset property writes
    ''' no key. Object properties are written as indirect references and are saved as separate
    ''' objects before this one.
    ''' </summary>
    Friend Class PDFAction
        Inherits PDFImportedObject

        Public Property Name As String = ""

        ''' <summary>
        ''' The value is inserted after /S exactly as given, so it must already be in PDF name
        ''' syntax, including the leading slash.
        ''' </summary>
        Public Property SubType As String = ""

        ''' <summary>
        ''' The chained actions are written as the /Next array of references. Every entry must be a
        ''' PDFAction, because each pass casts the entries to that type. A list that is set but
        ''' empty still writes an empty /Next array.
        ''' </summary>
        Public Property NextActions As ArrayList

        ''' <summary>
        ''' The value is ASCII-encoded before encryption, so any non-ASCII character becomes '?' and
        ''' is written that way under /D.
        ''' </summary>
        Public Property Destination As String = ""

        ''' <summary>
        ''' The page is resolved at save time by PageID against the document's imported pages. The
        ''' stream save turns it into a named destination, and the session save turns it into a
        ''' direct page specification.
        ''' </summary>
        Public Property NextPage As pdf4net.Destinations.PDFDestination = Nothing
        Public Property FileSpecification As PDFFileSpecification = Nothing
        Public Property FileName As String = ""

        Public Property JavaScriptObject As pdf4net.Scripts.PDFJavaScriptObject = Nothing
        Public Property JavaScript As String = ""

        ''' <summary>
        ''' CreateNewWindow, IsMapActions, Synchronous, Repeat, Mix, Operation, Hide and NamedAction
        ''' are inserted verbatim. They must therefore hold literal PDF tokens, such as true, false
        ''' or a name.
        ''' </summary>
        Public Property CreateNewWindow As String = ""
        Public Property URI As String = ""
        Public Property IsMapActions As String = ""

        Public Property Sound As pdf4net.Multimedia.PDFSoundObject = Nothing

        ''' <summary>
        ''' The value -1 means unset. Any other value, including 0, is written as /Volume.
        ''' </summary>
        Public Property Volume As Single = -1

        Public Property Synchronous As String = ""
        Public Property Repeat As String = ""
        Public Property Mix As String = ""

        Public Property Annotation As pdf4net.Annotations.PDFAnnotation = Nothing
        Public Property FormAnnotation As String = ""
        Public Property Operation As String = ""
        Public Property Hide As String = ""
        Public Property NamedAction As String = ""
        ''' <summary>
        ''' The value -1 means unset. A value of 0 is still written, as /Flags 0.
        ''' </summary>
        Public Property Flags As Integer = -1

        ''' <summary>
        ''' Field names are stored as strings. Each one is escaped, encrypted and written into the
        ''' /Fields array, and an empty list writes no key.
        ''' </summary>
        Public Property Fields As ArrayList

        Public Property UndoRedoGroup As Integer = -1

        ''' <summary>
        ''' When this is set, it is written as the /R reference. The stream save also adds the
        ''' annotation under /AN alongside it.
        ''' </summary>
        Public Property FieldsState As pdf4net.Forms.PDFFieldsState = Nothing

        ''' <summary>
        ''' Writes every child, then this action's dictionary, as text to outputStream. objectIndex
        ''' is passed ByRef through each child, so one counter advances across the whole tree of
        ''' objects.
        ''' </summary>
        Friend Overrides Sub SaveObject(ByVal outputStream As Stream, ByRef objectIndex As Integer)
            ' Skips writing the same action to the same stream a second time, which happens when
            ' it is reached through several chains. It still writes again when the stream differs.
            If isObjectSaved AndAlso lastSaveObjectStream Is outputStream Then
                Return
            End If

            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                Dim sa As PDFAction
                While i < NextActions.Count
                    sa = NextActions(i)
                    ' Each child uses this action's document only while it is being saved. It is
                    ' detached again afterwards, so it is not left attached to the document.
                    sa.OwnerDocument = document
                    sa.SaveObject(outputStream, objectIndex)
                    sa.OwnerDocument = Nothing
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing Then
                JavaScriptObject.OwnerDocument = document
                JavaScriptObject.SaveObject(outputStream, objectIndex)
                JavaScriptObject.OwnerDocument = Nothing
            End If
            If FileSpecification IsNot Nothing Then
                FileSpecification.OwnerDocument = document
                FileSpecification.SaveObject(outputStream, objectIndex)
                FileSpecification.OwnerDocument = Nothing
            End If
            If Sound IsNot Nothing Then
                Sound.OwnerDocument = document
                Sound.SaveObject(outputStream, objectIndex)
                Sound.OwnerDocument = Nothing
            End If
            If Annotation IsNot Nothing Then
                Annotation.OwnerDocument = document
                Annotation.SaveObject(outputStream, objectIndex)
                Annotation.OwnerDocument = Nothing
            End If
            If FieldsState IsNot Nothing Then
                FieldsState.OwnerDocument = document
                FieldsState.SaveObject(outputStream, objectIndex)
                FieldsState.OwnerDocument = Nothing
            End If

            ' The base save runs only after all children are written, so this dictionary follows
            ' its children in the stream.
            MyBase.SaveObject(outputStream, objectIndex)

            Dim ss As New StringBuilder, SpecialString As String = ""
            ' objectID is both the number this object is written under and the key used to encrypt
            ' every string below. Generation 0 is used throughout.
            ss.AppendFormat("{0} 0 obj{1}<<{1}" + "/Type /Action{1}", objectID, vbLf)
            If SubType <> "" Then ss.AppendFormat("/S {0}{1}", SubType, vbLf)
            ' Entries reference the chained actions by object number. For example, actions
            ' numbered 12 and 15 produce "/Next [12 0 R 15 0 R ]".
            If NextActions IsNot Nothing Then
                ss.Append("/Next [")
                Dim i As Integer = 0
                Dim a As PDFAction
                While i < NextActions.Count
                    a = NextActions(i)
                    ss.AppendFormat("{0} 0 R ", a.ObjectNumber)
                    i += 1
                End While
                ss.Append("]")
                ss.Append(vbLf)
            End If

            If Destination <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, Encoding.ASCII.GetBytes(Destination))
                ss.AppendFormat("/D {0}{1}", SpecialString, vbLf)
            End If

            If NextPage IsNot Nothing Then
                Dim i As Integer = 0
                While i < document.Pages.Count
                    ' Only imported pages are matched, by PageID, and the first match is stored in
                    ' NextPage.Page. If nothing matches, Page keeps its earlier value, and the
                    ' name below is still assigned.
                    If TypeOf document.Pages(i) Is PDFImportedPage AndAlso TryCast(document.Pages(i), PDFImportedPage).PageID = NextPage.PageID Then
                        NextPage.Page = document.Pages(i)
                        Exit While
                    End If
                    i += 1
                End While

                ' The names dictionary and its destination list are created the first time a page
                ' destination is saved through this path.
                If document.NamesDictionary Is Nothing Then document.NamesDictionary = New pdf4net.Names.PDFNamesDictionary(document)
                If document.NamesDictionary.Destinations Is Nothing Then document.NamesDictionary.Destinations = New ArrayList()
                If Not document.NamesDictionary.Destinations.Contains(NextPage) Then
                    ' The number comes from the list size before the add. For example, with three
                    ' destinations already listed the name becomes WWW000003, so appended entries
                    ' keep distinct names.
                    NextPage.Name = String.Format("WWW{0:000000}", document.NamesDictionary.Destinations.Count)
                    ' The entry is appended once, and /D then carries the name rather than a
                    ' direct page reference.
                    document.NamesDictionary.Destinations.Add(NextPage)
                End If
                ' An action sharing an already listed NextPage skips the add above and reuses the
                ' name given earlier.
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, Encoding.ASCII.GetBytes(NextPage.Name))
                ss.AppendFormat("/D {0}{1}", SpecialString, vbLf)
            End If

            If JavaScriptObject IsNot Nothing Then ss.AppendFormat("/JS {0} 0 R{1}", JavaScriptObject.ObjectNumber, vbLf)
            ' Inline script text is encrypted as a string. The line above writes a reference to a
            ' separate script object instead.
            If JavaScript <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, Encoding.ASCII.GetBytes(JavaScript))
                ss.AppendFormat("/JS {0}{1}", SpecialString, vbLf)
            End If

            If FileSpecification IsNot Nothing Then ss.AppendFormat("/F {0} 0 R{1}", FileSpecification.ObjectNumber, vbLf)
            If FileName <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, Encoding.ASCII.GetBytes(FileName))
                ss.AppendFormat("/F {0}{1}", SpecialString, vbLf)
            End If

            If CreateNewWindow <> "" Then ss.AppendFormat("/NewWindow {0}{1}", CreateNewWindow, vbLf)
            If URI <> "" Then
                ' The URI bytes come from PDFTextEncoding, while the other string keys use ASCII.
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, pdf4net.Encodings.PDFTextEncoding.GetBytes(URI))
                ss.AppendFormat("/URI {0}{1}", SpecialString, vbLf)
            End If
            If IsMapActions <> "" Then ss.AppendFormat("/IsMap {0}{1}", IsMapActions, vbLf)

            If Sound IsNot Nothing Then
                ss.AppendFormat("/Sound {0} 0 R{1}", Sound.ObjectNumber, vbLf)
            End If
            ' InvariantCulture keeps a period as the decimal separator, so 0.5 writes "/Volume
            ' 0.5" whatever the current locale.
            If Volume <> -1 Then ss.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Volume {0}{1}", Volume, vbLf)
            If Synchronous <> "" Then ss.AppendFormat("/Synchronous {0}{1}", Synchronous, vbLf)
            If Repeat <> "" Then ss.AppendFormat("/Repeat {0}{1}", Repeat, vbLf)
            If Mix <> "" Then ss.AppendFormat("/Mix {0}{1}", Mix, vbLf)
            If FormAnnotation <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, Encoding.ASCII.GetBytes(FormAnnotation))
                ss.AppendFormat("/T {0}{1}", SpecialString, vbLf)
            End If
            If Annotation IsNot Nothing Then ss.AppendFormat("/Annot {0} 0 R{1}", Annotation.ObjectNumber, vbLf)
            If Operation <> "" Then ss.AppendFormat("/Operation {0}{1}", Operation, vbLf)
            If Hide <> "" Then ss.AppendFormat("/H {0}{1}", Hide, vbLf)
            If NamedAction <> "" Then ss.AppendFormat("/N {0}{1}", NamedAction, vbLf)
            If Flags <> -1 Then ss.AppendFormat("/Flags {0}{1}", Flags, vbLf)
            ' A Nothing or empty list writes no /Fields key.
            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                ss.Append("/Fields [")
                Dim i As Integer = 0
                While i < Fields.Count
                    ' Each entry is cast to String, so a non-string entry throws
                    ' InvalidCastException. Escaping is applied before encryption.
                    SpecialString = pdf4net.PDFStringObject.EncryptString(document.SecurityManager, objectID, 0, pdf4net.PDFStringObject.AddEscapingTo(DirectCast(Fields(i), String)))
                    ss.AppendFormat("{0} ", SpecialString)
                    ' A line break follows indices 10, 20, 30 and so on. The first line therefore
                    ' holds eleven names and later lines ten each; with 25 fields the breaks come
                    ' after the 11th and 21st names.
                    If i Mod 10 = 0 AndAlso i <> 0 Then ss.Append(vbLf)
                    i += 1
                End While
                ss.Append("]")
                ss.Append(vbLf)
            End If
            If UndoRedoGroup <> -1 Then ss.AppendFormat("/OP {0}{1}", UndoRedoGroup, vbLf)
            ' The annotation reference is repeated as /AN only when a fields state is also
            ' present.
            If FieldsState IsNot Nothing Then
                If Annotation IsNot Nothing Then ss.AppendFormat("/AN {0} 0 R{1}", Annotation.ObjectNumber, vbLf)
                ss.AppendFormat("/R {0} 0 R{1}", FieldsState.ObjectNumber, vbLf)
            End If
            ss.Append(">>" + vbLf + "endobj" + vbLf)

            ' The whole object is built in memory first, then written with a single call.
            writeStringToStream(outputStream, ss.ToString())
        End Sub

        ''' <summary>
        ''' Passes the finish notification to every child before the base, following the same child
        ''' order as the saves.
        ''' </summary>
        Friend Overrides Sub RaiseFinished(ByVal outputStream As Stream)
            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                While i < NextActions.Count
                    Dim sa As PDFAction = NextActions(i)
                    sa.RaiseFinished(outputStream)
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing Then JavaScriptObject.RaiseFinished(outputStream)
            If FileSpecification IsNot Nothing Then FileSpecification.RaiseFinished(outputStream)
            If Sound IsNot Nothing Then Sound.RaiseFinished(outputStream)
            If Annotation IsNot Nothing Then Annotation.RaiseFinished(outputStream)
            If FieldsState IsNot Nothing Then FieldsState.RaiseFinished(outputStream)
            MyBase.RaiseFinished(outputStream)
        End Sub

        ''' <summary>
        ''' Returns the number of distinct objects beneath this action, not counting the action
        ''' itself. Each child not yet counted in this session adds one for itself plus its own
        ''' count. Example: an action has a script object and one next action that holds a sound,
        ''' and the script and sound report nothing beneath them. The result is then (1 + 0) + (1 +
        ''' (1 + 0)) = 3.
        ''' </summary>
        Friend Overrides Function CountObject(ByVal saveSession As Guid) As Integer
            MyBase.CountObject(saveSession)
            Dim count As Integer = 0
            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                While i < NextActions.Count
                    Dim a As PDFAction = NextActions(i)
                    ' The IsCounted check stops a child shared by several actions from being
                    ' counted twice in one session.
                    If Not a.IsCounted(saveSession) Then
                        count += 1
                        count += a.CountObject(saveSession)
                    End If
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing AndAlso Not JavaScriptObject.IsCounted(saveSession) Then
                count += 1
                count += JavaScriptObject.CountObject(saveSession)
            End If
            If FileSpecification IsNot Nothing AndAlso Not FileSpecification.IsCounted(saveSession) Then
                count += 1
                count += FileSpecification.CountObject(saveSession)
            End If
            If Sound IsNot Nothing AndAlso Not Sound.IsCounted(saveSession) Then
                count += 1
                count += Sound.CountObject(saveSession)
            End If
            If Annotation IsNot Nothing AndAlso Not Annotation.IsCounted(saveSession) Then
                count += 1
                count += Annotation.CountObject(saveSession)
            End If
            If FieldsState IsNot Nothing AndAlso Not FieldsState.IsCounted(saveSession) Then
                count += 1
                count += FieldsState.CountObject(saveSession)
            End If
            isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' The base is updated first, and then every child receives the same first-page ID.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                While i < NextActions.Count
                    ' TryCast returns Nothing for an entry that is not a PDFAction, and the call
                    ' below then throws NullReferenceException.
                    Dim a As PDFAction = TryCast(NextActions(i), PDFAction)

                    a.AssignObjectToFirstPage(firstPageID)
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing Then JavaScriptObject.AssignObjectToFirstPage(firstPageID)
            If FileSpecification IsNot Nothing Then FileSpecification.AssignObjectToFirstPage(firstPageID)
            If Sound IsNot Nothing Then Sound.AssignObjectToFirstPage(firstPageID)
            If Annotation IsNot Nothing Then Annotation.AssignObjectToFirstPage(firstPageID)
            If FieldsState IsNot Nothing Then FieldsState.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' Children receive their IDs before the base call assigns this action's, and all of them
        ''' draw on the shared ByRef pdfObjectID counter. Suppose each object takes one number and
        ''' the counter starts at 10. A single next action then gets 10, the script object 11 and
        ''' this action 12.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                While i < NextActions.Count
                    Dim a As PDFAction = TryCast(NextActions(i), PDFAction)

                    a.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing Then JavaScriptObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If FileSpecification IsNot Nothing Then FileSpecification.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Sound IsNot Nothing Then Sound.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Annotation IsNot Nothing Then Annotation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If FieldsState IsNot Nothing Then FieldsState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Saves within a session: children first, then the base, then this action's dictionary.
        ''' Finally it records the number of bytes written for objectID.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Because IsSaved is keyed on the document's save session, an action shared by several
            ' chains is written once per save.
            If IsSaved(doc.SaveSessionID) Then Return
            If NextActions IsNot Nothing Then
                Dim i As Integer = 0
                While i < NextActions.Count
                    Dim a As PDFAction = NextActions(i)

                    a.SaveObject(doc, pdfStream)
                    i += 1
                End While
            End If
            If JavaScriptObject IsNot Nothing Then JavaScriptObject.SaveObject(doc, pdfStream)
            If FileSpecification IsNot Nothing Then FileSpecification.SaveObject(doc, pdfStream)
            If Sound IsNot Nothing Then Sound.SaveObject(doc, pdfStream)
            If Annotation IsNot Nothing Then Annotation.SaveObject(doc, pdfStream)
            If FieldsState IsNot Nothing Then FieldsState.SaveObject(doc, pdfStream)

            MyBase.SaveObject(doc, pdfStream)
            Dim ss As New StringBuilder, SpecialString As String = ""
            ss.AppendFormat("{0} 0 obj{1}<<{1}" + "/Type /Action{1}", objectID, vbLf)

            If SubType <> "" Then ss.AppendFormat("/S {0}{1}", SubType, vbLf)
            If NextActions IsNot Nothing Then
                ss.Append("/Next [")
                Dim i As Integer = 0
                Dim a As PDFAction
                While i < NextActions.Count
                    a = NextActions(i)
                    ss.AppendFormat("{0} 0 R ", a.ObjectNumber)
                    i += 1
                End While
                ss.Append("]")
                ss.Append(vbLf)
            End If
            If Destination <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, System.Text.Encoding.ASCII.GetBytes(Destination))
                ss.AppendFormat("/D {0}{1}", SpecialString, vbLf)
            End If
            ' Unlike the stream save, this path adds nothing to the names dictionary; the matched
            ' page is referenced directly.
            If NextPage IsNot Nothing Then

                Dim i As Integer = 0
                While i < doc.Pages.Count
                    If TypeOf doc.Pages(i) Is PDFImportedPage AndAlso TryCast(doc.Pages(i), PDFImportedPage).PageID = NextPage.PageID Then
                        NextPage.Page = doc.Pages(i)
                        Exit While
                    End If
                    i += 1
                End While

                ' Exit While leaves i at the matching index, so i < Pages.Count means a page was
                ' found. If no imported page matched, no /D is written.
                If i < doc.Pages.Count Then
                    ss.AppendFormat("/D {0}{1}", NextPage.PageSpecification, vbLf)
                End If
            End If

            If JavaScriptObject IsNot Nothing Then ss.AppendFormat("/JS {0} 0 R{1}", JavaScriptObject.ObjectNumber, vbLf)
            If JavaScript <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, System.Text.Encoding.ASCII.GetBytes(JavaScript))
                ss.AppendFormat("/JS {0}{1}", SpecialString, vbLf)
            End If

            If FileSpecification IsNot Nothing Then
                ss.AppendFormat("/F {0} 0 R{1}", FileSpecification.ObjectNumber, vbLf)
            End If
            If FileName <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, System.Text.Encoding.ASCII.GetBytes(FileName))
                ss.AppendFormat("/F {0}{1}", SpecialString, vbLf)
            End If
            If CreateNewWindow <> "" Then ss.AppendFormat("/NewWindow {0}{1}", CreateNewWindow, vbLf)
            If URI <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, pdf4net.Encodings.PDFTextEncoding.GetBytes(URI))
                ss.AppendFormat("/URI {0}{1}", SpecialString, vbLf)
            End If
            If IsMapActions <> "" Then ss.AppendFormat("/IsMap {0}{1}", IsMapActions, vbLf)

            If Sound IsNot Nothing Then
                ss.AppendFormat("/Sound {0} 0 R{1}", Sound.ObjectNumber, vbLf)
            End If
            If Volume <> -1 Then ss.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Volume {0}{1}", Volume, vbLf)
            If Synchronous <> "" Then ss.AppendFormat("/Synchronous {0}{1}", Synchronous, vbLf)
            If Repeat <> "" Then ss.AppendFormat("/Repeat {0}{1}", Repeat, vbLf)
            If Mix <> "" Then ss.AppendFormat("/Mix {0}{1}", Mix, vbLf)
            If FormAnnotation <> "" Then
                SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, System.Text.Encoding.ASCII.GetBytes(FormAnnotation))
                ss.AppendFormat("/T {0}{1}", SpecialString, vbLf)
            End If
            If Annotation IsNot Nothing Then
                ss.AppendFormat("/Annot {0} 0 R{1}", Annotation.ObjectNumber, vbLf)
            End If
            If Operation <> "" Then ss.AppendFormat("/Operation {0}{1}", Operation, vbLf)
            If Hide <> "" Then ss.AppendFormat("/H {0}{1}", Hide, vbLf)
            If NamedAction <> "" Then ss.AppendFormat("/N {0}{1}", NamedAction, vbLf)
            If Flags <> -1 Then ss.AppendFormat("/Flags {0}{1}", Flags, vbLf)
            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                ss.Append("/Fields [")
                Dim i As Integer = 0
                While i < Fields.Count
                    SpecialString = pdf4net.PDFStringObject.EncryptString(doc.SecurityManager, objectID, 0, pdf4net.PDFStringObject.AddEscapingTo(DirectCast(Fields(i), String)))

                    ss.AppendFormat("{0} ", SpecialString)
                    If i Mod 10 = 0 AndAlso i <> 0 Then ss.Append(vbLf)
                    i += 1
                End While
                ss.Append("]")
                ss.Append(vbLf)
            End If
            If UndoRedoGroup <> -1 Then ss.AppendFormat("/OP {0}{1}", UndoRedoGroup, vbLf)
            ' Only /R is written here; this path adds no /AN key.
            If FieldsState IsNot Nothing Then
                ss.AppendFormat("/R {0} 0 R{1}", FieldsState.ObjectNumber, vbLf)
            End If
            ss.Append(">>" + vbLf + "endobj" + vbLf)

            ' pdfStream must allow reading Position. The difference before and after the write is
            ' the object's length; for example, a start of 1000 and an end of 1250 records 250
            ' bytes for objectID.
            Dim startPosition = pdfStream.Position

            WriteObjectToStream(pdfStream, ss)
            Dim endPosition = pdfStream.Position
            doc.AddObjectLength(objectID, endPosition - startPosition)

        End Sub
    End Class

End Namespace
