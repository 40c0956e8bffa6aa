' Writes a PDF transparency group dictionary (/Type /Group with optional /S, /CS, /I and /K
' entries) for an imported object, along with an optional colour-space object that it refers to.
' Every pass handles the colour-space object before the group itself: ID assignment, first-page
' assignment, cross-reference output and both save paths. This ordering means the child's object
' number already exists when the group writes its reference to it. One save path is keyed on the
' target stream and a running object counter. The other is keyed on the document's save session
' and also records the written length in the cross-reference list.
Namespace pdf4net_symbol00003
Friend Class pdf4net_symbol000041
  Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

#Region "Class Variables"

  ''' <summary>
  ''' Optional colour-space object; when set, it is saved alongside the group and referenced by
  ''' number from /CS.
  ''' </summary>
  Private mainObject As Global.pdf4net_symbol000031.pdf4net_symbol00010

  ''' <summary>
  ''' These values are written verbatim after their keys, so they must already be PDF tokens such as
  ''' "/Transparency" or "true"; an empty string omits the entry.
  ''' </summary>
  Private groupType As String = ""
  Private colorSpaceName As String = ""
  Private intent As String = ""
  Private knockoutValue As String = ""

#End Region

#Region "Constructors"

  Public Sub New()
    MyBase.New()
  End Sub

#End Region

#Region "Properties"

  Public Property SubType() As String
    Get
      Return groupType
    End Get
    Set(ByVal value As String)
      groupType = value
    End Set
  End Property

  Public Property ColorSpaceObject() As Global.pdf4net_symbol000031.pdf4net_symbol00010
    Get
      Return mainObject
    End Get
    Set(ByVal value As Global.pdf4net_symbol000031.pdf4net_symbol00010)
      mainObject = value
    End Set
  End Property

  Public Property ColorSpace() As String
    Get
      Return colorSpaceName
    End Get
    Set(ByVal value As String)
      colorSpaceName = value
    End Set
  End Property

  Public Property Isolated() As String
    Get
      Return intent
    End Get
    Set(ByVal value As String)
      intent = value
    End Set
  End Property

  Public Property Knockout() As String
    Get
      Return knockoutValue
    End Get
    Set(ByVal value As String)
      knockoutValue = value
    End Set
  End Property

#End Region

#Region "Save"

  ''' <summary>
  ''' Saves the group object to the stream
  ''' </summary>
  ''' <remarks></remarks>
  Friend Overrides Sub pdf4net_symbol00003(ByVal stream As IO.Stream, ByRef nextObjectID As Integer)
    ' Skips a repeat save into the same stream; passing a different stream causes the group to be
    ' written again.
    If isObjectSaved AndAlso lastSaveObjectStream Is stream Then
      Exit Sub
    End If

    If IsNothing(mainObject) = False Then
      ' The colour-space object holds this group's document only while it is being saved, and is
      ' detached again afterwards.
      mainObject.SourceDocument = Me.document
      mainObject.pdf4net_symbol00003(stream, nextObjectID)
      mainObject.SourceDocument = Nothing
    End If

    MyBase.pdf4net_symbol00003(stream, nextObjectID)

    ' With objectID 12, SubType "/Transparency" and ColorSpace "/DeviceRGB", the text built is "12
    ' 0 obj", "<<", "/Type /Group", "/S /Transparency", "/CS /DeviceRGB", ">>", "endobj", each
    ' ended by a line feed.
    Dim sb As New System.Text.StringBuilder
    ' group object header
    sb.AppendFormat("{0} 0 obj{1}<<{1}/Type /Group{1}", Me.objectID, ControlChars.Lf)

    If groupType <> "" Then
      sb.AppendFormat("/S {0}{1}", groupType, ControlChars.Lf)
    End If

    ' The name and the indirect reference are tested independently, so each one that is set
    ' produces its own /CS entry.
    If colorSpaceName <> "" Then
      sb.AppendFormat("/CS {0}{1}", colorSpaceName, ControlChars.Lf)
    End If

    If IsNothing(mainObject) = False Then
      ' Written as an indirect reference "N 0 R", using the number the colour-space object
      ' received during ID assignment.
      sb.AppendFormat("/CS {0} 0 R{1}", mainObject.ObjectNumber, ControlChars.Lf)
    End If

    If intent <> "" Then
      sb.AppendFormat("/I {0}{1}", intent, ControlChars.Lf)
    End If

    If knockout <> "" Then
      sb.AppendFormat("/K {0}{1}", knockout, ControlChars.Lf)
    End If

    sb.AppendFormat(">>{0}endobj{0}", ControlChars.Lf)
    Me.writeStringToStream(stream, sb.ToString())
  End Sub


  ''' <summary>
  ''' Saves the xref information to the file
  ''' </summary>
  ''' <param name="stream">Stream to save the xref information</param>
  ''' <remarks></remarks>
  Friend Overrides Sub pdf4net_symbol00004(ByVal stream As IO.Stream)
    ' Uses the same per-stream guard as the object save; the colour-space entry is written before
    ' this object's own entry.
    If isXrefSaved AndAlso lastSaveXrefStream Is stream Then
      Exit Sub
    End If

    If IsNothing(mainObject) = False Then
      mainObject.pdf4net_symbol00004(stream)
    End If
    MyBase.pdf4net_symbol00004(stream)
  End Sub

#End Region

#Region "PDFBaseObject Overrides"

  ''' <summary>
  ''' Passes the first-page assignment down to the colour-space object after the base class has
  ''' handled the group.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
    MyBase.AssignObjectToFirstPage(firstPageID)
    If IsNothing(mainObject) = False Then
      mainObject.AssignObjectToFirstPage(firstPageID)
    End If
  End Sub


  ''' <summary>
  ''' The colour-space object is numbered before the group, and pdfObjectID is shared by reference
  ''' between the two calls.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    If IsNothing(mainObject) = False Then
      mainObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End If
    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub

  ''' <summary>
  ''' Saves the group object
  ''' </summary>
  ''' <param name="doc">Document in which this object is saved</param>
  ''' <param name="pdfStream">Stream to save the object</param>
  ''' <remarks></remarks>
  Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As IO.Stream)
    ' Returns early if this object was already written in the current save session, so a shared
    ' group is emitted only once per session.
    If Me.IsSaved(doc.GetSaveSessionID()) Then Return

    If IsNothing(mainObject) = False Then
      mainObject.SaveObject(doc, pdfStream)
    End If

    ' save parent object 
    MyBase.SaveObject(doc, pdfStream)

    Dim sb As New System.Text.StringBuilder
    ' group object header
    sb.AppendFormat("{0} 0 obj{1}<<{1}/Type /Group{1}", Me.objectID, ControlChars.Lf)

    If groupType <> "" Then
      sb.AppendFormat("/S {0}{1}", groupType, ControlChars.Lf)
    End If

    If colorSpaceName <> "" Then
      sb.AppendFormat("/CS {0}{1}", colorSpaceName, ControlChars.Lf)
    End If

    If IsNothing(mainObject) = False Then
      sb.AppendFormat("/CS {0} 0 R{1}", mainObject.ObjectNumber, ControlChars.Lf)
    End If

    If intent <> "" Then
      sb.AppendFormat("/I {0}{1}", intent, ControlChars.Lf)
    End If

    If knockout <> "" Then
      sb.AppendFormat("/K {0}{1}", knockout, ControlChars.Lf)
    End If

    sb.AppendFormat(">>{0}endobj{0}", ControlChars.Lf)

    ' The number of bytes written is measured from the stream positions and passed with the object
    ' ID to the document's cross-reference list.
    Dim startPos As Long = pdfStream.Position
    Me.WriteObjectToStream(pdfStream, sb)
    Dim endPos As Long = pdfStream.Position

    doc.UpdateCrossRefList(Me.objectID, endPos - startPos)

  End Sub

#End Region

End Class

End Namespace
