' Builds and writes the bookmark tree of a PDF document. Each node holds a title, a color, a
' display style, one target (a page with a vertical position, a destination name, an action or a
' JavaScript action) and its own child collection. The collection's Add and Remove adjust
' OpenCount on the owning node and on the chain of expanded ancestors above it. At save time
' AssignObjectID numbers children and actions before the base call, and SaveObject writes children
' and actions first. SaveObject then emits the node's dictionary, with sibling, child, parent and
' target references, and records its byte length in the cross-reference list.
#Region " Imports "

Imports PdfActions = GARSALIX.Components.PDF4NET.Actions
Imports PdfGraphics = GARSALIX.Components.PDF4NET.Graphics

#End Region

Namespace GARSALIX.Components.PDF4NET

#Region " PDFOutline "

    ''' <summary>
    ''' A bookmark node. The page, name and action setters clear the other targets, so normally only
    ''' one of them is written.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFOutline
        Inherits PDFObject

        Private m_Document As PDFDocument
        ''' <summary>
        ''' The child list is created with this node as its owner, so adding to it sets each child's
        ''' Parent and Document from this node.
        ''' </summary>
        Private m_Outlines As PDFOutlines = New PDFOutlines(Me)
        Private m_Title As String = ""
        Private m_DestinationName As String = ""
        Private m_Color As PdfGraphics.PDFColor = New PdfGraphics.PDFColor()
        Private m_DestinationPage As PDFPage = Nothing
        ''' <summary>
        ''' Measured down from the top of the page. Zero or a negative value makes SaveObject write
        ''' a /Fit destination instead of a position.
        ''' </summary>
        Private m_TopDestination As Single
        Private m_Expanded As Boolean = True
        ''' <summary>
        ''' Kept up to date only by PDFOutlines.Add, PDFOutlines.Remove and the Expanded setter.
        ''' SaveObject writes the direct child count, not this value.
        ''' </summary>
        Private m_OpenCount As Integer = 0
        Private m_Parent As PDFOutline = Nothing
        Private m_Display As OutlineDisplay = OutlineDisplay.Regular

        Private m_Action As PdfActions.PDFAction

        Private m_JavaScriptAction As PdfActions.PDFJavaScriptAction

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal title As String, ByVal outlineColor As PdfGraphics.PDFColor, ByVal expanded As Boolean, _
                      ByVal display As OutlineDisplay, ByVal destinationPage As PDFPage, ByVal topDestination As Single)
            MyBase.New()
            m_Title = title
            m_Color = outlineColor
            m_DestinationName = ""
            m_DestinationPage = destinationPage
            m_TopDestination = topDestination
            m_Expanded = expanded
            m_OpenCount = 0
            m_Parent = Nothing
            m_Display = display
        End Sub

        ''' <summary>
        ''' The action goes straight into the field, bypassing the Action setter, so it is not
        ''' registered here. PDFOutlines.Add registers it with the document when the node is added.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal outlineColor As PdfGraphics.PDFColor, ByVal expanded As Boolean, _
                     ByVal display As OutlineDisplay, ByVal action As PdfActions.PDFAction)
            MyBase.New()
            m_Title = title
            m_Color = outlineColor
            m_DestinationName = ""
            m_DestinationPage = Nothing
            m_Expanded = expanded
            m_Action = action
            m_OpenCount = 0
            m_Parent = Nothing
            m_Display = display
        End Sub

        Friend Property Document() As PDFDocument
            Get
                Return m_Document
            End Get
            Set(ByVal value As PDFDocument)
                m_Document = value
            End Set
        End Property

        Public ReadOnly Property Outlines() As PDFOutlines
            Get
                Return m_Outlines
            End Get
        End Property

        Public Property Title() As String
            Get
                Return m_Title
            End Get
            Set(ByVal value As String)
                m_Title = value
            End Set
        End Property

        Friend Property DestinationName() As String
            Get
                Return m_DestinationName
            End Get
            Set(ByVal value As String)
                m_DestinationName = value
                ' Only a non-empty name clears the page and action targets. Setting "" or Nothing
                ' leaves them unchanged.
                If m_DestinationName IsNot Nothing AndAlso m_DestinationName <> "" Then
                    m_DestinationPage = Nothing
                    m_Action = Nothing
                End If
            End Set
        End Property

        Public Property Color() As PdfGraphics.PDFColor
            Get
                Return m_Color
            End Get
            Set(ByVal value As PdfGraphics.PDFColor)
                m_Color = value
            End Set
        End Property

        Public Property DestinationPage() As PDFPage
            Get
                Return m_DestinationPage
            End Get
            Set(ByVal value As PDFPage)
                m_DestinationPage = value
                ' A page target wins over any name or action. Setting Nothing clears only the page
                ' and keeps the other targets.
                If m_DestinationPage IsNot Nothing Then
                    m_DestinationName = ""
                    m_Action = Nothing
                End If
            End Set
        End Property

        Public Property TopDestination() As Single
            Get
                Return m_TopDestination
            End Get
            Set(ByVal value As Single)
                m_TopDestination = value
            End Set
        End Property

        Public Property Expanded() As Boolean
            Get
                Return m_Expanded
            End Get
            Set(ByVal value As Boolean)
                ' The setter runs only on a real change. The node's OpenCount is added to the
                ' parent when expanding and subtracted when collapsing. It is then added or
                ' subtracted on every expanded ancestor, and also on the first collapsed ancestor
                ' met, where the walk stops. Example: collapsing a node with OpenCount 2 lowers
                ' the parent by 2, then each expanded ancestor by 2.
                If m_Expanded <> value Then
                    m_Expanded = value
                    Dim direction As Integer
                    If m_Expanded Then
                        direction = 1
                    Else
                        direction = -1
                    End If
                    Parent.OpenCount += direction * OpenCount
                    Dim parent_outline As PDFOutline = Parent.Parent
                    If parent_outline IsNot Nothing Then
                        While parent_outline.Expanded
                            parent_outline.OpenCount += direction * OpenCount
                            parent_outline = parent_outline.Parent
                            If parent_outline Is Nothing Then
                                Exit While
                            End If
                        End While
                        ' Reached only after the loop exits on a collapsed ancestor. That ancestor
                        ' also receives the change.
                        If parent_outline IsNot Nothing AndAlso parent_outline.Expanded = False Then
                            parent_outline.OpenCount += direction * OpenCount
                        End If
                    End If
                End If
            End Set
        End Property

        Friend Property OpenCount() As Integer
            Get
                Return m_OpenCount
            End Get
            Set(ByVal value As Integer)
                m_OpenCount = value
            End Set
        End Property

        Public Property Parent() As PDFOutline
            Get
                Return m_Parent
            End Get
            Set(ByVal value As PDFOutline)
                m_Parent = value
            End Set
        End Property

        Public Property Display() As OutlineDisplay
            Get
                Return m_Display
            End Get
            Set(ByVal value As OutlineDisplay)
                m_Display = value
            End Set
        End Property

        Public Property Action() As PdfActions.PDFAction
            Get
                Return m_Action
            End Get
            Set(ByVal value As PdfActions.PDFAction)
                m_Action = value
                ' The action is registered with the document only if the node already belongs to
                ' one. Otherwise PDFOutlines.Add registers it later.
                If m_Action IsNot Nothing Then
                    If m_Document IsNot Nothing Then
                        m_Document.AddAction(m_Action)
                    End If
                    m_DestinationName = ""
                    m_DestinationPage = Nothing
                End If
            End Set
        End Property

        Friend Property JavaScriptAction() As PdfActions.PDFJavaScriptAction
            Get
                Return m_JavaScriptAction
            End Get
            Set(ByVal value As PdfActions.PDFJavaScriptAction)
                m_JavaScriptAction = value
                ' Clears the name and page targets but leaves m_Action in place. SaveObject checks
                ' Action before JavaScriptAction, so an existing Action takes precedence.
                If m_JavaScriptAction IsNot Nothing Then
                    If m_Document IsNot Nothing Then
                        m_Document.AddAction(m_JavaScriptAction)
                    End If
                    m_DestinationName = ""
                    m_DestinationPage = Nothing
                End If
            End Set
        End Property

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' All children are numbered first, then the actions, and the base call runs last. The
            ' same ByRef counter is passed through each call, so every object in the subtree
            ' receives its number in this session.
            For i As Integer = 0 To m_Outlines.Count - 1
                m_Outlines.Item(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
            If m_Action IsNot Nothing Then
                m_Action.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If m_JavaScriptAction IsNot Nothing Then
                m_JavaScriptAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Skips nodes already written in this save session, so a node reached twice is emitted
            ' only once.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If
            ' Descendants and actions are written before this node's dictionary. Their object
            ' numbers were already fixed by AssignObjectID.
            For i As Integer = 0 To m_Outlines.Count - 1
                m_Outlines.Item(i).SaveObject(doc, pdfStream)
            Next
            If m_Action IsNot Nothing Then
                m_Action.SaveObject(doc, pdfStream)
            End If
            If m_JavaScriptAction IsNot Nothing Then
                m_JavaScriptAction.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim prev As String = ""
            Dim [next] As String = ""
            Dim first As String = ""
            Dim last As String = ""
            Dim sb As New System.Text.StringBuilder(128)

            ' /First and /Last point to the first and last direct children. A node with no
            ' children writes neither.
            If m_Outlines.Count > 0 Then
                first = "/First " + CStr(m_Outlines.Item(0).ObjectNumber) + " 0 R" + vbLf
                last = "/Last " + CStr(m_Outlines.Item(m_Outlines.Count - 1).ObjectNumber) + " 0 R" + vbLf
            Else
                first = ""
                last = ""
            End If

            If m_Parent IsNot Nothing Then
                ' /Prev and /Next are looked up in the parent's list. The next sibling is written
                ' later, so AssignObjectID must have run before SaveObject for its ObjectNumber to
                ' be valid. The first child gets no /Prev and the last gets no /Next.
                Dim i As Integer = m_Parent.Outlines.IndexOf(Me)
                If i > 0 Then
                    prev = "/Prev " + CStr(m_Parent.Outlines.Item(i - 1).ObjectNumber) + " 0 R" + vbLf
                End If
                If i < m_Parent.Outlines.Count - 1 Then
                    [next] = "/Next " + CStr(m_Parent.Outlines.Item(i + 1).ObjectNumber) + " 0 R" + vbLf
                End If
            End If

            ' Holds the number of direct children, negated when the node is collapsed. Example:
            ' three children on a collapsed node give /Count -3.
            Dim count As Integer = m_Outlines.Count
            If m_Expanded = False Then
                count = -count
            End If

            Dim sb1 As New System.Text.StringBuilder(32)

            ' The target priority is page, then Action, then destination name, then JavaScript
            ' action. Only the first one present is written.
            If m_DestinationPage IsNot Nothing Then
                Dim rotate As Integer = 0
                ' Imported pages carry a rotation. For 90 or 270 degrees the page width is used as
                ' the vertical extent instead of the height.
                Dim importedPage As PDFFile.PDFImportedPage = TryCast(m_DestinationPage, PDFFile.PDFImportedPage)
                If importedPage IsNot Nothing Then
                    rotate = importedPage.RotationDegree
                End If
                ' Example: a 792-high unrotated page with TopDestination 100 gives 692.000 in the
                ' /XYZ array.
                Dim top_dest As Single = -32768
                If rotate = 0 OrElse rotate = 180 Then
                    top_dest = Me.m_DestinationPage.Height - Me.m_TopDestination
                Else
                    top_dest = Me.m_DestinationPage.Width - Me.m_TopDestination
                End If
                ' In the /Fit branch top_dest is passed to AppendFormat but has no placeholder, so
                ' it does not appear in the output.
                If m_TopDestination <= 0 Then
                    sb1.AppendFormat("/Dest [{0} 0 R /Fit]", CStr(m_DestinationPage.ObjectNumber), top_dest)
                Else
                    sb1.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Dest [{0} 0 R /XYZ 0 {1:0.000} 0]", CStr(m_DestinationPage.ObjectNumber), top_dest)
                End If
            ElseIf m_Action IsNot Nothing Then
                sb1.AppendFormat("/A {0} 0 R", CStr(CType(m_Action, PDFBaseObject).ObjectNumber))
            ElseIf m_DestinationName <> "" Then
                ' The name is written as a string that goes through EncryptString, keyed on this
                ' object's number.
                Dim name As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, PdfUtils.ToBytes(m_DestinationName))
                sb1.AppendFormat("/Dest {0}", name)
            ElseIf m_JavaScriptAction IsNot Nothing Then
                sb1.AppendFormat("/A {0} 0 R", CStr(CType(m_JavaScriptAction, PDFBaseObject).ObjectNumber))
            End If

            ' The title is encoded as UTF-16 big-endian with a leading U+FEFF byte order mark,
            ' then passed through the document's security manager for this object number.
            Dim t As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + m_Title))

            ' Color components are scaled from 0–255 to 0–1 with three decimals; for example, R =
            ' 255 is written as 1.000. Display is written as the enum's numeric value through the
            ' "D" format. The invariant culture keeps the decimal point as a dot.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" + vbLf + _
                            "<<" + vbLf + _
                            "/Title {1}" + vbLf + _
                            "{2}{3}{4}{5}" + _
                            "/Count {6}" + vbLf + _
                            "{7}" + vbLf + _
                            "/C [{8:0.000} {9:0.000} {10:0.000}]" + vbLf + _
                            "/F {11}" + vbLf, _
                            objectID, t, prev, [next], first, last, count, sb1.ToString, _
                            m_Color.R / 255.0F, m_Color.G / 255.0F, m_Color.B / 255.0F, m_Display.ToString("D"))
            If m_Parent IsNot Nothing Then
                sb.AppendFormat("/Parent {0} 0 R" + vbLf, CStr(m_Parent.ObjectNumber))
            End If

            sb.Append(">>" + vbLf + _
                      "endobj" + vbLf)

            ' The stream position is read before and after the write. The difference is the
            ' object's byte length, which is what UpdateCrossRefList receives.
            Dim offset As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim lastOffset As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, lastOffset - offset)
        End Sub
    End Class

#End Region

#Region " PDFOutlines "

    ''' <summary>
    ''' Child list of a bookmark. It acts as its own enumerator, so its enumeration state is shared
    ''' by every caller.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class PDFOutlines
        Inherits PDFObject
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable

        Private m_OwnerOutline As PDFOutline
        ''' <summary>
        ''' A single position shared by every enumeration of this list. Two loops over the same list
        ''' at once would move each other's position.
        ''' </summary>
        Private m_Pointer As Integer = -1
        Private m_Items As System.Collections.ArrayList = New System.Collections.ArrayList

        Friend Sub New(ByVal owner As PDFOutline)
            MyBase.New()
            m_OwnerOutline = owner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As PDFOutline
            Get
                ' Both getter and setter reject indexes outside 0 to Count-1. The setter replaces
                ' an item without changing Parent, Document or OpenCount.
                If index < 0 OrElse index >= m_Items.Count Then
                    Throw New ArgumentOutOfRangeException("Index", index, "The index is out of range.")
                End If
                Return CType(m_Items(index), PDFOutline)
            End Get
            Set(ByVal value As PDFOutline)
                If index < 0 OrElse index >= m_Items.Count Then
                    Throw New ArgumentOutOfRangeException("Index", index, "The index is out of range.")
                End If
                m_Items(index) = value
            End Set
        End Property

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return m_Items(m_Pointer)
            End Get
        End Property

        ''' <summary>
        ''' Going past the end resets the position to -1, so a later For Each starts again from the
        ''' first item.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            m_Pointer += 1
            If m_Pointer >= m_Items.Count Then
                Reset()
                Return False
            End If
            Return True
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            m_Pointer = -1
        End Sub

        ''' <summary>
        ''' Returns this instance itself rather than a new enumerator, after moving the position
        ''' back before the first item.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Reset()
            Return Me
        End Function

        Public Function IndexOf(ByVal outline As PDFOutline) As Integer
            Return m_Items.IndexOf(outline)
        End Function

        Friend Function IsEmpty() As Boolean
            Return m_Items.Count = 0
        End Function

        ''' <summary>
        ''' The number of objects the bookmarks write, with their children and actions, each counted
        ''' once in the counting session given.
        ''' </summary>
        Friend Function GetObjectsCount(ByVal countingSessionID As Guid) As Integer
            ' Counts each node, its descendants recursively and its Action, once per counting
            ' session. An item already marked with this session ID is skipped together with its
            ' subtree.
            Dim count As Integer = 0
            For i As Integer = 0 To m_Items.Count - 1
                Dim outline As PDFOutline = CType(m_Items(i), PDFOutline)
                If Not outline._IsCounted(countingSessionID) Then
                    outline.CountingSessionID = countingSessionID
                    count += 1 + outline.Outlines.GetObjectsCount(countingSessionID)
                    If outline.Action IsNot Nothing AndAlso Not outline.Action._IsCounted(countingSessionID) Then
                        outline.Action.CountingSessionID = countingSessionID
                        count += 1
                    End If
                End If
            Next
            Return count
        End Function

        Friend Overrides Sub SaveXRefEntries(ByVal pdfStream As System.IO.Stream, ByRef lastOffset As Integer)
            For i As Integer = 0 To m_Items.Count - 1
                CType(m_Items(i), PDFOutline).SaveXRefEntries(pdfStream, lastOffset)
            Next
        End Sub

        Friend Sub SaveOutlines(ByVal pdfStream As System.IO.Stream)
            For i As Integer = 0 To m_Items.Count - 1
                CType(m_Items(i), PDFOutline)._SaveXReference(pdfStream)
            Next
        End Sub

        ''' <summary>
        ''' Parent and Document are taken from the owner. The owner must have a Document when the
        ''' added node carries an Action, because AddAction is called on it.
        ''' </summary>
        Public Sub Add(ByVal outline As PDFOutline)
            outline.Parent = m_OwnerOutline
            outline.Document = m_OwnerOutline.Document
            m_Items.Add(outline)
            If outline.Action IsNot Nothing Then
                m_OwnerOutline.Document.AddAction(outline.Action)
            End If
            ' The owner gains one visible child. The increment then climbs while each ancestor is
            ' expanded and stops at the first collapsed one without changing it. Example: owner →
            ' expanded A → collapsed B gives owner +1, A +1, and B unchanged.
            m_OwnerOutline.OpenCount += 1
            Dim parent_outline As PDFOutline = m_OwnerOutline.Parent
            If parent_outline IsNot Nothing Then
                While parent_outline.Expanded
                    parent_outline.OpenCount += 1
                    parent_outline = parent_outline.Parent
                    If parent_outline Is Nothing Then
                        Exit While
                    End If
                End While
            End If
        End Sub

        Public Function Add(ByVal title As String, ByVal outlineColor As PdfGraphics.PDFColor, ByVal expanded As Boolean, _
                      ByVal display As OutlineDisplay, ByVal destinationPage As PDFPage, ByVal topDestination As Single) As PDFOutline
            Dim outline As New PDFOutline(title, outlineColor, expanded, display, destinationPage, topDestination)
            Add(outline)
            Return outline
        End Function

        Public Function Add(ByVal title As String, ByVal outlineColor As PdfGraphics.PDFColor, ByVal expanded As Boolean, _
             ByVal display As OutlineDisplay, ByVal action As PdfActions.PDFAction) As PDFOutline
            Dim outline As New PDFOutline(title, outlineColor, expanded, display, action)
            Add(outline)
            Return outline
        End Function

        ''' <summary>
        ''' The counts are lowered along the same path that Add raised them, before the item leaves
        ''' the list. The removed node's Parent is left unchanged.
        ''' </summary>
        Public Sub Remove(ByVal outline As PDFOutline)
            m_OwnerOutline.OpenCount -= 1
            Dim parent_outline As PDFOutline = m_OwnerOutline.Parent
            If parent_outline IsNot Nothing Then
                While parent_outline.Expanded
                    parent_outline.OpenCount -= 1
                    parent_outline = parent_outline.Parent
                    If parent_outline Is Nothing Then
                        Exit While
                    End If
                End While
            End If
            m_Items.Remove(outline)
        End Sub

        ''' <summary>
        ''' Out-of-range indexes throw through the Item getter before anything is changed.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer)
            Dim outline As PDFOutline = Me.Item(index)
            Remove(outline)
        End Sub

        ''' <summary>
        ''' Clears each child's subtree recursively and detaches it from the document before
        ''' emptying the list. The owner's OpenCount is left unchanged.
        ''' </summary>
        Public Sub Clear()
            For i As Integer = 0 To Count - 1
                Me.Item(i).Outlines.Clear()
                Me.Item(i).Document = Nothing
            Next
            m_Items.Clear()
        End Sub

    End Class

#End Region

End Namespace
