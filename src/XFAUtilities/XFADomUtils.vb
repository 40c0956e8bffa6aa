' Reads typed values out of XFA template and data XML: canonical dates and times, measurements in
' points, attribute text, the enumerations for access, presence and content type, and a few
' child-element lookups. Attribute reads go through GetNodeAttributeValue, which trims the text
' and substitutes a default when the attribute is missing, and most other helpers build on it.
' GetDataPaths walks a data subtree and turns each value node into an XFADataPath. Each path runs
' from the data root down to the leaf, and every step is indexed among its same-named siblings.
Imports System.Globalization
Imports System.Xml
Imports GARSALIX.Components.PDF4NET.Forms.XFA

Namespace XFAUtilities
    ''' <summary>
    ''' Helper methods for reading values from XFA template and data nodes.
    ''' </summary>
    Friend Class XFADomUtils

        ''' <summary>
        ''' Parses an XFA canonical date-time value (date, optionally followed by 'T' and a time).
        ''' </summary>
        Friend Shared Function ParseCanonicalDateTime(ByVal canonicalValue As String) As DateTime
            ' Without a 'T' the whole text is the date, and the time defaults to midnight.
            Dim datePart As String = canonicalValue
            Dim timePart As String = "00:00:00"
            ' The split is at the first 'T': "2021-03-04T10:15" gives the date "2021-03-04" and
            ' the time "10:15".
            Dim separatorIndex As Integer = canonicalValue.IndexOf("T"c)
            If separatorIndex <> -1 Then
                datePart = canonicalValue.Substring(0, separatorIndex)
                timePart = canonicalValue.Substring(separatorIndex + 1)
            End If
            Dim dateValue As DateTime = ParseCanonicalDate(datePart)
            Dim timeValue As DateTime = ParseCanonicalTime(timePart)
            ' The date supplies year, month and day, and the time supplies the rest, so
            ' "2021-03-04T10:15:30.5" becomes 2021-03-04 10:15:30.500. The time zone was already
            ' dropped by ParseCanonicalTime, and no offset is applied.
            Dim result As New DateTime(dateValue.Year, dateValue.Month, dateValue.Day, timeValue.Hour, timeValue.Minute, timeValue.Second, timeValue.Millisecond)
            Return result
        End Function

        ''' <summary>
        ''' Parses an XFA canonical date value (YYYY, YYYY-MM or YYYY-MM-DD).
        ''' </summary>
        Friend Shared Function ParseCanonicalDate(ByVal canonicalDate As String) As DateTime
            ' Hyphens are removed so that compact and extended forms parse alike: "2020-07" and
            ' "202007" both become "202007".
            Dim digits As String = canonicalDate.Replace("-", "")
            ' Only 4, 6 or 8 digits are accepted, meaning a year, a year and month, or a full
            ' date.
            If digits.Length <> 4 AndAlso digits.Length <> 6 AndAlso digits.Length <> 8 Then
                Throw New ArgumentException("Invalid XFA canonical date: " & canonicalDate, canonicalDate)
            End If
            For i As Integer = 0 To digits.Length - 1
                If Not Char.IsDigit(digits(i)) Then
                    Throw New ArgumentException("Invalid XFA canonical date: " & canonicalDate, canonicalDate)
                End If
            Next
            Dim year As Integer = Integer.Parse(digits.Substring(0, 4))
            ' Missing parts default to 1, so "2020-07" becomes 1 July 2020. An out-of-range value
            ' such as "2020-13" passes the digit checks and is rejected by the DateTime
            ' constructor.
            Dim month As Integer = 1
            Dim day As Integer = 1
            If digits.Length >= 6 Then
                month = Integer.Parse(digits.Substring(4, 2))
            End If
            If digits.Length = 8 Then
                day = Integer.Parse(digits.Substring(6, 2))
            End If
            Dim result As New DateTime(year, month, day)
            Return result
        End Function

        ''' <summary>
        ''' Parses an XFA canonical time value (HH, HH:MM or HH:MM:SS, optionally with fraction and time zone).
        ''' </summary>
        Friend Shared Function ParseCanonicalTime(ByVal canonicalTime As String) As DateTime
            Dim timeText As String = canonicalTime
            ' Everything from the first '+', '-' or 'Z' onward is treated as a time zone
            ' designator and discarded, so "10:15:30Z" and "10:15:30+02:00" both keep "10:15:30".
            Dim position As Integer = timeText.IndexOfAny(New Char() {"+"c, "-"c, "Z"c})
            If position <> -1 Then
                timeText = timeText.Substring(0, position)
            End If
            Dim hour As Integer = 0
            Dim minute As Integer = 0
            Dim second As Integer = 0
            Dim millisecond As Integer = 0
            position = timeText.IndexOf("."c)
            If position <> -1 Then
                Try
                    ' The fraction is padded with zeros and cut to three digits, so ".5" gives 500
                    ' ms and ".12345" gives 123 ms. A fraction that does not parse leaves the
                    ' milliseconds at 0.
                    millisecond = Integer.Parse((timeText.Substring(position + 1) & "00").Substring(0, 3))
                Catch
                End Try
                timeText = timeText.Substring(0, position)
            End If
            ' After the colons are removed, 2, 4 or 6 digits mean hours, hours and minutes, or a
            ' full time.
            timeText = timeText.Replace(":", "")
            If timeText.Length <> 2 AndAlso timeText.Length <> 4 AndAlso timeText.Length <> 6 Then
                Throw New ArgumentException("Invalid XFA canonical time: " & canonicalTime, canonicalTime)
            End If
            For i As Integer = 0 To timeText.Length - 1
                If Not Char.IsDigit(timeText(i)) Then
                    Throw New ArgumentException("Invalid XFA canonical time: " & canonicalTime, canonicalTime)
                End If
            Next
            hour = Integer.Parse(timeText.Substring(0, 2))
            If timeText.Length >= 4 Then
                minute = Integer.Parse(timeText.Substring(2, 2))
            End If
            If timeText.Length = 6 Then
                second = Integer.Parse(timeText.Substring(4, 2))
            End If
            ' Only the time of day carries meaning. The date is fixed at 1 January of year 1, and
            ' ParseCanonicalDateTime discards it.
            Return New DateTime(1, 1, 1, hour, minute, second, millisecond)
        End Function

        ''' <summary>
        ''' Reads a measurement attribute and converts it to points.
        ''' </summary>
        Friend Shared Function GetSizeAttributeValue(ByVal node As XmlNode, ByVal attributeName As String) As Single
            ' A number without a unit suffix is taken as inches, using the same factor as "in".
            Dim factor As Single = 72.0F
            Dim hasUnit As Boolean = False
            Dim sizeText As String = GetNodeAttributeValue(node, attributeName, "0")
            If sizeText.EndsWith("in") Then
                factor = 72.0F
                hasUnit = True
            End If
            If sizeText.EndsWith("cm") Then
                ' This is 72 points per inch divided by 2.54 centimetres per inch, so "2.54cm"
                ' gives about 72.
                factor = 28.346457F
                hasUnit = True
            End If
            If sizeText.EndsWith("mm") Then
                ' One tenth of the centimetre factor, so "10mm" gives about 28.35.
                factor = 2.8346457F
                hasUnit = True
            End If
            If sizeText.EndsWith("pt") Then
                factor = 1.0F
                hasUnit = True
            End If
            If hasUnit Then
                ' Every recognized unit is two characters long, so cutting two characters leaves
                ' the number: "8.5in" becomes "8.5" and then 612.
                sizeText = sizeText.Substring(0, sizeText.Length - 2)
            End If
            ' The invariant culture makes the dot the decimal separator regardless of the thread
            ' culture. Text that is not a number yields 0 instead of an exception.
            Try
                Return Single.Parse(sizeText.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture) * factor
            Catch
                Return 0.0F
            End Try
        End Function

        ''' <summary>
        ''' Gets the trimmed value of an attribute or an empty string if the attribute is missing.
        ''' </summary>
        Friend Shared Function GetNodeAttributeValue(ByVal node As XmlNode, ByVal attributeName As String) As String
            Return GetNodeAttributeValue(node, attributeName, "")
        End Function

        ''' <summary>
        ''' Gets the trimmed value of an attribute or the default value if the attribute is missing.
        ''' </summary>
        Friend Shared Function GetNodeAttributeValue(ByVal node As XmlNode, ByVal attributeName As String, ByVal defaultValue As String) As String
            Dim value As String = defaultValue
            ' Attributes is Nothing for nodes that are not elements, which are treated like a
            ' missing attribute. The default value itself is returned untrimmed.
            If node.Attributes IsNot Nothing AndAlso node.Attributes(attributeName) IsNot Nothing Then
                value = node.Attributes(attributeName).Value.Trim()
            End If
            Return value
        End Function

        ''' <summary>
        ''' Gets the access mode declared on a node.
        ''' </summary>
        Friend Shared Function GetNodeAccess(ByVal node As XmlNode) As XFAContentAccess
            Dim access As XFAContentAccess = XFAContentAccess.Open
            Dim accessText As String = GetNodeAttributeValue(node, "access")
            If accessText.Length > 0 Then
                ' The text is matched to an XFAContentAccess member ignoring case, and text naming
                ' no member makes Enum.Parse throw. A missing or blank attribute stays Open.
                access = CType([Enum].Parse(GetType(XFAContentAccess), accessText, True), XFAContentAccess)
            End If
            Return access
        End Function

        ''' <summary>
        ''' Gets the visibility declared on a node.
        ''' </summary>
        Friend Shared Function GetNodeVisibility(ByVal node As XmlNode) As XFAContentVisibility
            Dim visibility As XFAContentVisibility = XFAContentVisibility.Visible
            Dim presence As String = GetNodeAttributeValue(node, "presence")
            If presence.Length > 0 Then
                ' Matching works the same way for presence; a missing or blank attribute gives
                ' Visible.
                visibility = CType([Enum].Parse(GetType(XFAContentVisibility), presence, True), XFAContentVisibility)
            End If
            Return visibility
        End Function

        ''' <summary>
        ''' Gets the content type given by the first child of a node.
        ''' </summary>
        Friend Shared Function GetNodeContentType(ByVal node As XmlNode) As XFAContentType
            Dim contentType As XFAContentType = XFAContentType.Null
            Dim firstChild As XmlNode = node.FirstChild
            If firstChild IsNot Nothing Then
                Dim typeName As String = firstChild.Name
                ' The first child's name must match an XFAContentType member, ignoring case, or
                ' Enum.Parse throws. A node without children gives Null.
                contentType = CType([Enum].Parse(GetType(XFAContentType), typeName, True), XFAContentType)
            End If
            Return contentType
        End Function

        ''' <summary>
        ''' Gets the text of the first child of a node or an empty string.
        ''' </summary>
        Friend Shared Function GetNodeValue(ByVal node As XmlNode) As String
            Return GetNodeValue(node, "")
        End Function

        ''' <summary>
        ''' Gets the text of the first child of a node or the default value.
        ''' </summary>
        Friend Shared Function GetNodeValue(ByVal node As XmlNode, ByVal defaultValue As String) As String
            Dim value As String = defaultValue
            Dim firstChild As XmlNode = node.FirstChild
            If firstChild IsNot Nothing Then
                ' InnerText of the first child includes the text of any nested elements; a node
                ' without children returns the default.
                value = firstChild.InnerText
            End If
            Return value
        End Function

        ''' <summary>
        ''' Gets the name of the user interface element of a field node.
        ''' </summary>
        Friend Shared Function GetUIType(ByVal node As XmlNode) As String
            Dim uiType As String = ""
            For i As Integer = 0 To node.ChildNodes.Count - 1
                ' Only the first "ui" child is examined: its first child's name is the result, and
                ' an empty ui element gives "".
                If node.ChildNodes(i).Name = "ui" Then
                    If node.ChildNodes(i).FirstChild IsNot Nothing Then
                        uiType = node.ChildNodes(i).FirstChild.Name
                    End If
                    Exit For
                End If
            Next
            Return uiType
        End Function

        ''' <summary>
        ''' Gets the data reference of a node bound by dataRef.
        ''' </summary>
        Friend Shared Function GetBindReference(ByVal node As XmlNode) As String
            Dim reference As String = ""
            For i As Integer = 0 To node.ChildNodes.Count - 1
                If node.ChildNodes(i).Name = "bind" Then
                    Dim match As String = GetNodeAttributeValue(node.ChildNodes(i), "match")
                    ' Only the first bind child counts. If its match is anything other than
                    ' "dataRef", the result is "" even when a ref is present.
                    If Not (match = "dataRef") Then
                        Exit For
                    End If
                    reference = GetNodeAttributeValue(node.ChildNodes(i), "ref")
                    Exit For
                End If
            Next
            Return reference
        End Function

        ''' <summary>
        ''' Collects the paths of all value nodes in the given data nodes.
        ''' </summary>
        Friend Shared Function GetDataPaths(ByVal nodes As XmlNodeList) As ArrayList
            Dim paths As New ArrayList()
            For i As Integer = 0 To nodes.Count - 1
                CollectDataPaths(nodes(i), paths)
            Next
            Return paths
        End Function

        Private Shared Sub CollectDataPaths(ByVal node As XmlNode, ByVal paths As ArrayList)
            Dim href As String = GetNodeAttributeValue(node, "href", "")
            ' A value node has either exactly one text child, or no children plus an href
            ' attribute. Any other node is searched recursively for value nodes below it.
            If (node.ChildNodes.Count = 1 AndAlso TypeOf node.ChildNodes(0) Is XmlText) OrElse (node.ChildNodes.Count = 0 AndAlso href.Length > 0) Then
                Dim path As New XFADataPath()
                ' The loop climbs until it reaches an element named literally "xfa:data", so the
                ' node must lie under such an element; that ancestor is not included in the path.
                Do While node.Name <> "xfa:data"
                    Dim pathItem As New XFADataPathItem()
                    pathItem.Name = node.LocalName
                    ' The path is built bottom-up, so only the first item created, the starting
                    ' node, is the leaf.
                    pathItem.IsLeaf = (path.Count = 0)
                    If pathItem.IsLeaf Then
                        ' Blank text is stored as Nothing. An empty node with an href then gets
                        ' "imagehref:" followed by the href.
                        pathItem.Value = If(node.InnerText.Trim() = "", Nothing, node.InnerText.Trim())
                        If pathItem.Value Is Nothing AndAlso href.Length > 0 Then
                            pathItem.Value = "imagehref:" & href
                        End If
                    End If
                    pathItem.Index = GetNodeIndex(node, node.ParentNode.ChildNodes, pathItem.IsLeaf)
                    ' Inserting at position 0 puts the outermost element first and the leaf last:
                    ' <a><b>x</b></a> under xfa:data gives the path a, b.
                    path.Insert(0, pathItem)
                    node = node.ParentNode
                Loop
                paths.Add(path)
                Return
            End If
            For i As Integer = 0 To node.ChildNodes.Count - 1
                CollectDataPaths(node.ChildNodes(i), paths)
            Next
        End Sub

        ''' <summary>
        ''' Counts same-named siblings of the same kind up to and including the node, starting at -1
        ''' so the first match is 0. For a leaf it counts text-only or empty siblings; for an inner
        ''' node it counts siblings whose first child is not text. Take siblings
        ''' &lt;v&gt;1&lt;/v&gt;, &lt;v&gt;&lt;w&gt;2&lt;/w&gt;&lt;/v&gt;, &lt;v&gt;3&lt;/v&gt;: the
        ''' third has leaf index 1, and the second has inner index 0.
        ''' </summary>
        Private Shared Function GetNodeIndex(ByVal node As XmlNode, ByVal siblings As XmlNodeList, ByVal isLeaf As Boolean) As Integer
            Dim index As Integer = -1
            For i As Integer = 0 To siblings.Count - 1
                Dim sibling As XmlNode = siblings(i)
                If sibling.Name = node.Name Then
                    If isLeaf Then
                        If (sibling.ChildNodes.Count = 1 AndAlso TypeOf sibling.ChildNodes(0) Is XmlText) OrElse sibling.ChildNodes.Count = 0 Then
                            index += 1
                        End If
                    ElseIf sibling.ChildNodes.Count > 0 AndAlso Not (TypeOf sibling.ChildNodes(0) Is XmlText) Then
                        index += 1
                    End If
                End If
                If sibling Is node Then
                    Exit For
                End If
            Next
            Return index
        End Function

        ''' <summary>
        ''' The accessibility note of a field: the text of its assist/toolTip element, "" when it
        ''' has none.
        ''' </summary>
        Friend Shared Function GetAccessNote(ByVal node As XmlNode) As String
            ' Gives the text of the first toolTip found inside an assist child; assist children
            ' without a toolTip are passed over.
            For i As Integer = 0 To node.ChildNodes.Count - 1
                If node.ChildNodes(i).Name = "assist" Then
                    For j As Integer = 0 To node.ChildNodes(i).ChildNodes.Count - 1
                        If node.ChildNodes(i).ChildNodes(j).Name = "toolTip" Then Return node.ChildNodes(i).ChildNodes(j).InnerText
                    Next
                End If
            Next
            Return ""
        End Function

        Public Sub New()
        End Sub
    End Class
End Namespace
