' Adds to the basic container three child lists, for subforms, areas and fields, and runs
' tree-wide operations through them. Clear, UpdateTemplateDefinition and SaveToDataset each
' recurse into the children in the same order: subforms, then areas, then fields. After Clear the
' lists are set to Nothing, so the other operations and the list properties can no longer be used
' on that instance.
Imports System.Xml

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Defines a base class for those elements that can define subsequent XFA element templates.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class XFAExtendedContainer
        Inherits XFABasicContainer

#Region "Private Variables"
        ''' <summary>
        ''' Created empty with the object, and factories such as XFAArea.CreateArea fill them by
        ''' adding each child to its parent's list.
        ''' </summary>
        Protected subformList As New XFASubformCollection
        Protected areaList As New XFAAreaCollection
        Protected fieldList As New XFAFieldCollection

#End Region

        Friend Sub New()
        End Sub

#Region "Protected Methods"
        ''' <summary>
        ''' Each child is cleared before its list is emptied, so the whole subtree drops its
        ''' references. MyBase.Clear runs last and drops this element's own parent, form and node.
        ''' </summary>
        Protected Friend Overrides Sub Clear()

            For i As Integer = 0 To subformList.Count - 1
                subformList(i).Clear()
            Next
            subformList.Clear()
            subformList = Nothing

            For i As Integer = 0 To areaList.Count - 1
                areaList(i).Clear()
            Next
            areaList.Clear()
            areaList = Nothing

            For i As Integer = 0 To fieldList.Count - 1
                fieldList(i).Clear()
            Next
            fieldList.Clear()
            fieldList = Nothing
            MyBase.Clear()
        End Sub

        Protected Friend Overrides Sub UpdateTemplateDefinition()
            For i As Integer = 0 To Subforms.Count - 1
                Subforms(i).UpdateTemplateDefinition()
            Next
            For i As Integer = 0 To Areas.Count - 1
                Areas(i).UpdateTemplateDefinition()
            Next
            For i As Integer = 0 To Fields.Count - 1
                Fields(i).UpdateTemplateDefinition()
            Next
        End Sub

        ''' <summary>
        ''' A named container wraps its children in an element of that name, while an unnamed one
        ''' writes its children straight into the enclosing element. Inside it, output is grouped by
        ''' kind (subforms, areas, fields) and does not follow the order of the source XML. For
        ''' example, the name "order" with one field child gives &lt;order&gt;, then the field's
        ''' output, then &lt;/order&gt;.
        ''' </summary>
        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As XmlTextWriter, ByVal includeNamespace As Boolean)
            'if name is not empty write node name start
            If nameValue.Length > 0 Then
                xtw.WriteStartElement(nameValue)
            End If

            For i As Integer = 0 To Subforms.Count - 1
                Subforms(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Areas.Count - 1
                Areas(i).SaveToDataset(xtw, includeNamespace)
            Next

            For i As Integer = 0 To Fields.Count - 1
                Fields(i).SaveToDataset(xtw, includeNamespace)
            Next

            If nameValue.Length > 0 Then
                'write end element tag
                xtw.WriteEndElement()
            End If
        End Sub

#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Gets the subforms contained within this area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Subforms() As XFASubformCollection
            Get
                Return subformList
            End Get
        End Property

        ''' <summary>
        ''' Gets the areas contained within this area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Areas() As XFAAreaCollection
            Get
                Return areaList
            End Get
        End Property

        ''' <summary>
        ''' Gets the fields contained within this area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Fields() As XFAFieldCollection
            Get
                Return fieldList
            End Get
        End Property
#End Region

    End Class

End Namespace
