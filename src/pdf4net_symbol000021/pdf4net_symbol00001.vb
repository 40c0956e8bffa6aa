' Serializes an imported /Type /CMap stream object together with the two objects it may reference,
' a CIDSystemInfo object and a base CMap. Both write paths, pdf4net_symbol00003 and SaveObject,
' first write the referenced children and then this object's dictionary and raw stream bytes, so
' the N 0 R references are formed after each child has been written. Every other override walks
' the same two children for counting, first-page assignment and object-ID assignment. The stream
' bytes in EXTName are transformed through the document's security manager at write time, leaving
' the stored array unchanged.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.Text

Namespace pdf4net_symbol000021
Friend Class pdf4net_symbol00001
    Inherits PDFImportedObject

    ''' <summary>
    ''' Raw stream content; Nothing means no /Length line and no bytes between stream and endstream.
    ''' </summary>
    Private _extName() As Byte
    Private _filter As String = ""
    Private _cMapName As String = ""
    Private _cidSystemInfo As pdf4net_symbol00009
    ''' <summary>
    ''' -1 leaves /WMode out; the three string fields likewise leave out their entries when empty.
    ''' </summary>
    Private _wMode As Integer = -1
    Private _useCMapName As String = ""
    Private _useCMap As Global.pdf4net_symbol00008.pdf4net_symbol000061

    Public Property EXTName() As Byte()
        Get
            Return _extName
        End Get
        Set(ByVal Value() As Byte)
            _extName = Value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return _filter
        End Get
        Set(ByVal Value As String)
            _filter = Value
        End Set
    End Property

    Public Property CMapName() As String
        Get
            Return _cMapName
        End Get
        Set(ByVal Value As String)
            _cMapName = Value
        End Set
    End Property

    Public Property CIDSystemInfo() As pdf4net_symbol00009
        Get
            Return _cidSystemInfo
        End Get
        Set(ByVal Value As pdf4net_symbol00009)
            _cidSystemInfo = Value
        End Set
    End Property

    Public Property WMode() As Integer
        Get
            Return _wMode
        End Get
        Set(ByVal Value As Integer)
            _wMode = Value
        End Set
    End Property

    Public Property UseCMapName() As String
        Get
            Return _useCMapName
        End Get
        Set(ByVal Value As String)
            _useCMapName = Value
        End Set
    End Property

    Public Property UseCMap() As Global.pdf4net_symbol00008.pdf4net_symbol000061
        Get
            Return _useCMap
        End Get
        Set(ByVal Value As Global.pdf4net_symbol00008.pdf4net_symbol000061)
            _useCMap = Value
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As IO.Stream, _
         ByRef counter As Integer)

        If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Exit Sub

        ' Each child is given this object's document only for the length of its own write and is
        ' then detached by passing Nothing. The ByRef counter runs through both children and on to
        ' MyBase, so all the writes share one running value.
        If Not _cidSystemInfo Is Nothing Then
            _cidSystemInfo.pdf4net_symbol00006(Me.document)
            _cidSystemInfo.pdf4net_symbol00003(pdfStream, counter)
            _cidSystemInfo.pdf4net_symbol00006(Nothing)
        End If

        If _useCMap Is Nothing = False Then
            _useCMap.pdf4net_symbol00006(Me.document)
            _useCMap.pdf4net_symbol00003(pdfStream, counter)
            _useCMap.pdf4net_symbol00006(Nothing)
        End If


        MyBase.pdf4net_symbol00003(pdfStream, counter)

        ' The transform works on a local copy so _extName keeps the untransformed bytes, and a
        ' later write transforms the original again rather than the previous result. The transform
        ' is keyed by this object's ID and 0.
        Dim localExtName() As Byte = _extName
        If localExtName Is Nothing = False Then
            localExtName = _
                Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001( _
                    Me.document.SecurityManager, Me.objectID, 0, _
                    localExtName)
        End If

        Dim sb As New System.Text.StringBuilder()
        ' special object 1.5
        '<</Type /CMap /CMapName ? /CIDSystemInfo ? /WMode ? /UseCMap ? >>
        '<</Type /CMap /UseCMap ? >>
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                "/Type /CMap" & ControlChars.Lf _
                , objectID)
        If _cMapName <> "" Then
            sb.AppendFormat("/CMapName {0}" & ControlChars.Lf, _cMapName)
        End If

        If _cidSystemInfo Is Nothing = False Then
            ' The reference reads the child's pdf4net_symbol00001 value after that child was
            ' written above.
            sb.AppendFormat("/CIDSystemInfo {0} 0 R" & ControlChars.Lf, _cidSystemInfo.pdf4net_symbol00001())
        End If


        If _wMode <> -1 Then
            sb.AppendFormat("/WMode {0}" & ControlChars.Lf, _wMode)
        End If

        If _useCMapName <> "" Then
            sb.AppendFormat("/UseCMap {0}" & ControlChars.Lf, _useCMapName)
        End If

        If _useCMap Is Nothing = False Then
            sb.AppendFormat("/UseCMap {0} 0 R" & ControlChars.Lf, _useCMap.pdf4net_symbol00001())
        End If

        If _filter <> "" Then
            sb.AppendFormat("/Filter {0}" & ControlChars.Lf, _filter)
        End If

        If localExtName Is Nothing = False Then
            ' /Length counts the bytes after the transform, which are exactly the bytes written
            ' below, so the two agree even if the transform changes the size.
            sb.AppendFormat("/Length {0}" & ControlChars.Lf, localExtName.Length)
        End If

        sb.Append(">>" & ControlChars.Lf & "stream" & ControlChars.Lf)

        Me.writeStringToStream(pdfStream, sb.ToString)

        If localExtName Is Nothing = False Then
            pdfStream.Write(localExtName, 0, localExtName.Length)
        End If

        ' The line feed before endstream puts the closing keyword on its own line after the data.
        Me.writeStringToStream(pdfStream, ControlChars.Lf & _
                               "endstream" & _
                               ControlChars.Lf & "endobj" & ControlChars.Lf)

    End Sub

    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As IO.Stream)
        If _cidSystemInfo Is Nothing = False Then
            _cidSystemInfo.pdf4net_symbol00004(pdfStream)
        End If

        If _useCMap Is Nothing = False Then
            _useCMap.pdf4net_symbol00004(pdfStream)
        End If

        MyBase.pdf4net_symbol00004(pdfStream)
    End Sub

    ''' <summary>
    ''' Sums over the children: each child whose dua(foGuid) is False adds 1 plus its own result,
    ''' and a child for which dua holds adds nothing. Example: a CIDSystemInfo child returning 0 and
    ''' a base CMap returning 2 give 1 + 0 + 1 + 2 = 4. isObjectCounted is set after the sum.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal foGuid As Guid) As Integer
        MyBase.pdf4net_symbol00005(foGuid)

        Dim count As Integer = 0

        If _cidSystemInfo Is Nothing = False AndAlso _cidSystemInfo.dua(foGuid) = False Then
            count += 1
            count += _cidSystemInfo.pdf4net_symbol00005(foGuid)
        End If

        If _useCMap Is Nothing = False AndAlso _useCMap.dua(foGuid) = False Then
            count += 1
            count += _useCMap.pdf4net_symbol00005(foGuid)
        End If

        Me.isObjectCounted = True

        Return count
    End Function

    ''' <summary>
    ''' Unlike AssignObjectID, MyBase goes first here, and then each present child receives the same
    ''' page ID.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If _cidSystemInfo Is Nothing = False Then
            _cidSystemInfo.AssignObjectToFirstPage(firstPageID)
        End If

        If _useCMap Is Nothing = False Then
            _useCMap.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    ''' <summary>
    ''' pdfObjectID is ByRef and passes through both children and then MyBase, so the order of these
    ''' calls fixes the order in which each of them sees and changes it.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, _
                                    ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If _cidSystemInfo Is Nothing = False Then
            _cidSystemInfo.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If _useCMap Is Nothing = False Then
            _useCMap.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, _
         ByVal pdfStream As System.IO.Stream)
        ' Guarded by the save session ID from doc.pdf4net_symbol00001(); the children are saved
        ' before MyBase and before this object's text.
        If IsSaved(doc.pdf4net_symbol00001()) Then Exit Sub

        If _cidSystemInfo Is Nothing = False Then
            _cidSystemInfo.SaveObject(doc, pdfStream)
        End If

        If _useCMap Is Nothing = False Then
            _useCMap.SaveObject(doc, pdfStream)
        End If

        MyBase.SaveObject(doc, pdfStream)

        Dim localExtName() As Byte = _extName
        If localExtName Is Nothing = False Then
            localExtName = _
                Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001( _
                    doc.SecurityManager, Me.objectID, 0, _
                    localExtName)
        End If

        Dim sb As New System.Text.StringBuilder()
        ' special object 1.5
        '<</Type /CMap /CMapName ? /CIDSystemInfo ? /WMode ? /UseCMap ? >>
        '<</Type /CMap /UseCMap ? >>
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                "/Type /CMap" & ControlChars.Lf _
                , Me.objectID)
        If _cMapName <> "" Then
            sb.AppendFormat("/CMapName {0}" & ControlChars.Lf, _cMapName)
        End If

        If _cidSystemInfo Is Nothing = False Then
            sb.AppendFormat("/CIDSystemInfo {0} 0 R" & ControlChars.Lf, _cidSystemInfo.pdf4net_symbol00001())
        End If


        If _wMode <> -1 Then
            sb.AppendFormat("/WMode {0}" & ControlChars.Lf, _wMode)
        End If

        If _useCMapName <> "" Then
            sb.AppendFormat("/UseCMap {0}" & ControlChars.Lf, _useCMapName)
        End If

        If _useCMap Is Nothing = False Then
            sb.AppendFormat("/UseCMap {0} 0 R" & ControlChars.Lf, _useCMap.pdf4net_symbol00001())
        End If

        If _filter <> "" Then
            sb.AppendFormat("/Filter {0}" & ControlChars.Lf, _filter)
        End If

        If localExtName Is Nothing = False Then
            sb.AppendFormat("/Length {0}" & ControlChars.Lf, localExtName.Length)
        End If

        sb.Append(">>" & ControlChars.Lf & "stream" & ControlChars.Lf)
        ' startPos is taken just before the header is written and endPos after endobj. The length
        ' passed to doc.pdf4net_symbol00001 therefore spans the dictionary, the transformed stream
        ' bytes and the closing lines.
        Dim startPos As Long = pdfStream.Position

        WriteObjectToStream(pdfStream, sb)

        If localExtName Is Nothing = False Then
            pdfStream.Write(localExtName, 0, localExtName.Length)
        End If
        WriteObjectToStream(pdfStream, ControlChars.Lf & _
                               "endstream" & _
                               ControlChars.Lf & "endobj" & ControlChars.Lf)

        Dim endPos As Long = pdfStream.Position

        doc.pdf4net_symbol00001(Me.objectID, endPos - startPos)

    End Sub
End Class
End Namespace
