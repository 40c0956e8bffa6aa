Imports System.Xml

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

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

End Namespace
