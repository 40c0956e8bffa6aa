' Builds an area element of the XFA content tree from its XML node and, recursively, the subforms,
' nested areas, fields and exclusion groups beneath it. CreateArea links the new area to its form,
' its parent and its node, adds it to the parent's Areas list, reads its identity and geometry,
' and then passes each recognised child node to the matching factory with the area as parent.
Imports System.Xml

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Defines a group of fields and/or subforms that may be identified as a navigational group by tabbing.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFAArea
        Inherits XFAExtendedContainer

        Friend Sub New()
        End Sub

#Region "Friend Methods"

        Friend Shared Function CreateArea(ByVal areaNode As XmlNode, _
                                          ByVal myForm As XFAForm, _
                                          ByVal parent As XFAElement) As XFAArea
            Dim myArea As New XFAArea
            myArea.OwnerForm = myForm
            myArea.ParentElement = parent
            myArea.Node = areaNode
            ' The parent must be an XFAExtendedContainer, because otherwise TryCast yields Nothing
            ' and reading Areas throws. The area is added before its children are built, so it is
            ' already in the tree when they attach to it.
            TryCast(parent, XFAExtendedContainer).Areas.Add(myArea)
            ' ID and Name keep their empty-string defaults when the attribute is absent.
            If Not areaNode.Attributes("id") Is Nothing Then
                myArea.ID = areaNode.Attributes("id").Value
            End If
            If Not areaNode.Attributes("name") Is Nothing Then
                myArea.Name = areaNode.Attributes("name").Value
            End If
            myArea.XPosition = XFAUnitConverter.ToInches(areaNode, "x")
            myArea.YPosition = XFAUnitConverter.ToInches(areaNode, "y")
            myArea.ElementWidth = XFAUnitConverter.ToInches(areaNode, "w")
            myArea.ElementHeight = XFAUnitConverter.ToInches(areaNode, "h")
            For j As Integer = 0 To areaNode.ChildNodes.Count - 1
                Dim current As XmlNode = areaNode.ChildNodes(j)
                ' Child names are matched exactly, and any other child node is skipped.
                If current.Name = "subform" Then
                    XFASubform.FromXmlNode(current, myForm, myArea)
                End If
                If current.Name = "area" Then
                    'create area - parent is an area
                    CreateArea(current, myForm, myArea)
                End If
                If current.Name = "field" Then
                    Dim myField As XFAField = XFAField.Read(current, myForm, myArea)
                End If
                If current.Name = "exclGroup" Then
                    'create fields in exclusion group
                    XFAField.Read(current, myForm, myArea)
                End If
            Next
            Return myArea
        End Function

#End Region

    End Class

End Namespace
