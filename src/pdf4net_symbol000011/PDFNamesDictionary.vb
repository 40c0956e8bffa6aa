' Writes a PDF names dictionary with up to three entries: /Dests for imported named destinations,
' /JavaScript for the document's script collection, and /EmbeddedFiles for attachments. Each child
' collection is written before the dictionary, so the dictionary's references point at objects
' already written. Two save paths coexist: pdf4net_symbol00003 together with pdf4net_symbol00004
' uses a running object counter and a later cross-reference pass, while AssignObjectID numbers
' objects and SaveObject writes them and reports their lengths. pdf4net_symbol00001 computes how
' many objects a save will produce.
Option Strict On

Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile



Namespace pdf4net_symbol000011
Friend Class PDFNamesDictionary

  Inherits GARSALIX.Components.PDF4NET.PDFObject

  ''' <summary>
  ''' The JavaScript and attachment collections are created here and stay non-Nothing until Destroy.
  ''' Destinations stay Nothing until a caller assigns a list.
  ''' </summary>
  Public Sub New(ByVal document As GARSALIX.Components.PDF4NET.PDFDocument)
    doc = document
    _dests = Nothing
    javascriptCollection = New GARSALIX.Components.PDF4NET.PDFJavaScriptCollection(document)
    _attachments = New GARSALIX.Components.PDF4NET.PDFDocumentAttachmentCollection(document)
  End Sub

  Friend Property ParentDocument() As GARSALIX.Components.PDF4NET.PDFDocument
    Get
      Return doc
    End Get
    Set(ByVal Value As GARSALIX.Components.PDF4NET.PDFDocument)
      doc = Value
    End Set
  End Property
  Private doc As GARSALIX.Components.PDF4NET.PDFDocument

  ''' <summary>
  ''' Items must be pdf4net_symbol000031.ImportedDestination instances, because every writer casts
  ''' them to that type.
  ''' </summary>
  Public Property Dests() As System.Collections.ArrayList
    Get
      Return _dests
    End Get
    Set(ByVal Value As System.Collections.ArrayList)
      _dests = Value
    End Set
  End Property
  Private _dests As System.Collections.ArrayList

  Public ReadOnly Property Attachments() As GARSALIX.Components.PDF4NET.PDFDocumentAttachmentCollection
    Get
      Return _attachments
    End Get
  End Property
  Private _attachments As GARSALIX.Components.PDF4NET.PDFDocumentAttachmentCollection

  Public ReadOnly Property JavaScript() As GARSALIX.Components.PDF4NET.PDFJavaScriptCollection
    Get
      Return javascriptCollection
    End Get
  End Property
  Private javascriptCollection As GARSALIX.Components.PDF4NET.PDFJavaScriptCollection

  ''' <summary>
  ''' True only when there are no destinations (Nothing or empty), no scripts and no attachments.
  ''' Any one of them makes the dictionary worth writing.
  ''' </summary>
  Public ReadOnly Property IsEmpty() As Boolean
    Get
      If _dests Is Nothing OrElse _dests.Count = 0 Then
        If javascriptCollection.Count = 0 Then
          If _attachments.Count = 0 Then
            Return True
          End If
        End If
      End If
      Return False
    End Get
  End Property

  Friend Overrides Sub pdf4net_symbol00002(ByRef _objectNumber As Integer)
    Throw New NotImplementedException("PDFNamesDictionary - SetObjectNumber")
  End Sub

  ''' <summary>
  ''' Counter-based path. Each destination is written with its SourceDocument set only for that
  ''' call. The next counter value then goes to the names array object, its offset is recorded, and
  ''' "/Names [key ref ...]" is written. Keys come from dwd applied to the pdf4net_symbol00001 form
  ''' of the destination name, with line feeds removed so each key stays on one line.
  ''' </summary>
  Private Sub WriteDestinations(ByVal stream As System.IO.Stream, ByRef pdfObjCnt As Integer)
    If _dests Is Nothing OrElse _dests.Count = 0 Then
      Return
    End If

    Dim i As Integer
    Dim dest As Global.pdf4net_symbol000031.ImportedDestination
    For i = 0 To _dests.Count - 1
      dest = CType(_dests(i), Global.pdf4net_symbol000031.ImportedDestination)
      dest.SourceDocument = Me.doc
      dest.pdf4net_symbol00003(stream, pdfObjCnt)
      CType(dest, PDFImportedObject).SourceDocument = Nothing
    Next

    Dim resultBuilder As New StringBuilder()

    destinationsReference = pdfObjCnt
    pdfObjCnt += 1
    destinationsOffset = CInt(stream.Position)
    Dim destString As String = ""

    resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Names [", Me.destinationsReference)

    For i = 0 To _dests.Count - 1
      Dim result As Global.pdf4net_symbol000031.ImportedDestination = CType(_dests(i), Global.pdf4net_symbol000031.ImportedDestination)
      destString = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.doc.SecurityManager, destinationsReference, 0, _
        Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(result.DestinationName))
      destString = destString.Replace(vbLf, "")
      resultBuilder.AppendFormat("{0} {1} 0 R ", destString, DirectCast(result, PDFBaseObject).ObjectNumber)
      ' Breaks the array after i = 2, 4, 6 and so on, that is, after the 3rd, 5th and 7th pairs.
      If i Mod 2 = 0 AndAlso i <> 0 Then resultBuilder.Append(vbLf)
    Next
    resultBuilder.Append("]" & vbLf & ">>" & vbLf & "endobj" & vbLf)

    writeStringToStream(stream, resultBuilder.ToString())
  End Sub

  ''' <summary>
  ''' Numbered path. It relies on AssignObjectID having stored destinationsReference. Each
  ''' destination writes itself through SaveObject, then the names array object is written and its
  ''' byte length reported under destinationsReference.
  ''' </summary>
  Private Sub WriteDestinations( _
    ByVal doc As PDFDocument, ByVal stream As Stream)

    If _dests Is Nothing OrElse _dests.Count = 0 Then
      Return
    End If

    Dim i As Integer
    Dim dest As Global.pdf4net_symbol000031.ImportedDestination
    For i = 0 To _dests.Count - 1
      dest = CType( _
        _dests(i), Global.pdf4net_symbol000031.ImportedDestination)
      dest.SaveObject(doc, stream)
    Next

    Dim resultBuilder As New StringBuilder()

    Dim destString As String = ""

    resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Names [", destinationsReference)

    For i = 0 To _dests.Count - 1
      Dim result As Global.pdf4net_symbol000031.ImportedDestination = _
        CType(_dests(i), Global.pdf4net_symbol000031.ImportedDestination)
      destString = Global.pdf4net_symbol00001.pdf4net_symbol00009. _
          dwd(doc.SecurityManager, destinationsReference, 0, _
      Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(result. _
        DestinationName))

      destString = destString.Replace(vbLf, "")
      resultBuilder.AppendFormat("{0} {1} 0 R ", destString, DirectCast(result, PDFBaseObject).ObjectNumber)
      If i Mod 2 = 0 AndAlso i <> 0 Then resultBuilder.Append(vbLf)
    Next
    resultBuilder.Append("]" & vbLf & ">>" & vbLf & "endobj" & vbLf)

    Dim saveStartOffset As Long = stream.Position
    WriteObjectToStream(stream, resultBuilder)
    Dim saveEndOffset As Long = stream.Position
    doc.UpdateCrossRefList(destinationsReference, saveEndOffset - saveStartOffset)
  End Sub

  Private Sub WriteJavaScript(ByVal stream As Stream, ByRef pdfObjCnt As Integer)
    If javascriptCollection.Count > 0 Then
      javascriptCollection.WriteObject(stream, pdfObjCnt)
    End If
  End Sub

  Private Sub WriteAttachments(ByVal stream As Stream, ByRef pdfObjCnt As Integer)
    If _attachments.Count > 0 Then
      _attachments.pdf4net_symbol00001(stream, pdfObjCnt)
    End If
  End Sub


  ''' <summary>
  ''' Destinations, scripts and attachments are written before the dictionary so their object
  ''' numbers are known. Each /Dests, /JavaScript and /EmbeddedFiles entry is added only when its
  ''' collection has items, which matches the checks in the Write helpers.
  ''' </summary>
  Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef pdfObjCnt As Integer)
    If Not isObjectSaved OrElse Not lastSaveObjectStream Is stream Then

      WriteDestinations(stream, pdfObjCnt)
      WriteJavaScript(stream, pdfObjCnt)
      WriteAttachments(stream, pdfObjCnt)

      MyBase.pdf4net_symbol00003(stream, pdfObjCnt)

      Dim resultBuilder As New StringBuilder()

      resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)

      If Not _dests Is Nothing AndAlso _dests.Count > 0 Then
        resultBuilder.AppendFormat("/Dests {0} 0 R" & vbLf, destinationsReference)
      End If

      If javascriptCollection.Count > 0 Then
        resultBuilder.AppendFormat("/JavaScript {0} 0 R" & vbLf, javascriptCollection.ObjectNumber)
      End If

      If _attachments.Count > 0 Then
        resultBuilder.AppendFormat("/EmbeddedFiles {0} 0 R" & vbLf, DirectCast(_attachments, PDFBaseObject).ObjectNumber)
      End If

      resultBuilder.Append(">>" & vbLf & "endobj" & vbLf)

      writeStringToStream(stream, resultBuilder.ToString())
    End If
  End Sub

  ''' <summary>
  ''' Must mirror WriteDestinations: one entry per destination, then one for the names array, using
  ''' the offset captured there.
  ''' </summary>
  Private Sub WriteDestinationsXREF(ByVal stream As Stream)
    If _dests Is Nothing OrElse _dests.Count = 0 Then
      Return
    End If

    Dim i As Integer
    Dim obj As Global.pdf4net_symbol000031.ImportedDestination
    For i = 0 To _dests.Count - 1
      obj = CType(_dests(i), Global.pdf4net_symbol000031.ImportedDestination)
      obj.pdf4net_symbol00004(stream)
    Next
    ' write this object byte offset into the cross reference table 
    Dim objOffset As New StringBuilder(20)
    objOffset.AppendFormat("{0:0000000000} 00000 n " & vbLf, destinationsOffset)
    writeStringToStream(stream, objOffset.ToString())
  End Sub

  Private Sub WriteJavaScriptXREF(ByVal stream As Stream)
    If javascriptCollection.Count > 0 Then
      javascriptCollection.WriteObjectXRef(stream)
    End If
  End Sub

  Private Sub WriteAttachmentsXREF(ByVal stream As Stream)
    If _attachments.Count > 0 Then
      _attachments.pdf4net_symbol00001(stream)
    End If
  End Sub

  ''' <summary>
  ''' Entries are appended in the order pdf4net_symbol00003 wrote the objects: destinations,
  ''' scripts, attachments, and then the dictionary itself.
  ''' </summary>
  Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
    WriteDestinationsXREF(stream)
    WriteJavaScriptXREF(stream)
    WriteAttachmentsXREF(stream)
    MyBase.pdf4net_symbol00004(stream)
  End Sub

  ''' <summary>
  ''' Example: 3 destinations, 2 scripts and no attachments give 3 + 1 + 2 * 2 + 1 = 9.
  ''' </summary>
  Friend Overrides Function pdf4net_symbol00001(ByVal saveSessionID As Guid) As Integer
    Dim objectsCount As Integer = 0

    If _dests IsNot Nothing AndAlso _dests.Count > 0 Then
      objectsCount += _dests.Count
      objectsCount += 1
    End If

    If javascriptCollection.Count > 0 Then
      ' Assumption: The PDFNamesDictionary object will be saved as an indirect object;
      ' each children of the collection will be saved in write mode

      ' Add: 1 object for PDFNamesDictionary
      '      2 objects for each element in javascriptCollection (1 object for the javascript block 
      '      + 1 object stream for all of the javascripts' names)
      objectsCount += 2 * javascriptCollection.Count
      objectsCount += 1
    End If

    If _attachments.Count > 0 Then
      ' Assumption: The PDFNamesDictionary object will be saved as an indirect object;
      ' each children of the collection will be saved in write mode

      ' Add: 1 object for PDFNamesDictionary
      '      2 objects for each element in attachments (1 object for the attachment file
      '      + 1 object stream for all of the attachments' names)
      objectsCount += 2 * _attachments.Count
      objectsCount += 1
    End If

    isObjectCounted = True

    Return objectsCount
  End Function

  ''' <summary>
  ''' Detaches scripts and attachments from the document, clears every child collection and drops
  ''' the references. Afterwards, members that touch javascriptCollection or _attachments fail, so
  ''' the instance must not be used again.
  ''' </summary>
  Friend Sub Destroy()

    If Not _dests Is Nothing Then
      _dests.Clear()
      _dests = Nothing
    End If

    Dim i As Integer
    For i = 0 To javascriptCollection.Count - 1
      javascriptCollection(i).ParentDocument = Nothing
    Next
    javascriptCollection.Clear()
    javascriptCollection = Nothing

    For i = 0 To _attachments.Count - 1
      _attachments(i).pdf4net_symbol00001(CType(Nothing, PDFDocument))
    Next
    _attachments.Clear()
    _attachments = Nothing

  End Sub

  ''' <summary>
  ''' Both values are set by the counter-based WriteDestinations; WriteDestinationsXREF reads back
  ''' destinationsOffset. AssignObjectID also sets destinationsReference for the numbered path.
  ''' </summary>
  Private destinationsOffset As Integer
  Private destinationsReference As Integer

#Region " PDFBaseObject overrides "

  ''' <summary>
  ''' Numbers the destinations first, gives the names array the next value, then numbers the script
  ''' and attachment collections, and finally the dictionary itself. Example: if numbering the
  ''' destinations leaves pdfObjectID at 20, the array becomes object 20 and numbering continues
  ''' from 21.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectID( _
    ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

    If Not _dests Is Nothing AndAlso _dests.Count > 0 Then
      Dim i As Integer
      Dim obj As Global.pdf4net_symbol000031.ImportedDestination
      For i = 0 To _dests.Count - 1
        obj = CType(_dests(i), Global.pdf4net_symbol000031.ImportedDestination)
        obj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      Next
      destinationsReference = CInt(pdfObjectID)

      pdfObjectID += 1

    End If

    If javascriptCollection.Count > 0 Then
      javascriptCollection.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End If

    If _attachments.Count > 0 Then
      _attachments.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End If

    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub

  ''' <summary>
  ''' Writes the children in the same order AssignObjectID numbered them, then the dictionary, and
  ''' reports the dictionary's byte length under its own object number.
  ''' </summary>
  Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
    If Not IsSaved(doc.GetSaveSessionID()) Then
      If Not _dests Is Nothing AndAlso _dests.Count > 0 Then
        WriteDestinations(doc, pdfStream)
      End If

      If javascriptCollection.Count > 0 Then
        javascriptCollection.SaveObject(doc, pdfStream)
      End If

      If _attachments.Count > 0 Then
        _attachments.SaveObject(doc, pdfStream)
      End If

      MyBase.SaveObject(doc, pdfStream)

      Dim resultBuilder As New StringBuilder()

      resultBuilder.AppendFormat( _
        "{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)

      If _dests IsNot Nothing AndAlso _dests.Count > 0 Then
        resultBuilder.AppendFormat( _
          "/Dests {0} 0 R" & vbLf, destinationsReference)
      End If

      If javascriptCollection.Count > 0 Then
        resultBuilder.AppendFormat( _
              "/JavaScript {0} 0 R" & vbLf, javascriptCollection.ObjectNumber)
      End If

      If _attachments.Count > 0 Then
        resultBuilder.AppendFormat( _
          "/EmbeddedFiles {0} 0 R" & vbLf, DirectCast(_attachments, PDFBaseObject).ObjectNumber)
      End If

      resultBuilder.Append(">>" & vbLf & "endobj" & vbLf)

      Dim saveStartOffset As Long = pdfStream.Position
      WriteObjectToStream(pdfStream, resultBuilder)
      Dim saveEndOffset As Long = pdfStream.Position

      doc.UpdateCrossRefList(Me.objectID, saveEndOffset - saveStartOffset)
    End If
  End Sub

#End Region

End Class
End Namespace
