' Reads an XFDF XmlDocument. Parse takes the href of the f element under the root and turns the
' fields element into a list of leaf fields named by their dotted path. The work takes two passes:
' ParseFieldsFlatCollection copies the nested field elements into a tree of XFDFField objects with
' Children, and ParseFieldsHierarhicalCollection walks that tree, keeping only the leaves and
' joining their names with dots. FieldsCollection and Href stay Nothing until Parse finds the
' matching elements.
Imports System.Xml
Imports GARSALIX.Components.PDF4NET.Forms

Namespace pdf4net

    Friend Class XFDFParser
        Private xfdfDocument As XmlDocument
        Private _fieldsCollection As XFDFFieldCollection
        Private _fieldList As ArrayList
        Private _href As String

        Public Sub New(ByVal xfdfDocument As XmlDocument)
            Me.xfdfDocument = xfdfDocument
        End Sub

        ''' <summary>
        ''' Returns XFDFFieldCollection object which represents parsed fields collection
        ''' </summary>
        Friend ReadOnly Property FieldsCollection() As XFDFFieldCollection
            Get
                Return _fieldsCollection
            End Get
        End Property

        Friend ReadOnly Property FieldList() As ArrayList
            Get
                Return _fieldList
            End Get
        End Property

        ''' <summary>
        ''' Returns href of the embedded pdf file
        ''' </summary>
        Public ReadOnly Property Href() As String
            Get
                Return _href
            End Get
        End Property

        Public Sub Parse()
            Dim namespaceManager As New XmlNamespaceManager(xfdfDocument.NameTable)
            ' XPath has no default namespace, so elements in the XFDF namespace are found through
            ' the xfdf prefix, and elements outside that namespace are not matched.
            namespaceManager.AddNamespace("xfdf", "http://ns.adobe.com/xfdf/")

            Dim xfdf As XmlElement = xfdfDocument.DocumentElement
            ' Only a direct child f of the root is examined, and its href is trimmed.
            Dim xfdfFile As XmlNode = xfdf.SelectSingleNode("xfdf:f", namespaceManager)
            If xfdfFile IsNot Nothing AndAlso xfdfFile.Attributes("href") IsNot Nothing Then
                _href = xfdfFile.Attributes("href").Value.Trim()
            End If

            Dim fields As XmlNode = xfdf.SelectSingleNode("xfdf:fields", namespaceManager)

            If Not fields Is Nothing Then
                _fieldsCollection = ParseFields(fields.ChildNodes, namespaceManager)
            End If
        End Sub

        Private Function ParseFields(ByVal fields As XmlNodeList, ByVal namespaceManager As XmlNamespaceManager) As XFDFFieldCollection
            Dim oCol As XFDFFieldCollection = ParseFieldsFlatCollection(fields, namespaceManager)
            oCol = ParseFieldsHierarhicalCollection(oCol)
            Return oCol
        End Function

        Private Function ParseFieldsFlatCollection(ByVal fields As XmlNodeList, ByVal namespaceManager As XmlNamespaceManager) As XFDFFieldCollection

            Dim fieldsCollection As XFDFFieldCollection = New XFDFFieldCollection

            Dim i As Integer = 0
            ' Non-element nodes such as whitespace or comments are skipped, as is any element
            ' whose trimmed name attribute is missing or empty, together with everything inside
            ' it.
            Do While i < fields.Count
                Dim fname As String = ""
                Dim fvalue As String = ""

                Dim fieldNode As XmlNode = fields(i)

                If fieldNode.NodeType = XmlNodeType.Element Then

                    If fieldNode.Attributes("name") IsNot Nothing Then
                        fname = fieldNode.Attributes("name").Value.Trim()
                    End If

                    If fname.Length > 0 Then

                        ' The field starts with an empty value and is added before its children or
                        ' value are read; the second pass uses only the tree this builds.
                        Dim newField As New XFDFField(fname, fvalue)

                        fieldsCollection.Add(newField)

                        Dim childFields As XmlNodeList = fieldNode.SelectNodes("xfdf:field", namespaceManager)

                        ' A field with child field elements gets no value of its own. A leaf takes
                        ' the InnerText of its first value element, or keeps the empty string if
                        ' there is none.
                        If childFields.Count > 0 Then
                            ' populate childs
                            newField.Children = ParseFieldsFlatCollection(childFields, namespaceManager)
                        Else
                            Dim fieldValue As XmlNode = fieldNode.SelectSingleNode("xfdf:value", namespaceManager)
                            If fieldValue IsNot Nothing Then
                                ' set field value
                                newField.Value = fieldValue.InnerText
                            End If
                        End If
                    End If
                End If

                i += 1
            Loop

            Return fieldsCollection
        End Function

        Private Function ParseFieldsHierarhicalCollection(ByVal fields As XFDFFieldCollection) As XFDFFieldCollection
            Dim fieldDictionary As XFDFFieldCollection = New XFDFFieldCollection
            Dim i As Integer = 0
            Do While i < fields.Count
                ' Each top-level field starts its full name with its own name.
                ParseField(fieldDictionary, fields(i).Name, fields(i))
                i += 1
            Loop
            Return fieldDictionary
        End Function

        Private Sub ParseField(ByVal fieldDictionary As XFDFFieldCollection, ByVal fieldFullName As String, ByVal field As XFDFField)
            Dim i As Integer
            ' Recurses down Children, appending "." and the child's name at each level, and adds
            ' only leaves. Example: a with child b valued 1 and child c holding d valued 2 gives
            ' a.b = 1 and a.c.d = 2, and neither a nor c is added. An empty Children collection
            ' counts as a leaf.
            If field.Children IsNot Nothing AndAlso field.Children.Count > 0 Then
                i = 0
                Do While i < field.Children.Count
                    ParseField(fieldDictionary, fieldFullName & "." & field.Children(i).Name, field.Children(i))
                    i += 1
                Loop
            Else
                Dim newField As New XFDFField(fieldFullName, field.Value)
                fieldDictionary.Add(newField)
            End If
        End Sub
    End Class

End Namespace
