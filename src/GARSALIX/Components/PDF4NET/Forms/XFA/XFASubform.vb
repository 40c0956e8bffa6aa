' Builds a subform tree from XFA template XML and writes its data back out. FromXmlNode first
' registers the new subform with its parent, then reads id, name, visibility, position, size and
' locale from attributes. It then walks the child elements: it recurses into nested subforms and
' passes areas, fields and exclusion groups to their own readers with this subform as parent. Page
' sets are kept in a separate collection and fill in any dimension still at zero. SaveToDataset
' later visits nested subforms, page sets, areas and fields in that order, wrapping them in an
' element named after the subform when its binding allows.
Imports System.Xml
Imports XFAUtilities

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Represents an XFA subform.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFASubform
        Inherits XFAExtendedContainer
        Private pageSetCollection As XFAPageSetCollection = New XFAPageSetCollection()

        Protected contentVisibility As XFAContentVisibility
        Private exclusiveBreakValue As Boolean
        ''' <summary>
        ''' Stays "once" unless a bind child sets it; SaveToDataset writes no element of its own for
        ''' a subform whose value is "none".
        ''' </summary>
        Private bindMatch As String = "once"

        Friend Sub New()
            ' Default for a subform built here; FromXmlNode then overwrites the locale with the
            ' node's attribute.
            Me.locale = "en-US"
        End Sub

        ''' <summary>
        ''' Gets all page sets in this subform.
        ''' </summary>
        Public ReadOnly Property PageSets() As XFAPageSetCollection
            Get
                Return pageSetCollection
            End Get
        End Property

        ''' <summary>
        ''' Gets this content visibility.
        ''' </summary>
        Public Property Visibility() As XFAContentVisibility
            Get
                Return contentVisibility
            End Get
            Friend Set(ByVal value As XFAContentVisibility)
                contentVisibility = value
            End Set
        End Property


        Friend Property ExclusiveBreak() As Boolean
            Get
                Return exclusiveBreakValue
            End Get
            Set(ByVal value As Boolean)
                exclusiveBreakValue = value
            End Set
        End Property

        Friend Property BindMatchAttribute() As String
            Get
                Return bindMatch
            End Get
            Set(ByVal value As String)
                bindMatch = value
            End Set
        End Property

        Protected Friend Overrides Sub Clear()
            ' Each page set is cleared before the collection is emptied. The reference is dropped
            ' afterwards, and the inherited containers are cleared last.
            For i As Integer = 0 To pageSetCollection.Count - 1
                pageSetCollection.Item(i).Clear()
            Next
            pageSetCollection.Clear()
            pageSetCollection = Nothing

            MyBase.Clear()
        End Sub

        Friend Shared Function FromXmlNode(ByVal subformNode As XmlNode, ByVal form As XFAForm, ByVal parent As XFAElement) As XFASubform
            Dim subform As New XFASubform()
            subform.Form = form
            subform.Parent = parent
            subform.Node = subformNode
            ' Registration happens before any child is read, so each nested subform reached by the
            ' recursion below is already attached to its parent. Since XFASubform is itself an
            ' XFAExtendedContainer, nested subforms take this first branch.
            If TypeOf parent Is XFAExtendedContainer Then
                CType(parent, XFAExtendedContainer).Subforms.Add(subform)
            End If
            If TypeOf parent Is XFAForm Then
                CType(parent, XFAForm).Subforms.Add(subform)
            End If

            subform.Id = XFADomUtils.GetNodeAttributeValue(subformNode, "id")
            subform.Name = XFADomUtils.GetNodeAttributeValue(subformNode, "name")
            subform.Visibility = XFADomUtils.GetNodeVisibility(subformNode)
            ' Sizes are converted to points and a missing one comes back as 0, so x="1in" gives
            ' 72.
            subform.X = XFADomUtils.GetSizeAttributeValue(subformNode, "x")
            subform.Y = XFADomUtils.GetSizeAttributeValue(subformNode, "y")
            subform.Width = XFADomUtils.GetSizeAttributeValue(subformNode, "w")
            subform.Height = XFADomUtils.GetSizeAttributeValue(subformNode, "h")
            subform.Locale = XFADomUtils.GetNodeAttributeValue(subformNode, "locale")
            ' Underscores become hyphens, so "de_DE" is stored as "de-DE".
            subform.Locale = subform.Locale.Replace("_", "-")
            ' Only a subform directly under the form falls back to "en-US"; a nested subform that
            ' declares no locale keeps an empty one.
            If TypeOf parent Is XFAForm AndAlso subform.Locale.Length = 0 Then
                subform.Locale = "en-US"
            End If

            For i As Integer = 0 To subformNode.ChildNodes.Count - 1
                Dim childNode As XmlNode = subformNode.ChildNodes(i)
                ' Only startNew="1" counts as true. When there are several break children, the
                ' last one decides.
                If childNode.Name = "break" Then
                    Dim startNew As String = XFADomUtils.GetNodeAttributeValue(childNode, "startNew")
                    subform.ExclusiveBreak = (startNew = "1")
                End If
                If childNode.Name = "bind" Then
                    subform.BindMatchAttribute = XFADomUtils.GetNodeAttributeValue(childNode, "match")
                End If
                If childNode.Name = "pageSet" Then
                    Dim pageSet As XFAPageSet = XFAPageSet.CreateFromXmlNode(childNode, form, subform)
                    ' Only coordinates still at 0 are taken from the first page area, so values
                    ' set on the subform itself win. For example, a subform with no w whose first
                    ' page area is 612 wide ends up 612 wide.
                    If pageSet.PageAreas.Count > 0 Then
                        ' Assume that the subform object has its dimension
                        ' attributes equal to the first PageArea dimension attributes.
                        Dim pageArea As XFAPageArea = pageSet.PageAreas.Item(0)
                        If subform.X = 0 Then
                            subform.X = pageArea.X
                        End If
                        If subform.Y = 0 Then
                            subform.Y = pageArea.Y
                        End If
                        If subform.Width = 0 Then
                            subform.Width = pageArea.Width
                        End If
                        If subform.Height = 0 Then
                            subform.Height = pageArea.Height
                        End If
                    End If
                End If
                If childNode.Name = "subform" Then
                    ' The returned subform is not needed because this call has already added it to
                    ' this subform's Subforms.
                    FromXmlNode(childNode, form, subform)
                End If
                If childNode.Name = "area" Then
                    XFAArea.CreateArea(childNode, form, subform)
                End If
                If childNode.Name = "field" Then
                    Dim field As XFAField = XFAField.Read(childNode, form, subform)
                End If
                If childNode.Name = "exclGroup" Then
                    XFAField.Read(childNode, form, subform)
                End If
            Next
            Return subform
        End Function

        ''' <summary>
        ''' The inherited definition is updated first, then each page set in order.
        ''' </summary>
        Protected Friend Overrides Sub UpdateTemplateDefinition()
            MyBase.UpdateTemplateDefinition()

            For i As Integer = 0 To Me.PageSets.Count - 1
                Me.PageSets.Item(i).UpdateTemplateDefinition()
            Next
        End Sub

        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As System.Xml.XmlTextWriter, ByVal includeNamespace As Boolean)
            ' The wrapper element is written only when the subform has a name and its binding is
            ' not "none"; otherwise its children go straight into the enclosing element. The same
            ' test closes the element below, so the name and binding have to stay unchanged during
            ' the write for the XML to stay balanced.
            If name.Length > 0 AndAlso Me.BindMatchAttribute <> "none" Then
                xtw.WriteStartElement(name)
            End If

            ' The output order is always nested subforms, then page sets, areas and fields,
            ' whatever their order in the template.
            For i As Integer = 0 To Me.Subforms.Count - 1
                Me.Subforms.Item(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Me.PageSets.Count - 1
                Me.PageSets.Item(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Me.Areas.Count - 1
                Me.Areas.Item(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Me.Fields.Count - 1
                Me.Fields.Item(i).SaveToDataset(xtw, includeNamespace)
            Next
            If name.Length > 0 AndAlso Me.BindMatchAttribute <> "none" Then
                xtw.WriteEndElement()
            End If
        End Sub

        ''' <summary>
        ''' The layout attribute of the subform ("position", "tb", "lr-tb", ...), "position" when
        ''' absent.
        ''' </summary>
        Friend ReadOnly Property Layout() As String
            Get
                ' A subform without an XML node reports the "position" default.
                If xmlNode Is Nothing Then Return "position"
                Return XFADomUtils.GetNodeAttributeValue(xmlNode, "layout", "position")
            End Get
        End Property

        ''' <summary>
        ''' True when the subform holds page sets of its own.
        ''' </summary>
        Friend ReadOnly Property ContainsPageSet() As Boolean
            Get
                Return pageSetCollection.Count > 0
            End Get
        End Property
    End Class
End Namespace
