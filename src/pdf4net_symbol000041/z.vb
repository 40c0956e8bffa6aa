' Writes a PDF optional content group dictionary (/Type /OCG) with an encoded /Name and an
' indirect /Usage reference to its usage object. Like the membership dictionary, it has a
' stream-and-counter path and a PDFDocument SaveObject path. Both write the usage object first,
' then call the base, then emit this dictionary. AssignObjectID numbers the usage object ahead of
' this group, and /Usage prints that number.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol000041
Friend Class z
  Inherits PDFImportedObject

  ''' <summary>
  ''' An empty name leaves /Name out of the dictionary altogether.
  ''' </summary>
  Private groupNameText As String = ""

  ''' <summary>
  ''' Optional. When it is Nothing, there is no /Usage key and nothing is forwarded to it in any
  ''' pass.
  ''' </summary>
  Private usageObject As Global.pdf4net_symbol00002.pdf4net_symbol00008

  Public Property Name() As String
    Get
      Return Me.groupNameText
    End Get
    Set(ByVal value As String)
      Me.groupNameText = value
    End Set
  End Property

  Public Property Usage() As Global.pdf4net_symbol00002.pdf4net_symbol00008
    Get
      Return Me.usageObject
    End Get
    Set(ByVal value As Global.pdf4net_symbol00002.pdf4net_symbol00008)
      Me.usageObject = value
    End Set
  End Property


  Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef objectCount As Integer)
    'is it saved
    If (Me.isObjectSaved AndAlso (Me.lastSaveObjectStream Is pdfStream)) Then Return

    ' The usage object sees this group's document through SourceDocument only while its own write
    ' call runs.
    If Not (Me.usageObject Is Nothing) Then
      Me.usageObject.SourceDocument = Me.document
      Me.usageObject.pdf4net_symbol00003(pdfStream, objectCount)
      Me.usageObject.SourceDocument = Nothing
    End If

    MyBase.pdf4net_symbol00003(pdfStream, objectCount)

    Dim sb As StringBuilder = New StringBuilder

    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /OCG" & ControlChars.Lf, Me.objectID)

    'name
    If (Me.groupNameText <> "") Then
      ' The name goes through pdf4net_symbol00001 and then dwd, together with the security
      ' manager, this group's objectID and 0. On this path the manager is read from Me.document,
      ' so the document must be reachable whenever Name is non-empty.
      Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.groupNameText))

      sb.AppendFormat("/Name {0}" & ControlChars.Lf, encodedName)
    End If

    'usage
    If Not (Me.usageObject Is Nothing) Then sb.AppendFormat("/Usage {0} 0 R" & ControlChars.Lf, DirectCast(Me.usageObject, PDFBaseObject).ObjectNumber)


    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
    MyBase.writeStringToStream(pdfStream, sb.ToString())
  End Sub


  Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
    If (Me.isXrefSaved AndAlso (Me.lastSaveXrefStream Is pdfStream)) Then Return

    ' The usage object is visited before the base, matching the write order.
    If Not (Me.usageObject Is Nothing) Then Me.usageObject.pdf4net_symbol00004(pdfStream)

    MyBase.pdf4net_symbol00004(pdfStream)
  End Sub


  Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
    MyBase.AssignObjectToFirstPage(firstPageID)

    ' The base goes first, then the usage object, which is the reverse of AssignObjectID.
    If Not (Me.usageObject Is Nothing) Then Me.usageObject.AssignObjectToFirstPage(firstPageID)
  End Sub


  Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    ' The usage object takes its number from the shared counter before this group's own base
    ' numbering.
    If Not (Me.usageObject Is Nothing) Then Me.usageObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub


  Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
    ' A group reachable from several parents is skipped here once IsSaved reports the current
    ' session.
    If MyBase.IsSaved(doc.GetSaveSessionID()) Then Return

    If Not (Me.usageObject Is Nothing) Then Me.usageObject.SaveObject(doc, pdfStream)

    MyBase.SaveObject(doc, pdfStream)


    Dim sb As StringBuilder = New StringBuilder

    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /OCG" & ControlChars.Lf, Me.objectID)

    'name
    If (Me.groupNameText <> "") Then
      ' Same encoding as the stream path, but the security manager comes from the doc argument
      ' instead of Me.document.
      Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.groupNameText))

      sb.AppendFormat("/Name {0}" & ControlChars.Lf, encodedName)
    End If

    'usage
    If Not (Me.usageObject Is Nothing) Then sb.AppendFormat("/Usage {0} 0 R" & ControlChars.Lf, DirectCast(Me.usageObject, PDFBaseObject).ObjectNumber)


    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

    ' The measured byte length of the written object is recorded against objectID through
    ' doc.UpdateCrossRefList.
    Dim startPosition As Int64 = pdfStream.Position
    WriteObjectToStream(pdfStream, sb)
    Dim endPosition As Int64 = pdfStream.Position

    doc.UpdateCrossRefList(Me.objectID, (endPosition - startPosition))
  End Sub

End Class
End Namespace
