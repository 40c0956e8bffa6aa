' Represents a barcode form field whose settings (caption, symbology, resolution, module width,
' error correction and codeword grid) live in a separate PaperMetaData object rather than in the
' field itself. The constructor builds one widget annotation with one appearance, and
' UpdateAppearance later redraws each widget's background and registers its form XObject and font
' with the page canvas. When saved, GetFieldFlags and GetCustomKeys emit the field's dictionary
' entries: the value with its line endings normalised and encrypted, an indirect reference to the
' metadata object, and /DataPrep 0. The metadata-backed properties read through _paperMetaData, so
' PaperMetaData must be assigned before they are used.
Namespace BarcodeFields

    Friend Class PDFBarcodeField
        Inherits GARSALIX.Components.PDF4NET.Forms.PDFField

        ''' <summary>
        ''' Assigned only through the PaperMetaData property; every barcode setting below reads or
        ''' writes this object, and GetCustomKeys references it by its PdfObjectID.
        ''' </summary>
        Dim _paperMetaData As PdfMetadata.PaperMetaData

#Region "Construction"
        Public Sub New(ByVal name As String)
            MyBase.New(name)

            ' Index 0 selects the single widget added below, which the Appearance property reads.
            activeAnnotationIndex = 0
            ' /Tx is the PDF text field type, so viewers treat the barcode value as field text.
            fieldType = "/Tx"
            align = GARSALIX.Components.PDF4NET.Forms.FieldTextAlign.Left

            'Create the first widget annotation
            Dim widgetAnn1 As New GARSALIX.Components.PDF4NET.Forms.PDFWidgetAnnotation(Me)
            'adds this widget to this fields's kids collection
            kids.Add(widgetAnn1)

            ' The appearance is bound to the widget, so its geometry properties read and write
            ' that widget.
            Dim appearance1 As New GARSALIX.Components.PDF4NET.Forms.PDFFieldAppearance(widgetAnn1)

            widgetAnn1.Appearances.Add(appearance1)
        End Sub
#End Region

        Public ReadOnly Property Appearance() As GARSALIX.Components.PDF4NET.Forms.PDFFieldAppearance
            Get
                Dim widgetAnn As GARSALIX.Components.PDF4NET.Forms.PDFWidgetAnnotation
                ' Returns the active widget's appearance, or Nothing when that slot holds Nothing.
                widgetAnn = kids(activeAnnotationIndex)

                If Not widgetAnn Is Nothing Then
                    Return widgetAnn.Appearance
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Dim _value As String = Nothing
        Public ReadOnly Property Data() As String
            Get
                Return _value
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return _paperMetaData.Caption
            End Get
            Set(ByVal value As String)
                _paperMetaData.Caption = value
            End Set
        End Property

        Public Property Symbology() As PdfShared.BarcodeSymbology
            Get
                Dim symbologyName As String
                symbologyName = _paperMetaData.SymbologyName

                ' Any other name, including Nothing, reads back as PDF417; the setter writes only
                ' these two names.
                If symbologyName = "/DataMatrix" Then
                    Return PdfShared.BarcodeSymbology.DataMatrix
                Else
                    Return PdfShared.BarcodeSymbology.PDF417
                End If

            End Get
            Set(ByVal value As PdfShared.BarcodeSymbology)
                If value = PdfShared.BarcodeSymbology.DataMatrix Then
                    _paperMetaData.SymbologyName = "/DataMatrix"
                Else
                    _paperMetaData.SymbologyName = "/PDF417"
                End If
            End Set
        End Property

        Public Property Resolution() As PdfBarcodes.BarcodeResolution
            Get
                Return _paperMetaData.Resolution
            End Get
            Set(ByVal value As PdfBarcodes.BarcodeResolution)
                _paperMetaData.Resolution = value
            End Set
        End Property

        Public Property ModuleWidth() As Integer
            Get
                ' The metadata stores the width already scaled by Resolution, and integer division
                ' truncates it. If Resolution's value is 2, setting 3 stores 6, and a stored 7
                ' reads back as 3. Set Resolution first, because changing it afterwards changes
                ' what this returns.
                Return _paperMetaData.XSymbolWidth \ _paperMetaData.Resolution
            End Get
            Set(ByVal value As Integer)
                _paperMetaData.XSymbolWidth = value * _paperMetaData.Resolution
            End Set
        End Property

        Public Property ErrorCorrectionLevel() As GARSALIX.Components.PDF4NET.Graphics.Barcodes.PDF417ErrorCorrectionLevel
            Get
                Return _paperMetaData.ErrorCorrectionLevel
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.Barcodes.PDF417ErrorCorrectionLevel)
                _paperMetaData.ErrorCorrectionLevel = value
            End Set
        End Property

        Friend Property CodewordColumns() As Integer
            Get
                Return _paperMetaData.CodewordColumns
            End Get
            Set(ByVal value As Integer)
                _paperMetaData.CodewordColumns = value
            End Set
        End Property


        Friend Property CodewordRows() As Integer
            Get
                Return _paperMetaData.CodewordRows
            End Get
            Set(ByVal value As Integer)
                _paperMetaData.CodewordRows = value
            End Set
        End Property

        Friend Property PaperMetaData() As PdfMetadata.PaperMetaData
            Get
                Return _paperMetaData
            End Get
            Set(ByVal value As PdfMetadata.PaperMetaData)
                _paperMetaData = value
            End Set
        End Property


        ''' <summary>
        ''' The clone receives the value, flags, tooltip and the four actions, and its Widgets are
        ''' cleared. PaperMetaData is not copied, so the clone's metadata is Nothing until it is
        ''' assigned.
        ''' </summary>
        Friend Overrides Function CloneField() As GARSALIX.Components.PDF4NET.Forms.PDFField
            Dim field As New PDFBarcodeField(name)

            field.Widgets.Clear()
            field.SetFieldValue(_value)
            field.CalcOrderIndex = calcOrderIndex
            field.MappingName = mappingName
            field.NoExport = noExport
            field.ReadOnly = [readOnly]
            field.Required = [required]
            field.Tooltip = tooltip
            field.Actions.Calculate = Actions.Calculate
            field.Actions.Validate = Actions.Validate
            field.Actions.Format = Actions.Format
            field.Actions.KeyPress = Actions.KeyPress

            Return field
        End Function

        ''' <summary>
        ''' The flags are fixed at bit positions 1, 3, 13 and 23, totalling 4198405, whatever
        ''' ReadOnly, Required or NoExport hold.
        ''' </summary>
        Protected Overrides Function GetFieldFlags() As Long
            Dim flags As Long = 0

            flags += 1

            flags += 4

            flags += 4096

            flags += 4194304

            Return flags
        End Function

        Protected Overrides Function GetCustomKeys() As String
            Dim retval As New System.Text.StringBuilder()

            Dim byteArr As Byte() = Nothing
            Dim tmpValue As String = Nothing

            ' CRLF is replaced before a lone LF. Doing it the other way round would turn CRLF into
            ' two CRs, whereas this order turns "a\r\nb\nc" into "a\rb\rc".
            If Not _value Is Nothing Then
                tmpValue = _value.Replace(vbCrLf, vbCr)
                tmpValue = tmpValue.Replace(vbLf, vbCr)
            End If

            If Not tmpValue Is Nothing Then
                byteArr = PdfShared.TextEncoder.GetBytes(tmpValue)
                ' The value bytes are encrypted under this field's object ID with generation 0,
                ' using the document that UpdateAppearance takes from the widget's page.
                retval.AppendFormat("/V {0}" & vbLf, PdfSecurity.StringEncryptor.EncryptString(document.SecurityManager, objectID, 0, byteArr))
            End If


            If Not _paperMetaData Is Nothing Then
                ' Writes an indirect "N 0 R" reference, so the metadata object's PdfObjectID must
                ' already be assigned; no /PMD entry is written when there is no metadata.
                retval.AppendFormat("/PMD {0} 0 R" & vbLf, _paperMetaData.PdfObjectID)
            End If

            ' Written on every save, whatever the value or metadata.
            retval.Append("/DataPrep 0" & vbLf)

            Return retval.ToString()
        End Function


        Friend Overrides Sub UpdateAppearance(ByVal interactiveField As Boolean)
            ' Each widget kid gets its form XObject sized to the widget, then is redrawn if its
            ' override flag is set, and is registered on its page.
            SetSubsetCharRanges()

            For x As Integer = 0 To kids.Count - 1
                If TypeOf kids(x) Is GARSALIX.Components.PDF4NET.Forms.PDFWidgetAnnotation Then

                    Dim fieldAppearance As GARSALIX.Components.PDF4NET.Forms.PDFFieldAppearance
                    fieldAppearance = DirectCast(kids(x), GARSALIX.Components.PDF4NET.Forms.PDFWidgetAnnotation).Appearance

                    ' The field's document comes from each widget's page; with several widgets,
                    ' the last one processed wins.
                    Me.document = fieldAppearance.WidgetAnnotation.Page.Document

                    fieldAppearance.FormXObject.Width = fieldAppearance.Width
                    fieldAppearance.FormXObject.Height = fieldAppearance.Height

                    ' The flag starts True in the appearance constructor. Its setters raise it
                    ' again only for PDFTextBoxField, so a later change here redraws only if the
                    ' flag is set explicitly.
                    If fieldAppearance.OverrideExistingAppearance Then
                        'first remove existing appearance content
                        fieldAppearance.Canvas.ContentBytes = Nothing
                        fieldAppearance.Canvas.ContentStream = Nothing

                        'Retrieve the first pageID
                        Dim firstPageID As Integer = 0
                        Dim importedPage As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedPage = TryCast(fieldAppearance.WidgetAnnotation.Page, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedPage)

                        ' firstPageID stays 0 unless the widget sits on an imported page.
                        If Not importedPage Is Nothing Then firstPageID = importedPage.PageID

                        'Adjust the appearance dimensions to the page's crop box offset
                        Dim pageCropBox As SizeF = AdjustAppearanceCoordinateSystem(fieldAppearance, firstPageID)

                        Dim AppLeft As Single = 0.0!
                        Dim AppTop As Single = 0.0!
                        Dim AppWidth As Single = 0.0!
                        Dim AppHeight As Single = 0.0!

                        'Draw field components such as Label, Border & Background
                        DrawFieldBackground(fieldAppearance, pageCropBox, AppLeft, AppTop, AppWidth, AppHeight)

                        'Create Default appearance
                        Dim font As GARSALIX.Components.PDF4NET.Graphics.PDFBrush = Nothing
                        Dim align As GARSALIX.Components.PDF4NET.Graphics.Shapes.TextAlign = GARSALIX.Components.PDF4NET.Graphics.Shapes.TextAlign.TopLeft
                        ' Called with no brush and TopLeft alignment as defaults.
                        CreateDefaultAppearanceString(fieldAppearance, font, align)

                    End If


                    ' Registration and font caching happen for every widget, whether or not it was
                    ' redrawn above.
                    fieldAppearance.WidgetAnnotation.Page.Canvas.RegisterFormXObject(fieldAppearance.FormXObject)

                    'Cache the Font Object...
                    fieldAppearance.WidgetAnnotation.Page.Canvas.CacheFont(fieldAppearance.Font)

                End If
            Next x
        End Sub



        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            ' Stores the raw value. Line endings are normalised only when GetCustomKeys writes it,
            ' so Data returns the value as given.
            _value = fieldValue
        End Sub

    End Class
End Namespace
