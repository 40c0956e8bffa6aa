Imports System.Xml
Imports GARSALIX.Components.PDF4NET.Forms.XFA

Namespace XFAXmlHelpers
    ''' <summary>
    ''' The helpers that read XFA template and data nodes (XFADomUtils), under the names the field
    ''' readers use.
    ''' </summary>
    Friend Class XFAXmlHelper
        Inherits XFAUtilities.XFADomUtils

        Friend Shared Function GetAttributeValue(ByVal node As XmlNode, ByVal attributeName As String) As String
            Return GetNodeAttributeValue(node, attributeName)
        End Function

        Friend Shared Function GetNodeAttribute(ByVal node As XmlNode, ByVal attributeName As String) As String
            Return GetNodeAttributeValue(node, attributeName)
        End Function

        ''' <summary>
        ''' A measurement attribute ("2in", "10mm", "12pt") in points.
        ''' </summary>
        Friend Shared Function GetAttributeValueAsUnit(ByVal node As XmlNode, ByVal attributeName As String) As Single
            Return GetSizeAttributeValue(node, attributeName)
        End Function

        Friend Shared Function ParseDimension(ByVal node As XmlNode, ByVal attributeName As String) As Single
            Return GetSizeAttributeValue(node, attributeName)
        End Function

        ''' <summary>
        ''' The text of a value node (the text of its first child), "" when it has none.
        ''' </summary>
        Friend Shared Function GetValueNodeValue(ByVal node As XmlNode) As String
            Return GetNodeValue(node)
        End Function

        Friend Shared Function GetValueNodeValue(ByVal node As XmlNode, ByVal defaultValue As String) As String
            Return GetNodeValue(node, defaultValue)
        End Function

        ''' <summary>
        ''' The content type a value node holds, named by its first child ("text", "date", ...).
        ''' </summary>
        Friend Shared Function GetTypeFromValueNode(ByVal node As XmlNode) As XFAContentType
            Return GetNodeContentType(node)
        End Function

        Friend Shared Function GetUITypeName(ByVal node As XmlNode) As String
            Return GetUIType(node)
        End Function

        Friend Shared Function GetPresence(ByVal node As XmlNode) As XFAContentVisibility
            Return GetNodeVisibility(node)
        End Function

        Friend Shared Function GetAccess(ByVal node As XmlNode) As XFAContentAccess
            Return GetNodeAccess(node)
        End Function

        ''' <summary>
        ''' The accessibility note of a field: the text of its assist/toolTip element, "" when it
        ''' has none.
        ''' </summary>
        Friend Shared Function GetAccessNote(ByVal node As XmlNode) As String
            For i As Integer = 0 To node.ChildNodes.Count - 1
                If node.ChildNodes(i).Name = "assist" Then
                    For j As Integer = 0 To node.ChildNodes(i).ChildNodes.Count - 1
                        If node.ChildNodes(i).ChildNodes(j).Name = "toolTip" Then Return node.ChildNodes(i).ChildNodes(j).InnerText
                    Next
                End If
            Next
            Return ""
        End Function

        Friend Shared Function ParseDate(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalDate(canonicalValue)
        End Function

        Friend Shared Function ParseTime(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalTime(canonicalValue)
        End Function

        Friend Shared Function ParseDateTime(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalDateTime(canonicalValue)
        End Function
    End Class
End Namespace
