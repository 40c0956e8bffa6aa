' Writes a PDF optional content configuration dictionary. It holds an encoded /Name and /Creator,
' a raw /BaseState and /ListMode, /ON and /OFF arrays of z groups, an /AS array, a nested /Order
' array, and /RBGroups as an array of arrays. Every pass visits the referenced objects in the same
' sequence (ON, OFF, AS, Order, RBGroups) and then reaches the base. The two write paths,
' pdf4net_symbol00003 and SaveObject, emit all referenced objects before this dictionary.
' AssignObjectID must run first because each array prints the numbers those objects hold. Order is
' a tree, walked recursively by one private helper per pass.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile


Namespace pdf4net_symbol000051
Friend Class pdf4net_symbol00007
  Inherits PDFImportedObject

  ''' <summary>
  ''' Encoded like Creator before writing. The empty default omits /Name.
  ''' </summary>
  Private nameText As String = ""

  Private creatorText As String = ""

  ''' <summary>
  ''' Appended after /BaseState verbatim, so it must already be a PDF name such as /ON. Empty omits
  ''' the key.
  ''' </summary>
  Private baseStateText As String = ""

  ''' <summary>
  ''' The z groups listed under /ON. A group may also appear in OFF, Order or RBGroups, and each
  ''' pass then reaches it once per list.
  ''' </summary>
  Private onList As ArrayList

  Private offList As ArrayList

  ''' <summary>
  ''' Holds pdf4net_symbol000061 objects from namespace pdf4net_symbol000011, which are written as
  ''' /AS references and get the same child handling as the groups.
  ''' </summary>
  Private autoStateList As ArrayList

  ''' <summary>
  ''' A tree whose elements are z groups or nested ArrayLists. Any other element is ignored by all
  ''' four helpers.
  ''' </summary>
  Private orderList As ArrayList

  ''' <summary>
  ''' Appended after /ListMode verbatim. Empty omits it.
  ''' </summary>
  Private listModeText As String = ""

  ''' <summary>
  ''' Each element is an ArrayList of z groups that becomes one inner array of /RBGroups. Inner
  ''' lists that are Nothing or empty produce no work in the child passes.
  ''' </summary>
  Private radioGroupList As ArrayList

  Public Property Name() As String
    Get
      Return Me.nameText
    End Get
    Set(ByVal value As String)
      Me.nameText = value
    End Set
  End Property

  Public Property Creator() As String
    Get
      Return Me.creatorText
    End Get
    Set(ByVal value As String)
      Me.creatorText = value
    End Set
  End Property

  Public Property BaseState() As String
    Get
      Return Me.baseStateText
    End Get
    Set(ByVal value As String)
      Me.baseStateText = value
    End Set
  End Property

  Public Property OnGroups() As ArrayList
    Get
      Return Me.onList
    End Get
    Set(ByVal value As ArrayList)
      Me.onList = value
    End Set
  End Property

  Public Property OffGroups() As ArrayList
    Get
      Return Me.offList
    End Get
    Set(ByVal value As ArrayList)
      Me.offList = value
    End Set
  End Property

  Public Property AutoStates() As ArrayList
    Get
      Return Me.autoStateList
    End Get
    Set(ByVal value As ArrayList)
      Me.autoStateList = value
    End Set
  End Property

  Public Property Order() As ArrayList
    Get
      Return Me.orderList
    End Get
    Set(ByVal value As ArrayList)
      Me.orderList = value
    End Set
  End Property

  Public Property ListMode() As String
    Get
      Return Me.listModeText
    End Get
    Set(ByVal value As String)
      Me.listModeText = value
    End Set
  End Property

  Public Property RadioButtonGroups() As ArrayList
    Get
      Return Me.radioGroupList
    End Get
    Set(ByVal value As ArrayList)
      Me.radioGroupList = value
    End Set
  End Property

  ''' <summary>
  ''' Stream path: before each child's write call, the child receives this object's document through
  ''' pdf4net_symbol00006, and Nothing straight after, the same bracketing the other dictionaries do
  ''' with SourceDocument.
  ''' </summary>
  Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef objectCount As Integer)
    'is it saved
    If (Me.isObjectSaved AndAlso (Me.lastSaveObjectStream Is pdfStream)) Then Return

    ' ON groups are written first, then OFF, then the AS objects.
    If Not (Me.onList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.onList.Count())
        group = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        group.pdf4net_symbol00006(Me.document)
        group.pdf4net_symbol00003(pdfStream, objectCount)
        group.pdf4net_symbol00006(Nothing)
        i = (i + 1)
      Loop
    End If

    If Not (Me.offList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.offList.Count())
        group = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        group.pdf4net_symbol00006(Me.document)
        group.pdf4net_symbol00003(pdfStream, objectCount)
        group.pdf4net_symbol00006(Nothing)
        i = (i + 1)
      Loop
    End If

    If Not (Me.autoStateList Is Nothing) Then
      Dim i As Integer = 0
      Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061
      Do While (i < Me.autoStateList.Count())
        autoState = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        autoState.pdf4net_symbol00006(Me.document)
        autoState.pdf4net_symbol00003(pdfStream, objectCount)
        autoState.pdf4net_symbol00006(Nothing)
        i = (i + 1)
      Loop
    End If

    ' The Order tree goes through SaveOrderItems with saveObjects False, which applies the same
    ' set-document, write, clear sequence at every depth and threads objectCount through.
    Me.SaveOrderItems(Me.document, pdfStream, objectCount, Me.orderList, False)

    ' The RBGroups children are written last. Each inner list is cast to ArrayList, and one that
    ' is Nothing or empty is stepped over.
    If Not (Me.radioGroupList Is Nothing) Then
      Dim i As Integer = 0
      Dim groupList As ArrayList
      Do While (i < Me.radioGroupList.Count())
        groupList = TryCast(Me.radioGroupList.Item(i), ArrayList)
        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          Dim j As Integer = 0
          Dim group As Global.pdf4net_symbol000041.z
          Do While (j < groupList.Count())
            group = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            group.pdf4net_symbol00006(Me.document)
            group.pdf4net_symbol00003(pdfStream, objectCount)
            group.pdf4net_symbol00006(Nothing)
            j = (j + 1)
          Loop
        End If
        i = (i + 1)
      Loop
    End If

    ' The base is called only after every referenced object has been written.
    MyBase.pdf4net_symbol00003(pdfStream, objectCount)

    Dim sb As StringBuilder = New StringBuilder

    ' The header carries only the object number and the opening brackets. Unlike the OCG and OCMD
    ' writers, this one adds no /Type key.
    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf, Me.objectID)

    'name
    If (Me.nameText <> "") Then
      ' Name and Creator go through ehi and then dwd with Me.document.SecurityManager, objectID
      ' and 0, whereas BaseState and ListMode are inserted unencoded.
      Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00004.pdf4net_symbol000061.ehi(Me.nameText))

      sb.AppendFormat("/Name {0}" & ControlChars.Lf, encodedName)
    End If

    'creator
    If (Me.creatorText <> "") Then
      Dim encodedCreator As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00004.pdf4net_symbol000061.ehi(Me.creatorText))

      sb.AppendFormat("/Creator {0}" & ControlChars.Lf, encodedCreator)
    End If

    ' Written only when BaseState is non-empty, as the raw text.
    If (Me.baseStateText <> "") Then sb.AppendFormat("/BaseState {0}" & ControlChars.Lf, Me.baseStateText)

    'on
    If Not (Me.onList Is Nothing) AndAlso (Me.onList.Count > 0) Then
      ' Example: ON groups for which pdf4net_symbol00001 returns 3 and 4 give "/ON [3 0 R 4 0 R
      ' ]". A Nothing or empty list omits /ON.
      sb.Append("/ON [")
      For i As Int32 = 0 To Me.onList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    'off
    If Not (Me.offList Is Nothing) AndAlso (Me.offList.Count > 0) Then
      ' Same layout as /ON, built from offList.
      sb.Append("/OFF [")
      For i As Int32 = 0 To Me.offList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    'as
    If Not (Me.autoStateList Is Nothing) AndAlso (Me.autoStateList.Count > 0) Then
      ' The AS objects are printed in list order through the same "n 0 R " pattern.
      sb.Append("/AS [")
      For i As Int32 = 0 To Me.autoStateList.Count - 1
        Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061 = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        sb.AppendFormat("{0} 0 R ", DirectCast(autoState, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    ' Only a non-empty top-level list writes /Order. Nested lists are bracketed by
    ' AppendOrderItems, even when they are empty.
    If Not (Me.orderList Is Nothing) AndAlso (Me.orderList.Count > 0) Then
      sb.Append("/Order ")
      ' Example: orderList {g5, {g6, g7}}, with numbers 5, 6 and 7, appends "[5 0 R [6 0 R 7 0 R
      ' ]]" after "/Order ".
      Me.AppendOrderItems(Me.orderList, sb)
      sb.Append(ControlChars.Lf)
    End If

    If (Me.listModeText <> "") Then sb.AppendFormat("/ListMode {0}" & ControlChars.Lf, Me.listModeText)

    ' The outer bracket is written whenever radioGroupList has elements, so a list holding only
    ' empty inner lists gives "/RBGroups []". Inner lists [3, 4] and [6] give "/RBGroups [[3 0 R 4
    ' 0 R ][6 0 R ]]".
    If Not (Me.radioGroupList Is Nothing) AndAlso (Me.radioGroupList.Count > 0) Then
      sb.Append("/RBGroups [")
      For i As Int32 = 0 To Me.radioGroupList.Count - 1
        Dim groupList As ArrayList = TryCast(Me.radioGroupList.Item(i), ArrayList)

        If Not (groupList Is Nothing) AndAlso (groupList.Count > 0) Then
          sb.Append("[")
          For j As Int32 = 0 To groupList.Count - 1
            Dim group As Global.pdf4net_symbol000041.z = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
          Next
          sb.Append("]")
        End If

      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

    ' The whole dictionary goes out in one writeStringToStream call. This path records no byte
    ' length, whereas SaveObject does.
    writeStringToStream(pdfStream, sb.ToString())
  End Sub

  ''' <summary>
  ''' Visits ON, OFF, AS, Order and RBGroups in the same order as the write paths, then calls the
  ''' base.
  ''' </summary>
  Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
    If (Me.isXrefSaved AndAlso (Me.lastSaveXrefStream Is pdfStream)) Then Return

    If Not (Me.onList Is Nothing) Then
      For i As Int32 = 0 To Me.onList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        group.pdf4net_symbol00004(pdfStream)
      Next
    End If

    If Not (Me.offList Is Nothing) Then
      For i As Int32 = 0 To Me.offList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        group.pdf4net_symbol00004(pdfStream)
      Next
    End If

    If Not (Me.autoStateList Is Nothing) Then
      For i As Int32 = 0 To Me.autoStateList.Count - 1
        Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061 = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        autoState.pdf4net_symbol00004(pdfStream)
      Next
    End If


    ' WriteOrderXref descends into nested Order lists so that groups at any depth are reached.
    Me.WriteOrderXref(pdfStream, Me.orderList)


    ' Only non-empty inner RBGroups lists are visited.
    If Not (Me.radioGroupList Is Nothing) Then
      For i As Int32 = 0 To Me.radioGroupList.Count - 1
        Dim groupList As ArrayList = TryCast(Me.radioGroupList.Item(i), ArrayList)

        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          For j As Int32 = 0 To groupList.Count - 1
            Dim group As Global.pdf4net_symbol000041.z = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            group.pdf4net_symbol00004(pdfStream)
          Next
        End If

      Next
    End If

    MyBase.pdf4net_symbol00004(pdfStream)
  End Sub


  ''' <summary>
  ''' The base runs first and the children follow, the reverse of AssignObjectID.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
    MyBase.AssignObjectToFirstPage(firstPageID)

    If Not (Me.onList Is Nothing) Then
      For i As Int32 = 0 To Me.onList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectToFirstPage(firstPageID)
      Next
    End If

    If Not (Me.offList Is Nothing) Then
      For i As Int32 = 0 To Me.offList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectToFirstPage(firstPageID)
      Next
    End If

    If Not (Me.autoStateList Is Nothing) Then
      For i As Int32 = 0 To Me.autoStateList.Count - 1
        Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061 = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        autoState.AssignObjectToFirstPage(firstPageID)
      Next
    End If

    ' AssignOrderToFirstPage passes the same firstPageID to groups at every depth of the Order
    ' tree.
    Me.AssignOrderToFirstPage(Me.orderList, firstPageID)

    ' The same page ID goes to each group in the non-empty inner RBGroups lists.
    If Not (Me.radioGroupList Is Nothing) Then
      For i As Int32 = 0 To Me.radioGroupList.Count - 1
        Dim groupList As ArrayList = TryCast(Me.radioGroupList.Item(i), ArrayList)

        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          For j As Int32 = 0 To groupList.Count - 1
            Dim group As Global.pdf4net_symbol000041.z = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            group.AssignObjectToFirstPage(firstPageID)
          Next
        End If

      Next
    End If

  End Sub


  ''' <summary>
  ''' Every child is numbered from the shared ByRef counter in the order ON, OFF, AS, Order
  ''' (depth-first), RBGroups, and only then does the base number this dictionary.
  ''' </summary>
  Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    If Not (Me.onList Is Nothing) Then
      For i As Int32 = 0 To Me.onList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      Next
    End If

    If Not (Me.offList Is Nothing) Then
      For i As Int32 = 0 To Me.offList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        group.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      Next
    End If

    If Not (Me.autoStateList Is Nothing) Then
      For i As Int32 = 0 To Me.autoStateList.Count - 1
        Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061 = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        autoState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      Next
    End If

    ' The counter is passed ByRef through the recursion, so numbering continues across nesting
    ' levels.
    Me.AssignOrderObjectIDs(Me.orderList, saveSessionID, pdfObjectID, assignMode)

    If Not (Me.radioGroupList Is Nothing) Then
      For i As Int32 = 0 To Me.radioGroupList.Count - 1
        Dim groupList As ArrayList = TryCast(Me.radioGroupList.Item(i), ArrayList)

        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          For j As Int32 = 0 To groupList.Count - 1
            Dim group As Global.pdf4net_symbol000041.z = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            group.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
          Next
        End If

      Next
    End If

    MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
  End Sub


  ''' <summary>
  ''' The session check uses doc.pdf4net_symbol00001(). Everything below it runs at most once per
  ''' session.
  ''' </summary>
  Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
    If MyBase.IsSaved(doc.pdf4net_symbol00001()) Then Return

    ' Children are saved in the same sequence as the stream path, each through its own SaveObject.
    If Not (Me.onList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.onList.Count())
        group = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        group.SaveObject(doc, pdfStream)
        i = (i + 1)
      Loop
    End If

    If Not (Me.offList Is Nothing) Then
      Dim i As Integer = 0
      Dim group As Global.pdf4net_symbol000041.z
      Do While (i < Me.offList.Count())
        group = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        group.SaveObject(doc, pdfStream)
        i = (i + 1)
      Loop
    End If

    If Not (Me.autoStateList Is Nothing) Then
      Dim i As Integer = 0
      Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061
      Do While (i < Me.autoStateList.Count())
        autoState = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        autoState.SaveObject(doc, pdfStream)
        i = (i + 1)
      Loop
    End If

    ' objectCount only satisfies the ByRef parameter. The True branch of SaveOrderItems never
    ' reads or changes it.
    Dim objectCount As Integer = 0
    Me.SaveOrderItems(doc, pdfStream, objectCount, Me.orderList, True)

    ' Inner lists in RBGroups that are Nothing or empty are skipped, as in the stream path.
    If Not (Me.radioGroupList Is Nothing) Then
      Dim i As Integer = 0
      Dim groupList As ArrayList
      Do While (i < Me.radioGroupList.Count())
        groupList = TryCast(Me.radioGroupList.Item(i), ArrayList)
        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          Dim j As Integer = 0
          Dim group As Global.pdf4net_symbol000041.z
          Do While (j < groupList.Count())
            group = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            group.SaveObject(doc, pdfStream)
            j = (j + 1)
          Loop
        End If
        i = (i + 1)
      Loop
    End If

    ' The base is called after all children have been saved and before this dictionary's text is
    ' built.
    MyBase.SaveObject(doc, pdfStream)

    Dim sb As StringBuilder = New StringBuilder

    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf, Me.objectID)

    'name
    If (Me.nameText <> "") Then
      ' Same encoding as the stream path, but the security manager comes from doc instead of
      ' Me.document.
      Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00004.pdf4net_symbol000061.ehi(Me.nameText))

      sb.AppendFormat("/Name {0}" & ControlChars.Lf, encodedName)
    End If

    'creator
    If (Me.creatorText <> "") Then
      Dim encodedCreator As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00004.pdf4net_symbol000061.ehi(Me.creatorText))

      sb.AppendFormat("/Creator {0}" & ControlChars.Lf, encodedCreator)
    End If

    If (Me.baseStateText <> "") Then sb.AppendFormat("/BaseState {0}" & ControlChars.Lf, Me.baseStateText)

    'on
    If Not (Me.onList Is Nothing) AndAlso (Me.onList.Count > 0) Then
      sb.Append("/ON [")
      For i As Int32 = 0 To Me.onList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.onList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    'off
    If Not (Me.offList Is Nothing) AndAlso (Me.offList.Count > 0) Then
      sb.Append("/OFF [")
      For i As Int32 = 0 To Me.offList.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(Me.offList.Item(i), Global.pdf4net_symbol000041.z)

        sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    'as
    If Not (Me.autoStateList Is Nothing) AndAlso (Me.autoStateList.Count > 0) Then
      sb.Append("/AS [")
      For i As Int32 = 0 To Me.autoStateList.Count - 1
        Dim autoState As Global.pdf4net_symbol000011.pdf4net_symbol000061 = TryCast(Me.autoStateList.Item(i), Global.pdf4net_symbol000011.pdf4net_symbol000061)

        sb.AppendFormat("{0} 0 R ", DirectCast(autoState, PDFBaseObject).pdf4net_symbol00001())
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    ' Same /Order rule as the stream path: the top level must be non-empty, and nesting is handled
    ' by AppendOrderItems.
    If Not (Me.orderList Is Nothing) AndAlso (Me.orderList.Count > 0) Then
      sb.Append("/Order ")
      Me.AppendOrderItems(Me.orderList, sb)
      sb.Append(ControlChars.Lf)
    End If

    If (Me.listModeText <> "") Then sb.AppendFormat("/ListMode {0}" & ControlChars.Lf, Me.listModeText)

    ' Built the same way as in the stream path, including "/RBGroups []" when every inner list is
    ' empty.
    If Not (Me.radioGroupList Is Nothing) AndAlso (Me.radioGroupList.Count > 0) Then
      sb.Append("/RBGroups [")
      For i As Int32 = 0 To Me.radioGroupList.Count - 1
        Dim groupList As ArrayList = TryCast(Me.radioGroupList.Item(i), ArrayList)
        If (Not (groupList Is Nothing) AndAlso (groupList.Count > 0)) Then
          sb.Append("[")
          For j As Int32 = 0 To groupList.Count - 1
            Dim group As Global.pdf4net_symbol000041.z = TryCast(groupList.Item(j), Global.pdf4net_symbol000041.z)

            sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())
          Next
          sb.Append("]")
        End If
      Next
      sb.Append("]" & ControlChars.Lf)
    End If

    sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

    ' The positions bracket WriteObjectToStream. Their difference, the byte length of this object,
    ' is handed to doc.pdf4net_symbol00001 with objectID.
    Dim startPosition As Int64 = pdfStream.Position
    WriteObjectToStream(pdfStream, sb)
    Dim endPosition As Int64 = pdfStream.Position

    doc.pdf4net_symbol00001(Me.objectID, (endPosition - startPosition))
  End Sub


  ''' <summary>
  ''' Walks the Order tree depth-first. With saveObjects True, a group is saved through SaveObject.
  ''' Otherwise it goes through the stream path, bracketed by pdf4net_symbol00006 calls with doc and
  ''' Nothing, and objectCount is carried along ByRef. A Nothing or empty list returns without work.
  ''' </summary>
  Private Sub SaveOrderItems(ByVal doc As PDFDocument, ByVal pdfStream As Stream, ByRef objectCount As Integer, ByVal items As ArrayList, ByVal saveObjects As Boolean)
    If Not (items Is Nothing) AndAlso (items.Count > 0) Then
      For i As Int32 = 0 To items.Count - 1
        ' An element is either a z or an ArrayList, so at most one of the two casts succeeds for
        ' it.
        Dim group As Global.pdf4net_symbol000041.z = TryCast(items.Item(i), Global.pdf4net_symbol000041.z)
        If Not group Is Nothing Then
          If saveObjects Then
            group.SaveObject(doc, pdfStream)
          Else
            group.pdf4net_symbol00006(doc)
            group.pdf4net_symbol00003(pdfStream, objectCount)
            group.pdf4net_symbol00006(Nothing)
          End If
        End If

        ' A sublist recurses with the same flag and the same objectCount, so nested groups are
        ' handled exactly like top-level ones.
        Dim subItems As ArrayList = TryCast(items.Item(i), ArrayList)
        If Not (subItems Is Nothing) Then Me.SaveOrderItems(doc, pdfStream, objectCount, subItems, saveObjects)
      Next
    End If
  End Sub


  ''' <summary>
  ''' Depth-first, like SaveOrderItems: a group is forwarded directly and a sublist recurses.
  ''' </summary>
  Private Sub WriteOrderXref(ByVal pdfStream As Stream, ByVal items As ArrayList)
    If Not (items Is Nothing) AndAlso (items.Count > 0) Then
      For i As Int32 = 0 To items.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(items.Item(i), Global.pdf4net_symbol000041.z)
        If Not group Is Nothing Then group.pdf4net_symbol00004(pdfStream)

        Dim subItems As ArrayList = TryCast(items.Item(i), ArrayList)
        If Not (subItems Is Nothing) Then Me.WriteOrderXref(pdfStream, subItems)

      Next
    End If
  End Sub


  ''' <summary>
  ''' Appends a bracket pair unconditionally, even for a Nothing or empty list, so a nested empty
  ''' ArrayList prints "[]". Groups print as "n 0 R " and sublists nest their brackets in place.
  ''' </summary>
  Private Sub AppendOrderItems(ByVal items As ArrayList, ByVal sb As StringBuilder)
    sb.Append("[")

    If Not (items Is Nothing) AndAlso (items.Count > 0) Then
      For i As Int32 = 0 To items.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(items.Item(i), Global.pdf4net_symbol000041.z)
        If Not group Is Nothing Then sb.AppendFormat("{0} 0 R ", DirectCast(group, PDFBaseObject).pdf4net_symbol00001())

        ' Recursion keeps the brackets balanced: each sublist call opens and closes its own pair
        ' inside the parent's pair.
        Dim subItems As ArrayList = TryCast(items.Item(i), ArrayList)
        If Not (subItems Is Nothing) Then Me.AppendOrderItems(subItems, sb)

      Next
    End If

    sb.Append("]")
  End Sub


  ''' <summary>
  ''' Passes the same firstPageID to every group in the tree, at any depth.
  ''' </summary>
  Private Sub AssignOrderToFirstPage(ByVal items As ArrayList, ByVal firstPageID As Integer)
    If Not (items Is Nothing) AndAlso (items.Count > 0) Then
      For i As Int32 = 0 To items.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(items.Item(i), Global.pdf4net_symbol000041.z)
        If Not group Is Nothing Then group.AssignObjectToFirstPage(firstPageID)

        Dim subItems As ArrayList = TryCast(items.Item(i), ArrayList)
        If Not (subItems Is Nothing) Then Me.AssignOrderToFirstPage(subItems, firstPageID)

      Next
    End If
  End Sub


  ''' <summary>
  ''' pdfObjectID is passed ByRef through the recursion, so groups are numbered in depth-first order
  ''' with no break between levels.
  ''' </summary>
  Private Sub AssignOrderObjectIDs(ByVal items As ArrayList, ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
    If Not (items Is Nothing) AndAlso (items.Count > 0) Then
      For i As Int32 = 0 To items.Count - 1
        Dim group As Global.pdf4net_symbol000041.z = TryCast(items.Item(i), Global.pdf4net_symbol000041.z)
        If Not group Is Nothing Then group.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

        Dim subItems As ArrayList = TryCast(items.Item(i), ArrayList)
        If Not (subItems Is Nothing) Then Me.AssignOrderObjectIDs(subItems, saveSessionID, pdfObjectID, assignMode)

      Next
    End If
  End Sub


End Class
End Namespace
