' Writes a PDF dictionary that pairs the trigger keys /E, /X, /D, /U, /Fo, /Bl, /K, /F, /V and /C
' with indirect references to action objects held in ten fields. Every traversal method (writing,
' the companion stream pass, counting, page assignment, ID assignment and saving) visits those ten
' fields in one fixed order and skips any that are Nothing, so an empty slot just drops its key.
' There are two write paths. One writes through writeStringToStream and is guarded by
' isObjectSaved and lastSaveObjectStream. The other writes through WriteObjectToStream, is guarded
' by IsSaved, and reports the byte length of the written object back to the document. In both
' paths the children are written before this dictionary, and references are formatted only after
' those child writes have run.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00001

    ''' <summary>
    ''' Holds sixteen slots of type Global.pdf4net_symbol00002.p, each behind a plain get/set
    ''' property, on top of the state inherited from PDFImportedObject such as objectID, document
    ''' and the saved flags.
    ''' </summary>
    Friend Class pdf4net_symbol000061
        Inherits PDFImportedObject

        'Fields
        Private enterAction As Global.pdf4net_symbol00002.p
        ''' <summary>
        ''' The key each slot emits in both dictionary builders is: enterAction /E, exitAction /X,
        ''' mouseDownAction /D, mouseUpAction /U, focusAction /Fo, blurAction /Bl, keystrokeAction
        ''' /K, formatAction /F, validateAction /V, calculateAction /C.
        ''' </summary>
        Private exitAction As Global.pdf4net_symbol00002.p
        Private mouseDownAction As Global.pdf4net_symbol00002.p
        Private mouseUpAction As Global.pdf4net_symbol00002.p
        Private focusAction As Global.pdf4net_symbol00002.p
        Private blurAction As Global.pdf4net_symbol00002.p
        Private keystrokeAction As Global.pdf4net_symbol00002.p
        Private formatAction As Global.pdf4net_symbol00002.p
        Private validateAction As Global.pdf4net_symbol00002.p
        Private calculateAction As Global.pdf4net_symbol00002.p
        Private extraAction1 As Global.pdf4net_symbol00002.p
        Private extraAction2 As Global.pdf4net_symbol00002.p
        Private extraAction3 As Global.pdf4net_symbol00002.p
        Private extraAction4 As Global.pdf4net_symbol00002.p
        Private extraAction5 As Global.pdf4net_symbol00002.p
        Private extraAction6 As Global.pdf4net_symbol00002.p

        'Properties
        Public Property pdf4net_symbol00001() As Global.pdf4net_symbol00002.p
            Get
                Return enterAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                enterAction = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the reference as given, with no null check. A later write emits
        ''' whatever object is in the slot at that time, and Nothing removes the key from the
        ''' output.
        ''' </summary>
        Public Property pdf4net_symbol00002() As Global.pdf4net_symbol00002.p
            Get
                Return exitAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                exitAction = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other properties, this one only reads and replaces the field; no save or count
        ''' state is reset when the slot changes.
        ''' </summary>
        Public Property pdf4net_symbol00006() As Global.pdf4net_symbol00002.p
            Get
                Return mouseDownAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                mouseDownAction = value
            End Set
        End Property

        Public Property pdf4net_symbol00007() As Global.pdf4net_symbol00002.p
            Get
                Return mouseUpAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                mouseUpAction = value
            End Set
        End Property

        Public Property pdf4net_symbol00008() As Global.pdf4net_symbol00002.p
            Get
                Return focusAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                focusAction = value
            End Set
        End Property

        Public Property pdf4net_symbol00009() As Global.pdf4net_symbol00002.p
            Get
                Return blurAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                blurAction = value
            End Set
        End Property

        Public Property pdf4net_symbol00010() As Global.pdf4net_symbol00002.p
            Get
                Return keystrokeAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                keystrokeAction = value
            End Set
        End Property

        Public Property pdf4net_symbol000011() As Global.pdf4net_symbol00002.p
            Get
                Return formatAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                formatAction = value
            End Set
        End Property

        Public Property pdf4net_symbol000021() As Global.pdf4net_symbol00002.p
            Get
                Return validateAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                validateAction = value
            End Set
        End Property

        Public Property pdf4net_symbol000031() As Global.pdf4net_symbol00002.p
            Get
                Return calculateAction
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                calculateAction = value
            End Set
        End Property

        Public Property pdf4net_symbol000041() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction1
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction1 = value
            End Set
        End Property

        Public Property pdf4net_symbol000051() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction2
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction2 = value
            End Set
        End Property

        Public Property aqx() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction3
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction3 = value
            End Set
        End Property

        Public Property pdf4net_symbol000071() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction4
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction4 = value
            End Set
        End Property

        Public Property pdf4net_symbol000081() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction5
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction5 = value
            End Set
        End Property

        Public Property pdf4net_symbol000091() As Global.pdf4net_symbol00002.p
            Get
                Return extraAction6
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.p)
                extraAction6 = value
            End Set
        End Property

        'Friend methods
        Friend Overrides Sub pdf4net_symbol00003(ByVal oStream As IO.Stream, ByRef lastObjectNumber As Integer)

            'do not write to stream same objects
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is oStream Then Exit Sub

            ' Each non-null child gets this object's document just before its own write and
            ' Nothing right after it, set through its PDFImportedObject view. Because
            ' lastObjectNumber is ByRef, each child continues from the value left by the previous
            ' one.
            If Me.enterAction IsNot Nothing Then
                Me.enterAction.pdf4net_symbol00006(Me.document)
                Me.enterAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.enterAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            ' Same three-step sequence for the /X slot; the order of these blocks decides the
            ' order in which the child objects appear in the stream.
            If Me.exitAction IsNot Nothing Then
                Me.exitAction.pdf4net_symbol00006(Me.document)
                Me.exitAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.exitAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.mouseDownAction IsNot Nothing Then
                Me.mouseDownAction.pdf4net_symbol00006(Me.document)
                Me.mouseDownAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.mouseDownAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.mouseUpAction IsNot Nothing Then
                Me.mouseUpAction.pdf4net_symbol00006(Me.document)
                Me.mouseUpAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.mouseUpAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.focusAction IsNot Nothing Then
                Me.focusAction.pdf4net_symbol00006(Me.document)
                Me.focusAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.focusAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.blurAction IsNot Nothing Then
                Me.blurAction.pdf4net_symbol00006(Me.document)
                Me.blurAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.blurAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.keystrokeAction IsNot Nothing Then
                Me.keystrokeAction.pdf4net_symbol00006(Me.document)
                Me.keystrokeAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.keystrokeAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.formatAction IsNot Nothing Then
                Me.formatAction.pdf4net_symbol00006(Me.document)
                Me.formatAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.formatAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            If Me.validateAction IsNot Nothing Then
                Me.validateAction.pdf4net_symbol00006(Me.document)
                Me.validateAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.validateAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            ' The last child block is /C. The order matches the key order in the dictionary text
            ' below, but the two lists are kept separately and must be edited together.
            If Me.calculateAction IsNot Nothing Then
                Me.calculateAction.pdf4net_symbol00006(Me.document)
                Me.calculateAction.pdf4net_symbol00003(oStream, lastObjectNumber)
                DirectCast(Me.calculateAction, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If

            ' The base write runs only after every child write and before this dictionary is
            ' formatted, so it sees lastObjectNumber as the children left it.
            MyBase.pdf4net_symbol00003(oStream, lastObjectNumber)

            Dim storeStringBuilder As New System.Text.StringBuilder
            ' Example: with objectID 12, only enterAction set, and that child's
            ' pdf4net_symbol00001 equal to 7, the text becomes "12 0 obj", "<<", "/E 7 0 R", ">>",
            ' "endobj", each ending in a line feed.
            storeStringBuilder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf, Me.objectID)

            ' Every reference uses generation 0 and the child's pdf4net_symbol00001 value read
            ' through PDFBaseObject. With all ten slots empty, the body is just "<<" and ">>".
            If Me.enterAction IsNot Nothing Then storeStringBuilder.AppendFormat("/E {0} 0 R" & ControlChars.Lf, DirectCast(Me.enterAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.exitAction IsNot Nothing Then storeStringBuilder.AppendFormat("/X {0} 0 R" & ControlChars.Lf, DirectCast(Me.exitAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.mouseDownAction IsNot Nothing Then storeStringBuilder.AppendFormat("/D {0} 0 R" & ControlChars.Lf, DirectCast(Me.mouseDownAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.mouseUpAction IsNot Nothing Then storeStringBuilder.AppendFormat("/U {0} 0 R" & ControlChars.Lf, DirectCast(Me.mouseUpAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.focusAction IsNot Nothing Then storeStringBuilder.AppendFormat("/Fo {0} 0 R" & ControlChars.Lf, DirectCast(Me.focusAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.blurAction IsNot Nothing Then storeStringBuilder.AppendFormat("/Bl {0} 0 R" & ControlChars.Lf, DirectCast(Me.blurAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.keystrokeAction IsNot Nothing Then storeStringBuilder.AppendFormat("/K {0} 0 R" & ControlChars.Lf, DirectCast(Me.keystrokeAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.formatAction IsNot Nothing Then storeStringBuilder.AppendFormat("/F {0} 0 R" & ControlChars.Lf, DirectCast(Me.formatAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.validateAction IsNot Nothing Then storeStringBuilder.AppendFormat("/V {0} 0 R" & ControlChars.Lf, DirectCast(Me.validateAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.calculateAction IsNot Nothing Then storeStringBuilder.AppendFormat("/C {0} 0 R" & ControlChars.Lf, DirectCast(Me.calculateAction, PDFBaseObject).pdf4net_symbol00001)
            storeStringBuilder.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            ' The whole dictionary is built in memory and written in one call, so no partial
            ' object text reaches oStream if formatting throws.
            writeStringToStream(oStream, storeStringBuilder.ToString)
        End Sub

        ''' <summary>
        ''' Forwards the stream to each non-null child first and to the base last, matching the
        ''' child-before-parent order of the write paths.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal oStream As IO.Stream)
            If Me.enterAction IsNot Nothing Then Me.enterAction.pdf4net_symbol00004(oStream)
            If Me.exitAction IsNot Nothing Then Me.exitAction.pdf4net_symbol00004(oStream)
            If Me.mouseDownAction IsNot Nothing Then Me.mouseDownAction.pdf4net_symbol00004(oStream)
            If Me.mouseUpAction IsNot Nothing Then Me.mouseUpAction.pdf4net_symbol00004(oStream)
            If Me.focusAction IsNot Nothing Then Me.focusAction.pdf4net_symbol00004(oStream)
            If Me.blurAction IsNot Nothing Then Me.blurAction.pdf4net_symbol00004(oStream)
            If Me.keystrokeAction IsNot Nothing Then Me.keystrokeAction.pdf4net_symbol00004(oStream)
            If Me.formatAction IsNot Nothing Then Me.formatAction.pdf4net_symbol00004(oStream)
            If Me.validateAction IsNot Nothing Then Me.validateAction.pdf4net_symbol00004(oStream)
            If Me.calculateAction IsNot Nothing Then Me.calculateAction.pdf4net_symbol00004(oStream)
            MyBase.pdf4net_symbol00004(oStream)
        End Sub

        ''' <summary>
        ''' Returns how many objects are reachable through the ten slots and not excluded by dua for
        ''' this Guid. It adds 1 for each qualifying child plus that child's own recursive count.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal oClearedObjects As Guid) As Integer
            ' The base call runs first for its effects. Its return value is not part of outInt.
            MyBase.pdf4net_symbol00005(oClearedObjects)
            Dim outInt As Integer = 0
            ' Example: enterAction and formatAction are set, and dua returns False for both;
            ' enter's recursion returns 0 and format's returns 2. Then outInt = 1 + 0 + 1 + 2 = 4.
            ' A child for which dua returns True adds nothing, and neither does anything below it.
            If Me.enterAction IsNot Nothing AndAlso Not Me.enterAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.enterAction.pdf4net_symbol00005(oClearedObjects)
            End If
            ' Because dua is checked before the child's own count, a child reachable twice with
            ' the same Guid contributes only where dua lets it through.
            If Me.exitAction IsNot Nothing AndAlso Not Me.exitAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.exitAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.mouseDownAction IsNot Nothing AndAlso Not Me.mouseDownAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.mouseDownAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.mouseUpAction IsNot Nothing AndAlso Not Me.mouseUpAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.mouseUpAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.focusAction IsNot Nothing AndAlso Not Me.focusAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.focusAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.blurAction IsNot Nothing AndAlso Not Me.blurAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.blurAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.keystrokeAction IsNot Nothing AndAlso Not Me.keystrokeAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.keystrokeAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.formatAction IsNot Nothing AndAlso Not Me.formatAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.formatAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.validateAction IsNot Nothing AndAlso Not Me.validateAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.validateAction.pdf4net_symbol00005(oClearedObjects)
            End If
            If Me.calculateAction IsNot Nothing AndAlso Not Me.calculateAction.dua(oClearedObjects) Then
                outInt += 1
                outInt += Me.calculateAction.pdf4net_symbol00005(oClearedObjects)
            End If
            ' This flag is set after every slot is visited, whatever the total, including 0 when
            ' all slots are Nothing.
            Me.isObjectCounted = True
            Return outInt
        End Function

        'Protected / Internal methods
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            ' Unlike AssignObjectID, the base runs before the children here. Each non-null child
            ' receives the same firstPageID unchanged.
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Me.enterAction IsNot Nothing Then Me.enterAction.AssignObjectToFirstPage(firstPageID)
            If Me.exitAction IsNot Nothing Then Me.exitAction.AssignObjectToFirstPage(firstPageID)
            If Me.mouseDownAction IsNot Nothing Then Me.mouseDownAction.AssignObjectToFirstPage(firstPageID)
            If Me.mouseUpAction IsNot Nothing Then Me.mouseUpAction.AssignObjectToFirstPage(firstPageID)
            If Me.focusAction IsNot Nothing Then Me.focusAction.AssignObjectToFirstPage(firstPageID)
            If Me.blurAction IsNot Nothing Then Me.blurAction.AssignObjectToFirstPage(firstPageID)
            If Me.keystrokeAction IsNot Nothing Then Me.keystrokeAction.AssignObjectToFirstPage(firstPageID)
            If Me.formatAction IsNot Nothing Then Me.formatAction.AssignObjectToFirstPage(firstPageID)
            If Me.validateAction IsNot Nothing Then Me.validateAction.AssignObjectToFirstPage(firstPageID)
            If Me.calculateAction IsNot Nothing Then Me.calculateAction.AssignObjectToFirstPage(firstPageID)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' pdfObjectID is ByRef, so any change a child makes to it is seen by the next child
            ' and finally by the base call. Reordering these lines changes which object receives
            ' which ID.
            If Me.enterAction IsNot Nothing Then Me.enterAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.exitAction IsNot Nothing Then Me.exitAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.mouseDownAction IsNot Nothing Then Me.mouseDownAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.mouseUpAction IsNot Nothing Then Me.mouseUpAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.focusAction IsNot Nothing Then Me.focusAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.blurAction IsNot Nothing Then Me.blurAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.keystrokeAction IsNot Nothing Then Me.keystrokeAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.formatAction IsNot Nothing Then Me.formatAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.validateAction IsNot Nothing Then Me.validateAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            If Me.calculateAction IsNot Nothing Then Me.calculateAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            ' The base runs last, after all ten slots have been passed the counter.
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' An object already saved for this document's pdf4net_symbol00001 value is skipped
            ' entirely, children included. This stops repeated output when several parents
            ' reference it.
            If Me.IsSaved(doc.pdf4net_symbol00001) Then
                Exit Sub
            End If

            ' Children are saved before this object and its base. Their own IsSaved checks keep a
            ' shared child from being written twice in the same save.
            If Me.enterAction IsNot Nothing Then Me.enterAction.SaveObject(doc, pdfStream)
            If Me.exitAction IsNot Nothing Then Me.exitAction.SaveObject(doc, pdfStream)
            If Me.mouseDownAction IsNot Nothing Then Me.mouseDownAction.SaveObject(doc, pdfStream)
            If Me.mouseUpAction IsNot Nothing Then Me.mouseUpAction.SaveObject(doc, pdfStream)
            If Me.focusAction IsNot Nothing Then Me.focusAction.SaveObject(doc, pdfStream)
            If Me.blurAction IsNot Nothing Then Me.blurAction.SaveObject(doc, pdfStream)
            If Me.keystrokeAction IsNot Nothing Then Me.keystrokeAction.SaveObject(doc, pdfStream)
            If Me.formatAction IsNot Nothing Then Me.formatAction.SaveObject(doc, pdfStream)
            If Me.validateAction IsNot Nothing Then Me.validateAction.SaveObject(doc, pdfStream)
            If Me.calculateAction IsNot Nothing Then Me.calculateAction.SaveObject(doc, pdfStream)
            ' The base save runs after the children and before this dictionary text is built.
            MyBase.SaveObject(doc, pdfStream)
            Dim storeStringBuilder As New System.Text.StringBuilder
            ' The text is the same as in the other write path, with references formatted from each
            ' child's pdf4net_symbol00001 after the child saves above.
            storeStringBuilder.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf, Me.objectID)

            ' A Nothing slot writes no key; the ten checks are independent, so any subset of keys
            ' can appear.
            If Me.enterAction IsNot Nothing Then storeStringBuilder.AppendFormat("/E {0} 0 R" & ControlChars.Lf, DirectCast(Me.enterAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.exitAction IsNot Nothing Then storeStringBuilder.AppendFormat("/X {0} 0 R" & ControlChars.Lf, DirectCast(Me.exitAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.mouseDownAction IsNot Nothing Then storeStringBuilder.AppendFormat("/D {0} 0 R" & ControlChars.Lf, DirectCast(Me.mouseDownAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.mouseUpAction IsNot Nothing Then storeStringBuilder.AppendFormat("/U {0} 0 R" & ControlChars.Lf, DirectCast(Me.mouseUpAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.focusAction IsNot Nothing Then storeStringBuilder.AppendFormat("/Fo {0} 0 R" & ControlChars.Lf, DirectCast(Me.focusAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.blurAction IsNot Nothing Then storeStringBuilder.AppendFormat("/Bl {0} 0 R" & ControlChars.Lf, DirectCast(Me.blurAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.keystrokeAction IsNot Nothing Then storeStringBuilder.AppendFormat("/K {0} 0 R" & ControlChars.Lf, DirectCast(Me.keystrokeAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.formatAction IsNot Nothing Then storeStringBuilder.AppendFormat("/F {0} 0 R" & ControlChars.Lf, DirectCast(Me.formatAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.validateAction IsNot Nothing Then storeStringBuilder.AppendFormat("/V {0} 0 R" & ControlChars.Lf, DirectCast(Me.validateAction, PDFBaseObject).pdf4net_symbol00001)
            If Me.calculateAction IsNot Nothing Then storeStringBuilder.AppendFormat("/C {0} 0 R" & ControlChars.Lf, DirectCast(Me.calculateAction, PDFBaseObject).pdf4net_symbol00001)
            storeStringBuilder.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            ' The stream position is read just before and just after writing. Example: a position
            ' of 1000 before and 1058 after gives a length of 58 bytes.
            Dim startObjectOffset As Long = pdfStream.Position
            ' WriteObjectToStream receives the builder itself rather than a string, unlike
            ' writeStringToStream in the other path.
            Me.WriteObjectToStream(pdfStream, storeStringBuilder)
            Dim endObjectOffset As Long = pdfStream.Position
            ' The object ID and the byte length measured above are passed to
            ' doc.pdf4net_symbol00001. The write must be the only output between the two position
            ' reads, or the length would include other bytes.
            doc.pdf4net_symbol00001(Me.objectID, endObjectOffset - startObjectOffset)
        End Sub


    End Class


End Namespace
