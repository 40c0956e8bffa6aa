' Implements the signature and text box form fields. Each constructor creates one widget
' annotation with its appearance, and PrepareAppearances later redraws the widget appearances into
' form XObjects. GetFieldFlags and GetCustomKeys supply the /Ff value and the type-specific
' dictionary entries that are written on save. The signature field saves in a fixed order:
' widgets, child fields, actions and the signature object are written before its own dictionary,
' and _SaveXReference must repeat that order so that cross-reference entries match object numbers.
' The Value and Text setters mark widgets for redrawing, and Import applies FDF or XFDF data by
' briefly lifting the read-only state.
Imports System.IO
Imports System.Text
Imports pdf4net
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Security
Imports pdf4net.res


Namespace GARSALIX.Components.PDF4NET.Forms

    ''' <summary>
    ''' Represents a digital signature field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class PDFSignatureField
        Inherits PDFField

        ''' <summary>
        ''' Nothing means the field is unsigned. This decides whether GetCustomKeys writes /V,
        ''' whether the signature text layer is drawn, and whether a signature object is saved.
        ''' </summary>
        Private _signature As PDFDigitalSignature = Nothing

        ''' <summary>
        ''' Initializes a new instance of the PDFSignatureField class with the specified name.
        ''' </summary>
        ''' <param name="name">Field name.</param>
        Public Sub New(ByVal name As String)
            MyBase.New(name)
            _value = Nothing
            activeAnnotationIndex = 0
            ' The field starts with one widget whose appearance is a PDFSignatureAppearance;
            ' PrepareAppearances TryCasts every widget appearance to that type, so another
            ' appearance type would yield Nothing there.
            Dim widget As PDFWidgetAnnotation = New PDFWidgetAnnotation(Me)
            kids.Add(widget)
            Dim appearance As PDFSignatureAppearance = New PDFSignatureAppearance(widget)
            widget.Appearances.Add(appearance)
            fieldType = "/Sig"
            align = FieldTextAlign.Left
        End Sub

        ''' <summary>
        ''' Gets the appearance of the first widget of this field.
        ''' </summary>
        ''' <value>The PDFFieldAppearance object.</value>
        Public ReadOnly Property Appearance() As PDFFieldAppearance
            Get
                ' Returns the appearance of the widget at activeAnnotationIndex, which the
                ' constructor sets to 0.
                Dim widget As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return widget.Appearance
            End Get
        End Property

        ''' <summary>
        ''' Gets digital signature which was used to sign the PDF document.
        ''' </summary>
        ''' <value>Digital signature object.</value>
        Public Property Signature() As PDFDigitalSignature
            Get
                Return _signature
            End Get
            Set(ByVal value As PDFDigitalSignature)
                _signature = value
            End Set
        End Property

        ''' <summary>
        ''' The clone a page's fields keep takes the signature of the field that was added, so a
        ''' field signed before it is added is signed when the document is saved.
        ''' </summary>
        Friend Overrides Sub TakeContentOf(ByVal original As PDFField)
            Dim signatureField As PDFSignatureField = TryCast(original, PDFSignatureField)
            If Not signatureField Is Nothing Then Me._signature = signatureField._signature
        End Sub

        Friend Overrides Function Clone() As PDFField
            Dim field As PDFSignatureField = New PDFSignatureField(name)
            ' Removes the widget the constructor created, so the clone starts with no kids.
            field.Kids.Clear()

            field.SetFieldValue(_value)
            field.Align = align
            field.MappingName = mappingName
            field.NoExport = noExport
            field.ReadOnly = [readOnly]
            field.Required = [required]
            field.Tooltip = tooltip

            field.Actions.Calculate = Me.Actions.Calculate
            field.Actions.Validate = Me.Actions.Validate
            field.Actions.Format = Me.Actions.Format
            field.Actions.KeyPress = Me.Actions.KeyPress

            Return field
        End Function

        Protected Overrides Function GetFieldFlags() As Long
            ' /Ff is a sum of bit values: read-only 1, required 2, no-export 4. A read-only,
            ' no-export field gives 5.
            Dim flags As Long = 0
            If [readOnly] Then
                flags += 1
            End If
            If [required] Then
                flags += 2
            End If
            If noExport Then
                flags += 4
            End If
            Return flags
        End Function

        Protected Overrides Function GetCustomKeys() As String
            If _signature Is Nothing Then
                Return ""
            End If

            ' Refers to the signature by object number; _SaveObjectInStream writes the signature
            ' before it calls this method to build the field dictionary.
            Return String.Format("/V {0} 0 R" & vbLf, _signature.ObjectNumber)
        End Function

        ''' <summary>
        ''' Reads _signature without a null check, so it may run only on a signed field;
        ''' PrepareAppearances calls it only when _signature is set.
        ''' </summary>
        Private Function GenerateSignatureText() As String
            Dim dateStr As String = PdfCore.PdfUtils.FormatPdfDate(_signature.SigningDate)
            ' Drops the first two characters of the formatted date, leaving the digit run that the
            ' inserts below split up.
            dateStr = dateStr.Substring(2)

            ' The inserts run from the highest index down, so each index still counts into the
            ' original digits: YYYYMMDDhhmmss becomes YYYY.MM.DD hh:mm:ss.
            dateStr = dateStr.Insert(12, ":").Insert(10, ":").Insert(8, " ").Insert(6, ".").Insert(4, ".")

            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("Digitally signed by {0}" & vbLf & "Reason: {1}" & vbLf & "Location: {2}" & vbLf & "Date: {3}", _
                _signature.Name, _signature.Reason, _signature.Location, dateStr)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' For each widget, draws the border and background into a separate XObject, fills the N2
        ''' layer with signature text when signed and still empty, then draws both into the widget's
        ''' form XObject.
        ''' </summary>
        Friend Overrides Sub PrepareAppearances(ByVal forceRegeneration As Boolean)
            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids(i) Is PDFWidgetAnnotation Then
                    Dim signatureAppearance As PDFSignatureAppearance = TryCast(CType(kids(i), PDFWidgetAnnotation).Appearance, PDFSignatureAppearance)
                    ' The document comes from the widget's page; the save routine later uses it
                    ' for encryption and for child objects.
                    document = signatureAppearance.WidgetAnnotation.Page.Document
                    signatureAppearance.WidgetAnnotation.Width = signatureAppearance.Width
                    signatureAppearance.WidgetAnnotation.Height = signatureAppearance.Height

                    ' The N2 canvas is prepared only when there is signature content or the caller
                    ' forces regeneration.
                    If _signature IsNot Nothing OrElse forceRegeneration Then
                        signatureAppearance.N2.Canvas.Prepare(document)
                    End If

                    Dim pageRotation As Integer = 0
                    If TypeOf signatureAppearance.WidgetAnnotation.Page Is PDFImportedPage Then
                        pageRotation = TryCast(signatureAppearance.WidgetAnnotation.Page, PDFImportedPage).RotationDegree
                    End If

                    ' newSize is the appearance size after adjusting for page rotation; the
                    ' background is drawn to that size.
                    Dim newSize As SizeF = AdjustAppearanceCoordinateSystem(signatureAppearance, pageRotation)

                    Dim mkXObject As PDFFormXObject = New PDFFormXObject

                    mkXObject.Width = signatureAppearance.Width
                    mkXObject.Height = signatureAppearance.Height

                    ' DrawFieldBackground draws into the appearance's FormXObject, so mkXObject is
                    ' swapped in for the call and the original restored, keeping the background in
                    ' its own XObject.
                    Dim currXObject As Shapes.PDFFormXObject = signatureAppearance.FormXObject
                    signatureAppearance.FormXObject = mkXObject

                    Dim leftMargin As Single = 0
                    Dim rightMargin As Single = 0
                    Dim topMargin As Single = 0
                    Dim bottomMargin As Single = 0

                    DrawFieldBackground(signatureAppearance, newSize, leftMargin, rightMargin, topMargin, bottomMargin)

                    signatureAppearance.FormXObject = currXObject

                    Dim signatureXObject As Shapes.PDFFormXObject = signatureAppearance.N2

                    signatureXObject.Width = signatureAppearance.Width
                    signatureXObject.Height = signatureAppearance.Height

                    ' Text is generated only while N2 has no content, so content already placed on
                    ' N2 is kept and repeated calls do not stack a second text box.
                    If _signature IsNot Nothing AndAlso signatureXObject.Canvas.FormContentList.Count = 0 Then
                        signatureXObject.Width = signatureAppearance.Width
                        signatureXObject.Height = signatureAppearance.Height

                        Dim text As String = GenerateSignatureText()
                        ' The box sits 2 points in from the left and top edges and is 4 points
                        ' narrower than the layer; its height of 1 is only a start until
                        ' RequiredHeight is measured.
                        Dim textBox As Shapes.PDFTextBox = New Shapes.PDFTextBox(text, signatureAppearance.Font, Nothing, _
                            New PDFBrush(New PDFColor(Byte.MinValue, Byte.MinValue, Byte.MinValue)), _
                            2, 2, signatureXObject.Width - 4, 1, Nothing)
                        textBox.Height = textBox.RequiredHeight
                        ' The layer becomes as tall as the text plus 2 points above and below;
                        ' text needing 40 points gives 44.
                        signatureXObject.Height = textBox.Height + 4

                        signatureXObject.Canvas.Add(textBox)
                    End If

                    Dim asXObject As Shapes.PDFFormXObject = New Shapes.PDFFormXObject
                    asXObject.Width = signatureAppearance.Width
                    asXObject.Height = signatureAppearance.Height
                    ' The background is always drawn first; the signature layer goes on top only
                    ' when signed, so an unsigned field shows just its border and background.
                    asXObject.Canvas.DrawFormXObject(mkXObject, 0, 0, asXObject.Width, asXObject.Height)

                    If _signature IsNot Nothing Then
                        asXObject.Canvas.DrawFormXObject(signatureXObject, 0, 0, asXObject.Width, asXObject.Height)
                    End If

                    signatureAppearance.FormXObject.Canvas.DrawFormXObject(asXObject, 0, 0, asXObject.Width, asXObject.Height)

                    ' The font is cached on both the form XObject canvas and the appearance
                    ' canvas.
                    signatureAppearance.FormXObject.Canvas.CacheFont(signatureAppearance.Font)
                    signatureAppearance.Canvas.CacheFont(signatureAppearance.Font)
                End If
            Next
        End Sub

        Friend Overrides Sub Import(ByVal fdf As FDFField)
        End Sub

        Friend Overrides Sub Import(ByVal xfdf As XFDFField)
        End Sub

        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            _value = fieldValue
        End Sub

        ''' <summary>
        ''' Dependent objects are written first, so their object numbers are already assigned before
        ''' this dictionary refers to them; this field takes the next number after them.
        ''' </summary>
        Friend Overrides Sub _SaveObjectInStream(ByVal output As Stream, ByRef offset As Integer)
            Dim annots As String = ""

            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids(i) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = CType(kids(i), PDFWidgetAnnotation)
                    annots = widget.SerializeWidgetEntries(output, offset)
                End If
                If TypeOf kids(i) Is PDFField Then
                    Dim f As PDFField = CType(kids(i), PDFField)
                    ' The document is attached to each child only while it writes and is detached
                    ' afterwards.
                    f.Document = document
                    f.SaveDependentObjects(output, offset)
                    f.Document = Nothing
                End If
            Next

            If Not actions.IsEmpty Then
                actions.Document = document
                actions._SaveObjectInStream(output, offset)
                actions.Document = Nothing
            End If

            If Signature IsNot Nothing Then
                Signature.ParentDocument = document
                Signature._SaveObjectInStream(output, offset)
                Signature.ParentDocument = Nothing
            End If

            Dim sb As StringBuilder = New StringBuilder()
            ' offset is a running object-number counter, not a byte position; this field claims
            ' the current value and advances it for the next object.
            ObjectNumber = offset
            offset += 1

            ' Byte position of this object, later written as its cross-reference entry.
            Me.StreamOffset = output.Position

            Dim fieldFlags As Long = GetFieldFlags()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<</Parent <0000000000>" & vbLf & "/P <0000000000>" & _
                vbLf & "/Ff {1}" & vbLf & "{2}", objectID, fieldFlags, annots)

            If fieldType <> "" Then
                sb.AppendFormat("/FT {0}" & vbLf, fieldType)
            End If

            Dim binaryFormattedStr As Byte() = PdfCore.PdfUtils.EncodeText(partialName)
            ' The partial name is encoded, then encrypted with the document's security manager
            ' under this object's number and generation 0; /TM and /TU below do the same.
            sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, binaryFormattedStr))

            If Not String.IsNullOrEmpty(mappingName) Then
                binaryFormattedStr = PdfCore.PdfUtils.EncodeText(mappingName)
                sb.AppendFormat("/TM {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, binaryFormattedStr))
            End If

            If tooltip IsNot Nothing AndAlso tooltip <> "" Then
                binaryFormattedStr = PdfCore.PdfUtils.EncodeText(tooltip)
                sb.AppendFormat("/TU {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, binaryFormattedStr))
            End If

            If Not actions.IsEmpty Then
                sb.AppendFormat("/AA {0} 0 R" & vbLf, actions.ObjectNumber)
            End If

            Dim parentPage As PDFPage = ownerPage
            ownerPage = Nothing
            Dim customKeys As String = GetCustomKeys()
            sb.Append(customKeys)
            ownerPage = parentPage

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            WriteStringToStream(output, sb.ToString())
        End Sub

        ''' <summary>
        ''' Visits the same objects in the same order as _SaveObjectInStream, because entries are
        ''' matched to consecutive object numbers; this field's entry comes last, since its number
        ''' was allocated last.
        ''' </summary>
        Friend Overrides Sub _SaveXReference(ByVal output As Stream)
            For i As Integer = 0 To kids.Count - 1
                If TypeOf kids(i) Is PDFWidgetAnnotation Then
                    Dim widget As PDFWidgetAnnotation = CType(kids(i), PDFWidgetAnnotation)
                    widget.SerializeChildren(output)
                End If
                If TypeOf kids(i) Is PDFField Then
                    Dim f As PDFField = CType(kids(i), PDFField)
                    f.SaveDependentObjectsAssemblyLine(output)
                End If
            Next

            If Not actions.IsEmpty Then
                actions._SaveXReference(output)
            End If

            If Signature IsNot Nothing Then
                Signature._SaveXReference(output)
            End If

            ' Each entry is 20 bytes: ten-digit zero-padded offset, space, generation 00000,
            ' space, n, space, line feed. An offset of 1234 gives "0000001234 00000 n ".
            WriteStringToStream(output, String.Format("{0:0000000000} 00000 n " & vbLf, Me.StreamOffset))
        End Sub
    End Class

    ''' <summary>
    ''' Represents a text box field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class PDFTextBoxField
        Inherits PDFField

        Protected _multiline As Boolean = False
        Protected _scrollLongText As Boolean = True
        Protected _checkSpelling As Boolean = True

        Protected _password As Boolean = False
        Protected _comb As Boolean = False
        Protected richText As Boolean

        ''' <summary>
        ''' _text is the displayed text and _value the field value; SetFieldValue keeps them equal,
        ''' while the Text setter can make them differ.
        ''' </summary>
        Protected _text As String = Nothing
        Private _defaultValue As String
        ''' <summary>
        ''' 0 means no limit: SetFieldValue does not truncate and GetCustomKeys writes no /MaxLen.
        ''' </summary>
        Protected _maxLen As Integer
        ''' <summary>
        ''' Used only by the multiline drawing path in PrepareAppearances.
        ''' </summary>
        Private _usedSpaceForBorderWidth As Boolean = False

        ''' <summary>
        ''' Initializes a new PDFTextBoxField instance with the specified name.
        ''' </summary>
        ''' <param name="name">Field name</param>
        Public Sub New(ByVal name As String)
            MyBase.New(name)
            _value = Nothing
            activeAnnotationIndex = 0
            ' Unlike the signature field, the widget gets a plain PDFFieldAppearance.
            Dim widget As PDFWidgetAnnotation = New PDFWidgetAnnotation(Me)
            kids.Add(widget)
            Dim appearance As New PDFFieldAppearance(widget)
            widget.Appearances.Add(appearance)
            fieldType = "/Tx"
            align = FieldTextAlign.Left
        End Sub

        ''' <summary>
        ''' Gets the appearance of the first widget of this text box.
        ''' </summary>
        ''' <value>The PDFFieldAppearance object.</value>
        Public ReadOnly Property Appearance() As PDFFieldAppearance
            Get
                Dim widget As PDFWidgetAnnotation = CType(kids(Me.activeAnnotationIndex), PDFWidgetAnnotation)
                Return widget.Appearance
            End Get
        End Property

        ''' <summary>
        ''' Gets/sets a value indicating whether the field can span mulptiple lines.
        ''' </summary>
        ''' <value>True to multiline field, or False otherwise.</value>
        Public Property Multiline() As Boolean
            Get
                Return _multiline
            End Get
            Set(ByVal value As Boolean)
                _multiline = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets a value indicating whether the field should scroll or not.
        ''' </summary>
        ''' <value>True to scroll the text into view, False to scroll the current view to accommodates all the text.</value>
        Public Property ScrollLongText() As Boolean
            Get
                Return _scrollLongText
            End Get
            Set(ByVal value As Boolean)
                _scrollLongText = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets spell checking is enabled or not.
        ''' </summary>
        ''' <value>True to spell-check the field contents, False to not spell-check.</value>
        Public Property CheckSpelling() As Boolean
            Get
                Return _checkSpelling
            End Get
            Set(ByVal value As Boolean)
                _checkSpelling = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets a value indicating whether the field is a password field or not.
        ''' </summary>
        ''' <value>True to a password input field, False otherwise.</value>
        Public Property Password() As Boolean
            Get
                Return _password
            End Get
            Set(ByVal value As Boolean)
                _password = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets ad value indicating whether the field should be divided into as many equally-spaced positions as values set for MaxLen property.
        ''' </summary>
        ''' <value>True if the field should be divided.</value>
        Public Property Comb() As Boolean
            Get
                Return _comb
            End Get
            Set(ByVal value As Boolean)
                _comb = value
                ' Comb excludes multiline and password. GetFieldFlags also ignores those two while
                ' comb is on, since the later setters or Import can set them again.
                If _comb Then
                    _multiline = False
                    _password = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets/set a value indicating whether the field should acept rich text content.
        ''' </summary>
        ''' <value>True if field is rich text, and false if not.</value>
        Friend Property IsRichText() As Boolean
            Get
                Return Me.richText
            End Get
            Set(ByVal value As Boolean)
                Me.richText = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the field text.
        ''' </summary>
        ''' <value>The text currently displayed by the field.</value>
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ' Assignments to a read-only field are ignored; Import lifts ReadOnly around its
                ' own assignments.
                If Not [readOnly] Then
                    ' Only a real change forces widgets to redraw on the next PrepareAppearances.
                    If Not String.Equals(_text, value) Then
                        _text = value

                        For i As Integer = 0 To kids.Count - 1
                            Dim widget As PDFWidgetAnnotation = TryCast(kids(i), PDFWidgetAnnotation)
                            If widget IsNot Nothing Then
                                widget.Appearance.OverrideExistingAppearance = True
                            End If
                        Next
                    End If

                    ' The value follows the text only when no value has been set yet.
                    If _value Is Nothing Then
                        _value = _text
                    End If

                    SynchronizeXFAField()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the field value.
        ''' </summary>
        ''' <value>The value of the field.</value>
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                If Not [readOnly] Then
                    If Not String.Equals(value, _value) Then
                        For i As Integer = 0 To kids.Count - 1
                            Dim widget As PDFWidgetAnnotation = TryCast(kids(i), PDFWidgetAnnotation)
                            If widget IsNot Nothing Then
                                widget.Appearance.OverrideExistingAppearance = True
                            End If
                        Next
                    End If

                    ' SetFieldValue also copies the possibly truncated value into _text, so
                    ' setting Value replaces the displayed text as well.
                    SetFieldValue(value)
                    SynchronizeXFAField()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the default value of the field.
        ''' </summary>
        ''' <value>The default field value.</value>
        Public Property DefaultValue() As String
            Get
                Return _defaultValue
            End Get
            Set(ByVal value As String)
                _defaultValue = value
            End Set
        End Property

        ''' <summary>
        ''' Specifies the maximun length of the field's text measured in characters.
        ''' </summary>
        ''' <value>Maximum length of the field's text.</value>
        Public Property MaxLen() As Integer
            Get
                Return _maxLen
            End Get
            Set(ByVal value As Integer)
                ' Negative lengths are clamped to 0, which means no limit.
                _maxLen = If(value < 0, 0, value)
            End Set
        End Property

        Friend Property UsedSpaceForBorderWidth() As Boolean
            Get
                Return Me._usedSpaceForBorderWidth
            End Get
            Set(ByVal value As Boolean)
                Me._usedSpaceForBorderWidth = value
            End Set
        End Property

        Friend Overrides Function Clone() As PDFField
            Dim field As PDFTextBoxField = New PDFTextBoxField(name)
            field.Kids.Clear()

            ' Text and value are copied while the clone is still writable and its MaxLen is still
            ' 0, so neither the read-only check nor truncation applies.
            field.Text = _text
            field.SetFieldValue(_value)
            field.Align = align
            field.CalcOrderIndex = calcOrderIndex
            field.CheckSpelling = _checkSpelling
            ' Comb is copied before Multiline and Password because its setter clears both; the
            ' next lines then restore the source values.
            field.Comb = _comb
            field.MappingName = mappingName
            field.MaxLen = _maxLen
            field.Multiline = _multiline
            field.NoExport = noExport
            field.Password = _password
            field.ReadOnly = [readOnly]
            field.Required = [required]
            field.ScrollLongText = _scrollLongText
            field.Tooltip = tooltip

            field.Actions.Calculate = Me.Actions.Calculate
            field.Actions.Validate = Me.Actions.Validate
            field.Actions.Format = Me.Actions.Format
            field.Actions.KeyPress = Me.Actions.KeyPress

            Return field
        End Function

        Protected Overrides Function GetFieldFlags() As Long
            ' Beyond the first three bits, text fields use multiline 4096 (bit 13), password 8192
            ' (bit 14), do-not-spell-check 4194304 (bit 23), do-not-scroll 8388608 (bit 24), comb
            ' 16777216 (bit 25) and rich text 33554432 (bit 26). A required multiline field gives
            ' 4098.
            Dim flags As Long = 0
            If [readOnly] Then
                flags += 1
            End If
            If [required] Then
                flags += 2
            End If
            If noExport Then
                flags += 4
            End If
            If Not _comb AndAlso _multiline Then
                flags += 4096
            End If
            If Not _comb AndAlso _password Then
                flags += 8192
            End If
            ' The stored flags mean "do", while the PDF bits mean "do not", hence the negation
            ' here and below.
            If Not _checkSpelling Then
                flags += 4194304
            End If
            If Not _scrollLongText Then
                flags += 8388608
            End If
            If _comb Then
                flags += 16777216
            End If
            If richText Then
                flags += 33554432
            End If
            Return flags
        End Function

        Protected Overrides Function GetCustomKeys() As String
            Dim sb As New StringBuilder()

            Dim binaryFormattedStr As Byte() = Nothing
            Dim formattedStr As String = Nothing

            ' The value wins over the text; the text is written only when no value is set.
            If _value IsNot Nothing Then
                ' CRLF is replaced before LF; the other order would turn each CRLF into two CRs.
                ' "a" CRLF "b" becomes "a" CR "b".
                formattedStr = _value.Replace(vbCrLf, vbCr)
                formattedStr = formattedStr.Replace(vbLf, vbCr)
            ElseIf _text IsNot Nothing Then
                formattedStr = _text.Replace(vbCrLf, vbCr)
                formattedStr = formattedStr.Replace(vbLf, vbCr)
            End If

            ' Null or empty text produces no /V entry.
            If Not String.IsNullOrEmpty(formattedStr) Then
                binaryFormattedStr = PdfCore.PdfUtils.EncodeText(formattedStr)
                sb.AppendFormat("/V {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, binaryFormattedStr))
            End If

            If Not String.IsNullOrEmpty(_defaultValue) Then
                formattedStr = _defaultValue.Replace(vbCrLf, vbCr)
                formattedStr = formattedStr.Replace(vbLf, vbCr)
                binaryFormattedStr = PdfCore.PdfUtils.EncodeText(formattedStr)
                sb.AppendFormat("/DV {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CInt(objectID), 0, binaryFormattedStr))
            End If

            If _maxLen <> 0 Then
                sb.AppendFormat("/MaxLen {0}" & vbLf, _maxLen)
            End If

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Only widgets marked OverrideExistingAppearance are redrawn; the rest keep their existing
        ''' appearance and only get their font cached.
        ''' </summary>
        Friend Overrides Sub PrepareAppearances(ByVal forceRegeneration As Boolean)
            SetSubsetCharRanges()

            For m As Integer = 0 To kids.Count - 1
                If Not TypeOf kids(m) Is PDFWidgetAnnotation Then
                    Continue For
                End If

                Dim widgetAppearance As PDFFieldAppearance = CType(kids(m), PDFWidgetAnnotation).Appearance
                document = widgetAppearance.WidgetAnnotation.Page.Document
                widgetAppearance.FormXObject.Width = widgetAppearance.Width
                widgetAppearance.FormXObject.Height = widgetAppearance.Height

                If widgetAppearance.OverrideExistingAppearance Then
                    widgetAppearance.FormXObject.Canvas.Prepare(document)
                    Dim pageRotation As Integer = 0
                    If TypeOf widgetAppearance.WidgetAnnotation.Page Is PDFImportedPage Then
                        pageRotation = (TryCast(widgetAppearance.WidgetAnnotation.Page, PDFImportedPage)).RotationDegree
                    End If

                    Dim newSize As SizeF = AdjustAppearanceCoordinateSystem(widgetAppearance, pageRotation)
                    Dim leftMargin, rightMargin, topMargin, bottomMargin As Single

                    DrawFieldBackground(widgetAppearance, newSize, leftMargin, rightMargin, topMargin, bottomMargin)

                    'draw Comb limiters
                    If _comb AndAlso widgetAppearance.Border IsNot Nothing AndAlso widgetAppearance.Border.Color IsNot Nothing AndAlso _maxLen > 0 Then
                        ' Divides the width into MaxLen equal cells and draws MaxLen-1 separators:
                        ' width 100 with MaxLen 4 gives lines at 25, 50 and 75.
                        Dim combPosition As Single = widgetAppearance.Width / _maxLen
                        For i As Integer = 1 To _maxLen - 1
                            Dim combPen As New PDFPen(widgetAppearance.Border.Color, widgetAppearance.Border.Width)
                            widgetAppearance.Canvas.DrawLine(combPen, i * combPosition, 0, i * combPosition, widgetAppearance.Height)
                        Next
                    End If

                    Dim textBrush As PDFBrush = Nothing
                    Dim textAlign As Shapes.TextAlign = Shapes.TextAlign.TopLeft
                    Dim defaultAppearance As String = CreateDefaultAppearanceString(widgetAppearance, textBrush, textAlign)

                    ' The text to draw falls back from text to value to default value.
                    Dim text As String = _text
                    If text Is Nothing Then
                        text = _value
                    End If
                    If text Is Nothing Then
                        text = _defaultValue
                    End If
                    ' Auto font size is fitted to the rotation-adjusted area before the content
                    ' appearance string is built.
                    FitAutoFontSize(widgetAppearance, text, newSize.Width, newSize.Height, _multiline)
                    defaultAppearance = GetContentAppearanceString(widgetAppearance, defaultAppearance)

                    Dim font As PDFFont = widgetAppearance.Font

                    If Not String.IsNullOrEmpty(text) Then
                        ' The font is replaced according to the script detected in the text,
                        ' keeping the current size; CJK text switches to a built-in CJK font.
                        Select Case Util.PDFUtil.GetFontLanguage(text)
                            Case Util.PDFFontCharset.Chinese
                                font = New CJKFont(CJKFontFace.SinoTypeSongLight, font.Size)
                            Case Util.PDFFontCharset.Japanese
                                font = New CJKFont(CJKFontFace.KozMinProVIRegular, font.Size)
                            Case Util.PDFFontCharset.Korean
                                font = New CJKFont(CJKFontFace.HanyangSystemsShinMyeongJoMedium, font.Size)
                            Case Util.PDFFontCharset.Western
                                Dim ttf As TrueTypeFont = TryCast(font, TrueTypeFont)
                                If ttf IsNot Nothing Then
                                    ' Western text in a TrueType font is drawn with a new
                                    ' TrueTypeFont built from the current one and cached on the
                                    ' canvas.
                                    font = New TrueTypeFont(ttf, ttf.Size)
                                    widgetAppearance.Canvas.CacheFont(font)
                                End If
                            Case Else

                        End Select
                    End If

                    If _multiline Then
                        BeginFieldText(widgetAppearance.Canvas, newSize.Height)
                        widgetAppearance.Canvas.DrawTextBox(text, font, textBrush, textAlign, widgetAppearance.Width, widgetAppearance.Height, _
                            leftMargin, rightMargin, topMargin, bottomMargin, widgetAppearance.Rotation, pageRotation, defaultAppearance, False, _usedSpaceForBorderWidth)
                        EndFieldText(widgetAppearance.Canvas, newSize.Height)
                    Else
                        ' In single-line comb mode, a marker carrying MaxLen is placed in front of
                        ' the text passed to DrawText.
                        If _comb Then 'set MaxLen formatting "PDF4NETComb|||[MaxLen]###"
                            If _maxLen <= 0 Then
                                ' Comb with MaxLen 0 throws here; the separator lines above were
                                ' skipped because they need MaxLen greater than 0.
                                Throw New PDFException("MaxLen property must be greater than 0 when Comb property is true.")
                            Else
                                'Replace text
                                text = String.Concat("PDF4NETComb|||", CType(_maxLen, String), "###", text)
                            End If

                        End If
                        BeginFieldText(widgetAppearance.Canvas, newSize.Height)
                        widgetAppearance.Canvas.DrawText(text, font, textBrush, textAlign, widgetAppearance.Width, widgetAppearance.Height, 0, leftMargin, rightMargin, topMargin, bottomMargin, widgetAppearance.Rotation, pageRotation, defaultAppearance, False)
                        EndFieldText(widgetAppearance.Canvas, newSize.Height)
                    End If

                    widgetAppearance.Canvas.CacheFont(font)
                End If

                ' Every widget's own font is cached, whether or not it was redrawn.
                widgetAppearance.Canvas.CacheFont(widgetAppearance.Font)
            Next
        End Sub

        Friend Overrides Sub Import(ByVal fdf As FDFField)
            ' ReadOnly is lifted so the Value and Text setters accept the imported value, then
            ' restored.
            Dim collapsedReadOnlyState As Boolean = [ReadOnly]
            [ReadOnly] = False
            Value = fdf.Value
            Text = fdf.Value
            [ReadOnly] = collapsedReadOnlyState

            MyBase.Import(fdf)

            ' Long.MaxValue marks a flag set as absent. FieldFlags, when present, replaces every
            ' flag; otherwise SetFieldFlags turns bits on and ClearFieldFlags turns them off. For
            ' example, a clear of 4194304 re-enables spell checking.
            If fdf.FieldFlags <> Long.MaxValue Then
                _multiline = ((fdf.FieldFlags And 4096) = 4096)
                _password = ((fdf.FieldFlags And 8192) = 8192)
                ' The do-not bits are inverted when stored, as in GetFieldFlags.
                _checkSpelling = Not ((fdf.FieldFlags And 4194304) = 4194304)
                _scrollLongText = Not ((fdf.FieldFlags And 8388608) = 8388608)
                _comb = ((fdf.FieldFlags And 16777216) = 16777216)
            Else
                If fdf.SetFieldFlags <> Long.MaxValue Then
                    _multiline = _multiline OrElse ((fdf.SetFieldFlags And 4096) = 4096)
                    _password = _password OrElse ((fdf.SetFieldFlags And 8192) = 8192)
                    _checkSpelling = _checkSpelling AndAlso Not ((fdf.SetFieldFlags And 4194304) = 4194304)
                    _scrollLongText = _scrollLongText AndAlso Not ((fdf.SetFieldFlags And 8388608) = 8388608)
                    _comb = _comb OrElse ((fdf.SetFieldFlags And 16777216) = 16777216)
                End If
                If fdf.ClearFieldFlags <> Long.MaxValue Then
                    _multiline = _multiline AndAlso ((fdf.ClearFieldFlags And 4096) <> 4096)
                    _password = _password AndAlso ((fdf.ClearFieldFlags And 8192) <> 8192)
                    _checkSpelling = _checkSpelling OrElse ((fdf.ClearFieldFlags And 4194304) = 4194304)
                    _scrollLongText = _scrollLongText OrElse ((fdf.ClearFieldFlags And 8388608) = 8388608)
                    _comb = _comb AndAlso ((fdf.ClearFieldFlags And 16777216) <> 16777216)
                End If
            End If

            Appearance.WidgetAnnotation.Import(fdf)
        End Sub

        ''' <summary>
        ''' XFDF import applies only the value; flags and widget data are left unchanged.
        ''' </summary>
        Friend Overrides Sub Import(ByVal xfdf As XFDFField)
            Dim collapsedReadOnlyState As Boolean = [ReadOnly]
            [ReadOnly] = False
            Value = xfdf.Value
            Text = xfdf.Value
            [ReadOnly] = collapsedReadOnlyState
        End Sub

        ''' <summary>
        ''' Truncates only when MaxLen is positive: MaxLen 5 turns "abcdefg" into "abcde", and _text
        ''' follows.
        ''' </summary>
        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            _value = fieldValue
            If _value IsNot Nothing AndAlso _value.Length > _maxLen AndAlso _maxLen > 0 Then
                _value = _value.Substring(0, _maxLen)
            End If

            _text = _value
        End Sub
    End Class

End Namespace
