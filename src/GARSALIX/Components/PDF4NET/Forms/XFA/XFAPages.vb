Imports System.Xml
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
	''' <summary>
	''' Represents an XFA pageArea object.
	''' It defines the sheets of the pageSet.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFAPageArea
		Inherits XFAExtendedContainer

		Friend Sub New()
            MyBase.New()
		End Sub

        ''' <summary>
        ''' Creates a new instance of an XFA pageArea object based on the specified 'pageArea' XmlNode.
        ''' </summary>
        ''' <param name="pageAreaNode">The XmlNode where the the newly created object will be based on.</param>
        Friend Shared Function CreateFromXmlNode(ByVal pageAreaNode As XmlNode, ByVal xfaForm As XFAForm, ByVal parentElement As XFAElement) As XFAPageArea
            ' parentElement must be an XFAPageSet. Any other parent makes the TryCast below yield
            ' Nothing, and the call then throws.
            Dim pageArea As New XFAPageArea()

            ' The owner form, parent and node are set before the child elements are read, and each
            ' child receives this page area as its parent.
            pageArea.OwnerForm = xfaForm
            pageArea.ParentElement = parentElement
            pageArea.Node = pageAreaNode

            TryCast(parentElement, XFAPageSet).PageAreas.AddInternal(pageArea)

            'set pageArea attributes
            If pageAreaNode.Attributes("id") IsNot Nothing Then
                pageArea.id = pageAreaNode.Attributes("id").Value
            End If

            If pageAreaNode.Attributes("name") IsNot Nothing Then
                pageArea.name = pageAreaNode.Attributes("name").Value
            End If

            'browse pageArea child elements
            For i As Integer = 0 To pageAreaNode.ChildNodes.Count - 1

                ' Only subform, area, field, exclGroup and contentArea children are read; elements
                ' with other names are skipped. exclGroup is built through XFAField as well.
                Dim childNode As XmlNode = pageAreaNode.ChildNodes(i)

                If childNode.Name = "subform" Then
                    XFASubform.FromXmlNode(childNode, xfaForm, pageArea)
                End If

                If childNode.Name = "area" Then
                    XFAArea.CreateArea(childNode, xfaForm, pageArea)
                End If

                If childNode.Name = "field" Then
                    Dim newField As XFAField = XFAField.Read(childNode, xfaForm, pageArea)
                End If

                If childNode.Name = "exclGroup" Then
                    XFAField.Read(childNode, xfaForm, pageArea)
                End If

                ' When there are several contentArea children, the last one sets the position and
                ' size.
                If childNode.Name = "contentArea" Then
                    pageArea.x = XFAUtilities.XFADomUtils.GetSizeAttributeValue(childNode, "x")
                    pageArea.y = XFAUtilities.XFADomUtils.GetSizeAttributeValue(childNode, "y")
                    pageArea.width = XFAUtilities.XFADomUtils.GetSizeAttributeValue(childNode, "width")
                    pageArea.height = XFAUtilities.XFADomUtils.GetSizeAttributeValue(childNode, "height")
                End If
            Next

            Return pageArea
        End Function
    End Class

	''' <summary>
	''' Represents a collection of XFAPageArea objects.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFAPageAreaCollection
		Implements IEnumerator, IEnumerable

		''' <summary>
		''' Position used when the collection itself is driven as an enumerator; GetEnumerator
		''' returns a separate enumerator, so enumerations can overlap.
		''' </summary>
		Private currentIndex As Integer
		Private pagesAreas As ArrayList

		Friend Sub New()
			Me.pagesAreas = New ArrayList()
			Me.currentIndex = -1
		End Sub

		''' <summary>
		''' Returns the number of elements contained in the collection.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return pagesAreas.Count
			End Get
		End Property

		''' <summary>
		''' Returns the item at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index of the element to get.</param>
		Default Public ReadOnly Property Item(ByVal index As Integer) As XFAPageArea
			Get
                If index < 0 OrElse index >= pagesAreas.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The page area index is out of range.")
                End If
                Return CType(pagesAreas(index), XFAPageArea)
            End Get
		End Property

		''' <summary>
		''' Returns the item with the specified name.
		''' </summary>
		''' <param name="name">The name of the element to get.</param>
		Default Public ReadOnly Property Item(ByVal name As String) As XFAPageArea
			Get
				' Returns the first page area with that name, or Nothing when none matches; a
				' later page area with a duplicate name is never returned.
				For i As Integer = 0 To Me.Count - 1
					If Me.Item(i).Name = name Then
						Return Me.Item(i)
					End If
				Next

				Return Nothing
			End Get
		End Property

#Region "IEnumerable support"
		''' <summary>
		''' Returns a node object from the node set.
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				Return pagesAreas(Me.currentIndex)
			End Get
		End Property

        ''' <summary>
        ''' Moves to the next node in the node set.
        ''' </summary>
        ''' <returns>False if the next node does not exist; true otherwise.</returns>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Me.currentIndex += 1

            If Me.currentIndex >= pagesAreas.Count Then
                Me.Reset()

                Return False
            End If

            Return True
        End Function

		''' <summary>
		''' Resets the Enumerator.
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			Me.currentIndex = -1
		End Sub

		''' <summary>
		''' Returns the IEnumerator for this enumerable node set.
		''' </summary>
		''' <returns>The IEnumerator for this enumerable node set.</returns>
		Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return Me.pagesAreas.ToArray().GetEnumerator()
		End Function
#End Region

		''' <summary>
		''' Adds a page area to the page areas collection.
		''' </summary>
		''' <param name="pageArea">The page area to be added.</param>
		Friend Overloads Sub AddInternal(ByVal pageArea As XFAPageArea)
			Me.AddInternal(pagesAreas.Count, pageArea)
		End Sub

		''' <summary>
		''' Inserts a page area at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index.</param>
		''' <param name="pageArea">The page area to be inserted.</param>
		Friend Overloads Sub AddInternal(ByVal index As Integer, ByVal pageArea As XFAPageArea)
			pagesAreas.Insert(index, pageArea)
		End Sub

		''' <summary>
		''' Removes the page area at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index of the item to remove.</param>
		Friend Overloads Sub RemoveAt(ByVal index As Integer)
			pagesAreas.RemoveAt(index)
		End Sub

		''' <summary>
		''' Removes the specified page area from the collection.
		''' </summary>
		''' <param name="pageArea">The page area to remove.</param>
		Friend Overloads Sub Remove(ByVal pageArea As XFAPageArea)
			pagesAreas.Remove(pageArea)
		End Sub

		''' <summary>
		''' Removes all of the page areas from the collection.
		''' </summary>
		Friend Overloads Sub Clear()
			pagesAreas.Clear()
		End Sub

		''' <summary>
		''' Returns the zero-based index of the specified item.
		''' </summary>
		''' <param name="pageArea">The element for which the index is requested.</param>
		''' <returns>The zero-based index of the item.</returns>
		Friend Overloads Function IndexOf(ByVal pageArea As XFAPageArea) As Integer
			Return pagesAreas.IndexOf(pageArea)
		End Function
	End Class

	''' <summary>
	''' Represents an XFA pageSet object.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFAPageSet
		Inherits XFABasicContainer

        ''' <summary>
        ''' Nested page sets and page areas are kept in separate lists, so the document order
        ''' between the two kinds is not kept.
        ''' </summary>
        Protected m_pageSets As XFAPageSetCollection 'A collection of pageSet objects
        Protected m_pageAreas As XFAPageAreaCollection 'A collection of pageArea objects
        ''' <summary>
        ''' XFAPageSet Construct
        ''' </summary>
        Friend Sub New()
            m_pageSets = New XFAPageSetCollection()
            m_pageAreas = New XFAPageAreaCollection()
        End Sub
        ''' <summary>
        ''' Return the Page Set Collection
        ''' </summary>
        Public ReadOnly Property PageSets() As XFAPageSetCollection
			Get
                Return m_pageSets
            End Get
		End Property

        ''' <summary>
        ''' Return the Page Areas Collection
        ''' </summary>
        Public ReadOnly Property PageAreas() As XFAPageAreaCollection
			Get
                Return m_pageAreas
            End Get
		End Property
        ''' <summary>
        ''' Clear All PageSets and Pages that contains in this pageSet Containers
        ''' </summary>
        Protected Friend Overrides Sub Clear()
            ' Children are cleared before the lists themselves. Afterwards both fields are
            ' Nothing, so PageSets, PageAreas, UpdateTemplateDefinition and a second Clear fail on
            ' this object.
            For i As Integer = 0 To m_pageSets.Count - 1
                m_pageSets(i).Clear()
            Next
            m_pageSets.Clear()
            m_pageSets = Nothing

            For i As Integer = 0 To m_pageAreas.Count - 1
                m_pageAreas(i).Clear()
            Next
            m_pageAreas.Clear()

            m_pageAreas = Nothing
            MyBase.Clear()
        End Sub
        ''' <summary>
        ''' Creates a new instance of an XFA pageSet object based on the specified 'pageSet' XmlNode.
        ''' </summary>
        ''' <param name="pageSetNode">The XmlNode where the the newly created object will be based on.</param>
        Friend Shared Function CreateFromXmlNode(ByVal pageSetNode As XmlNode, ByVal xfaForm As XFAForm, ByVal parentElement As XFAElement) As XFAPageSet

            Dim pageSet As New XFAPageSet()

            pageSet.OwnerForm = xfaForm
            pageSet.ParentElement = parentElement
            pageSet.Node = pageSetNode
            ' The new page set joins its parent's list only when the parent is a page set or a
            ' subform; for any other parent only the returned object holds it.
            If TypeOf parentElement Is XFAPageSet Then
                CType(parentElement, XFAPageSet).PageSets.AddInternal(pageSet)
            End If

            If TypeOf parentElement Is XFASubform Then
                CType(parentElement, XFASubform).PageSets.AddInternal(pageSet)
            End If
            'set pageSet attributes
            If pageSetNode.Attributes("id") IsNot Nothing Then
                pageSet.id = pageSetNode.Attributes("id").Value
            End If

            If pageSetNode.Attributes("name") IsNot Nothing Then
                pageSet.name = pageSetNode.Attributes("name").Value
            End If

            'browse pageSet child elements
            For i As Integer = 0 To pageSetNode.ChildNodes.Count - 1

                Dim childNode As XmlNode = pageSetNode.ChildNodes(i)

                If childNode.Name = "pageSet" Then
                    ' A nested pageSet element recurses with this page set as its parent, so it
                    ' lands in this object's PageSets list. The call goes through the instance but
                    ' runs the shared method.
                    pageSet.CreateFromXmlNode(childNode, xfaForm, pageSet)
                End If

                If childNode.Name = "pageArea" Then
                    XFAPageArea.CreateFromXmlNode(childNode, xfaForm, pageSet)
                End If
            Next

            Return pageSet
        End Function

        Protected Friend Overrides Sub UpdateTemplateDefinition()
            For i As Integer = 0 To Me.PageSets.Count - 1
                Me.PageSets(i).UpdateTemplateDefinition()
            Next
            For i As Integer = 0 To Me.PageAreas.Count - 1
                Me.PageAreas(i).UpdateTemplateDefinition()
            Next
        End Sub 'UpdateTemplateDefinition

        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As System.Xml.XmlTextWriter, ByVal includeNamespace As Boolean)
            ' An unnamed page set writes its children straight into the enclosing element instead
            ' of into a wrapper element.
            If name.Length > 0 Then
                xtw.WriteStartElement(name)
            End If

            ' All page sets are written before all page areas, whatever their order in the
            ' template.
            For i As Integer = 0 To Me.PageSets.Count - 1
                Me.PageSets(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Me.PageAreas.Count - 1
                Me.PageAreas(i).SaveToDataset(xtw, includeNamespace)
            Next

            If name.Length > 0 Then
                xtw.WriteEndElement()
            End If
        End Sub
    End Class

	''' <summary>
	''' Represents a collection of XFAPageSet objects.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFAPageSetCollection
		Implements IEnumerator, IEnumerable

		''' <summary>
		''' Position used when the collection itself is driven as an enumerator; GetEnumerator
		''' returns a separate enumerator, so enumerations can overlap.
		''' </summary>
		Private currentIndex As Integer
		Private pageSetsInternal As ArrayList

		Friend Sub New()
			Me.pageSetsInternal = New ArrayList()
			Me.currentIndex = -1
		End Sub

		''' <summary>
		''' Returns the number of elements contained in the collection.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return pageSetsInternal.Count
			End Get
		End Property

		''' <summary>
		''' Returns the item at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index of the element to get.</param>
		Default Public ReadOnly Property Item(ByVal index As Integer) As XFAPageSet
			Get
                If index < 0 OrElse index >= pageSetsInternal.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The page set index is out of range.")
                End If
                Return CType(pageSetsInternal(index), XFAPageSet)
            End Get
		End Property

		''' <summary>
		''' Returns the item with the specified name.
		''' </summary>
		''' <param name="name">The name of the element to get.</param>
		Default Public ReadOnly Property Item(ByVal name As String) As XFAPageSet
			Get
				' Returns the first page set with that name, or Nothing when none matches.
				For i As Integer = 0 To Me.Count - 1
					If Me.Item(i).Name = name Then
						Return Me.Item(i)
					End If
				Next

				Return Nothing
			End Get
		End Property

#Region "IEnumerable support"
		''' <summary>
		''' Returns a node object from the node set.
		''' </summary>
		Public ReadOnly Property Current() As Object Implements IEnumerator.Current
			Get
				Return pageSetsInternal(Me.currentIndex)
			End Get
		End Property

        ''' <summary>
        ''' Moves to the next node in the node set.
        ''' </summary>
        ''' <returns>False if the next node does not exist; true otherwise.</returns>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Me.currentIndex += 1

            If Me.currentIndex >= pageSetsInternal.Count Then
                Me.Reset()

                Return False
            End If

            Return True
        End Function

		''' <summary>
		''' Resets the Enumerator.
		''' </summary>
		Public Sub Reset() Implements IEnumerator.Reset
			Me.currentIndex = -1
		End Sub

		''' <summary>
		''' Returns the IEnumerator for this enumerable node set.
		''' </summary>
		''' <returns>The IEnumerator for this enumerable node set.</returns>
		Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return Me.pageSetsInternal.ToArray().GetEnumerator()
		End Function
#End Region

		''' <summary>
		''' Adds a pageSet to the page sets collection.
		''' </summary>
		''' <param name="pageSet">The page set to be added.</param>
		Friend Overloads Sub AddInternal(ByVal pageSet As XFAPageSet)
			Me.AddInternal(pageSetsInternal.Count, pageSet)
		End Sub

		''' <summary>
		''' Inserts a page set at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index.</param>
		''' <param name="pageSet">The page set to be inserted.</param>
		Friend Overloads Sub AddInternal(ByVal index As Integer, ByVal pageSet As XFAPageSet)
			pageSetsInternal.Insert(index, pageSet)
		End Sub

		''' <summary>
		''' Removes the page set at the specified index.
		''' </summary>
		''' <param name="index">The zero-based index of the item to remove.</param>
		Friend Overloads Sub RemoveAt(ByVal index As Integer)
			pageSetsInternal.RemoveAt(index)
		End Sub

		''' <summary>
		''' Removes the specified page set from the collection.
		''' </summary>
		''' <param name="pageSet">The page set to remove.</param>
		Friend Overloads Sub Remove(ByVal pageSet As XFAPageSet)
			pageSetsInternal.Remove(pageSet)
		End Sub

		''' <summary>
		''' Removes all of the page sets from the collection.
		''' </summary>
		Friend Overloads Sub Clear()
			pageSetsInternal.Clear()
		End Sub

		''' <summary>
		''' Returns the zero-based index of the specified item.
		''' </summary>
		''' <param name="pageSet">The element for which the index is requested.</param>
		''' <returns>The zero-based index of the item.</returns>
		Friend Overloads Function IndexOf(ByVal pageSet As XFAPageSet) As Integer
			Return pageSetsInternal.IndexOf(pageSet)
		End Function
	End Class
End Namespace
