Imports System.Xml

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Reads values of the XFA form (XFADomUtils) under the names the form uses.
    ''' </summary>
    Friend Class XFAReader
        Inherits XFAUtilities.XFADomUtils

        ''' <summary>
        ''' The paths of the values in the data nodes, as XFADataPath objects.
        ''' </summary>
        Friend Shared Function ImportDataTransferProperties(ByVal nodes As XmlNodeList) As ArrayList
            Return GetDataPaths(nodes)
        End Function

        Friend Shared Function ConvertToDate(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalDate(canonicalValue)
        End Function

        Friend Shared Function ConvertToTime(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalTime(canonicalValue)
        End Function

        Friend Shared Function ConvertToDateTime(ByVal canonicalValue As String) As DateTime
            Return ParseCanonicalDateTime(canonicalValue)
        End Function

        Friend Shared Function GetElementValue(ByVal node As XmlNode, ByVal attributeName As String) As String
            Return GetNodeAttributeValue(node, attributeName)
        End Function
    End Class

    ''' <summary>
    ''' Measurements of the XFA template in inches.
    ''' </summary>
    Friend Class XFAUnitConverter

        ''' <summary>
        ''' A measurement attribute in inches; "72pt" and "2.54cm" give 1.
        ''' </summary>
        Friend Shared Function ToInches(ByVal node As XmlNode, ByVal attributeName As String) As Single
            Return XFAUtilities.XFADomUtils.GetSizeAttributeValue(node, attributeName) / 72.0F
        End Function
    End Class

    ''' <summary>
    ''' Measurements of the XFA template in points.
    ''' </summary>
    Friend Class PDFUtility

        Friend Shared Function ParseMeasure(ByVal node As XmlNode, ByVal attributeName As String) As Single
            Return XFAUtilities.XFADomUtils.GetSizeAttributeValue(node, attributeName)
        End Function
    End Class

End Namespace
