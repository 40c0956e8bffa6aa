Imports XFAUtilities

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Base class for all XFA field classes. It provides the basic behavior of a 
    ''' form field. It supports specific visualization options like position (X/Y), 
    ''' width and height, placement, margins, content access and visibility. Structural
    ''' containers include form layout elements such as subforms and various 
    ''' layout managers, which can include text ﬁelds, radio button ﬁelds, etc. 
    ''' Form ﬁelds, then, hold the data to be entered or displayed.
    ''' All data bound field classes (controls) derived from this class expose a Value 
    ''' property which provides access to the current field value. Depending on the 
    ''' control type, the returned Value can be a string, a decimal number, an integer,
    ''' a date/time value, a boolean value, etc.
    ''' </summary>
    ''' <seealso cref="XFAElement" />
    ''' <seealso cref="GARSALIX.Components.PDF4NET.Forms.XFA.XFABasicContainer" />
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFAField
        Inherits XFABasicContainer

        ''' <summary>Specifies the minimum width of the field.</summary>
        Protected minWidth As Single
        ''' <summary>Specifies the maximum width of the field.</summary>
        Protected maxWidth As Single

        ''' <summary>Specifies the minimum height of the field.</summary>
        Protected minHeight As Single
        ''' <summary>Specifies the maximum height of the field.</summary>
        Protected maxHeight As Single

        ''' <summary>Specifies the field's picture clause.</summary>
        Protected picture As String

        ''' <summary>Holds the data reference.</summary>
        Protected bindReference As String
        ''' <summary>Holds the full field path.</summary>
        Private fieldFullPath As String

        ''' <summary>Specifies the content access.</summary>
        Protected contentAccess As XFAContentAccess = XFAContentAccess.Open
        ''' <summary>Specifies the visibility of the field.</summary>
        Protected contentVisibility As XFAContentVisibility = XFAContentVisibility.Visible

        ''' <summary>Holds the internal value of the field.</summary>
        Protected internalValue As Object = Nothing
        ''' <summary>Specifies the field's value content type.</summary>
        Protected contentValueType As XFAContentType = XFAContentType.Null

        ''' <summary>Indicates whether the field value is being updated.</summary>
        Protected updateInProgress As Boolean
        ''' <summary>Indicates whether synchronization with the AcroForm field can be performed.</summary>
        Protected canSynchronize As Boolean = False

        ''' <summary>Constructor.</summary>
        Friend Sub New()
            ' All four size limits start at 0. bindReference starts empty, so BindRef does not
            ' return Nothing unless SetBindRef is given Nothing.
            maxHeight = 0.0F
            minHeight = maxHeight
            maxWidth = minHeight
            minWidth = maxWidth

            bindReference = ""
        End Sub

        ''' <summary>Gets or sets the minimum width of the field.</summary>
        ''' <value>
        ''' The minimum width.
        ''' </value>
        Friend Property MinimumWidth() As Single
            Get
                Return minWidth
            End Get
            Set(ByVal value As Single)
                minWidth = value
            End Set
        End Property

        ''' <summary>Gets or sets the maximum width of the field.</summary>
        ''' <value>
        ''' The maximum width.
        ''' </value>
        Friend Property MaximumWidth() As Single
            Get
                Return maxWidth
            End Get
            Set(ByVal value As Single)
                maxWidth = value
            End Set
        End Property

        ''' <summary>Gets or sets the minimum height of the field.</summary>
        ''' <value>
        ''' The minimum height.
        ''' </value>
        Friend Property MinimumHeight() As Single
            Get
                Return minHeight
            End Get
            Set(ByVal value As Single)
                minHeight = value
            End Set
        End Property

        ''' <summary>Gets or sets the maximum height of the field.</summary>
        ''' <value>
        ''' The maximum height.
        ''' </value>
        Friend Property MaximumHeight() As Single
            Get
                Return maxHeight
            End Get
            Set(ByVal value As Single)
                maxHeight = value
            End Set
        End Property

        ''' <summary>Gets or sets the field's picture clause.</summary>
        ''' <value>
        ''' The picture clause.
        ''' </value>
        Friend Property PictureClause() As String
            Get
                Return picture
            End Get
            Set(ByVal value As String)
                picture = value
            End Set
        End Property

        ''' <summary>Gets the data reference.</summary>
        ''' <value>
        ''' The data reference.
        ''' </value>
        Public ReadOnly Property BindRef() As String
            Get
                Return bindReference
            End Get
        End Property

        ''' <summary>Sets the data reference.</summary>
        ''' <param name="bindRef">The data reference.</param>
        Friend Sub SetBindRef(ByVal bindRef As String)
            Me.bindReference = bindRef
        End Sub

        ''' <summary>Gets or sets the full path of the field without the leading dot.</summary>
        ''' <value>
        ''' The full path.
        ''' </value>
        Friend Property FullPath() As String
            Get
                Return Me.fieldFullPath
            End Get
            Set(ByVal value As String)
                Me.fieldFullPath = value
            End Set
        End Property


        ''' <summary>Gets or sets the content access.</summary>
        ''' <value>
        ''' The content access.
        ''' </value>
        Public Property Access() As XFAContentAccess
            Get
                Return contentAccess
            End Get
            Set(ByVal value As XFAContentAccess)
                ' Only a real change reaches the AcroForm. The XML access attribute is not written
                ' here; UpdateTemplateDefinition writes it.
                If contentAccess <> value Then
                    contentAccess = value
                    ' Without a form only the local value changes. The AcroForm lookup uses the
                    ' path built by Read.
                    If form IsNot Nothing Then
                        ' Synchronize read only attributes with AcroForm fields
                        Dim acroField As PDFField = form.AcroForm.Fields(Me.fieldFullPath)
                        If acroField IsNot Nothing Then
                            ' If the content is open - clear the read only bit of the AcroField flags
                            ' otherwise set the read only bit of the AcroField's flags
                            acroField.ReadOnly = (contentAccess = XFAContentAccess.Protected OrElse contentAccess = XFAContentAccess.ReadOnly)
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>Gets the field visibility.</summary>
        ''' <value>
        ''' The visibility.
        ''' </value>
        Public ReadOnly Property Visibility() As XFAContentVisibility
            Get
                Return contentVisibility
            End Get
        End Property

        ''' <summary>Sets the field visibility.</summary>
        ''' <param name="visibility">The visibility.</param>
        Friend Sub SetVisibility(ByVal visibility As XFAContentVisibility)
            Me.contentVisibility = visibility
        End Sub


        ''' <summary>Gets or sets the control value representing the field value.</summary>
        ''' <value>
        ''' The value.
        ''' </value>
        Public Property Value() As Object
            Get
                Return GetInternalValue()
            End Get
            Set(ByVal value As Object)
                SetInternalValue(value)
            End Set
        End Property

        ''' <summary>Gets the field's value type.</summary>
        ''' <value>
        ''' The type of the value.
        ''' </value>
        Public ReadOnly Property ValueType() As XFAContentType
            Get
                Return contentValueType
            End Get
        End Property

        ''' <summary>Sets the field's value type.</summary>
        ''' <param name="valueType">Type of the value.</param>
        Friend Sub SetValueType(ByVal valueType As XFAContentType)
            Me.contentValueType = valueType
        End Sub

        ''' <summary>Gets or sets a value indicating whether the field value is being updated.</summary>
        ''' <value>
        '''   <c>true</c> if the field value is being updated; otherwise, <c>false</c>.
        ''' </value>
        Friend Property IsUpdateInProgress() As Boolean
            Get
                Return updateInProgress
            End Get
            Set(ByVal value As Boolean)
                updateInProgress = value
            End Set
        End Property

        ''' <summary>Gets or sets a value indicating whether synchronization with the AcroForm field can be performed.</summary>
        ''' <value>
        '''   <c>true</c> if synchronization with the AcroForm field can be performed; otherwise, <c>false</c>.
        ''' </value>
        Friend Property AllowSynchronization() As Boolean
            Get
                Return canSynchronize
            End Get
            Set(ByVal value As Boolean)
                canSynchronize = value
            End Set
        End Property

        ''' <summary>Sets the internal value of the field.</summary>
        ''' <param name="internalValue">The internal value.</param>
        Protected Overridable Sub SetInternalValue(ByVal internalValue As Object)
            ' Writes to ReadOnly or Protected fields are dropped silently, with no exception.
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If

            ' Set and store the new value
            Me.internalValue = internalValue
            ' Runs after the value is stored, because the XML text comes from GetCanonicalValue,
            ' which reads Value.
            Me.UpdateXmlNode()

            Me.SynchronizeAcroFormField()
        End Sub

        ''' <summary>Gets the field's internal value.</summary>
        ''' <returns>The internal value.</returns>
        Protected Overridable Function GetInternalValue() As Object
            Return internalValue
        End Function

        ''' <summary>Gets the string representation of the control.</summary>
        ''' <returns></returns>
        Protected Friend Overridable Function GetFormattedValue() As String
            Return GetCanonicalValue()
        End Function

        ''' <summary>Gets the canonical representation of the control value.</summary>
        ''' <returns></returns>
        Protected Friend Overridable Function GetCanonicalValue() As String
            ' Goes through Value, so subclasses that override GetInternalValue are honoured.
            ' Nothing becomes an empty string.
            If Value Is Nothing Then
                Return ""
            End If
            Return Value.ToString()
        End Function

        ''' <summary>Sets the control value from a string representation.</summary>
        ''' <param name="canonicalValue">The canonical value.</param>
        Protected Friend Overridable Sub SetCanonicalValue(ByVal canonicalValue As String)
            SetInternalValue(canonicalValue)
        End Sub

        ''' <summary>Reads the XFAField from specified <see cref="T:System.Xml.XmlNode"></see>.</summary>
        ''' <param name="node">The <see cref="T:System.Xml.XmlNode"></see> from which the data will be read.</param>
        ''' <param name="xfaForm">The <see cref="GARSALIX.Components.PDF4NET.Forms.XFA.XFAForm"></see> to which the field belongs.</param>
        ''' <param name="container">The <see cref="GARSALIX.Components.PDF4NET.Forms.XFA.XFAElement"></see> to which the field belongs.</param>
        ''' <returns>The newly created <see cref="GARSALIX.Components.PDF4NET.Forms.XFA.XFAField"></see>.</returns>
        Friend Shared Function Read(ByVal node As System.Xml.XmlNode, ByVal xfaForm As XFAForm, ByVal container As XFAElement) As XFAField
            ' Returns Nothing when the factory produces no field for the node.
            Dim retVal As XFAField = XFAFieldFactory.CreateField(node)
            ' Set field's properties
            If retVal IsNot Nothing Then
                ' Form, container, name and XML node must all be set before GetFieldFullPath runs.
                ' It walks Container, reads Name and counts over the XML node's parent.
                retVal.OwnerForm = xfaForm
                retVal.ParentElement = container

                ' The container must be an XFAExtendedContainer. The field joins its Fields before
                ' the path is built, because an unnamed field's path segment uses its index in
                ' this collection.
                TryCast(container, XFAExtendedContainer).Fields.Add(retVal)

                retVal.ID = XFADomUtils.GetNodeAttributeValue(node, "id")
                retVal.Name = XFADomUtils.GetNodeAttributeValue(node, "name")
                retVal.Node = node
                retVal.ElementLocale = XFADomUtils.GetNodeAttributeValue(node, "locale")
                ' Replace _ with - in the locale name to fit .NET locale naming pattern
                retVal.ElementLocale = retVal.Locale.Replace("_", "-")
                retVal.X = XFADomUtils.GetSizeAttributeValue(node, "x")
                retVal.Y = XFADomUtils.GetSizeAttributeValue(node, "y")
                retVal.Width = XFADomUtils.GetSizeAttributeValue(node, "w")
                retVal.Height = XFADomUtils.GetSizeAttributeValue(node, "h")

                'set the full path of the field.
                Dim fieldPath As String = retVal.GetFieldFullPath()

                'register the element with the XFA form. all the instances on the XFAElement
                'have the same fulpath
                xfaForm.AddIndexedField(fieldPath, retVal)

                ' Barcode fields start with an empty AcroForm value, whatever the AcroForm held.
                If TypeOf retVal Is XFABarcodeField Then
                    ' FullPath is available here because GetFieldFullPath stored the path.
                    Dim acroField As PDFField = xfaForm.AcroForm.Fields(retVal.FullPath)
                    If acroField IsNot Nothing Then
                        acroField.Value = Nothing
                    End If
                End If
                ' The AcroForm text box takes its Multiline flag from the template. Other AcroForm
                ' field kinds are left alone.
                If TypeOf retVal Is XFATextEditField Then
                    Dim acroField As PDFField = xfaForm.AcroForm.Fields(retVal.FullPath)
                    If acroField IsNot Nothing Then
                        Dim textBoxField As PDFTextBoxField = TryCast(acroField, PDFTextBoxField)
                        If textBoxField IsNot Nothing Then
                            textBoxField.Multiline = TryCast(retVal, XFATextEditField).Multiline
                        End If
                    End If
                End If
                ' Enabled last, so nothing done while reading pushes values to the AcroForm. Until
                ' now SynchronizeAcroFormField does nothing for this field.
                retVal.AllowSynchronization = True
            End If
            Return retVal
        End Function
        ''' <summary>This method determines the full path of the field without the leading dot.
        ''' It is implemented based on the Mapping Between the Template and AcroForms
        ''' algorithm in XFA 2.2 pg 73</summary>
        ''' <returns></returns>
        Private Function GetFieldFullPath() As String
            ' Walks from this field up through its containers. The field is visited first and sets
            ' the path outright; each area, subform, page set and page area above it then puts its
            ' own segment and a dot in front. A named element gives "name[n]", with dots in the
            ' name escaped as "\.". An unnamed one gives "#kind[i]", where i is its position in
            ' its sibling collection. Example: field Total, second of that name, in subform Page1
            ' under root subform form1 gives form1[0].Page1[0].Total[1]. The path is stored in
            ' fieldFullPath as well as returned, and each ancestor's occurrence index is rewritten
            ' on every call.
            Dim element As XFAElement = Me
            Do While element IsNot Nothing
                If TypeOf element Is XFAArea Then
                    Dim area As XFAArea = CType(element, XFAArea)
                    Dim areas As XFAAreaCollection = Nothing
                    If TypeOf area.ParentElement Is XFAExtendedContainer Then
                        Dim extendedContainer As XFAExtendedContainer = CType(area.ParentElement, XFAExtendedContainer)
                        areas = extendedContainer.Areas
                    End If
                    Dim segment As String = ""
                    If area.Name.Length > 0 Then
                        area.IndexInParent = GetOccurenceIndex(CType(areas, IEnumerator), area)
                        segment = String.Format("{0}[{1}]", area.Name.Replace(".", "\."), area.IndexInParent)
                    Else
                        segment = String.Format("#area[{0}]", areas.IndexOf(area))
                    End If
                    Me.fieldFullPath = String.Concat(segment, ".", Me.fieldFullPath)
                End If
                If TypeOf element Is XFASubform Then
                    Dim subform As XFASubform = CType(element, XFASubform)
                    Dim subforms As XFASubformCollection = Nothing
                    If TypeOf subform.ParentElement Is XFAExtendedContainer Then
                        Dim extendedContainer As XFAExtendedContainer = CType(subform.ParentElement, XFAExtendedContainer)
                        subforms = extendedContainer.Subforms
                    End If
                    'the field belongs to the root subform.
                    If subform.ParentElement Is Me.form Then
                        subforms = Me.form.Subforms
                    End If
                    Dim segment As String = ""
                    If subform.Name.Length > 0 Then
                        subform.IndexInParent = GetOccurenceIndex(CType(subforms, IEnumerator), subform)
                        segment = String.Format("{0}[{1}]", subform.Name.Replace(".", "\."), subform.IndexInParent)
                    Else
                        segment = String.Format("#subform[{0}]", subforms.IndexOf(subform))
                    End If
                    Me.fieldFullPath = String.Concat(segment, ".", Me.fieldFullPath)
                End If
                If TypeOf element Is XFAPageSet Then
                    Dim pageSet As XFAPageSet = CType(element, XFAPageSet)
                    Dim pageSets As XFAPageSetCollection = Nothing
                    If TypeOf pageSet.ParentElement Is XFAPageSet Then
                        Dim ps As XFAPageSet = CType(pageSet.ParentElement, XFAPageSet)
                        pageSets = ps.PageSets
                    End If
                    If TypeOf pageSet.ParentElement Is XFASubform Then
                        Dim sf As XFASubform = CType(pageSet.ParentElement, XFASubform)
                        pageSets = sf.PageSets
                    End If
                    Dim segment As String = ""
                    If pageSet.Name.Length > 0 Then
                        pageSet.IndexInParent = GetOccurenceIndex(CType(pageSets, IEnumerator), pageSet)
                        segment = String.Format("{0}[{1}]", pageSet.Name.Replace(".", "\."), pageSet.IndexInParent)
                    Else
                        segment = String.Format("#pageSet[{0}]", pageSets.IndexOf(pageSet))
                    End If
                    Me.fieldFullPath = String.Concat(segment, ".", Me.fieldFullPath)
                End If
                If TypeOf element Is XFAPageArea Then
                    Dim pageArea As XFAPageArea = CType(element, XFAPageArea)
                    Dim pageSet As XFAPageSet = CType(pageArea.ParentElement, XFAPageSet)
                    Dim segment As String = ""
                    If pageArea.Name.Length > 0 Then
                        pageArea.IndexInParent = GetOccurenceIndex(CType(pageSet.PageAreas, IEnumerator), pageArea)
                        segment = String.Format("{0}[{1}]", pageArea.Name.Replace(".", "\."), pageArea.IndexInParent)
                    Else
                        segment = String.Format("#pageArea[{0}]", pageSet.PageAreas.IndexOf(pageArea))
                    End If
                    Me.fieldFullPath = String.Concat(segment, ".", Me.fieldFullPath)
                End If
                If TypeOf element Is XFAField Then
                    Dim field As XFAField = CType(element, XFAField)
                    Dim extendedContainer As XFAExtendedContainer = CType(field.ParentElement, XFAExtendedContainer)
                    If field.Name.Length > 0 Then
                        field.IndexInParent = GetOccurenceIndex(CType(extendedContainer.Fields, IEnumerator), field)
                        Me.fieldFullPath = String.Format("{0}[{1}]", field.Name.Replace(".", "\."), field.IndexInParent)
                    Else
                        Me.fieldFullPath = String.Format("#field[{0}]", extendedContainer.Fields.IndexOf(field))
                    End If
                End If
                element = element.ParentElement
            Loop
            Return Me.fieldFullPath
        End Function
        ''' <summary>This method calculates a one based occurence index that will be used in field's
        ''' full path</summary>
        ''' <param name="collection"></param>
        ''' <param name="item"></param>
        ''' <returns></returns>
        Private Function GetOccurenceIndex(ByVal collection As IEnumerator, ByVal item As XFABasicContainer) As Integer
            ' Picks the scope for counting: the nearest ancestor XML node that has a name
            ' attribute, starting at the parent. If no ancestor has a name, the direct parent is
            ' used.
            Dim p As System.Xml.XmlNode = item.XmlNode.ParentNode
            Dim itemName As String = XFADomUtils.GetNodeAttributeValue(p, "name")
            While itemName.Length = 0
                p = p.ParentNode
                If p Is Nothing Then
                    Exit While
                End If
                itemName = XFADomUtils.GetNodeAttributeValue(p, "name")
            End While
            If p Is Nothing Then
                p = item.XmlNode.ParentNode
            End If
            Dim nodes As System.Xml.XmlNodeList = p.ChildNodes
            Dim occurenceIndex As Integer = -1
            Dim found As Boolean = False
            ' The count starts at -1 and the item's own node is counted, so the result is zero
            ' based: the first node carrying the name yields 0.
            GetOccurenceIndex(nodes, item.XmlNode, item.Name, occurenceIndex, found)
            Return occurenceIndex
        End Function

        ''' <summary>A recursive method to determine an occurence index for specified element</summary>
        ''' <param name="nodes"></param>
        ''' <param name="element"></param>
        ''' <param name="itemName"></param>
        ''' <param name="occurenceIndex"></param>
        ''' <param name="found"></param>
        Private Sub GetOccurenceIndex(ByVal nodes As System.Xml.XmlNodeList, ByVal element As System.Xml.XmlNode, ByVal itemName As String, ByRef occurenceIndex As Integer, ByRef found As Boolean)
            ' Reset at each level. The caller stops scanning only when a nested call reports the
            ' target.
            found = False
            ' Scans in document order and counts nodes with the same name. Children of nodes
            ' without a name are searched too, so an item inside unnamed wrappers is numbered
            ' together with same-named nodes in the enclosing named scope. Named nodes are not
            ' descended into. Example: scope children Row, then an unnamed wrapper holding Row and
            ' the target Row, give the target index 2.
            For index As Integer = 0 To _
             nodes.Count - 1
                Dim nodeName As String = XFADomUtils.GetNodeAttributeValue(nodes(index), "name")
                If nodeName = itemName Then
                    occurenceIndex += 1
                End If
                ' This test comes after the name test, so the target itself is counted before the
                ' search stops.
                If nodes(index) Is element Then
                    found = True
                    Exit For
                End If
                If nodeName.Length = 0 Then
                    GetOccurenceIndex(nodes(index).ChildNodes, element, itemName, occurenceIndex, found)
                    If found Then
                        Exit For
                    End If
                End If
            Next
        End Sub

        Private Sub UpdateAccessAttribute()
            Dim newValue As String = contentAccess.ToString()
            Dim firstChar As String = newValue.Substring(0, 1)
            ' Turns the enum name into the attribute's lower camel case: Open becomes open and
            ' ReadOnly becomes readOnly. Adding 32 lowers only an ASCII capital A to Z. Replace
            ' changes every occurrence of that capital, not only the first.
            Dim firstCharResult As String = String.Format("{0}", ChrW(AscW(firstChar(0)) + 32))
            newValue = newValue.Replace(firstChar, firstCharResult)

            ' The attribute is created when it is missing, so the assignment below always has a
            ' target.
            If xmlNode.Attributes("access") Is Nothing Then
                Dim attr As System.Xml.XmlAttribute = xmlNode.OwnerDocument.CreateAttribute("", "access", "")
                xmlNode.Attributes.Append(attr)
            End If

            xmlNode.Attributes("access").Value = newValue
        End Sub

        Protected Friend Overrides Sub UpdateTemplateDefinition()

            UpdateAccessAttribute()
        End Sub
        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As System.Xml.XmlTextWriter, ByVal includeNamespace As Boolean)
            ' Unnamed fields are left out of the data set. A named one is written as an element
            ' with the field's name, holding the canonical value.
            If name.Length > 0 Then
                xtw.WriteElementString(name, GetCanonicalValue())
            End If
        End Sub

        ''' <summary>Updates the xml node adding or updating value node</summary>
        Protected Overridable Sub UpdateXmlNode()
            ' Fields without an XML node keep their value only in memory.
            If XmlNode Is Nothing Then
                Return
            End If

            Dim valueNodeFound As Boolean = False

            'Search for the selected value node
            For index As Integer = 0 To _
             XmlNode.ChildNodes.Count - 1
                Dim valueNode As System.Xml.XmlNode = XmlNode.ChildNodes(index)

                ' Only the first value child is updated. An empty one gets a text child whatever
                ' the value type, and the canonical value replaces the text of its first child.
                If valueNode.Name = "value" Then
                    'the item is found 
                    If valueNode.FirstChild Is Nothing Then
                        Dim dataNode As System.Xml.XmlNode = valueNode.OwnerDocument.CreateElement("text")
                        valueNode.AppendChild(dataNode)
                    End If
                    valueNode.FirstChild.InnerText = Me.GetCanonicalValue()
                    valueNodeFound = True
                    Exit For
                End If
            Next
            'If value node is not found add it to the XFAElement XmlNode
            If Not valueNodeFound Then
                Me.CreateValueNode()
            End If
        End Sub

        Protected Sub SynchronizeAcroFormField()
            'Synchronize the AcroForm
            'CanSynchronize specifies whether the XFACheckButtonField has
            'updated all it's related XFARadioButtonFields
            If Not updateInProgress AndAlso form IsNot Nothing AndAlso canSynchronize Then
                form.UpdateAcrofields(Me)
            End If
        End Sub

        Protected Overridable Sub CreateValueNode()
            ' The child element is named after the content type in lower case: Text gives text,
            ' Null falls back to text, and datetime gets its capital back as dateTime because
            ' ToLower removed it.
            Dim valueTypeName As String = contentValueType.ToString().ToLower()

            If valueTypeName = "null" Then
                valueTypeName = "text"
            End If

            If valueTypeName = "datetime" Then
                valueTypeName = "dateTime"
            End If

            Dim valueElement As System.Xml.XmlNode = xmlNode.OwnerDocument.CreateElement("value")
            xmlNode.AppendChild(valueElement)

            Dim valueTypeElement As System.Xml.XmlNode = xmlNode.OwnerDocument.CreateElement(valueTypeName)
            valueElement.AppendChild(valueTypeElement)
            valueTypeElement.InnerText = Me.GetCanonicalValue()
        End Sub

        ''' <summary>The accessibility note of the field (the text of assist/toolTip).</summary>
        Friend Property AccessNote() As String = ""
    End Class

    ''' <summary>This class represents field capable of entering and displaying
    ''' bar codes.</summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFABarcodeField
        Inherits XFAField

        Private barcodeType As XFABarcodeType = XFABarcodeType.Unknown
        Friend Sub New()
            MyBase.contentValueType = XFAContentType.Text
        End Sub

        ''' <summary>Specifies the barcode data.</summary>
        ''' <value>
        ''' The data.
        ''' </value>
        Public Property Data() As String
            Get
                If internalValue Is Nothing Then
                    Return Nothing
                End If
                Return internalValue.ToString()
            End Get
            Set(ByVal value As String)
                SetInternalValue(value)
            End Set
        End Property

        ''' <summary>Gets the type of the barcode.</summary>
        ''' <value>
        ''' The type.
        ''' </value>
        Public ReadOnly Property [Type]() As XFABarcodeType
            Get
                Return barcodeType
            End Get
        End Property

        Friend Sub SetBarcodeType(ByVal barcodeType As XFABarcodeType)
            Me.barcodeType = barcodeType
        End Sub

        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If

            ' Only strings or Nothing are accepted. Any other type raises ArgumentException naming
            ' Value and leaves the stored value unchanged.
            If TypeOf internalValue Is String OrElse internalValue Is Nothing Then
                MyBase.internalValue = internalValue

                UpdateXmlNode()
                SynchronizeAcroFormField()
            Else
                Throw New ArgumentException("The field accepts only string values.", "Value")
            End If
        End Sub
    End Class

    ''' <summary>This class represents a button control which can open a URL in a web
    ''' browser or it can execute an XFA script. The URL tag is opened in the
    ''' browser where the PDF file is opened. That is usually the Acrobat plug-in
    ''' in Microsoft Internet Explorer. If the PDF file is open in standalone 
    ''' Acrobat then the action will be performed by that application.</summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFAButtonField
        Inherits XFAField
        Friend Sub New()
        End Sub

        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As System.Xml.XmlTextWriter, ByVal includeNamespace As Boolean)
        End Sub
    End Class

    ''' <summary>This class represents a radio button control that labels pick-one 
    ''' or pick-many choices.</summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFARadioButtonField
        Inherits XFAField

        ''' <summary>Specifies the value of the field in the checked state.</summary>
        Protected checkedValue As String

        ''' <summary>Specifies the value of the field in the unchecked state.</summary>
        Protected uncheckedValue As String

        ''' <summary>Specifies whether the neutral state is supported by the field.</summary>
        Protected allowNeutral As Boolean

        ''' <summary>Specifies the value of the field in the neutral state.</summary>
        Protected neutralValue As String

        Protected radioButtonListField As XFARadioButtonListField

        Friend Sub New()
            MyBase.contentValueType = XFAContentType.Text
        End Sub

        ''' <summary>Gets or sets the value of the field in the checked state.</summary>
        ''' <value>
        ''' The value of the field in the checked state.
        ''' </value>
        Friend Property CheckedValueString() As String
            Get
                Return checkedValue
            End Get
            Set(ByVal value As String)
                checkedValue = value
            End Set
        End Property

        ''' <summary>Gets or sets the value of the field in the unchecked state.</summary>
        ''' <value>
        ''' The value of the field in the unchecked state.
        ''' </value>
        Friend Property UncheckedValueString() As String
            Get
                Return uncheckedValue
            End Get
            Set(ByVal value As String)
                uncheckedValue = value
            End Set
        End Property

        ''' <summary>Gets or sets the value of the field in the neutral state.</summary>
        ''' <value>
        ''' The value of the field in the neutral state.
        ''' </value>
        Friend Property NeutralValueString() As String
            Get
                Return neutralValue
            End Get
            Set(ByVal value As String)
                neutralValue = value
            End Set
        End Property

        ''' <summary>Gets or sets the owner radio button list field.</summary>
        ''' <value>
        ''' The owner radio button list field.
        ''' </value>
        Friend Property OwnerListField() As XFARadioButtonListField
            Get
                Return radioButtonListField
            End Get
            Set(ByVal value As XFARadioButtonListField)
                radioButtonListField = value
            End Set
        End Property

        ''' <summary>Sets the checked state of the field without updating the XML node
        ''' or the AcroForm field.</summary>
        ''' <param name="state">The checked state.</param>
        Friend Sub SetCheckedStateValue(ByVal state As XFACheckButtonState)
            ' Changes only the in-memory value; the XML and the AcroForm are not updated. Neutral
            ' is ignored, and protected or read only fields are left alone.
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If

            If state = XFACheckButtonState.Checked Then
                internalValue = checkedValue
            End If

            If state = XFACheckButtonState.Unchecked Then
                internalValue = uncheckedValue
            End If
        End Sub

        ''' <summary>Gets or sets the checked state of the field</summary>
        ''' <value>
        ''' The state of the checked.
        ''' </value>
        Public Property CheckedState() As XFACheckButtonState
            Get
                Dim state As XFACheckButtonState = XFACheckButtonState.Unchecked
                ' No value counts as the unchecked value. The tests run in order and the last
                ' match wins, so if the checked and unchecked values are equal the state reads
                ' Unchecked. Neutral is reported only when allowed.
                Dim currentValue As String = If(internalValue IsNot Nothing, internalValue.ToString(), uncheckedValue)
                If currentValue = checkedValue Then
                    state = XFACheckButtonState.Checked
                End If
                If currentValue = uncheckedValue Then
                    state = XFACheckButtonState.Unchecked
                End If
                If currentValue = neutralValue AndAlso allowNeutral Then
                    state = XFACheckButtonState.Neutral
                End If
                Return state
            End Get
            Set(ByVal value As XFACheckButtonState)
                If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                    Return
                End If

                ' The owning list is updated before the value, so its selection points at this
                ' button.
                If value = XFACheckButtonState.Checked Then
                    If radioButtonListField IsNot Nothing Then
                        radioButtonListField.SelectedItem = Me
                    End If
                    SetInternalValue(checkedValue)
                End If

                If value = XFACheckButtonState.Unchecked Then
                    ' CheckedState is read before SetInternalValue changes the value. Only a
                    ' button that was checked clears the list selection.
                    If radioButtonListField IsNot Nothing AndAlso Me.CheckedState = XFACheckButtonState.Checked Then
                        radioButtonListField.SelectedIndex = -1
                    End If
                    SetInternalValue(uncheckedValue)
                End If

                If value = XFACheckButtonState.Neutral Then
                    If allowNeutral Then
                        SetInternalValue(neutralValue)
                        Return
                    End If
                    ' Neutral on a field that does not allow it raises
                    ' ArgumentOutOfRangeException.
                    Throw New ArgumentOutOfRangeException("CheckedState", "The field does not support Neutral state")
                End If
            End Set
        End Property

        ''' <summary>Sets the internal value of the field.</summary>
        ''' <param name="internalValue">The internal value.</param>
        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If

            ' Accepted values are the checked or unchecked value, the neutral value when allowed,
            ' an empty string, or off in any case. Empty and off are stored as the unchecked
            ' value; for example, OFF stores uncheckedValue and updates the XML. Nothing or any
            ' other string also stores the unchecked value, but without touching the XML or the
            ' AcroForm.
            If internalValue IsNot Nothing Then
                Dim strValue As String = internalValue.ToString()

                If strValue = checkedValue OrElse strValue = uncheckedValue OrElse strValue = "" OrElse strValue Is Nothing OrElse strValue.ToLower() = "off" OrElse (strValue = neutralValue AndAlso allowNeutral) Then
                    If strValue Is Nothing OrElse strValue = "" OrElse strValue.ToLower() = "off" Then
                        internalValue = uncheckedValue
                    End If

                    ' Set and store the new value
                    MyBase.internalValue = internalValue

                    UpdateXmlNode()
                    SynchronizeAcroFormField()
                Else
                    MyBase.internalValue = uncheckedValue
                End If
            Else
                MyBase.internalValue = uncheckedValue
            End If
        End Sub
    End Class

    ''' <summary>This class represents a check button control that can label a
    ''' single item or a set of items.</summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFACheckButtonField
        Inherits XFARadioButtonField

        Friend Sub New()
            ' A check button has no owning list, so checking or unchecking it never changes a list
            ' selection.
            MyBase.radioButtonListField = Nothing
        End Sub

        ''' <summary>
        ''' VB names are case-insensitive, so this property shadows the inherited allowNeutral
        ''' field. The field is reached through MyBase.
        ''' </summary>
        Public Shadows ReadOnly Property AllowNeutral() As Boolean
            Get
                Return MyBase.allowNeutral
            End Get
        End Property

        Friend Sub SetAllowNeutral(ByVal value As Boolean)
            MyBase.allowNeutral = value
        End Sub

        Friend Function CreateRadioButtonField() As XFARadioButtonField
            ' Copies the checked and unchecked values and the current state. allowNeutral and
            ' neutralValue are not copied, so a Neutral state raises ArgumentOutOfRangeException
            ' here. The new field's canSynchronize is False, so setting its state does not reach
            ' any AcroForm.
            Dim radioButtonField As New XFARadioButtonField()
            radioButtonField.CheckedValueString = checkedValue
            radioButtonField.UncheckedValueString = uncheckedValue
            radioButtonField.CheckedState = CheckedState
            Return radioButtonField
        End Function
    End Class


    ''' <summary>This class represents a choice list control that can be used to
    ''' display and capture pick-one/pick-many labels.</summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class XFAChoiceListField
        Inherits XFAField

        ''' <summary>The text typed by the end user, which is being validated against
        ''' the items in the list</summary>
        Private userTypedAcceptedValue As String
        Private useArbitraryValue As Boolean
        ''' <summary>Indicates whether the value typed by the end user is used as the field value</summary>
        Private userTypedValidated As Boolean

        ''' <summary>Sets or gets the visualization mode of the field</summary>
        Private choiceDisplayMode As XFAChoiceListDisplayMode = XFAChoiceListDisplayMode.UserControl

        ''' <summary>Holds the collection of list items</summary>
        Protected listItems As XFAListItemCollection = New XFAListItemCollection(Me)

        ''' <summary>Specifies the selected index.</summary>
        Protected selectedItemIndex As Integer = -1

        Friend Sub New()
            MyBase.contentValueType = XFAContentType.Text
            Me.useArbitraryValue = False
            userTypedValidated = False
        End Sub

        ''' <summary>Gets or sets a boolean value indicating whether value can be specified 
        ''' not present in the Items collection</summary>
        Friend Property AllowUnlistedValue() As Boolean
            Get
                Return useArbitraryValue
            End Get
            Set(ByVal value As Boolean)
                useArbitraryValue = value
            End Set
        End Property

        ''' <summary>Gets the visualization mode of the field</summary>
        Public ReadOnly Property DisplayMode() As XFAChoiceListDisplayMode
            Get
                Return choiceDisplayMode
            End Get
        End Property

        ''' <summary>Sets the visualization mode of the field</summary>
        ''' <param name="value">The visualization mode.</param>
        Friend Sub SetDisplayMode(ByVal value As XFAChoiceListDisplayMode)
            choiceDisplayMode = value
        End Sub

        ''' <summary>Gets the collection of list items</summary>
        Public ReadOnly Property Items() As XFAListItemCollection
            Get
                Return listItems
            End Get
        End Property

        ''' <summary>Gets or sets the index of the selected item from the Items collection</summary>
        Public Property SelectedIndex() As Integer
            Get
                Return selectedItemIndex
            End Get
            Set(ByVal value As Integer)
                ' The public setter accepts -1 to Count - 1, where -1 clears the selection.
                ' SetSelectedIndex itself does no range check.
                If value < -1 OrElse value >= listItems.Count Then
                    Throw New ArgumentOutOfRangeException("SelectedIndex", value, "SelectedIndex can not be lower than -1 or greater than or equal to Items.Count")
                End If
                SetSelectedIndex(value)
            End Set
        End Property

        ''' <summary>Sets the index of the selected item at the Items collection</summary>
        ''' <param name="value">Index of the selected item</param>
        Friend Sub SetSelectedIndex(ByVal value As Integer)
            ' Ignored on protected or read only fields. Otherwise the XML and the AcroForm follow
            ' each change.
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If
            selectedItemIndex = value

            UpdateXmlNode()
            SynchronizeAcroFormField()
        End Sub

        ''' <summary>Gets or sets the list item which is selected</summary>
        Public Property SelectedItem() As XFAListItem
            Get
                If selectedItemIndex = -1 Then
                    Return Nothing
                End If
                Return listItems(selectedItemIndex)
            End Get
            Set(ByVal value As XFAListItem)
                ' An item not in Items is ignored, except Nothing, which clears the selection.
                Dim index As Integer = listItems.IndexOf(value)
                If index = -1 Then
                    If value Is Nothing Then
                        'deselect the current selected item
                        SetSelectedIndex(-1)
                    End If
                    Return
                End If

                SetSelectedIndex(index)
            End Set
        End Property

        ''' <summary>Gets or sets the value of the selected item.</summary>
        ''' <value>
        ''' The selected value.
        ''' </value>
        Public Property SelectedValue() As String
            Get
                ' An accepted typed value takes precedence over any list selection.
                If userTypedValidated Then
                    Return userTypedAcceptedValue
                End If
                If selectedItemIndex = -1 Then
                    Return Nothing
                End If
                'return the selected item value
                Return listItems(selectedItemIndex).Value
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    'deselect the current selected item
                    userTypedValidated = False
                    userTypedAcceptedValue = Nothing
                    SetSelectedIndex(-1)
                    Return
                End If
                Dim found As Boolean = False

                ' The first item whose Value equals the text is selected, and any typed value is
                ' dropped.
                For index As Integer = 0 To _
                 listItems.Count - 1
                    If listItems(index).Value = value Then
                        userTypedValidated = False
                        userTypedAcceptedValue = Nothing
                        SetSelectedIndex(index)
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    ' Unmatched text clears the selection. It is kept as the value only when
                    ' unlisted values are allowed and the text is not empty.
                    If useArbitraryValue AndAlso value <> String.Empty Then
                        userTypedValidated = True
                        userTypedAcceptedValue = value
                    End If
                    SetSelectedIndex(-1)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets the internal value of the field.
        ''' </summary>
        ''' <param name="internalValue">internal value</param>
        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If contentAccess = XFAContentAccess.ReadOnly OrElse contentAccess = XFAContentAccess.Protected Then
                Return
            End If
            ' Only strings or Nothing are accepted. Other types raise ArgumentException naming
            ' Value.
            If TypeOf internalValue Is String OrElse internalValue Is Nothing Then
                SelectedValue = If(internalValue IsNot Nothing, internalValue.ToString(), Nothing)

                UpdateXmlNode()
                SynchronizeAcroFormField()
            Else
                Throw New ArgumentException("The field accepts only string values.", "Value")
            End If

        End Sub

        ''' <summary> Gets the field's internal value.</summary>
        ''' <returns>
        ''' The internal value.
        ''' </returns>
        Protected Overrides Function GetInternalValue() As Object
            Return SelectedValue
        End Function

        ''' <summary>Gets the canonical representation of the control value.</summary>
        ''' <returns></returns>
        Protected Friend Overrides Function GetCanonicalValue() As String
            ' Nothing becomes an empty string, as in the base class.
            If SelectedValue Is Nothing Then
                Return ""
            End If
            Return SelectedValue
        End Function

        ''' <summary>Updates the content of the element in the Template definition.</summary>
        Protected Friend Overrides Sub UpdateTemplateDefinition()
            ' Writes the access attribute first.
            MyBase.UpdateTemplateDefinition()
            'update the list always when this XFA element is marked as dirty
            'update the save sub-element of the items element accordingly to the XFA logic: 
            'Acrobat gives priority items with attribute save=1 over items with attribute save=0 and priority to items with attribute save=0 over
            'items without save attribute at all. so we add item elements to item with attribute save=1 if such element exist.
            'otherwise we place item element value to item element (ignoring any existing item values)
            Dim saveItems As System.Xml.XmlNode = Nothing
            Dim displayItems As System.Xml.XmlNode = Nothing
            ' An items element with save="1" holds item values; any other items element holds
            ' display names. When several of those exist, the last one is used.
            For index As Integer = 0 To _
             XmlNode.ChildNodes.Count - 1
                Dim node As System.Xml.XmlNode = XmlNode.ChildNodes(index)
                If node.LocalName = "items" Then
                    Dim saveStr As String = XFADomUtils.GetNodeAttributeValue(node, "save")
                    If saveStr = "1" Then
                        saveItems = node
                    Else
                        displayItems = node
                    End If
                End If
            Next

            ' With an empty Items collection the XML lists are left untouched.
            If listItems.Count > 0 Then
                ' When neither list exists, both are created in the XFA template 2.2 namespace,
                ' and the value list is hidden.
                If saveItems Is Nothing AndAlso displayItems Is Nothing Then
                    saveItems = XmlNode.OwnerDocument.CreateElement("items", "http://www.xfa.org/schema/xfa-template/2.2/")
                    xmlNode.AppendChild(saveItems)
                    Dim attr As System.Xml.XmlAttribute = XmlNode.OwnerDocument.CreateAttribute("save")
                    attr.Value = "1"
                    saveItems.Attributes.Append(attr)
                    Dim presenceAttr As System.Xml.XmlAttribute = XmlNode.OwnerDocument.CreateAttribute("presence")
                    presenceAttr.Value = "hidden"
                    saveItems.Attributes.Append(presenceAttr)
                    displayItems = XmlNode.OwnerDocument.CreateElement("items", "http://www.xfa.org/schema/xfa-template/2.2/")
                    xmlNode.AppendChild(displayItems)
                End If
                If saveItems IsNot Nothing Then
                    ' Removing from the end keeps the remaining indexes valid during the loop.
                    For i As Integer = saveItems.ChildNodes.Count - 1 To 0 Step -1
                        saveItems.RemoveChild(saveItems.ChildNodes(i))
                    Next
                End If
                If displayItems IsNot Nothing Then
                    For i As Integer = displayItems.ChildNodes.Count - 1 To 0 Step -1
                        displayItems.RemoveChild(displayItems.ChildNodes(i))
                    Next
                End If
                ' Both lists are rebuilt in Items order, so position i in each refers to the same
                ' item. Example: an item named Yes with value 1 adds a text element Yes to the
                ' display list and 1 to the value list. If only one list exists, only that one is
                ' written.
                For index As Integer = 0 To _
                 listItems.Count - 1
                    Dim item As XFAListItem = listItems(index)
                    If saveItems IsNot Nothing Then
                        Dim textNode As System.Xml.XmlNode = XmlNode.OwnerDocument.CreateElement("text")
                        textNode.InnerText = item.Value
                        saveItems.AppendChild(textNode)
                    End If
                    If displayItems IsNot Nothing Then
                        Dim textNode As System.Xml.XmlNode = XmlNode.OwnerDocument.CreateElement("text")
                        textNode.InnerText = item.Name
                        displayItems.AppendChild(textNode)
                    End If
                Next
            End If
        End Sub
    End Class


End Namespace
