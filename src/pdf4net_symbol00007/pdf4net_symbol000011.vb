' Writes a PDF soft-mask dictionary (/Type /Mask with optional /S, /BC, /TR and /G entries) for an
' imported object. It also handles two optional child objects: a transfer function referenced from
' /TR and a group object referenced from /G. Every pass handles the children before the mask
' itself: counting, ID assignment, first-page assignment, cross-reference output and both save
' paths. This ordering means child object numbers already exist when the mask writes its
' references. One save path is keyed on the target stream and a running object counter. The other
' is keyed on the document save session and also logs the written length for cross-references.
Namespace pdf4net_symbol00007
Friend Class pdf4net_symbol000011
  Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

#Region "Class Variables"

  ''' <summary>
  ''' The string fields are written verbatim after their keys and omitted when empty, so their
  ''' values must be ready PDF tokens, e.g. "/Luminosity" for /S or "[0 0 0]" for /BC.
  ''' </summary>
  Private maskType As String = ""
  Private transparencyType As String = ""
  Private color As String = ""
  ''' <summary>
  ''' Optional function object that is saved with the mask and referenced by number from /TR.
  ''' </summary>
  Private maskObject As GARSALIX.Components.PDF4NET.Functions.PDFFunction
  ''' <summary>
  ''' Optional group object that is saved with the mask and referenced by number from /G.
  ''' </summary>
  Private form As Global.pdf4net_symbol00004.pdf4net_symbol00007

#End Region


#Region "Properties"

  Public Property SubType() As String
    Get
      Return maskType
    End Get
    Set(ByVal value As String)
      maskType = value
    End Set
  End Property

  Public Property TransferFunctionName() As String
    Get
      Return transparencyType
    End Get
    Set(ByVal value As String)
      transparencyType = value
    End Set
  End Property


  Public Property TransferFunction() As GARSALIX.Components.PDF4NET.Functions.PDFFunction
    Get
      Return maskObject
    End Get
    Set(ByVal value As GARSALIX.Components.PDF4NET.Functions.PDFFunction)
      maskObject = value
    End Set
  End Property

  Public Property BackdropColor() As String
    Get
      Return color
    End Get
    Set(ByVal value As String)
      color = value
    End Set
  End Property

  Public Property Group() As Global.pdf4net_symbol00004.pdf4net_symbol00007
    Get
      Return form
    End Get
    Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00007)
      form = value
    End Set
  End Property

#End Region

#Region "Save"

  ''' <summary>
  ''' Saves the mask object to the stream
  ''' </summary>
  ''' <remarks></remarks>
  Friend Overrides Sub pdf4net_symbol00003(ByVal stream As IO.Stream, ByRef objectCount As Integer)
    ' Skips a repeat save into the same stream; saving into another stream writes the mask again.
    If isObjectSaved AndAlso lastSaveObjectStream Is stream Then
      Exit Sub
    End If

    If IsNothing(maskObject) = False Then
      ' The function is given this mask's document only while it is being saved and is reset with
      ' Nothing afterwards; the group object is handled the same way through SourceDocument.
      maskObject.pdf4net_symbol00001(Me.document)
      maskObject.pdf4net_symbol00003(stream, objectCount)
      maskObject.pdf4net_symbol00001(CType(Nothing, GARSALIX.Components.PDF4NET.PDFDocument))
    End If

    If IsNothing(form) = False Then
      form.SourceDocument = Me.document
      form.pdf4net_symbol00003(stream, objectCount)
      DirectCast(form, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).SourceDocument = Nothing
    End If

    MyBase.pdf4net_symbol00003(stream, objectCount)

    ' For objectID 20, SubType "/Alpha", a group numbered 21 and no transfer settings, the text
    ' built is "20 0 obj", "<<", "/Type /Mask", "/S /Alpha", "/G 21 0 R", ">>", "endobj", each
    ' ended by a line feed.
    Dim sb As New System.Text.StringBuilder
    ' mask object header
    sb.AppendFormat("{0} 0 obj{1}<<{1}/Type /Mask{1}", Me.objectID, ControlChars.Lf)

    If maskType <> "" Then
      sb.AppendFormat("/S {0}{1}", maskType, ControlChars.Lf)
    End If

    If color <> "" Then
      sb.AppendFormat("/BC {0}{1}", color, ControlChars.Lf)
    End If

    ' The /TR name and the /TR function reference are tested independently, so each one that is
    ' set produces its own entry.
    If transparencyType <> "" Then
      sb.AppendFormat("/TR {0}{1}", transparencyType, ControlChars.Lf)
    End If

    If IsNothing(maskObject) = False Then
      sb.AppendFormat("/TR {0} 0 R{1}", DirectCast(maskObject, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber, ControlChars.Lf)
    End If

    If IsNothing(form) = False Then
      ' The cast reads ObjectNumber through the base object type, which gives the number assigned
      ' during ID assignment.
      sb.AppendFormat("/G {0} 0 R{1}", DirectCast(form, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber, ControlChars.Lf)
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

    ' The children's cross-reference entries are written first, and the base class then writes
    ' this object's own entry.
    If IsNothing(maskObject) = False Then
      maskObject.pdf4net_symbol00004(stream)
    End If

    If IsNothing(form) = False Then
      form.pdf4net_symbol00004(stream)
    End If

    MyBase.pdf4net_symbol00004(stream)
  End Sub

#End Region

#Region "PDFBaseObject Overrides"
  ''' <summary>
  ''' Counts the objects the children add that are not yet accounted for under rSource: one for each
  ''' such child plus whatever that child reports for its own descendants. For example, an uncounted
  ''' function reporting 0 and an unsaved group reporting 2 give 1 + 0 + 1 + 2 = 4. The mask itself
  ''' is not included in the total, and it is marked as counted whatever the result.
  ''' </summary>
  Friend Overrides Function pdf4net_symbol00005(ByVal rSource As System.Guid) As Integer
    Dim objNo As Integer = 0

    If IsNothing(maskObject) = False AndAlso maskObject._IsCounted(rSource) = False Then
      objNo += 1
      objNo += maskObject.pdf4net_symbol00001(rSource)
    End If

    ' For the group, the test is whether it was already saved to the stream identified by rSource,
    ' rather than whether it was counted.
    If IsNothing(form) = False AndAlso form.isObjectSavedToStream(rSource) = False Then
      objNo += 1
      objNo += form.pdf4net_symbol00005(rSource)
    End If

    Me.isObjectCounted = True

    Return objNo
  End Function

  ''' <summary>
  ''' Passes the first-page assignment down to both children after the base class has handled the
  ''' mask.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
    MyBase.AssignObjectToFirstPage(firstPageID)

    If IsNothing(maskObject) = False Then
      maskObject.AssignObjectToFirstPage(firstPageID)
    End If

    If IsNothing(form) = False Then
      form.AssignObjectToFirstPage(firstPageID)
    End If
  End Sub


  ''' <summary>
  ''' The children are numbered before the mask, and pdfObjectID is shared by reference across all
  ''' three calls.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    If IsNothing(maskObject) = False Then
      maskObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End If

    If IsNothing(form) = False Then
      form.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End If

    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub

  ''' <summary>
  ''' Saves the mask object
  ''' </summary>
  ''' <param name="doc">Document in which this object is saved</param>
  ''' <param name="pdfStream">Stream to save the object</param>
  ''' <remarks></remarks>
  Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As IO.Stream)

    ' Returns early when the mask was already written in this save session, so a mask with several
    ' users is emitted only once.
    If Me.IsSaved(doc.GetSaveSessionID()) Then Return

    If IsNothing(maskObject) = False Then
      maskObject.SaveObject(doc, pdfStream)
    End If

    If IsNothing(form) = False Then
      form.SaveObject(doc, pdfStream)
    End If

    ' save parent object 
    MyBase.SaveObject(doc, pdfStream)

    Dim sb As New System.Text.StringBuilder
    ' mask object header
    sb.AppendFormat("{0} 0 obj{1}<<{1}/Type /Mask{1}", Me.objectID, ControlChars.Lf)

    If maskType <> "" Then
      sb.AppendFormat("/S {0}{1}", maskType, ControlChars.Lf)
    End If

    If color <> "" Then
      sb.AppendFormat("/BC {0}{1}", color, ControlChars.Lf)
    End If

    If transparencyType <> "" Then
      sb.AppendFormat("/TR {0}{1}", transparencyType, ControlChars.Lf)
    End If

    If IsNothing(maskObject) = False Then
      sb.AppendFormat("/TR {0} 0 R{1}", DirectCast(maskObject, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber, ControlChars.Lf)
    End If

    If IsNothing(form) = False Then
      sb.AppendFormat("/G {0} 0 R{1}", DirectCast(form, GARSALIX.Components.PDF4NET.PDFBaseObject).ObjectNumber, ControlChars.Lf)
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
