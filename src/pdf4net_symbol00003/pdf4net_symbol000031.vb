' Writes a PDF optional content membership dictionary (/Type /OCMD). Its /OCGs array references
' the z groups held in Groups, and its /P entry carries VisibilityPolicy. There are two write
' paths: pdf4net_symbol00003, driven by a stream and a ByRef object counter, and SaveObject,
' driven by a PDFDocument. Both write each referenced group before this dictionary. AssignObjectID
' has to run before either path, because the /OCGs entries print each group's object number; it
' numbers the groups before the base numbers this object.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00003
Friend Class pdf4net_symbol000031
  Inherits PDFImportedObject

  ''' <summary>
  ''' Elements are used as z groups. Nothing means no /OCGs key and no forwarding to groups in any
  ''' pass.
  ''' </summary>
  Private groupList As ArrayList

  ''' <summary>
  ''' Appended after /P verbatim, with no escaping, so it must already be valid PDF syntax such as
  ''' /AnyOn. The empty default drops the /P key.
  ''' </summary>
  Private policyText As String = ""

  Public Property VisibilityPolicy() As String
    Get
      Return Me.policyText
    End Get
    Set(ByVal value As String)
      Me.policyText = value
    End Set
  End Property

  Public Property Groups() As ArrayList
    Get
      Return Me.groupList
    End Get
    Set(ByVal value As ArrayList)
      Me.groupList = value
    End Set
  End Property

  Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef objectCount As Integer)
    'is it saved
    If (Me.isObjectSaved AndAlso (Me.lastSaveObjectStream Is pdfStream)) Then Return

    ' Groups are written first. Each gets SourceDocument set to this object's document just for
    ' its own write call, and reset to Nothing right after.
    If Not (Me.groupList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.groupList.Count())
        group = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        group.SourceDocument = Me.document
        group.pdf4net_symbol00003(pdfStream, objectCount)
        group.SourceDocument = Nothing
        i = (i + 1)
      Loop
    End If

    ' The base runs only after every group has been handled, so the groups come before this
    ' dictionary in the stream.
    MyBase.pdf4net_symbol00003(pdfStream, objectCount)

    Dim sb As StringBuilder = New StringBuilder

    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /OCMD" & ControlChars.Lf, Me.objectID)

    'p
    If (Me.policyText <> "") Then sb.AppendFormat("/P {0}" & ControlChars.Lf, Me.policyText)

    'ocgs
    If Not (Me.groupList Is Nothing) AndAlso (Me.groupList.Count > 0) Then
      ' Example: groups whose object numbers are 5 and 7 produce "/OCGs [5 0 R 7 0 R ]", with a
      ' space before the closing bracket.
      sb.Append("/OCGs [")
      For i As Int32 = 0 To Me.groupList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).ObjectNumber)
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

    writeStringToStream(pdfStream, sb.ToString())
  End Sub

  Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
    ' Uses the same early return as the write path, keyed on the xref flags and stream identity.
    ' Groups are visited before the base.
    If (Me.isXrefSaved AndAlso (Me.lastSaveXrefStream Is pdfStream)) Then Return

    If Not (Me.groupList Is Nothing) Then
      For i As Int32 = 0 To Me.groupList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        group.pdf4net_symbol00004(pdfStream)
      Next
    End If

    MyBase.pdf4net_symbol00004(pdfStream)
  End Sub

  ''' <summary>
  ''' Here the base runs first and the groups follow, which is the reverse of AssignObjectID.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
    MyBase.AssignObjectToFirstPage(firstPageID)

    If Not (Me.groupList Is Nothing) Then
      For i As Int32 = 0 To Me.groupList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectToFirstPage(firstPageID)
      Next
    End If

  End Sub

  ''' <summary>
  ''' Groups draw their numbers from the shared ByRef counter before the base call numbers this
  ''' dictionary.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    If Not (Me.groupList Is Nothing) Then
      For i As Int32 = 0 To Me.groupList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      Next
    End If

    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub


  ''' <summary>
  ''' Returns at once when IsSaved reports the current save session, so a second call in the same
  ''' session writes nothing.
  ''' </summary>
  Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
    If MyBase.IsSaved(doc.GetSaveSessionID()) Then Return
    ' Each group's SaveObject runs ahead of the base call and the dictionary text, matching the
    ' order of the stream path.
    If Not (Me.groupList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.groupList.Count())
        group = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        group.SaveObject(doc, pdfStream)
        i = (i + 1)
      Loop
    End If

    MyBase.SaveObject(doc, pdfStream)


    Dim sb As StringBuilder = New StringBuilder

    ' Same dictionary text as the stream path. The two builders must be changed together, or the
    ' two outputs will differ.
    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & "/Type /OCMD" & ControlChars.Lf, Me.objectID)

    'p
    If (Me.policyText <> "") Then sb.AppendFormat("/P {0}" & ControlChars.Lf, Me.policyText)

    'ocgs
    If Not (Me.groupList Is Nothing) AndAlso (Me.groupList.Count > 0) Then
      sb.Append("/OCGs [")
      For i As Int32 = 0 To Me.groupList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.groupList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).ObjectNumber)
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

    ' The positions bracket WriteObjectToStream so that the exact byte length of this object can
    ' be passed with objectID to doc.UpdateCrossRefList.
    Dim startPosition As Int64 = pdfStream.Position
    WriteObjectToStream(pdfStream, sb)
    Dim endPosition As Int64 = pdfStream.Position

    doc.UpdateCrossRefList(Me.objectID, (endPosition - startPosition))
  End Sub


End Class
End Namespace
