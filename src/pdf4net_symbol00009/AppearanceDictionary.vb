' Writes two kinds of PDF dictionary as indirect objects: an appearance dictionary whose /N, /R
' and /D entries hold either one object reference or a sub-dictionary of state references, and an
' appearance-characteristics dictionary with rotation, colours, captions, icons and text position.
' Both classes derive from PDFImportedObject and override the same set of traversal methods. Each
' override forwards the call to every non-null child (state lists, single appearances or icons) as
' well as to the base class. There are two output paths. pdf4net_symbol00003 writes to a bare
' stream using the inherited document field, while SaveObject takes the document as a parameter
' and reports the written byte length back to it. Each child reference is written as "id 0 R" from
' the child's own object number, so AssignObjectID must have reached the children before either
' output path runs.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00009

#Region " Appearance dictionary "
    ''' <summary>
    ''' Holds up to three appearance slots (normal, rollover, down); each slot can carry a state
    ''' list, a single appearance object, or both. Every override walks the slots in the fixed order
    ''' normal, rollover, down, taking the list before the single object within each slot.
    ''' </summary>
    Friend Class AppearanceDictionary
        Inherits PDFImportedObject

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Elements of the three state lists are read back as pdf4net_symbol00007, so a list must
        ''' contain only that type; a Nothing list is skipped, and an empty list writes an empty
        ''' sub-dictionary.
        ''' </summary>
        Private _normalStates As ArrayList
        ''' <summary>
        ''' A non-null single appearance writes its own "/N id 0 R" line, independent of whether
        ''' _normalStates is also set.
        ''' </summary>
        Private _normalAppearance As Global.pdf4net_symbol00004.pdf4net_symbol00007
        Private _rolloverStates As ArrayList
        Private _rolloverAppearance As Global.pdf4net_symbol00004.pdf4net_symbol00007
        Private _downStates As ArrayList
        Private _downAppearance As Global.pdf4net_symbol00004.pdf4net_symbol00007


        Public Property NormalStates() As ArrayList
            Get
                Return _normalStates
            End Get
            Set(ByVal value As ArrayList)
                _normalStates = value
            End Set
        End Property

        Public Property NormalAppearance() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _normalAppearance
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _normalAppearance = value
            End Set
        End Property

        Public Property RolloverStates() As ArrayList
            Get
                Return _rolloverStates
            End Get
            Set(ByVal value As ArrayList)
                _rolloverStates = value
            End Set
        End Property

        Public Property RolloverAppearance() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _rolloverAppearance
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _rolloverAppearance = value
            End Set
        End Property

        Public Property DownStates() As ArrayList
            Get
                Return _downStates
            End Get
            Set(ByVal value As ArrayList)
                _downStates = value
            End Set
        End Property

        Public Property DownAppearance() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _downAppearance
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _downAppearance = value
            End Set
        End Property

        ''' <summary>
        ''' Forwards counter by reference through every child in slot order and then to the base
        ''' class, so each call sees the value left by the one before. Slots that are Nothing add
        ''' nothing.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00001(ByRef counter As Integer)

            If _normalStates IsNot Nothing Then
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    relObj.pdf4net_symbol00001(counter)
                Next
            End If
            If _normalAppearance IsNot Nothing Then
                _normalAppearance.pdf4net_symbol00001(counter)
            End If

            If _rolloverStates IsNot Nothing Then
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    relObj.pdf4net_symbol00001(counter)
                Next
            End If
            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.pdf4net_symbol00001(counter)
            End If

            If _downStates IsNot Nothing Then
                For i As Integer = 0 To _downStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    relObj.pdf4net_symbol00001(counter)
                Next
            End If
            If _downAppearance IsNot Nothing Then
                _downAppearance.pdf4net_symbol00001(counter)
            End If

            MyBase.pdf4net_symbol00001(counter)

        End Sub

        ''' <summary>
        ''' Writes every child first, then this object's own "obj ... endobj" text, so the
        ''' children's output comes before the parent's in the stream.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As IO.Stream, ByRef counter As Integer)
            ' isObjectSaved and lastSaveObjectStream are inherited. The early exit happens only
            ' when the object was already saved and the target is the same stream, so an object
            ' shared by several parents is written once per stream; a different stream writes it
            ' again.
            If isObjectSaved AndAlso lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If

            If _normalStates IsNot Nothing Then
                Dim i As Integer = 0
                While (i < _normalStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    ' Each child is given this object's document only for the length of its own
                    ' write, then reset to Nothing, so it does not keep a reference to the
                    ' document afterwards.
                    relObj.pdf4net_symbol00006(document)
                    relObj.pdf4net_symbol00003(outputStream, counter)
                    ' Nothing is typed as PDFDocument so the call binds to the overload that takes
                    ' a document.
                    DirectCast(relObj, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))

                    i += 1
                End While
            End If
            If _normalAppearance IsNot Nothing Then
                _normalAppearance.pdf4net_symbol00006(document)
                _normalAppearance.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_normalAppearance, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            If _rolloverStates IsNot Nothing Then
                Dim i As Integer = 0
                While (i < _rolloverStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    relObj.pdf4net_symbol00006(document)
                    relObj.pdf4net_symbol00003(outputStream, counter)
                    DirectCast(relObj, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
                    i += 1
                End While
            End If
            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.pdf4net_symbol00006(document)
                _rolloverAppearance.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_rolloverAppearance, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            If _downStates IsNot Nothing Then
                Dim i As Integer = 0
                While (i < _downStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    relObj.pdf4net_symbol00006(document)
                    relObj.pdf4net_symbol00003(outputStream, counter)
                    DirectCast(relObj, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
                    i += 1
                End While
            End If
            If _downAppearance IsNot Nothing Then
                _downAppearance.pdf4net_symbol00006(document)
                _downAppearance.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_downAppearance, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            ' The base class is called after all children and before this object's dictionary text
            ' is built.
            MyBase.pdf4net_symbol00003(outputStream, counter)


            ' The dictionary is built in memory and written in one call at the end. A slot with
            ' both a list and a single object emits two entries under the same key, list first.
            Dim sb As New StringBuilder
            ' For objectID 12 this yields "12 0 obj", a line feed, then "<<" and another line
            ' feed; every line in the object ends with vbLf only.
            sb.AppendFormat("{0} 0 obj{1}<<{1}", objectID, vbLf)

            ' Each state becomes one line inside "/N << ... >>", made of the text from
            ' pdf4net_symbol00002 and the child's object number. For example, a state returning
            ' "K" with object number 7 gives the line "K 7 0 R".
            If _normalStates IsNot Nothing Then
                sb.Append("/N <<" & vbLf)
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If

            ' A single appearance is written as a direct reference, for example "/N 9 0 R" for
            ' object number 9.
            If _normalAppearance IsNot Nothing Then
                sb.AppendFormat("/N {0} 0 R{1}", DirectCast(_normalAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _rolloverStates IsNot Nothing Then
                sb.Append("/R <<" & vbLf)
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If

            If _rolloverAppearance IsNot Nothing Then
                sb.AppendFormat("/R {0} 0 R{1}", DirectCast(_rolloverAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _downStates IsNot Nothing Then
                sb.Append("/D <<" & vbLf)
                For i As Integer = 0 To _downStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If

            If _downAppearance IsNot Nothing Then
                sb.AppendFormat("/D {0} 0 R{1}", DirectCast(_downAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            ' Closes the dictionary and the indirect object before the text goes to the stream.
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            writeStringToStream(outputStream, sb.ToString)
        End Sub

        ''' <summary>
        ''' Forwards the stream to every child in slot order and then to the base class; nothing is
        ''' written here by this class itself.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As IO.Stream)

            If _normalStates IsNot Nothing Then
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    relObj.pdf4net_symbol00004(outputStream)
                Next
            End If
            If _normalAppearance IsNot Nothing Then
                _normalAppearance.pdf4net_symbol00004(outputStream)
            End If

            If _rolloverStates IsNot Nothing Then
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    relObj.pdf4net_symbol00004(outputStream)
                Next
            End If
            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.pdf4net_symbol00004(outputStream)
            End If

            If _downStates IsNot Nothing Then
                For i As Integer = 0 To _downStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    relObj.pdf4net_symbol00004(outputStream)
                Next
            End If
            If _downAppearance IsNot Nothing Then
                _downAppearance.pdf4net_symbol00004(outputStream)
            End If

            MyBase.pdf4net_symbol00004(outputStream)

        End Sub

        ''' <summary>
        ''' Returns how many child objects still need counting for this session. Each child for
        ''' which dua returns False adds one for itself plus whatever its own pdf4net_symbol00005
        ''' returns, while a child for which dua returns True adds nothing. For example, two normal
        ''' states, one returning False with a nested count of 2 and one returning True, give 3.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            ' The base call runs for its side effects only; its return value is discarded, so the
            ' total covers children alone.
            MyBase.pdf4net_symbol00005(sessionId)
            Dim nObjs As Integer = 0
            If _normalStates IsNot Nothing Then
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    If Not relObj.dua(sessionId) Then
                        nObjs += 1
                        nObjs += relObj.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            If _normalAppearance IsNot Nothing Then
                If Not _normalAppearance.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _normalAppearance.pdf4net_symbol00005(sessionId)
                End If
            End If

            If _rolloverStates IsNot Nothing Then
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    If Not relObj.dua(sessionId) Then
                        nObjs += 1
                        nObjs += relObj.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            If _rolloverAppearance IsNot Nothing Then
                If Not _rolloverAppearance.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _rolloverAppearance.pdf4net_symbol00005(sessionId)
                End If
            End If

            If _downStates IsNot Nothing Then
                For i As Integer = 0 To _downStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    If Not relObj.dua(sessionId) Then
                        nObjs += 1
                        nObjs += relObj.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            If _downAppearance IsNot Nothing Then
                If Not _downAppearance.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _downAppearance.pdf4net_symbol00005(sessionId)
                End If
            End If

            ' Marks this object as counted once all slots have been walked.
            isObjectCounted = True
            Return nObjs
        End Function

        ''' <summary>
        ''' The base class is called before the children here, unlike AssignObjectID, where the base
        ''' class is called last.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

            MyBase.AssignObjectToFirstPage(firstPageID)
            If _normalStates IsNot Nothing Then
                For i As Integer = 0 To _normalStates.Count - 1
                    ' TryCast yields Nothing for an element of another type, so the list must hold
                    ' only pdf4net_symbol00007 instances for the following call to succeed.
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = TryCast(_normalStates(i), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    relObj.AssignObjectToFirstPage(firstPageID)

                Next

            End If

            If _normalAppearance IsNot Nothing Then
                _normalAppearance.AssignObjectToFirstPage(firstPageID)
            End If

            If _rolloverStates IsNot Nothing Then
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = TryCast(_rolloverStates(i), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    relObj.AssignObjectToFirstPage(firstPageID)

                Next

            End If

            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.AssignObjectToFirstPage(firstPageID)
            End If

            If _downStates IsNot Nothing Then
                For i As Integer = 0 To _downStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = TryCast(_downStates(i), Global.pdf4net_symbol00004.pdf4net_symbol00007)
                    relObj.AssignObjectToFirstPage(firstPageID)

                Next

            End If

            If _downAppearance IsNot Nothing Then
                _downAppearance.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' pdfObjectID is passed by reference from child to child in slot order and reaches the
        ''' base class last. Children therefore receive their numbers before this object, and each
        ''' sees the value left by the previous call.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

            If _normalStates IsNot Nothing Then
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    relObj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If

            If _normalAppearance IsNot Nothing Then
                _normalAppearance.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If _rolloverStates IsNot Nothing Then
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    relObj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If

            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If _downStates IsNot Nothing Then
                For i As Integer = 0 To _downStates.Count - 1
                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    relObj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If

            If _downAppearance IsNot Nothing Then
                _downAppearance.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Writes this object through the document-aware path: children first, then the base class,
        ''' then this dictionary, and finally the document is told how many bytes were written.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
            ' The saved check is keyed on the value doc.pdf4net_symbol00001() returns, so a second
            ' call with the same document returns without writing anything.
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Return
            End If

            If _normalStates IsNot Nothing Then


                Dim i As Integer = 0
                While (i < _normalStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    ' Children are saved before this object, so their output comes ahead of the
                    ' dictionary that refers to them.
                    relObj.SaveObject(doc, pdfStream)
                    i += 1
                End While
            End If
            If _normalAppearance IsNot Nothing Then
                _normalAppearance.SaveObject(doc, pdfStream)
            End If


            If _rolloverStates IsNot Nothing Then


                Dim i As Integer = 0
                While (i < _rolloverStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    relObj.SaveObject(doc, pdfStream)
                    i += 1
                End While
            End If
            If _rolloverAppearance IsNot Nothing Then
                _rolloverAppearance.SaveObject(doc, pdfStream)
            End If


            If _downStates IsNot Nothing Then


                Dim i As Integer = 0
                While (i < _downStates.Count)

                    Dim relObj As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    relObj.SaveObject(doc, pdfStream)
                    i += 1
                End While
            End If
            If _downAppearance IsNot Nothing Then
                _downAppearance.SaveObject(doc, pdfStream)
            End If

            ' Runs after every child has been saved and before this object's own text is written.
            MyBase.SaveObject(doc, pdfStream)


            ' Builds the same dictionary text as pdf4net_symbol00003, with entries in the same
            ' order and the same state-line format.
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj{1}<<{1}", objectID, vbLf)


            ' Each state line pairs the pdf4net_symbol00002 text with the child's object number,
            ' for example "K 7 0 R" inside "/N << ... >>".
            If _normalStates IsNot Nothing Then
                sb.Append("/N <<" & vbLf)
                For i As Integer = 0 To _normalStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _normalStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If


            If _normalAppearance IsNot Nothing Then
                sb.AppendFormat("/N {0} 0 R{1}", DirectCast(_normalAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _rolloverStates IsNot Nothing Then
                sb.Append("/R <<" & vbLf)
                For i As Integer = 0 To _rolloverStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _rolloverStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If

            If _rolloverAppearance IsNot Nothing Then
                sb.AppendFormat("/R {0} 0 R{1}", DirectCast(_rolloverAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _downStates IsNot Nothing Then
                sb.Append("/D <<" & vbLf)
                For i As Integer = 0 To _downStates.Count - 1
                    Dim form As Global.pdf4net_symbol00004.pdf4net_symbol00007 = _downStates(i)
                    sb.AppendFormat("{0} {1} 0 R{2}", form.pdf4net_symbol00002(), DirectCast(form, PDFBaseObject).pdf4net_symbol00001(), vbLf)
                Next
                sb.Append(">>" & vbLf)
            End If


            If _downAppearance IsNot Nothing Then
                sb.AppendFormat("/D {0} 0 R{1}", DirectCast(_downAppearance, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            ' Ends the dictionary and the indirect object before the byte count is measured.
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The stream position is read before and after the write, so the recorded length
            ' covers exactly this object's bytes. For example, positions 1000 and 1085 record 85
            ' for this objectID.
            Dim oldOffset As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim newOffset As Long = pdfStream.Position

            ' Passes the object number and its written length to the document.
            doc.pdf4net_symbol00001(objectID, newOffset - oldOffset)
        End Sub

    End Class
#End Region

End Namespace

Namespace pdf4net_symbol00005

#Region " Appearance characteristics "

    ''' <summary>
    ''' Holds optional presentation values: rotation, two colours, three captions, three icon
    ''' objects and a text position. Each value is written only when it differs from its unset
    ''' marker, which is -1 for the integers, an empty string for the strings and Nothing for the
    ''' icons.
    ''' </summary>
    Friend Class AppearanceCharacteristics
        Inherits PDFImportedObject

        Private _normalIcon As Global.pdf4net_symbol00004.pdf4net_symbol00007
        Private _rolloverIcon As Global.pdf4net_symbol00004.pdf4net_symbol00007
        Private _alternateIcon As Global.pdf4net_symbol00004.pdf4net_symbol00007
        ''' <summary>
        ''' -1 marks rotation as unset; any other value, 0 included, is written as "/R value".
        ''' </summary>
        Private _rotation As Integer = -1
        ''' <summary>
        ''' The string fields start as empty strings, and an empty string means the entry is left
        ''' out. Their Length is read directly in pdf4net_symbol00002, so they are expected to be
        ''' non-null.
        ''' </summary>
        Private _borderColor As String = ""
        Private _backgroundColor As String = ""
        Private _normalCaption As String = ""
        Private _rolloverCaption As String = ""
        Private _alternateCaption As String = ""
        ''' <summary>
        ''' -1 marks text position as unset; 0 is a real value and is written as "/TP 0".
        ''' </summary>
        Private _textPosition As Integer = -1

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property Rotation() As Integer
            Get
                Return _rotation
            End Get
            Set(ByVal value As Integer)
                _rotation = value
            End Set
        End Property

        Public Property BorderColor() As String
            Get
                Return _borderColor
            End Get
            Set(ByVal value As String)
                _borderColor = value
            End Set
        End Property

        Public Property BackgroundColor() As String
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As String)
                _backgroundColor = value
            End Set
        End Property

        Public Property NormalCaption() As String
            Get
                Return _normalCaption
            End Get
            Set(ByVal value As String)
                _normalCaption = value
            End Set
        End Property

        Public Property RolloverCaption() As String
            Get
                Return _rolloverCaption
            End Get
            Set(ByVal value As String)
                _rolloverCaption = value
            End Set
        End Property

        Public Property AlternateCaption() As String
            Get
                Return _alternateCaption
            End Get
            Set(ByVal value As String)
                _alternateCaption = value
            End Set
        End Property

        Public Property NormalIcon() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _normalIcon
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _normalIcon = value
            End Set
        End Property

        Public Property RolloverIcon() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _rolloverIcon
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _rolloverIcon = value
            End Set
        End Property

        Public Property AlternateIcon() As Global.pdf4net_symbol00004.pdf4net_symbol00007
            Get
                Return _alternateIcon
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
                _alternateIcon = value
            End Set
        End Property
        Public Property TextPosition() As Integer
            Get
                Return _textPosition
            End Get
            Set(ByVal value As Integer)
                _textPosition = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True only when every field still holds its unset marker, meaning there is
        ''' nothing to write. For example, setting Rotation to 90 alone, or giving any icon a value,
        ''' makes it return False.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00002() As Boolean
            If _rotation = -1 AndAlso _borderColor.Length = 0 AndAlso _backgroundColor.Length = 0 AndAlso _
            _normalCaption.Length = 0 AndAlso _rolloverCaption.Length = 0 AndAlso _alternateCaption.Length = 0 AndAlso _normalIcon Is Nothing AndAlso _
            _rolloverIcon Is Nothing AndAlso _alternateIcon Is Nothing Then
                Return _textPosition = -1
            End If
            Return False
        End Function

        ''' <summary>
        ''' Forwards counter by reference through the normal, rollover and alternate icons in that
        ''' order, then to the base class.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00001(ByRef counter As Integer)

            If _normalIcon IsNot Nothing Then
                _normalIcon.pdf4net_symbol00001(counter)
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.pdf4net_symbol00001(counter)
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.pdf4net_symbol00001(counter)
            End If

            MyBase.pdf4net_symbol00001(counter)

        End Sub

        ''' <summary>
        ''' Writes the three icons first, then the base class, then this dictionary, in the same
        ''' pattern as AppearanceDictionary.pdf4net_symbol00003.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As IO.Stream, ByRef counter As Integer)
            ' The early exit happens only when the object was already saved to this same stream,
            ' so a repeated write to one stream is skipped.
            If isObjectSaved AndAlso lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If


            If _normalIcon IsNot Nothing Then
                ' Each icon is given this object's document only while it is written, then reset
                ' to Nothing.
                _normalIcon.pdf4net_symbol00006(document)
                _normalIcon.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_normalIcon, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.pdf4net_symbol00006(document)
                _rolloverIcon.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_rolloverIcon, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.pdf4net_symbol00006(document)
                _alternateIcon.pdf4net_symbol00003(outputStream, counter)
                DirectCast(_alternateIcon, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
            End If


            MyBase.pdf4net_symbol00003(outputStream, counter)

            Dim sb As New StringBuilder
            Dim encoded As String = ""


            ' Opens the indirect object, for example "5 0 obj" then "<<", each followed by a line
            ' feed.
            sb.AppendFormat("{0} 0 obj{1}<<{1}", objectID, vbLf)

            ' Rotation is formatted as a plain integer, for example "/R 90".
            If _rotation <> -1 Then
                sb.AppendFormat("/R {0}{1}", _rotation, vbLf)
            End If

            ' Colours are inserted exactly as stored, without quoting or conversion.
            If _borderColor <> "" Then
                sb.AppendFormat("/BC {0}{1}", _borderColor, vbLf)
            End If

            If _backgroundColor <> "" Then
                sb.AppendFormat("/BG {0}{1}", _backgroundColor, vbLf)
            End If

            ' Each non-empty caption is converted to bytes with Encoding.ASCII, which turns any
            ' non-ASCII character into '?'. The bytes are passed to dwd with the document's
            ' SecurityManager, this object's number and 0, and the returned text is written as is.
            If _normalCaption <> "" Then
                ' CInt throws OverflowException if objectID does not fit in an Integer.
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_normalCaption))
                sb.AppendFormat("/CA {0}{1}", encoded, vbLf)
            End If

            If _rolloverCaption <> "" Then
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_rolloverCaption))
                sb.AppendFormat("/RC {0}{1}", encoded, vbLf)
            End If

            If _alternateCaption <> "" Then
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_alternateCaption))
                sb.AppendFormat("/AC {0}{1}", encoded, vbLf)
            End If

            ' Icons are written as indirect references using each icon's own object number, for
            ' example "/I 14 0 R".
            If _normalIcon IsNot Nothing Then
                sb.AppendFormat("/I {0} 0 R{1}", DirectCast(_normalIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _rolloverIcon IsNot Nothing Then
                sb.AppendFormat("/RI {0} 0 R{1}", DirectCast(_rolloverIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _alternateIcon IsNot Nothing Then
                sb.AppendFormat("/IX {0} 0 R{1}", DirectCast(_alternateIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            ' Text position is formatted as a plain integer, for example "/TP 1".
            If _textPosition <> -1 Then
                sb.AppendFormat("/TP {0}{1}", _textPosition, vbLf)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' The whole dictionary goes to the stream in one call once all entries are appended.
            writeStringToStream(outputStream, sb.ToString)
        End Sub

        ''' <summary>
        ''' Forwards the stream to each non-null icon and then to the base class.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As IO.Stream)


            If _normalIcon IsNot Nothing Then
                _normalIcon.pdf4net_symbol00004(outputStream)
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.pdf4net_symbol00004(outputStream)
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.pdf4net_symbol00004(outputStream)
            End If

            MyBase.pdf4net_symbol00004(outputStream)

        End Sub

        ''' <summary>
        ''' Counts icons not yet handled in this session. Each icon for which dua returns False adds
        ''' one plus its own nested count, and the base call's return value is discarded. For
        ''' example, only a normal icon with a nested count of 0 gives 1.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            MyBase.pdf4net_symbol00005(sessionId)
            Dim nObjs As Integer = 0


            If _normalIcon IsNot Nothing Then
                If Not _normalIcon.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _normalIcon.pdf4net_symbol00005(sessionId)
                End If
            End If

            If _rolloverIcon IsNot Nothing Then
                If Not _rolloverIcon.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _rolloverIcon.pdf4net_symbol00005(sessionId)
                End If
            End If

            If _alternateIcon IsNot Nothing Then
                If Not _alternateIcon.dua(sessionId) Then
                    nObjs += 1
                    nObjs += _alternateIcon.pdf4net_symbol00005(sessionId)
                End If
            End If


            ' Set only after all three icons have been examined.
            isObjectCounted = True
            Return nObjs
        End Function


        ''' <summary>
        ''' The base class is called first and the icons afterwards, the opposite order to
        ''' AssignObjectID below.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

            MyBase.AssignObjectToFirstPage(firstPageID)


            If _normalIcon IsNot Nothing Then
                _normalIcon.AssignObjectToFirstPage(firstPageID)
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.AssignObjectToFirstPage(firstPageID)
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' pdfObjectID passes by reference through the normal, rollover and alternate icons before
        ''' reaching the base class, so the icons are numbered before this object.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)


            If _normalIcon IsNot Nothing Then
                _normalIcon.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Document-aware save: icons, then the base class, then the dictionary text, followed by
        ''' reporting the written byte length to doc.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
            ' Returns without writing anything when this object is already recorded as saved under
            ' the value doc.pdf4net_symbol00001() returns.
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Return
            End If


            If _normalIcon IsNot Nothing Then
                _normalIcon.SaveObject(doc, pdfStream)
            End If

            If _rolloverIcon IsNot Nothing Then
                _rolloverIcon.SaveObject(doc, pdfStream)
            End If

            If _alternateIcon IsNot Nothing Then
                _alternateIcon.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)


            Dim sb As New StringBuilder
            Dim encoded As String = ""

            ' The entry order and formatting match pdf4net_symbol00003; only the source of the
            ' security manager and the write call differ.
            sb.AppendFormat("{0} 0 obj{1}<<{1}", objectID, vbLf)

            If _rotation <> -1 Then
                sb.AppendFormat("/R {0}{1}", _rotation, vbLf)
            End If

            If _borderColor <> "" Then
                sb.AppendFormat("/BC {0}{1}", _borderColor, vbLf)
            End If

            If _backgroundColor <> "" Then
                sb.AppendFormat("/BG {0}{1}", _backgroundColor, vbLf)
            End If

            ' The SecurityManager here comes from the doc parameter, not from the inherited
            ' document field used in pdf4net_symbol00003.
            If _normalCaption <> "" Then
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_normalCaption))
                sb.AppendFormat("/CA {0}{1}", encoded, vbLf)
            End If

            If _rolloverCaption <> "" Then
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_rolloverCaption))
                sb.AppendFormat("/RC {0}{1}", encoded, vbLf)
            End If

            If _alternateCaption <> "" Then
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, _
                    CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_alternateCaption))
                sb.AppendFormat("/AC {0}{1}", encoded, vbLf)
            End If

            If _normalIcon IsNot Nothing Then
                sb.AppendFormat("/I {0} 0 R{1}", DirectCast(_normalIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _rolloverIcon IsNot Nothing Then
                sb.AppendFormat("/RI {0} 0 R{1}", DirectCast(_rolloverIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _alternateIcon IsNot Nothing Then
                sb.AppendFormat("/IX {0} 0 R{1}", DirectCast(_alternateIcon, PDFBaseObject).pdf4net_symbol00001(), vbLf)
            End If

            If _textPosition <> -1 Then
                sb.AppendFormat("/TP {0}{1}", _textPosition, vbLf)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The difference between the two stream positions is this object's byte length. For
            ' example, positions 2048 and 2120 give 72.
            Dim oldOffset As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim newOffset As Long = pdfStream.Position
            ' Reports the object number and its written length to the document, in the same way as
            ' AppearanceDictionary.SaveObject.
            doc.pdf4net_symbol00001(objectID, _
                  newOffset - oldOffset)

        End Sub

    End Class


#End Region

End Namespace
