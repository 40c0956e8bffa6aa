Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports System.Text
Imports System.Runtime.InteropServices

Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports DataTransferProperty = XFAUtilities.XFADataPath
Imports DynamicTransferProperty = XFAUtilities.XFADataPathItem

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Represents a container with all resources representing a dynamic XFA form
    ''' </summary>
    <ComVisibleAttribute(True)> _
    Public Class XFAForm
        Inherits XFAElement

#Region "Properties"

#Region "Private"
        'Parent AcroForm container
        Dim fAcroForm As PDFForm
        'Indicates the XFA form must be rendered
        Dim fRender As Boolean
        'Subforms collection
        Dim fSubforms As XFASubformCollection = New XFASubformCollection()
        ''' <summary>
        ''' Holds the whole parsed XDP document that Import loaded, not only its data. UpdateDataset
        ''' rewrites its datasets packet and GetChunks copies each of its top-level children into a
        ''' stream. It stays Nothing until Import runs, and both of those methods dereference it.
        ''' </summary>
        Dim fDataset As Xml.XmlDocument
        ''' <summary>
        ''' Maps a field name to the first XFAField registered under that name through
        ''' AddIndexedField. UpdatePDFField looks up an AcroForm field's Name here to reach the XFA
        ''' field it must update.
        ''' </summary>
        Dim fFieldIndex As Hashtable = New Hashtable()

        'List of chunks representing the xfa form
        Dim fXFAChunks As ArrayList
#End Region

#Region "Internal"

        'Gets the parent AcroForm container
        Friend ReadOnly Property AcroForm() As PDFForm
            Get
                Return fAcroForm
            End Get
        End Property

#End Region

#Region "Public"

        'Gets or sets a value indicating whether the form must be rendered
        Public Property ForceRendering() As Boolean
            Get
                Return fRender
            End Get
            Set(ByVal Value As Boolean)
                fRender = Value
            End Set
        End Property

        'Gets the collection of the main subform instances
        Public ReadOnly Property Subforms() As XFASubformCollection
            Get
                Return fSubforms
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Exposes the same document object that Import built and UpdateDataset rewrites. Edits
        ''' made through it reach the PDF output only if they happen before GetChunks first builds
        ''' and caches its chunk list.
        ''' </summary>
        Friend Overloads ReadOnly Property Dataset() As Xml.XmlDocument
            Get
                Return fDataset
            End Get
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The AcroForm container is kept for the life of the form. UpdateXFAField and
        ''' UpdateFieldBindRefPath look fields and pages up through it, so it must not be Nothing
        ''' when they run.
        ''' </summary>
        Friend Sub New(ByVal form As PDFForm)
            fAcroForm = form
        End Sub

#End Region

#Region "Methods"

#Region "Private"

#End Region

#Region "Internal"

        'Clears the object resources
        Protected Friend Overrides Sub Clear()
            ' Each subform is cleared before the collection itself is emptied, so nested resources
            ' are released first. Afterwards fSubforms, fDataset, fAcroForm and fFieldIndex are
            ' all left Nothing, so methods that dereference them fail if called after Clear.
            If Not fSubforms Is Nothing Then
                Dim i As Integer
                For i = 0 To fSubforms.Count - 1
                    fSubforms(i).Clear()
                Next
                fSubforms.Clear()
            End If
            fSubforms = Nothing
            fDataset = Nothing
            fAcroForm = Nothing
            If Not fFieldIndex Is Nothing Then
                fFieldIndex.Clear()
            End If
            fFieldIndex = Nothing
            MyBase.Clear()
        End Sub

        'Imports an XML Template
        Friend Overloads Sub Import(ByVal xfaTemplate As String)
            ' XmlResolver is set to Nothing so that the parser resolves no external entities or
            ' DTDs referenced by the template string. LoadXml throws an XmlException on malformed
            ' input, and this method then stops before any layout is built.
            fDataset = New Xml.XmlDocument()
            fDataset.XmlResolver = Nothing
            fDataset.LoadXml(xfaTemplate)
            Dim rootNode As Xml.XmlElement = fDataset.DocumentElement
            'new transfer properties
            Dim dataList As ArrayList = Nothing
            Dim firstDataset As Xml.XmlNode = Nothing

            'import the layout 
            Dim i As Integer
            ' Walks the top-level packets under the XDP root. A "template" packet has its subform
            ' children turned into layout objects, and a "datasets" packet supplies the data root
            ' and its list of data paths.
            For i = 0 To rootNode.ChildNodes.Count - 1
                Dim node As Xml.XmlNode = rootNode.ChildNodes.Item(i)
                If node.LocalName = "template" Then
                    Dim j As Integer
                    For j = 0 To node.ChildNodes.Count - 1
                        Dim child As Xml.XmlNode = node.ChildNodes.Item(j)
                        ' The test uses the qualified Name, so only children written exactly as
                        ' "subform" are imported. FromXmlNode receives this form both as the
                        ' owning form and as the parent element, and its return value is not kept
                        ' here.
                        If child.Name = "subform" Then
                            XFASubform.FromXmlNode(child, Me, CType(Me, XFAElement))
                        End If
                    Next j
                End If
                'import the datasets
                If node.LocalName = "datasets" Then
                    ' The first child of the datasets packet is taken as the data root that
                    ' ImportDynamicData searches. If more than one datasets packet appears, the
                    ' last one seen sets both firstDataset and dataList.
                    firstDataset = node.FirstChild
                    If firstDataset IsNot Nothing Then
                        ' GetDataPaths flattens the data tree into a list of paths.
                        ' ImportTransferProperty reads each path as a sequence of named, indexed
                        ' steps whose last step carries the value.
                        dataList = XFAUtilities.XFADomUtils.GetDataPaths(firstDataset.ChildNodes)
                    End If
                End If
            Next i
            'update field's bind-references to have a valid data ref
            UpdateBindRefPath()
            'update the current dataset
            ImportTransferProperty(dataList, False)
            'import the current dataset
            ImportDynamicData(CType(fSubforms(0), XFAExtendedContainer), firstDataset, True)
        End Sub

        'Returns the current dataset
        Private Function GetFormDataset() As String
            ' Writes an xfa:data element into memory, holding the values saved by every top-level
            ' subform. Passing False makes each subform write prefixed names literally, without
            ' namespace declarations, because the result is pasted inside the existing datasets
            ' packet.
            Dim msDataset As MemoryStream = New MemoryStream()
            Dim xtw As XmlTextWriter = New XmlTextWriter(msDataset, System.Text.Encoding.UTF8)
            xtw.WriteStartElement("xfa:data")
            'save all data values in dataset
            Dim i As Integer
            For i = 0 To Subforms.Count - 1
                Subforms(i).SaveToDataset(xtw, False)
            Next
            xtw.WriteEndElement()
            xtw.Flush()

            ' set StreamContent according to destination
            Dim datasetStr As String = Encoding.UTF8.GetString(msDataset.ToArray())
            xtw.Close()

            ' cleanup
            xtw = Nothing
            msDataset = Nothing
            Return datasetStr
        End Function

        'Saves the dynamic data in the current dataset
        Friend Sub UpdateDataset()
            Dim formDataset As String = GetFormDataset()
            'save all xml template
            Dim i As Integer
            ' Only a packet named exactly "xfa:datasets" is replaced. All of its content becomes
            ' the single xfa:data element from GetFormDataset, so any other children of that
            ' packet are dropped.
            For i = 0 To fDataset.DocumentElement.ChildNodes.Count - 1
                Dim node As Xml.XmlNode = fDataset.DocumentElement.ChildNodes.Item(i)
                If node.Name = "xfa:datasets" Then
                    ' Characters ahead of the first "<", such as a decoded byte-order mark, are
                    ' cut off before the text is parsed as InnerXml.
                    Dim dsIndex As Integer = formDataset.IndexOf("<")
                    node.InnerXml = formDataset.Substring(dsIndex)
                End If
            Next i
        End Sub

        'Updates the xml template bind-references according to the current datasets
        Protected Friend Overrides Sub UpdateTemplateDefinition()
            ' Each top-level subform refreshes its own part of the template, and these calls
            ' cascade down to overrides such as XFAHttpSubmitButtonField.UpdateTemplateDefinition.
            Dim i As Integer
            For i = 0 To Subforms.Count - 1
                Subforms(i).UpdateTemplateDefinition()
            Next
        End Sub

        'Returns the list of chunks representing the xfa form
        Friend Function GetChunks() As ArrayList
            ' The chunk list is built once and cached. Later calls return the same list, so values
            ' changed after the first call are not written out, and nothing in this class resets
            ' fXFAChunks.
            If fXFAChunks IsNot Nothing Then
                Return fXFAChunks
            End If

            'update current xfa dataset
            UpdateDataset()

            'update the xml template definition
            UpdateTemplateDefinition()

            fXFAChunks = New ArrayList()

            ' The output is framed by an opening chunk, holding the XML declaration and the xdp
            ' root start tag, and a closing chunk holding the end tag. Concatenated in order, the
            ' chunks form one complete document. For example, a root with template and datasets
            ' packets yields four chunks: xdp:xdp, template, datasets and /xdp:xdp.
            Dim headerStr As String = "<?xml version=""1.0"" encoding=""UTF-8""?><xdp:xdp xmlns:xdp=""http://ns.adobe.com/xdp/"">"
            Dim xfaObj As PDFStreamObject = CreateXFAObject("xdp:xdp", headerStr)
            fXFAChunks.Add(xfaObj)

            Dim i As Integer
            For i = 0 To fDataset.DocumentElement.ChildNodes.Count - 1
                Dim node As Xml.XmlNode = fDataset.DocumentElement.ChildNodes.Item(i)
                ' LocalName gives unprefixed chunk names such as "template" or "datasets". Every
                ' child node of the root becomes a chunk, including comment nodes, which are named
                ' "#comment".
                xfaObj = CreateXFAObject(node.LocalName, node.OuterXml)
                fXFAChunks.Add(xfaObj)
            Next i
            Dim lastObjStr As String = "</xdp:xdp>"
            xfaObj = CreateXFAObject("/xdp:xdp", lastObjStr)
            fXFAChunks.Add(xfaObj)

            Return fXFAChunks
        End Function

        'Creates an xfa resource 
        Private Function CreateXFAObject(ByVal name As String, ByVal value As String) As PDFStreamObject
            ' The chunk text is encoded as UTF-8 and wrapped in a data stream with no security
            ' manager. The stream object is tagged with the FlateDecode filter name, the
            ' EmbeddedFile type and the chunk name.
            Dim xfaObj As PDFStreamObject = New PDFStreamObject()

            Dim xslBytes As Byte() = Encoding.UTF8.GetBytes(value)

            Dim xslStream As PDFDataStream
            xslStream = PDFDataStream.CreateInstance(xslBytes, CType(Nothing, GARSALIX.Components.PDF4NET.Security.PDFSecurityManager), 0)

            xfaObj.SetContent(xslStream)
            xfaObj.SetFilter("/FlateDecode")
            xfaObj.SetType("/EmbeddedFile")
            xfaObj.SetName(name)
            Return xfaObj
        End Function

        'Adds a field in the index
        Friend Sub AddIndexedField(ByVal name As String, ByVal xfaField As XFAField)
            ' The first registration wins: a later field with the same name is ignored, so
            ' GetIndexedField returns the earliest one. A Nothing name makes the Hashtable indexer
            ' throw ArgumentNullException.
            Dim obj As Object = fFieldIndex(name)
            If obj Is Nothing Then
                fFieldIndex(name) = xfaField
            End If
        End Sub

        'Returns the field with the specified fully-qualified name
        Friend Function GetIndexedField(ByVal fieldName As String) As XFAField
            ' Returns Nothing when no field was indexed under that name, because the Hashtable
            ' yields Nothing for an unknown key and CType passes Nothing through.
            Return CType(fFieldIndex(fieldName), XFAField)
        End Function

        ''' <summary>
        ''' This is the entry point for two-way synchronization. An XFAField pushes its value to the
        ''' AcroForm field with the same full path, and a PDFField pushes its value into the indexed
        ''' XFA field. Any other object is ignored, and the two type checks run independently.
        ''' </summary>
        Friend Sub UpdateAcrofields(ByVal data As Object)
            If TypeOf (data) Is XFAField Then
                UpdateXFAField(CType(data, XFAField))
            End If
            If TypeOf (data) Is PDFField Then
                UpdatePDFField(CType(data, PDFField))
            End If
        End Sub

        'Synchronizes the acroform field according to the xfa field value
        Private Sub UpdateXFAField(ByVal xfaFld As XFAField)
            ' For text, password, numeric and date-time fields, the formatted XFA value is copied
            ' into the AcroForm field, and into Text when it is a text box. UpdateInProgress is
            ' raised around these writes and lowered afterwards.
            If TypeOf (xfaFld) Is XFATextEditField OrElse TypeOf (xfaFld) Is XFAPasswordEditField OrElse _
                TypeOf (xfaFld) Is XFANumericEditField OrElse TypeOf (xfaFld) Is XFADateTimeEditField Then
                ' Fields are matched by the XFA full path. When no AcroForm field has that name,
                ' nothing is updated.
                Dim pdfFld As PDFField = fAcroForm.Fields(xfaFld.FullPath)
                If Not pdfFld Is Nothing Then
                    Dim pdfTbxFld As PDFTextBoxField = TryCast(pdfFld, PDFTextBoxField)
                    pdfFld.UpdateInProgress = True
                    'set form field value
                    pdfFld.Value = xfaFld.GetFormattedValue()
                    If Not pdfTbxFld Is Nothing Then
                        pdfTbxFld.Text = pdfFld.Value
                    End If
                    Dim txtEditFld As XFATextEditField = TryCast(xfaFld, XFATextEditField)
                    'resize textbox acofield height
                    If Not txtEditFld Is Nothing AndAlso Not pdfTbxFld Is Nothing AndAlso txtEditFld.Height = 0.0F AndAlso txtEditFld.Multiline Then
                        Dim rtb As PDFTextBox = New PDFTextBox(pdfTbxFld.Value, pdfTbxFld.Appearance.Font, Nothing, Nothing, 0, 0, txtEditFld.Width, 1, Nothing)
                        rtb.LineSpacing = 1.5F  '1.5 line spacing
                        Dim rh As Single = rtb.RequiredHeight
                        If pdfTbxFld.Appearance.Height < rh Then
                            pdfTbxFld.Appearance.Height = rh
                        End If
                    End If
                    pdfFld.UpdateInProgress = False
                End If
            End If

            'barcode
            If TypeOf (xfaFld) Is XFABarcodeField Then
                Dim pdfFld As PDFField = fAcroForm.Fields(xfaFld.FullPath)
                If Not pdfFld Is Nothing Then
                    pdfFld.UpdateInProgress = True
                    pdfFld.Value = Nothing
                    If TypeOf (pdfFld) Is PDFTextBoxField Then
                        CType(pdfFld, PDFTextBoxField).Text = Nothing
                    End If
                    pdfFld.UpdateInProgress = False
                End If
            End If

            'update list field
            If TypeOf (xfaFld) Is XFAChoiceListField Then
                Dim xfaLst As XFAChoiceListField = CType(xfaFld, XFAChoiceListField)
                Dim pdfFld As PDFField = fAcroForm.Fields(xfaLst.FullPath)
                If Not pdfFld Is Nothing Then
                    pdfFld.UpdateInProgress = True
                    If TypeOf (pdfFld) Is PDFListField Then
                        CType(pdfFld, PDFListField).SelectedIndex = xfaLst.SelectedIndex
                    End If
                    pdfFld.UpdateInProgress = False
                End If
            End If

            'update checkbutton state field
            If TypeOf (xfaFld) Is XFACheckButtonField Then
                Dim xfaChkFld As XFACheckButtonField = CType(xfaFld, XFACheckButtonField)
                Dim pdfFld As PDFField = fAcroForm.Fields(xfaChkFld.FullPath)
                If Not pdfFld Is Nothing Then
                    pdfFld.UpdateInProgress = True
                    If TypeOf (pdfFld) Is PDFCheckBoxField Then
                        CType(pdfFld, PDFCheckBoxField).Checked = (xfaChkFld.CheckedState = XFACheckButtonState.Checked)
                    End If
                    pdfFld.UpdateInProgress = False
                End If
            End If

            'update radio button fields
            If TypeOf (xfaFld) Is XFARadioButtonListField Then
                Dim rbLst As XFARadioButtonListField = CType(xfaFld, XFARadioButtonListField)
                Dim pdfFld As PDFField = fAcroForm.Fields(rbLst.FullPath)
                If Not pdfFld Is Nothing Then
                    pdfFld.UpdateInProgress = True
                    If TypeOf (pdfFld) Is PDFRadioButtonListField Then
                        CType(pdfFld, PDFRadioButtonListField).SelectedIndex = rbLst.SelectedIndex
                    End If
                    pdfFld.UpdateInProgress = False
                End If
            End If

            'update image edit field
            If TypeOf xfaFld Is XFAImageEditField Then
                Dim ice As XFAImageEditField = CType(xfaFld, XFAImageEditField)
                Dim field As PDFField = fAcroForm.Fields(ice.FullPath)
                If Not field Is Nothing AndAlso TypeOf field Is PDFPushbuttonField Then
                    CType(field, PDFPushbuttonField).NormalAppearance.Border = Nothing
                End If
            End If
        End Sub

        'Updates the xfa field according to the acrofield value
        Private Sub UpdatePDFField(ByVal pdfFld As PDFField)
            ' This is the reverse direction. The AcroForm field's Name is looked up in the field
            ' index, which is the same kind of name UpdateFieldBindRefPath stores as a bind
            ' reference. An unindexed name changes nothing.
            If TypeOf (pdfFld) Is PDFTextBoxField Then
                Dim pdfTextFld As PDFTextBoxField = CType(pdfFld, PDFTextBoxField)
                Dim xfaFld As XFAField = GetIndexedField(pdfTextFld.Name)
                If Not xfaFld Is Nothing Then
                    xfaFld.IsUpdateInProgress = True
                    ' Text and password fields take the raw AcroForm value unchanged and get the
                    ' same auto-height resize as UpdateXFAField.
                    If TypeOf (xfaFld) Is XFATextEditField OrElse TypeOf (xfaFld) Is XFAPasswordEditField Then
                        xfaFld.Value = pdfFld.Value
                        Dim txtEditFld As XFATextEditField = TryCast(xfaFld, XFATextEditField)
                        'resize textbox acofield height
                        If Not txtEditFld Is Nothing AndAlso Not pdfTextFld Is Nothing AndAlso txtEditFld.Height = 0.0F AndAlso txtEditFld.Multiline Then
                            Dim rtb As PDFTextBox = New PDFTextBox(pdfTextFld.Value, pdfTextFld.Appearance.Font, Nothing, Nothing, 0, 0, txtEditFld.Width, 1, Nothing)
                            rtb.LineSpacing = 1.5F  '1.5 line spacing
                            Dim rh As Single = rtb.RequiredHeight
                            If pdfTextFld.Appearance.Height < rh Then
                                pdfTextFld.Appearance.Height = rh
                            End If
                        End If
                    End If
                    'barcode
                    If TypeOf (xfaFld) Is XFABarcodeField Then
                        xfaFld.Value = pdfFld.Value
                        pdfFld.UpdateInProgress = True
                        pdfTextFld.Value = Nothing
                        pdfTextFld.Text = Nothing
                        pdfFld.UpdateInProgress = False
                    End If

                    ' Date and time text must be in canonical form for the XFADomUtils parsers.
                    ' Any exception, including one from Nothing text, leaves the XFA value Nothing
                    ' rather than propagating.
                    If TypeOf (xfaFld) Is XFADateTimeEditField Then
                        Try
                            If xfaFld.ValueType = XFAContentType.Date Then
                                xfaFld.Value = XFAUtilities.XFADomUtils.ParseCanonicalDate(pdfTextFld.Value)
                            End If
                            If xfaFld.ValueType = XFAContentType.Time Then
                                xfaFld.Value = XFAUtilities.XFADomUtils.ParseCanonicalTime(pdfTextFld.Value)
                            End If
                            If xfaFld.ValueType = XFAContentType.DateTime Then
                                xfaFld.Value = XFAUtilities.XFADomUtils.ParseCanonicalDateTime(pdfTextFld.Value)
                            End If
                        Catch
                            xfaFld.Value = Nothing
                        End Try
                    End If

                    ' Numbers are parsed with the invariant culture, so the result does not depend
                    ' on the machine's settings. For an Integer field, "12" gives 12, while "12.5"
                    ' throws and leaves the value Nothing.
                    If TypeOf (xfaFld) Is XFANumericEditField Then
                        Try
                            If xfaFld.ValueType = XFAContentType.Integer Then
                                xfaFld.Value = Integer.Parse(pdfTextFld.Value, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            If xfaFld.ValueType = XFAContentType.Float Then
                                xfaFld.Value = Double.Parse(pdfTextFld.Value, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            If xfaFld.ValueType = XFAContentType.Decimal Then
                                xfaFld.Value = Decimal.Parse(pdfTextFld.Value, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                        Catch
                            xfaFld.Value = Nothing
                        End Try
                    End If
                    xfaFld.IsUpdateInProgress = False
                End If
            End If

            'update context list field
            If TypeOf (pdfFld) Is PDFListField Then
                Dim lstFld As PDFListField = CType(pdfFld, PDFListField)
                Dim xfaFld As XFAField = GetIndexedField(lstFld.Name)
                If Not xfaFld Is Nothing Then
                    xfaFld.IsUpdateInProgress = True
                    If TypeOf (xfaFld) Is XFAChoiceListField Then
                        CType(xfaFld, XFAChoiceListField).SelectedIndex = lstFld.SelectedIndex
                    End If
                    xfaFld.IsUpdateInProgress = False
                End If
            End If

            'update check button state field
            If TypeOf (pdfFld) Is PDFCheckBoxField Then
                Dim chkFld As PDFCheckBoxField = CType(pdfFld, PDFCheckBoxField)
                Dim xfaFld As XFAField = GetIndexedField(chkFld.Name)
                If Not xfaFld Is Nothing Then
                    xfaFld.IsUpdateInProgress = True
                    If TypeOf (xfaFld) Is XFACheckButtonField Then
                        CType(xfaFld, XFACheckButtonField).CheckedState = If(chkFld.Checked, XFACheckButtonState.Checked, XFACheckButtonState.UnChecked)
                    End If
                    xfaFld.IsUpdateInProgress = False
                End If
            End If

            'update radio button state field
            If TypeOf (pdfFld) Is PDFRadioButtonListField Then
                Dim rbFld As PDFRadioButtonListField = CType(pdfFld, PDFRadioButtonListField)
                Dim xfaFld As XFAField = GetIndexedField(rbFld.Name)
                If Not xfaFld Is Nothing Then
                    xfaFld.IsUpdateInProgress = True
                    If TypeOf (xfaFld) Is XFARadioButtonListField Then
                        CType(xfaFld, XFARadioButtonListField).SelectedIndex = rbFld.SelectedIndex
                    End If
                    xfaFld.IsUpdateInProgress = False
                End If
            End If
        End Sub

        'Imports Dynamic Data Transfer Property
        Private Sub ImportTransferProperty(ByVal list As ArrayList, ByVal isDynamicData As Boolean)
            ' The list is Nothing when Import found no datasets packet with a first child, so
            ' there is nothing to apply.
            If list Is Nothing Then
                Exit Sub
            End If
            ' index is added to each step's own Index when it is compared with IndexInParent. It
            ' is only ever reset to 0 here, so each step matches IndexInParent equal to its own
            ' Index.
            Dim index As Integer = 0
            Dim k As Integer
            For k = 0 To list.Count - 1
                ' Each data path is followed from the form one step at a time. Top-level steps
                ' search the form's subforms. A container then tries its subforms, areas and
                ' fields, plus page sets for a subform, and a page set tries nested page sets and
                ' then page areas; the first collection with a match wins.
                Dim dt As DataTransferProperty = CType(list(k), DataTransferProperty)
                Dim Parent As XFAElement = Me
                Dim i As Integer

                ' A step that no searched collection matches sets Parent to Nothing. All later
                ' steps of that path are then skipped, and no field is updated for it.
                For i = 0 To dt.Count - 1
                    Dim found As Boolean = False
                    If Parent Is Me Then
                        Parent = FindDynamicChildNode(Subforms.GetEnumerator(), dt(i), -1, index, found)
                    ElseIf TypeOf Parent Is XFAExtendedContainer Then
                        Dim container As XFAExtendedContainer = CType(Parent, XFAExtendedContainer)
                        With container
                            Parent = FindDynamicChildNode(.Subforms.GetEnumerator(), dt(i), -1, index, found)
                            If Not found Then
                                Parent = FindDynamicChildNode(.Areas.GetEnumerator(), dt(i), -1, index, found)
                                If Not found Then
                                    Parent = FindDynamicChildNode(.Fields.GetEnumerator(), dt(i), -1, index, found)
                                    If Not found Then
                                        Dim xfaSf As XFASubform = TryCast(container, XFASubform)
                                        If Not xfaSf Is Nothing Then
                                            Parent = FindDynamicChildNode(xfaSf.PageSets.GetEnumerator(), dt(i), -1, index, found)
                                            If found Then
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    ElseIf TypeOf Parent Is XFAPageSet Then
                        With CType(Parent, XFAPageSet)
                            Parent = FindDynamicChildNode(.PageSets.GetEnumerator(), dt(i), -1, index, found)
                            If Not found Then
                                Parent = FindDynamicChildNode(.PageAreas.GetEnumerator(), dt(i), -1, index, found)
                                If found Then
                                End If
                            End If
                        End With
                    End If
                Next

                'find field to update
                Dim fld As XFAField = TryCast(Parent, XFAField)
                ' Only a path that ends on a field is applied, using the value of its last step.
                ' AllowSynchronization is set from isDynamicData for the write and then restored
                ' to True. For example, Import passes False, while ImportXMLData passes True.
                If Not fld Is Nothing Then
                    Dim val As String = dt(dt.Count - 1).Value
                    fld.AllowSynchronization = isDynamicData
                    fld.SetCanonicalValue(val)
                    fld.AllowSynchronization = True
                    index = 0
                End If
            Next
        End Sub

        'Finds a child node with the given dynamic part
        Private Function FindDynamicChildNode(ByVal xfaObjs As IEnumerator, ByVal dynamicTp As DynamicTransferProperty, ByVal pageIndex As Integer, ByVal elemIndex As Integer, ByRef containsField As Boolean) As XFABasicContainer
            ' This is a recursive search. A node matches when its Name equals the step name, it is
            ' not an XFAArea, and its IndexInParent equals the step Index plus elemIndex; a leaf
            ' step also requires an XFAField. Unnamed nodes and subforms with layout "none" are
            ' looked through. It returns Nothing with containsField False when nothing matches.
            Dim result As XFABasicContainer = Nothing
            containsField = False

            ' Reset rewinds the enumerator, and MoveNext then walks the items in collection order,
            ' so the earliest match in that order is returned.
            xfaObjs.Reset()
            While xfaObjs.MoveNext()
                Dim node As XFABasicContainer = CType(xfaObjs.Current, XFABasicContainer)
                'attempt to find specified occurence whithin the current layout
                If node.Name = dynamicTp.Name AndAlso Not TypeOf (node) Is XFAArea Then
                    If dynamicTp.IsLeaf Then
                        If TypeOf (node) Is XFAField AndAlso dynamicTp.Index + elemIndex = CType(node, XFAElement).IndexInParent Then
                            containsField = True
                            Return node
                        End If
                    Else
                        If dynamicTp.Index + elemIndex = CType(node, XFAElement).IndexInParent Then
                            containsField = True
                            Return node
                        End If
                    End If
                End If

                ' layoutFilter stays empty for anything but a subform, so only subforms can be
                ' looked through because of their layout.
                Dim layoutFilter As String = ""
                Dim sfNode As XFASubform = TryCast(node, XFASubform)
                If Not sfNode Is Nothing Then
                    layoutFilter = sfNode.Layout
                End If

                ' Descending here lets a step such as "Name" be found inside an unnamed wrapper
                ' subform that has no step of its own in the data path. Named nodes whose index
                ' did not match are not searched further.
                If node.Name.Length = 0 OrElse layoutFilter = "none" Then
                    If TypeOf (node) Is XFAExtendedContainer Then
                        With CType(node, XFAExtendedContainer)
                            result = FindDynamicChildNode(.Subforms.GetEnumerator(), dynamicTp, pageIndex, elemIndex, containsField)
                            If containsField Then
                                Return result
                            End If

                            result = FindDynamicChildNode(.Areas.GetEnumerator(), dynamicTp, pageIndex, elemIndex, containsField)
                            If containsField Then
                                Return result
                            End If

                            result = FindDynamicChildNode(.Fields.GetEnumerator(), dynamicTp, pageIndex, elemIndex, containsField)
                            If containsField Then
                                Return result
                            End If
                        End With
                    End If

                    If TypeOf (node) Is XFAPageSet Then
                        With CType(node, XFAPageSet)
                            result = FindDynamicChildNode(.PageSets.GetEnumerator(), dynamicTp, pageIndex, elemIndex, containsField)
                            If containsField Then
                                Return result
                            End If
                            result = FindDynamicChildNode(.PageAreas.GetEnumerator(), dynamicTp, pageIndex, elemIndex, containsField)
                            If containsField Then
                                Return result
                            End If
                        End With
                    End If
                End If
            End While
            Return result
        End Function

        'Imports subforms dynamic data
        Private Sub ImportDynamicData(ByVal container As XFAExtendedContainer, ByVal xmlData As Xml.XmlNode, ByVal isDynamicData As Boolean)
            ' Nothing means there is no data to read, for example when the template had no
            ' datasets packet.
            If xmlData Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer
            ' The tree is walked depth-first: child subforms, then areas, then this container's
            ' own fields. Only fields with a non-empty BindRef are read from the data.
            For i = 0 To container.Subforms.Count - 1
                ImportDynamicData(CType(container.Subforms(i), XFAExtendedContainer), xmlData, isDynamicData)
            Next
            For i = 0 To container.Areas.Count - 1
                ImportDynamicData(CType(container.Areas(i), XFAExtendedContainer), xmlData, isDynamicData)
            Next
            For i = 0 To container.Fields.Count - 1
                If container.Fields(i).BindRef.Length > 0 Then
                    ImportFieldDynamicData(container.Fields(i), xmlData, isDynamicData)
                End If
            Next
        End Sub

        'Imports a field dynamic data
        Private Sub ImportFieldDynamicData(ByVal fld As XFAField, ByVal xmlData As Xml.XmlNode, ByVal isDynamicData As Boolean)
            ' Turns a bind reference into a relative XPath. "$record.a.b" becomes "a/b", evaluated
            ' under the first child of the data node, and "$data.x.y" becomes "x/y", evaluated
            ' against the data node itself. The +1 skips the dot after the prefix, and every
            ' remaining dot becomes a path separator.
            Dim xPath As String = fld.BindRef
            If xPath.StartsWith("$record") Then
                xPath = xPath.Substring("$record".Length + 1)
                xmlData = xmlData.FirstChild
            End If
            If xPath.StartsWith("$data") Then
                xPath = xPath.Substring("$data".Length + 1)
            End If

            xPath = xPath.Replace(".", "/")
            Dim datRoot As Xml.XmlNode = xmlData.SelectSingleNode(xPath)
            ' Only non-blank text is applied, and it is trimmed. A missing node or whitespace-only
            ' content leaves the field's current value in place.
            If Not datRoot Is Nothing AndAlso datRoot.InnerText.Trim().Length > 0 Then
                fld.AllowSynchronization = isDynamicData
                fld.SetCanonicalValue(datRoot.InnerText.Trim())
                fld.AllowSynchronization = True

            End If
        End Sub

        'Updates the field bind-reference
        Private Sub UpdateBindRefPath()
            ' Every top-level subform is processed, so all fields in the tree get a chance at a
            ' bind reference.
            Dim i As Integer
            For i = 0 To fSubforms.Count - 1
                UpdateDynamicElementBindRefPath(CType(fSubforms(i), XFAExtendedContainer))
            Next
        End Sub

        'Updates a element bind reference path
        Private Sub UpdateDynamicElementBindRefPath(ByVal container As XFAExtendedContainer)
            ' Uses the same depth-first order as ImportDynamicData: subforms, then areas, then the
            ' container's own fields.
            Dim i As Integer
            For i = 0 To container.Subforms.Count - 1
                UpdateDynamicElementBindRefPath(CType(container.Subforms(i), XFAExtendedContainer))
            Next
            For i = 0 To container.Areas.Count - 1
                UpdateDynamicElementBindRefPath(CType(container.Areas(i), XFAExtendedContainer))
            Next
            For i = 0 To container.Fields.Count - 1
                UpdateFieldBindRefPath(container.Fields(i))
            Next
        End Sub

        'Updates a field bind-reference path
        Private Sub UpdateFieldBindRefPath(ByVal fld As XFAField)
            ' A field whose full path already names an AcroForm field is left alone. Otherwise a
            ' page is estimated from the field's page-level subform, and the AcroForm field found
            ' at the field's absolute rectangle on that page supplies the bind reference name.
            Dim pdfFld As PDFField = fAcroForm.Fields(fld.FullPath)
            If pdfFld Is Nothing Then
                Dim xE As XFAElement = CType(fld, XFAElement).Parent
                ' A field whose parent sits directly under the form has no page-level subform to
                ' count, so no bind reference is assigned.
                If TypeOf (xE.Parent) Is XFAForm Then
                    Exit Sub
                End If

                ' Climbs until xE is a child of a top-level subform, which is the level treated
                ' here as one page.
                While Not TypeOf (xE.Parent.Parent) Is XFAForm
                    xE = xE.Parent
                End While

                Dim sfPg As XFASubform = TryCast(xE.Parent, XFASubform)
                Dim idx As Integer = sfPg.Subforms.IndexOf(TryCast(xE, XFASubform))
                Dim pgIdx As Integer = idx
                ' Each earlier sibling after the first that has no page set lowers the page
                ' estimate. For example, with idx 3 and siblings 1 and 2 lacking page sets, pgIdx
                ' is 3 - 2 = 1. An IndexOf result of -1 is clamped to page 0.
                For i As Integer = 0 To idx - 1
                    If i > 0 AndAlso Not sfPg.Subforms(i).ContainsPageSet Then
                        pgIdx -= 1
                    End If
                Next
                idx = If(pgIdx < 0, 0, pgIdx)
                ' A page index past the last page leaves the bind reference unchanged.
                If idx < fAcroForm.Document.Pages.Count Then
                    Dim fldPos As RectangleF = fld.GetAbsoluteEffectiveRectangle()
                    pdfFld = fAcroForm.Document.Pages(idx).GetFieldAt(fldPos)
                    If Not pdfFld Is Nothing Then
                        fld.SetBindRef(pdfFld.Name)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Imports the form data (single or multiple datasets) to the XFA form
        ''' </summary>
        ''' <param name="fileName">Filename of the data</param>
        ''' <param name="dataFormat">Format of the input data</param>
        ''' <remarks>The input data can be saved only in XML Data Format</remarks>
        Public Overloads Sub ImportData(ByVal fileName As String, ByVal dataFormat As XFADataFormat)
            ' The file is opened read-only with shared read access. It is closed in Finally even
            ' when the import throws, and the exception is rethrown unchanged.
            Dim xfaFS As FileStream = Nothing
            Try
                xfaFS = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                ImportData(xfaFS, dataFormat)
            Catch
                Throw
            Finally
                If Not xfaFS Is Nothing Then
                    xfaFS.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Imports the form data (single or multiple datasets) to the XFA form
        ''' </summary>
        ''' <param name="stream">XML Data stream</param>
        ''' <param name="dataFormat">Format of the input data</param>
        ''' <remarks>The input data can be saved only in XML Data Format</remarks>
        Public Overloads Sub ImportData(ByVal stream As Stream, ByVal dataFormat As XFADataFormat)
            ' Only the XMLData format is handled; any other format returns without reading the
            ' stream.
            If dataFormat = XFADataFormat.XMLData Then
                ImportXMLData(stream)
            End If
        End Sub

        'Imports xml data
        Private Sub ImportXMLData(ByVal stream As Stream)
            ' External entity and DTD resolution is disabled while loading. Appending the root
            ' element to a new xfa:data element moves it out of the document position, so the data
            ' has the same shape Import gives to ImportTransferProperty and ImportDynamicData. For
            ' example, with a root <form1><Name/></form1>, "$record.Name" resolves through
            ' FirstChild form1 to Name.
            Dim tempDoc As Xml.XmlDocument = New Xml.XmlDocument()
            tempDoc.XmlResolver = Nothing
            tempDoc.Load(stream)
            Dim firstDataset As Xml.XmlNode = tempDoc.DocumentElement
            'reorganize data nodes
            Dim ds As Xml.XmlElement = tempDoc.CreateElement("xfa:data")
            ds.AppendChild(firstDataset)
            Dim xmlDataset As ArrayList = XFAUtilities.XFADomUtils.GetDataPaths(ds.ChildNodes)
            ImportTransferProperty(xmlDataset, True)
            ImportDynamicData(CType(fSubforms(0), XFAExtendedContainer), ds, True)
            tempDoc = Nothing
        End Sub

        ''' <summary>
        ''' Exports form data to an external file in the specified format
        ''' </summary>
        ''' <param name="fileName">Name of the resulting file.</param>
        ''' <param name="format">The file format.</param>
        ''' <param name="options">Data export options.</param>
        ''' <remarks>Valid options: ExportDataOptions.FormData to export form data and/or ExportDataOptions.SchemaData to include schema</remarks>
        Public Overloads Sub ExportData(ByVal fileName As String, ByVal format As XFADataFormat, ByVal options As ExportDataOptions)
            Dim fs As FileStream = Nothing
            Try
                ' FileMode.Create makes a new file or truncates an existing one, and the stream is
                ' closed in Finally even when the export throws.
                fs = New FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None)
                ExportData(fs, format, options)
            Catch
                Throw
            Finally
                If Not fs Is Nothing Then
                    fs.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Exports form data to a stream in the specified format
        ''' </summary>
        ''' <param name="stream">The output stream.</param>
        ''' <param name="format">The file format.</param>
        ''' <param name="options">Data export options.</param>
        ''' <remarks>Valid options: ExportDataOptions.FormData to export form data and/or ExportDataOptions.SchemaData to include schema</remarks>
        Public Overloads Sub ExportData(ByVal stream As Stream, ByVal format As XFADataFormat, ByVal options As ExportDataOptions)
            ' Only XMLData is written; other formats leave the stream untouched.
            If format = XFADataFormat.XMLData Then
                ExportXMLData(stream, options)
            End If
        End Sub

        'Exports the dynamic data values
        Private Sub ExportXMLData(ByVal stream As Stream, ByVal options As ExportDataOptions)
            ' The writer wraps the caller's stream with indentation and a UTF8Encoding created
            ' without a byte-order mark. It is flushed but not closed, so the caller's stream
            ' stays open. Without the FormData flag only the XML declaration is written, and True
            ' makes each subform write namespace-qualified names.
            Dim writer As XmlTextWriter = New XmlTextWriter(stream, New System.Text.UTF8Encoding())
            writer.Formatting = System.Xml.Formatting.Indented

            writer.WriteStartDocument()
            If (options And ExportDataOptions.FormData) = ExportDataOptions.FormData Then
                'save all data values in dataset
                Dim i As Integer
                For i = 0 To Subforms.Count - 1
                    Subforms(i).SaveToDataset(writer, True)
                Next
            End If
            writer.Flush()
        End Sub

#End Region

#Region "Public"

#End Region

#End Region

    End Class

    'Represents an http submit button
    <ComVisibleAttribute(True)> _
    Public Class XFAHttpSubmitButtonField
        Inherits XFAButtonField

#Region "Properties"

#Region "Private"

        'Underlying members
        Dim fUrl As String = ""

#End Region

#Region "Internal"

#End Region

#Region "Public"

        ''' <summary>
        ''' The stored Url reaches the template only when UpdateTemplateDefinition runs
        ''' ImportSubmitUrl.
        ''' </summary>
        Public Property Url() As String
            Get
                Return fUrl
            End Get
            Set(ByVal Value As String)
                fUrl = Value
            End Set
        End Property

#End Region

#End Region

#Region "Constructor"

        Friend Sub New()
        End Sub

#End Region

#Region "Methods"

#Region "Private"

        'Imports the submit url element
        Private Sub ImportSubmitUrl()
            'query submit url
            Dim urlnode As Xml.XmlNode = Nothing
            Dim i As Integer
            ' Scans this button's XML node for an event whose activity is "click" in any letter
            ' case and that holds a submit child. That submit element's target attribute is set to
            ' Url, and the search stops there; click events without a submit are passed over.
            For i = 0 To xmlNode.ChildNodes.Count - 1
                Dim child As Xml.XmlNode = xmlNode.ChildNodes(i)
                If child.Name = "event" Then
                    Dim evt As String = XFAUtilities.XFADomUtils.GetNodeAttributeValue(child, "activity")
                    If evt.ToLower() = "click" Then
                        Dim j As Integer
                        For j = 0 To child.ChildNodes.Count - 1
                            If child.ChildNodes(j).Name = "submit" Then
                                urlnode = child.ChildNodes(j)
                                If urlnode.Attributes("target") Is Nothing Then
                                    ' CreateAttribute with an empty prefix and namespace gives a
                                    ' plain "target" attribute, which the following line fills
                                    ' with Url.
                                    Dim tgt As Xml.XmlAttribute = urlnode.OwnerDocument.CreateAttribute("", "target", "")
                                    urlnode.Attributes.Append(tgt)
                                End If
                                urlnode.Attributes("target").Value = Me.fUrl
                                ' Exit For leaves only the inner loop, and the urlnode check below
                                ' then ends the whole method.
                                Exit For
                            End If
                        Next j
                        ' urlnode becomes non-Nothing only when a submit element was updated, so
                        ' the first click event with a submit is the only one changed.
                        If urlnode IsNot Nothing Then
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Internal"

        'Updates the xml template definition
        Protected Friend Overrides Sub UpdateTemplateDefinition()
            ' The base template update runs first, and the submit target is written afterwards.
            MyBase.UpdateTemplateDefinition()

            ImportSubmitUrl()
        End Sub

#End Region

#Region "Public"

#End Region

#End Region

    End Class

    'Implements an image edit field
    <ComVisibleAttribute(True)> _
    Public Class XFAImageEditField
        Inherits XFAField

#Region "Properties"

#Region "Private"

        'Underlying members
        Dim fStorageMode As XFAImageStorageMode = XFAImageStorageMode.Link
        ''' <summary>
        ''' The default aspect is Fit, and fContentType starts as Nothing. SaveToDataset writes
        ''' fContentType as the xfa:contentType attribute.
        ''' </summary>
        Dim fImageAspect As XFAImageAspect = XFAImageAspect.Fit
        Dim fContentType As String

#End Region

#Region "Internal"

#End Region

#Region "Public"

        'Gets or sets the path to the actual image
        'If the image storage mode is XFAImageStorageMode.Text then the 
        'ImagePath returns the beginning of the text
        Public Property ImagePath() As String
            Get
                ' ImagePath and ImageData share one internalValue. Setting either replaces the
                ' other, so ImagePath returns Nothing once bytes have been set, and the reverse.
                If TypeOf Me.internalValue Is String Then
                    Return Me.internalValue.ToString()
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)
                SetInternalValue(Value)
            End Set
        End Property

        ''' <summary>Gets or sets the actual image as an array of bytes</summary>
        ''' <remarks>If the image storage mode is XFAImageStorageMode.Text then the 
        ''' ImagePath and the ImageData can not be set together, in this
        ''' case an exeption is thrown</remarks>
        ''' <exception cref="PDFException">Thrown when the image storage mode is XFAImageStorageMode.Text and both ImagePath and ImageData is set</exception>
        Public Property ImageData() As Byte()
            Get
                ' Returns the stored array itself when the shared value holds bytes, otherwise
                ' Nothing.
                If TypeOf Me.internalValue Is Byte() Then
                    Return CType(Me.internalValue, Byte())
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Byte())
                SetInternalValue(Value)
            End Set
        End Property

        'Gets or sets the storage mode for the linked image
        Public Property ImageStorageMode() As XFAImageStorageMode
            Get
                ' The setter is Friend, so outside callers can only read the storage mode.
                Return fStorageMode
            End Get
            Friend Set(ByVal Value As XFAImageStorageMode)
                fStorageMode = Value
            End Set
        End Property
        
        'Gets or sets a value indicating the aspect of the image
        Public Property ImageAspect() As XFAImageAspect
            Get
                ' The setter is Friend, so outside callers can only read the aspect.
                Return fImageAspect
            End Get
            Friend Set(ByVal Value As XFAImageAspect)
                fImageAspect = Value
            End Set
        End Property

        'Gets or sets the mime content type of the image
        Public Property ContentType() As String
            Get
                Return fContentType
            End Get
            Set(ByVal Value As String)
                fContentType = Value
            End Set
        End Property

#End Region

#End Region

#Region "Constructor"

        Friend Sub New()
        End Sub

#End Region

#Region "Methods"

#Region "Private"

#End Region

#Region "Internal"

        ''' <summary>
        ''' For ReadOnly or Protected access, writes are silently ignored without an exception. Only
        ''' Nothing, String and Byte() are accepted; anything else throws ArgumentException naming
        ''' "Value". After storing, SynchronizeAcroFormField pushes the change to the AcroForm.
        ''' </summary>
        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If Me.access = XFAContentAccess.ReadOnly OrElse Me.access = XFAContentAccess.Protected Then
                Return
            End If
            If internalValue Is Nothing OrElse TypeOf (internalValue) Is String OrElse TypeOf (internalValue) Is Byte() Then
                Me.internalValue = internalValue
                SynchronizeAcroFormField()
            Else
                Throw New ArgumentException("The field accepts only string and byte[] values.", "Value")
            End If
        End Sub

        'Returns the xfa formatted value
        Protected Friend Overrides Function GetCanonicalValue() As String
            ' Uses the image bytes from GetImageBytes encoded as Base64, or "" when there is no
            ' image or the file cannot be read. For example, the bytes 1, 2, 3 give "AQID".
            Dim imageBytes() As Byte = GetImageBytes()
            If imageBytes IsNot Nothing Then
                Return Convert.ToBase64String(imageBytes)
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Stored bytes take priority over a path. A relative ImagePath is resolved against the
        ''' current directory, and the whole file length is read in a single Read call. Any
        ''' exception while opening or reading returns Nothing.
        ''' </summary>
        Friend Function GetImageBytes() As Byte()
            If Not ImageData Is Nothing Then
                Return ImageData
            End If
            If Not ImagePath Is Nothing Then
                Dim filePath As String = Me.ImagePath
                Try
                    Dim xfaFS As FileStream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim imageBytes(CInt(xfaFS.Length) - 1) As Byte
                    xfaFS.Read(imageBytes, 0, imageBytes.Length)
                    xfaFS.Close()
                    Return imageBytes
                Catch
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' "imagehref:" is 10 characters, so Substring(10) gives the bare reference. The folder
        ''' ends in exactly one separator, so a sibling folder such as "app2" does not pass the
        ''' prefix test for "app". A rejected or invalid path leaves ImagePath unchanged, other text
        ''' is decoded as Base64 (malformed input clears ImageData), and Nothing clears both.
        ''' </summary>
        Protected Friend Overrides Sub SetCanonicalValue(ByVal canonicalValue As String)
            If Not canonicalValue Is Nothing Then
                If canonicalValue.StartsWith("imagehref:") Then
                    ' A reference from data is kept only where it stays inside the current folder,
                    ' against which a relative reference is read.
                    Try
                        Dim folder As String = Path.GetFullPath(".").TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                        If Path.GetFullPath(Path.Combine(folder, canonicalValue.Substring(10))).StartsWith(folder) Then Me.ImagePath = canonicalValue.Substring(10)
                    Catch
                    End Try
                Else
                    Try
                        Me.ImageData = Convert.FromBase64String(canonicalValue)
                    Catch
                        Me.ImageData = Nothing
                    End Try
                End If
            Else
                Me.ImageData = Nothing
                Me.ImagePath = Nothing
            End If
        End Sub

#Region "Serialization"

        ''' <summary>
        ''' An unnamed field writes nothing. True writes contentType in its proper namespace under
        ''' the xfa prefix, while False writes the literal "xfa:contentType" name for the enclosing
        ''' data packet. An empty href is always written, followed by the Base64 image text.
        ''' </summary>
        Protected Friend Overrides Sub SaveToDataset(ByVal xtw As Xml.XmlTextWriter, ByVal includeNamespace As Boolean)
            If (name.Length > 0) Then
                xtw.WriteStartElement(name)
                If includeNamespace Then
                    xtw.WriteAttributeString("xfa", "contentType", "http://www.xfa.org/schema/xfa-data/1.0/", fContentType)
                Else
                    xtw.WriteAttributeString("xfa:contentType", fContentType)
                End If
                xtw.WriteAttributeString("href", "")
                xtw.WriteString(GetCanonicalValue())
                xtw.WriteEndElement()
            End If
        End Sub

#End Region

#End Region

#Region "Public"

#End Region

#End Region

    End Class

    'Represents an Xfa List Item
    <ComVisibleAttribute(True)> _
    Public Class XFAListItem

#Region "Declarations"

        Dim fName As String
        Dim fValue As String

#End Region

#Region "Construtor"

        ''' <summary>
        ''' A Nothing name is stored as "", and a Nothing value is rejected with
        ''' ArgumentNullException, unlike the Value setter, which throws PDFException.
        ''' </summary>
        Public Sub New(ByVal itemName As String, ByVal itemValue As String)
            If itemValue Is Nothing Then
                Throw New System.ArgumentNullException("itemValue", "Item value can not be null.")
            End If
            fName = If(itemName Is Nothing, "", itemName)
            fValue = itemValue
        End Sub

#End Region

#Region "Properties"

        Public Property Name() As String
            Get
                Return fName
            End Get
            Set(ByVal Value As String)
                ' A Nothing name is stored as "", so Name never returns Nothing.
                fName = If(Value Is Nothing, "", Value)
            End Set
        End Property

        Public Property Value() As String
            Get
                Return fValue
            End Get
            Set(ByVal Value As String)
                ' The value can never become Nothing after construction: the setter throws a
                ' PDFException instead.
                If Value Is Nothing Then
                    Throw New PDFException("Item value can not be null.")
                End If
                fValue = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
