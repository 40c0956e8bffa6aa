' Builds and writes PDF dictionaries for media playback settings. The first class is a settings
' dictionary with optional /V, /C, /F, /D, /A and /RC entries. Two classes write
' /MediaScreenParams and /MediaPlayParams dictionaries that point at child objects, and one writes
' a /MediaPlayers dictionary with three arrays of player references. The last class overrides its
' members with no-ops. Every traversal recurses into the child fields, and children go through
' AssignObjectID first and are written before the dictionary that refers to them; the stream path
' lends the owning document to each child, and SaveObject reports each object's written byte
' length to the PDFDocument.
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00004
    ''' <summary>
    ''' Settings dictionary with no /Type entry. A key is written only when its field differs from
    ''' its unset value, so a new instance writes just "&lt;&lt;" and "&gt;&gt;".
    ''' </summary>
    Friend Class pdf4net_symbol00010
        Inherits PDFImportedObject
        ''' <summary>
        ''' Optional child object, exposed as Duration and referenced by /D. When set, it is also
        ''' written, counted, numbered and saved together with this object by every method below.
        ''' </summary>
        Private _D As Global.pdf4net_symbol000011.pdf4net_symbol000011
        ''' <summary>
        ''' -1 marks unset. Any other value, including 0, is written as /V, and setting the property
        ''' back to -1 removes the entry again.
        ''' </summary>
        Private _V As Integer = -1
        ''' <summary>
        ''' Written verbatim after /C, so it must already be valid PDF token text. VB string
        ''' comparison treats Nothing as equal to "", so both leave the key out.
        ''' </summary>
        Private _C As String = ""
        ''' <summary>
        ''' Same sentinel rule as _V: -1 leaves /F out and any other value is written as a plain
        ''' integer.
        ''' </summary>
        Private _F As Integer = -1
        ''' <summary>
        ''' Same rule as _C: the text is copied as-is after /A, and "" or Nothing leaves the key
        ''' out.
        ''' </summary>
        Private _A As String = ""
        ''' <summary>
        ''' Single with -1 as unset. The comparison is exact, so only the value -1 itself suppresses
        ''' /RC; other values print with three decimals, e.g. 2.5 becomes "/RC 2.500".
        ''' </summary>
        Private _RC As Single = -1

        Property Volume() As Integer
            Get
                Return _V
            End Get
            Set(ByVal Value As Integer)
                _V = Value
            End Set
        End Property

        Property ShowControls() As String
            Get
                Return _C
            End Get
            Set(ByVal Value As String)
                _C = Value
            End Set
        End Property

        Property Fit() As Integer
            Get
                Return _F
            End Get
            Set(ByVal Value As Integer)
                _F = Value
            End Set
        End Property

        ''' <summary>
        ''' Assigning a child here brings it into every traversal below. Assigning Nothing removes
        ''' both the /D reference and the recursion.
        ''' </summary>
        Property Duration() As Global.pdf4net_symbol000011.pdf4net_symbol000011
            Get
                Return _D
            End Get
            Set(ByVal Value As Global.pdf4net_symbol000011.pdf4net_symbol000011)
                _D = Value
            End Set
        End Property

        Property AutoPlay() As String
            Get
                Return _A
            End Get
            Set(ByVal Value As String)
                _A = Value
            End Set
        End Property

        Property RepeatCount() As Single
            Get
                Return _RC
            End Get
            Set(ByVal Value As Single)
                _RC = Value
            End Set
        End Property

        ''' <summary>
        ''' Stream write path. It returns at once only when this object was already saved to this
        ''' very stream; for a different stream it writes again. It writes the /D child first, then
        ''' calls the base, then emits its own dictionary.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectIndex As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If
            If _D IsNot Nothing Then
                ' The child receives this object's document for the length of its own write and is
                ' handed Nothing straight afterwards, so it holds the document only during the
                ' call.
                _D.pdf4net_symbol00006(MyBase.document)
                _D.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_D, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            MyBase.pdf4net_symbol00003(outputStream, objectIndex)
            Dim sb As New StringBuilder()
            ' objectID supplies the number in the header, and the generation is always 0 here;
            ' objectID 17 gives "17 0 obj" followed by "<<" on its own line.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, MyBase.objectID)
            If _V <> -1 Then
                sb.AppendFormat("/V {0}" & vbLf, _V)
            End If
            ' Unlike /V and /F, this check is on text, so a caller who wants /C omitted must leave
            ' the property empty rather than set a sentinel.
            If _C <> "" Then
                sb.AppendFormat("/C {0}" & vbLf, _C)
            End If
            If _F <> -1 Then
                sb.AppendFormat("/F {0}" & vbLf, _F)
            End If
            If _D IsNot Nothing Then
                ' Indirect reference to the child: the value from its pdf4net_symbol00001 followed
                ' by " 0 R", e.g. "/D 18 0 R". This only matches the child's own header if the
                ' child was numbered before this text is built.
                sb.AppendFormat("/D {0} 0 R" & vbLf, CType(_D, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _A <> "" Then
                sb.AppendFormat("/A {0}" & vbLf, _A)
            End If
            If _RC <> -1 Then
                ' InvariantCulture keeps the decimal separator a '.' whatever the thread culture
                ' is. A comma-decimal culture would otherwise produce "2,500", which a PDF reader
                ' would not read as one number.
                sb.AppendFormat(CultureInfo.InvariantCulture, "/RC {0:0.000}" & vbLf, _RC)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            MyBase.writeStringToStream(outputStream, sb.ToString())
        End Sub
        ''' <summary>
        ''' Passes the same stream to the /D child before the base call. The method has no work of
        ''' its own beyond that.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As Stream)
            If _D IsNot Nothing Then
                _D.pdf4net_symbol00004(outputStream)
            End If
            MyBase.pdf4net_symbol00004(outputStream)
        End Sub

        ''' <summary>
        ''' Returns the number of reachable children newly counted in this session. Each child for
        ''' which dua(sessionId) is False adds 1 plus whatever its own count returns. For example,
        ''' an unflagged /D child whose count is 0 gives 1, while a child for which dua returns True
        ''' adds nothing and is not descended into.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            MyBase.pdf4net_symbol00005(sessionId)
            Dim count As Integer = 0
            If _D IsNot Nothing Then
                If Not _D.dua(sessionId) Then
                    count += 1
                    count += _D.pdf4net_symbol00005(sessionId)
                End If
            End If
            ' The object is marked counted only after its children were visited. The returned
            ' total covers the children only and never includes this object itself.
            MyBase.isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' Calls the base first and then the child, so this object and its /D child both receive
        ''' the same page id.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If _D IsNot Nothing Then
                _D.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' The child is handled before this object. pdfObjectID is passed ByRef down the chain, so
        ''' whatever the child's call leaves in it is what the base call here receives.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If _D IsNot Nothing Then
                _D.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
        ''' <summary>
        ''' Document save path. It returns early when IsSaved reports this object done for the value
        ''' doc.pdf4net_symbol00001() gives; otherwise it saves the child, then the base, then
        ''' writes its own dictionary.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Exit Sub
            End If
            If _D IsNot Nothing Then
                _D.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder
            ' Builds the same dictionary text as the stream path above. A key changed in one path
            ' must be changed in the other, or the two outputs will differ.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, MyBase.objectID)
            If _V <> -1 Then
                sb.AppendFormat("/V {0}" & vbLf, _V)
            End If
            If _C <> "" Then
                sb.AppendFormat("/C {0}" & vbLf, _C)
            End If
            If _F <> -1 Then
                sb.AppendFormat("/F {0}" & vbLf, _F)
            End If
            If _D IsNot Nothing Then
                sb.AppendFormat("/D {0} 0 R" & vbLf, CType(_D, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _A <> "" Then
                sb.AppendFormat("/A {0}" & vbLf, _A)
            End If
            ' Same invariant-culture formatting as the stream path, so both paths print an equal
            ' /RC value identically.
            If _RC <> -1 Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/RC {0:0.000}" & vbLf, _RC)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' The positions taken around WriteObjectToStream measure what it wrote, and that
            ' length is reported to doc with the object number. For example, start 1000 and end
            ' 1085 report 85 bytes; pdfStream must support Position.
            Dim start As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.pdf4net_symbol00001(MyBase.objectID, [end] - start)
        End Sub
    End Class
End Namespace
Namespace pdf4net_symbol000051
    ''' <summary>
    ''' /MediaScreenParams dictionary with two optional child references, /MH and /BE, of the same
    ''' type. With neither set, it writes only the /Type entry.
    ''' </summary>
    Friend Class pdf4net_symbol000051
        Inherits PDFImportedObject
        ''' <summary>
        ''' Both children follow one rule: every traversal handles _MH before _BE, and a child left
        ''' as Nothing is skipped in the dictionary and in every traversal.
        ''' </summary>
        Private _MH, _BE As Global.pdf4net_symbol00010.pdf4net_symbol00009

        Property MustHonor() As Global.pdf4net_symbol00010.pdf4net_symbol00009
            Get
                Return _MH
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00010.pdf4net_symbol00009)
                _MH = Value
            End Set
        End Property

        Property BestEffort() As Global.pdf4net_symbol00010.pdf4net_symbol00009
            Get
                Return _BE
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00010.pdf4net_symbol00009)
                _BE = Value
            End Set
        End Property
        ''' <summary>
        ''' Same write order as the settings class, but with two children. _MH and then _BE are
        ''' written to the stream, each with the document lent only for its call, before this
        ''' dictionary.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectIndex As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If
            If _MH IsNot Nothing Then
                _MH.pdf4net_symbol00006(MyBase.document)
                _MH.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_MH, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            If _BE IsNot Nothing Then
                _BE.pdf4net_symbol00006(MyBase.document)
                _BE.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_BE, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            MyBase.pdf4net_symbol00003(outputStream, objectIndex)
            Dim sb As New StringBuilder()
            ' The /Type entry is written in every case, right after the "<<" line and before any
            ' reference.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaScreenParams" & vbLf, MyBase.objectID)
            If _MH IsNot Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, CType(_MH, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _BE IsNot Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, CType(_BE, PDFBaseObject).pdf4net_symbol00001())
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            MyBase.writeStringToStream(outputStream, sb.ToString())
        End Sub
        ''' <summary>
        ''' Visits _MH, then _BE, then the base, always with the same stream.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As Stream)
            If _MH IsNot Nothing Then
                _MH.pdf4net_symbol00004(outputStream)
            End If
            If _BE IsNot Nothing Then
                _BE.pdf4net_symbol00004(outputStream)
            End If
            MyBase.pdf4net_symbol00004(outputStream)
        End Sub

        ''' <summary>
        ''' Sums over both children. For example, _MH unflagged returning 2 and _BE unflagged
        ''' returning 0 give (1+2)+(1+0) = 4.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            MyBase.pdf4net_symbol00005(sessionId)
            Dim count As Integer = 0
            If _MH IsNot Nothing Then
                If Not _MH.dua(sessionId) Then
                    count += 1
                    count += _MH.pdf4net_symbol00005(sessionId)
                End If
            End If
            If _BE IsNot Nothing Then
                If Not _BE.dua(sessionId) Then
                    count += 1
                    count += _BE.pdf4net_symbol00005(sessionId)
                End If
            End If
            ' Set after both children have been visited, matching the order used in the settings
            ' class.
            MyBase.isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' The base receives the page id first, then _MH, then _BE.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If _MH IsNot Nothing Then
                _MH.AssignObjectToFirstPage(firstPageID)
            End If
            If _BE IsNot Nothing Then
                _BE.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' The shared counter flows through _MH, then _BE, then the base call, in that order.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If _MH IsNot Nothing Then
                _MH.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _BE IsNot Nothing Then
                _BE.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
        ''' <summary>
        ''' Saves _MH and _BE before this object, the same order as the stream path, so their
        ''' dictionaries precede this one in pdfStream.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Exit Sub
            End If
            If _MH IsNot Nothing Then
                _MH.SaveObject(doc, pdfStream)
            End If
            If _BE IsNot Nothing Then
                _BE.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaScreenParams" & vbLf, MyBase.objectID)
            If _MH IsNot Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, CType(_MH, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _BE IsNot Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, CType(_BE, PDFBaseObject).pdf4net_symbol00001())
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' The same length measurement as in the settings class: the byte count between the two
            ' positions is reported to doc for this object number.
            Dim start As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.pdf4net_symbol00001(MyBase.objectID, [end] - start)
        End Sub
    End Class
End Namespace
Namespace pdf4net_symbol000011
    ''' <summary>
    ''' /MediaPlayParams dictionary. /PL points at a /MediaPlayers object of the class below, and
    ''' /MH and /BE point at settings objects of the first class, so a full tree is reached through
    ''' this one object.
    ''' </summary>
    Friend Class pdf4net_symbol000041
        Inherits PDFImportedObject
        ''' <summary>
        ''' The /MediaPlayers object is handled first in every traversal, ahead of both settings
        ''' children.
        ''' </summary>
        Private _PL As Global.pdf4net_symbol00010.pdf4net_symbol000031
        ''' <summary>
        ''' Both are settings objects of the first class, so each one's own /D child is reached
        ''' recursively through it.
        ''' </summary>
        Private _MH, _BE As Global.pdf4net_symbol00004.pdf4net_symbol00010

        Property Players() As Global.pdf4net_symbol00010.pdf4net_symbol000031
            Get
                Return _PL
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00010.pdf4net_symbol000031)
                _PL = Value
            End Set
        End Property

        Property MustHonor() As Global.pdf4net_symbol00004.pdf4net_symbol00010
            Get
                Return _MH
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00004.pdf4net_symbol00010)
                _MH = Value
            End Set
        End Property

        Property BestEffort() As Global.pdf4net_symbol00004.pdf4net_symbol00010
            Get
                Return _BE
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00004.pdf4net_symbol00010)
                _BE = Value
            End Set
        End Property
        ''' <summary>
        ''' Writes _PL, _MH and _BE in that order, each with the document lent for its call only,
        ''' before the base call and this dictionary.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectIndex As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If
            If _PL IsNot Nothing Then
                _PL.pdf4net_symbol00006(MyBase.document)
                _PL.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_PL, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            If _MH IsNot Nothing Then
                _MH.pdf4net_symbol00006(MyBase.document)
                _MH.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_MH, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            If _BE IsNot Nothing Then
                _BE.pdf4net_symbol00006(MyBase.document)
                _BE.pdf4net_symbol00003(outputStream, objectIndex)
                CType(_BE, PDFImportedObject).pdf4net_symbol00006(Nothing)
            End If
            MyBase.pdf4net_symbol00003(outputStream, objectIndex)
            Dim sb As New StringBuilder()
            ' /Type /MediaPlayParams is always emitted; the three references that follow appear
            ' only for children that are set.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaPlayParams" & vbLf, MyBase.objectID)
            If _PL IsNot Nothing Then
                sb.AppendFormat("/PL {0} 0 R" & vbLf, CType(_PL, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _MH IsNot Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, CType(_MH, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _BE IsNot Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, CType(_BE, PDFBaseObject).pdf4net_symbol00001())
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            MyBase.writeStringToStream(outputStream, sb.ToString())
        End Sub
        ''' <summary>
        ''' Visits the three children in the same order as the write path, then the base.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As Stream)
            If _PL IsNot Nothing Then
                _PL.pdf4net_symbol00004(outputStream)
            End If
            If _MH IsNot Nothing Then
                _MH.pdf4net_symbol00004(outputStream)
            End If
            If _BE IsNot Nothing Then
                _BE.pdf4net_symbol00004(outputStream)
            End If
            MyBase.pdf4net_symbol00004(outputStream)
        End Sub

        ''' <summary>
        ''' AndAlso means dua is never called on an unset child. The sum rule is the same as in the
        ''' other classes; for example, only _PL set, unflagged and returning 3, gives 4.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            MyBase.pdf4net_symbol00005(sessionId)
            Dim count As Integer = 0
            If _PL IsNot Nothing AndAlso Not _PL.dua(sessionId) Then
                count += 1
                count += _PL.pdf4net_symbol00005(sessionId)
            End If
            If _MH IsNot Nothing AndAlso Not _MH.dua(sessionId) Then
                count += 1
                count += _MH.pdf4net_symbol00005(sessionId)
            End If
            If _BE IsNot Nothing AndAlso Not _BE.dua(sessionId) Then
                count += 1
                count += _BE.pdf4net_symbol00005(sessionId)
            End If
            MyBase.isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' The base is called first, then _PL, _MH and _BE each receive the same page id.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If _PL IsNot Nothing Then
                _PL.AssignObjectToFirstPage(firstPageID)
            End If
            If _MH IsNot Nothing Then
                _MH.AssignObjectToFirstPage(firstPageID)
            End If
            If _BE IsNot Nothing Then
                _BE.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' The counter passes through _PL, _MH and _BE before this object's base call sees it.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If _PL IsNot Nothing Then
                _PL.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _MH IsNot Nothing Then
                _MH.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _BE IsNot Nothing Then
                _BE.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
        ''' <summary>
        ''' Saves the three children in traversal order before the base and this dictionary, then
        ''' records the written length as the other classes do.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Exit Sub
            End If
            If _PL IsNot Nothing Then
                _PL.SaveObject(doc, pdfStream)
            End If
            If _MH IsNot Nothing Then
                _MH.SaveObject(doc, pdfStream)
            End If
            If _BE IsNot Nothing Then
                _BE.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaPlayParams" & vbLf, MyBase.objectID)
            If _PL IsNot Nothing Then
                sb.AppendFormat("/PL {0} 0 R" & vbLf, CType(_PL, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _MH IsNot Nothing Then
                sb.AppendFormat("/MH {0} 0 R" & vbLf, CType(_MH, PDFBaseObject).pdf4net_symbol00001())
            End If
            If _BE IsNot Nothing Then
                sb.AppendFormat("/BE {0} 0 R" & vbLf, CType(_BE, PDFBaseObject).pdf4net_symbol00001())
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' Same start and end measurement. A stream that cannot report Position fails here,
            ' after the children are already saved.
            Dim start As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.pdf4net_symbol00001(MyBase.objectID, [end] - start)
        End Sub
    End Class
End Namespace
Namespace pdf4net_symbol00010
    ''' <summary>
    ''' /MediaPlayers dictionary holding three optional lists of player objects. They are written as
    ''' /MU, /A and /NU arrays of indirect references.
    ''' </summary>
    Friend Class pdf4net_symbol000031
        Inherits PDFImportedObject
        ''' <summary>
        ''' These are untyped ArrayLists, but each item must be a
        ''' pdf4net_symbol00001.pdf4net_symbol00006, because the traversals cast every item to it
        ''' with CType, which raises InvalidCastException otherwise.
        ''' </summary>
        Private _MU, _A, _NU As Collections.ArrayList

        ''' <summary>
        ''' The setter stores the caller's list reference, so changes the caller makes to that list
        ''' later show up in the next traversal.
        ''' </summary>
        Property MustUsePlayers() As Collections.ArrayList
            Get
                Return _MU
            End Get
            Set(ByVal Value As Collections.ArrayList)
                _MU = Value
            End Set
        End Property
        Property AvailablePlayers() As Collections.ArrayList
            Get
                Return _A
            End Get
            Set(ByVal Value As Collections.ArrayList)
                _A = Value
            End Set
        End Property
        Property NotUsedPlayers() As Collections.ArrayList
            Get
                Return _NU
            End Get
            Set(ByVal Value As Collections.ArrayList)
                _NU = Value
            End Set
        End Property
        ''' <summary>
        ''' Writes every item of _MU, then of _A, then of _NU to the stream, lending the document to
        ''' each for its call only. The arrays built below then refer to these objects.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectIndex As Integer)
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is outputStream Then
                Exit Sub
            End If
            If _MU IsNot Nothing Then
                Dim i As Integer = 0
                ' Count is read again on each pass, so the loop follows the list's size at every
                ' step.
                Do While i < _MU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00006(MyBase.document)
                    mp.pdf4net_symbol00003(outputStream, objectIndex)
                    CType(mp, PDFImportedObject).pdf4net_symbol00006(Nothing)
                    i += 1
                Loop
            End If
            If _A IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _A.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00006(MyBase.document)
                    mp.pdf4net_symbol00003(outputStream, objectIndex)
                    CType(mp, PDFImportedObject).pdf4net_symbol00006(Nothing)
                    i += 1
                Loop
            End If
            If _NU IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _NU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00006(MyBase.document)
                    mp.pdf4net_symbol00003(outputStream, objectIndex)
                    CType(mp, PDFImportedObject).pdf4net_symbol00006(Nothing)
                    i += 1
                Loop
            End If
            MyBase.pdf4net_symbol00003(outputStream, objectIndex)
            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaPlayers" & vbLf, MyBase.objectID)
            ' Only a non-empty list produces a key. For example, two items numbered 12 and 13 give
            ' "/MU [12 0 R 13 0 R ]", with a space after each reference before the bracket; a null
            ' or empty list writes nothing.
            If _MU IsNot Nothing AndAlso _MU.Count > 0 Then
                sb.Append("/MU [")
                For idx As Integer = 0 To _MU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            If _A IsNot Nothing AndAlso _A.Count > 0 Then
                sb.Append("/A [")
                For idx As Integer = 0 To _A.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            If _NU IsNot Nothing AndAlso _NU.Count > 0 Then
                sb.Append("/NU [")
                For idx As Integer = 0 To _NU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            MyBase.writeStringToStream(outputStream, sb.ToString())
        End Sub
        ''' <summary>
        ''' Walks each list in the same order as the write path and passes the stream to every item,
        ''' then calls the base.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As Stream)
            If _MU IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _MU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00004(outputStream)
                    i += 1
                Loop
            End If
            If _A IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _A.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00004(outputStream)
                    i += 1
                Loop
            End If
            If _NU IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _NU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.pdf4net_symbol00004(outputStream)
                    i += 1
                Loop
            End If
            MyBase.pdf4net_symbol00004(outputStream)
        End Sub

        ''' <summary>
        ''' Counts across all three lists in order; each unflagged item adds 1 plus its own count.
        ''' For example, _MU with two unflagged items returning 0 and an empty _A give 2.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            MyBase.pdf4net_symbol00005(sessionId)
            Dim count As Integer = 0
            If _MU IsNot Nothing Then
                For i As Integer = 0 To _MU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    If Not mp.dua(sessionId) Then
                        count += 1
                        count += mp.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            If _A IsNot Nothing Then
                For i As Integer = 0 To _A.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    If Not mp.dua(sessionId) Then
                        count += 1
                        count += mp.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            If _NU IsNot Nothing Then
                For i As Integer = 0 To _NU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    If Not mp.dua(sessionId) Then
                        count += 1
                        count += mp.pdf4net_symbol00005(sessionId)
                    End If
                Next
            End If
            ' Set only after all three lists have been walked, whatever their sizes.
            MyBase.isObjectCounted = True
            Return count
        End Function

        ''' <summary>
        ''' The base is called first, then every item of _MU, _A and _NU receives the page id.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If _MU IsNot Nothing Then
                For idx As Integer = 0 To _MU.Count - 1
                    ' TryCast yields Nothing for an item of another type, so the call that follows
                    ' raises NullReferenceException, not the InvalidCastException the other
                    ' traversals raise.
                    TryCast(_MU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006).AssignObjectToFirstPage(firstPageID)
                Next
            End If
            If _A IsNot Nothing Then
                For idx As Integer = 0 To _A.Count - 1
                    TryCast(_A.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006).AssignObjectToFirstPage(firstPageID)
                Next
            End If
            If _NU IsNot Nothing Then
                For idx As Integer = 0 To _NU.Count - 1
                    TryCast(_NU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006).AssignObjectToFirstPage(firstPageID)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Items receive the shared counter in list order, _MU then _A then _NU, before this
        ''' object's base call.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If _MU IsNot Nothing Then
                For i As Integer = 0 To _MU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If
            If _A IsNot Nothing Then
                For i As Integer = 0 To _A.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If
            If _NU IsNot Nothing Then
                For i As Integer = 0 To _NU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Next
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
        ''' <summary>
        ''' Saves every list item before the base call and this dictionary. It returns early under
        ''' the same IsSaved check as the other classes.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.pdf4net_symbol00001()) Then
                Exit Sub
            End If
            If _MU IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _MU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.SaveObject(doc, pdfStream)
                    i += 1
                Loop
            End If
            If _A IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _A.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.SaveObject(doc, pdfStream)
                    i += 1
                Loop
            End If
            If _NU IsNot Nothing Then
                Dim i As Integer = 0
                Do While i < _NU.Count
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(i), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    mp.SaveObject(doc, pdfStream)
                    i += 1
                Loop
            End If
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaPlayers" & vbLf, MyBase.objectID)
            ' Same array text as the stream path, so both paths produce the same references for
            ' the same lists.
            If _MU IsNot Nothing AndAlso _MU.Count > 0 Then
                sb.Append("/MU [")
                For idx As Integer = 0 To _MU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_MU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            If _A IsNot Nothing AndAlso _A.Count > 0 Then
                sb.Append("/A [")
                For idx As Integer = 0 To _A.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_A.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            If _NU IsNot Nothing AndAlso _NU.Count > 0 Then
                sb.Append("/NU [")
                For idx As Integer = 0 To _NU.Count - 1
                    Dim mp As Global.pdf4net_symbol00001.pdf4net_symbol00006 = CType(_NU.Item(idx), Global.pdf4net_symbol00001.pdf4net_symbol00006)
                    sb.AppendFormat("{0} 0 R ", CType(mp, PDFBaseObject).pdf4net_symbol00001())
                Next
                sb.Append("]" & vbLf)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' The byte length written for this dictionary is reported to doc under its object
            ' number, as in the other classes.
            Dim start As Long = pdfStream.Position
            MyBase.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.pdf4net_symbol00001(MyBase.objectID, [end] - start)
        End Sub
    End Class
End Namespace

Namespace pdf4net_symbol000031
    ''' <summary>
    ''' Overrides the stream write, the stream pass and the count with empty bodies. An instance
    ''' therefore adds nothing on those paths, and everything else comes from PDFImportedObject.
    ''' </summary>
    Friend Class pdf4net_symbol00002
        Inherits PDFImportedObject
        Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As Stream, ByRef objectIndex As Integer)
        End Sub
        Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As Stream)
        End Sub

        ''' <summary>
        ''' Zero means no children were counted. Unlike the other classes, it neither calls the base
        ''' nor sets isObjectCounted.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
            Return 0
        End Function
    End Class
End Namespace
