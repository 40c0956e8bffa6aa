' Writes an imported form field or widget annotation into a PDF stream as an indirect object
' dictionary, with its dependent objects written first. The save override asks the counting
' override how many dependent objects lie beneath it and numbers itself after them. It then writes
' every kid and child object, each given the document before its write and Nothing after, then the
' base object, and finally its own "N 0 obj << ... >> endobj" text that refers to those children
' by number. The remaining override visits the same children in the same order, passing the stream
' on. Text entries go through an encoding step that takes this object's number, so numbering must
' come before any encoding, while empty strings, -1 sentinels and Nothing references leave their
' keys out.
Namespace pdf4net_symbol000051
''' <summary>
''' Represents an imported form field that is written back to the document.
''' </summary>
Friend Class pdf4net_symbol00010
    Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

    Public Property OwnerForm As pdf4net_symbol00001

    ''' <summary>
    ''' The form field described by this object.
    ''' </summary>
    ''' <value>The form field.</value>
    Public Property FormField As GARSALIX.Components.PDF4NET.Forms.PDFField

    Public Property FieldID As Integer

    ''' <summary>
    ''' Field type that determines what kind of field is this.
    ''' </summary>
    ''' <value>The type of the field.</value>
    Public Property FieldType As String = ""

    ''' <summary>
    ''' The parent kid.
    ''' </summary>
    ''' <value>The parent kid.</value>
    Public Property ParentField As pdf4net_symbol00010

    ''' <summary>
    ''' The page where the kid rectangle was defined.
    ''' </summary>
    ''' <value>The page.</value>
    Public Property FieldPage As GARSALIX.Components.PDF4NET.PDFPage

    ''' <summary>
    ''' Form field kids.
    ''' </summary>
    ''' <value>The kids.</value>
    Public Property Kids As ArrayList

    ''' <summary>
    ''' Field name (the /T entry).
    ''' </summary>
    ''' <value>The name of the field.</value>
    Public Property FieldName As String = ""

    ''' <summary>
    ''' The alternate name of the field (tooltip)
    ''' </summary>
    ''' <value>The alternate name of the field.</value>
    Public Property AlternateName As String = ""

    ''' <summary>
    ''' The mapping name of the field.
    ''' </summary>
    ''' <value>The mapping name of the field.</value>
    Public Property MappingName As String = ""

    ''' <summary>
    ''' Field flags.
    ''' </summary>
    ''' <value></value>
    Public Property FieldFlags As Integer

    ''' <summary>
    ''' The field's value.
    ''' </summary>
    ''' <value>The field value.</value>
    Public Property FieldValue As String = ""

    ''' <summary>
    ''' The field's default value.
    ''' </summary>
    ''' <value>The default value.</value>
    Public Property DefaultValue As String = ""

    ''' <summary>
    ''' The field's options values.
    ''' </summary>
    ''' <value>The options array. Items may be String or Object[2]</value>
    Public Property Options As ArrayList

    ''' <summary>
    ''' Written as one encoded string under /Opt when non-empty; this is checked separately from the
    ''' Options list, which has its own /Opt block.
    ''' </summary>
    Public Property OptionsText As String = ""

    ''' <summary>
    ''' -1 leaves /MaxLen out; any other value, including 0, is written unchanged.
    ''' </summary>
    Public Property MaxLength As Integer = -1

    ''' <summary>
    ''' -1 leaves /TI out; any other value is written unchanged.
    ''' </summary>
    Public Property TopIndex As Integer = -1

    ''' <summary>
    ''' Copied verbatim after /I, so it must already hold PDF array syntax; an empty string omits
    ''' the key.
    ''' </summary>
    Public Property SelectedIndices As String = ""

    Public Property DefaultResources As Global.pdf4net_symbol00004.pdf4net_symbol000041

    ''' <summary>
    ''' The default appearance
    ''' </summary>
    ''' <value>The default appearance string.</value>
    Public Property DefaultAppearance As String = ""

    ''' <summary>
    ''' The default text alignment on the field
    ''' </summary>
    ''' <value>The text alignment.</value>
    Public Property TextAlignment As Integer = -1

    Public Property TextAppearance As Global.pdf4net_symbol00008.pdf4net_symbol00008

    ''' <summary>
    ''' Subtype applied to the form.
    ''' </summary>
    ''' <value></value>
    Public Property AnnotationSubtype As String = ""

    ''' <summary>
    ''' Contents of the field.
    ''' </summary>
    ''' <value></value>
    Public Property Contents As String = ""

    ''' <summary>
    ''' Rect of the field.
    ''' </summary>
    ''' <value></value>
    Public Property Rect As String = ""

    ''' <summary>
    ''' Encoded like the other text entries and written as /NM when non-empty.
    ''' </summary>
    Public Property AnnotationName As String = ""

    ''' <summary>
    ''' Field last modified
    ''' </summary>
    ''' <value></value>
    Public Property ModifiedDate As String = ""

    ''' <summary>
    ''' Only -1 omits /F, so a value of 0 is still written, unlike FieldFlags where 0 is omitted.
    ''' </summary>
    Public Property AnnotationFlags As Integer = -1

    ''' <summary>
    ''' The border style.
    ''' </summary>
    ''' <value></value>
    Public Property BorderStyle As Global.pdf4net_symbol00001.pdf4net_symbol00001

    ''' <summary>
    ''' Copied verbatim after /Border, so the caller supplies the complete bracketed array text.
    ''' </summary>
    Public Property Border As String = ""

    ''' <summary>
    ''' The field appearance.
    ''' </summary>
    ''' <value>The AP dictionary.</value>
    Public Property AppearanceDictionary As Global.pdf4net_symbol00009.q

    ''' <summary>
    ''' Field appearance state.
    ''' </summary>
    ''' <value></value>
    Public Property AppearanceState As String = ""

    ''' <summary>
    ''' Copied verbatim after /C; an empty string omits the key.
    ''' </summary>
    Public Property AnnotationColor As String = ""

    ''' <summary>
    ''' Border transparency.
    ''' </summary>
    ''' <value></value>
    Public Property Opacity As Single = -1

    ''' <summary>
    ''' The popup visualization if the field is part of an annotation.
    ''' </summary>
    ''' <value></value>
    Public Property Popup As Global.pdf4net_symbol00010.pdf4net_symbol00008

    ''' <summary>
    ''' Field action
    ''' </summary>
    ''' <value></value>
    Public Property FieldAction As Global.pdf4net_symbol00002.p

    ''' <summary>
    ''' Field additional actions
    ''' </summary>
    ''' <value></value>
    Public Property AdditionalActions As Global.pdf4net_symbol00001.pdf4net_symbol000061

    ''' <summary>
    ''' Copied verbatim after /H, so the value must include any leading name slash itself.
    ''' </summary>
    Public Property HighlightMode As String = ""

    ''' <summary>
    ''' The appearance characteristics of the field.
    ''' </summary>
    ''' <value>The MK dictionary.</value>
    Public Property AppearanceCharacteristics As Global.pdf4net_symbol00005.pdf4net_symbol00009

    Friend Property EssentialFields As ArrayList

    ''' <inheritdoc/>
    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef nextObjectID As Integer)
        ' Returns without writing when this object was already saved to this very stream; a
        ' different stream gets a full new write, including all children.
        If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then Return
        ' A new GUID per save means the dua checks in the counting pass are made against this save
        ' only.
        Dim sessionID As Guid = Guid.NewGuid()
        ' The number is the incoming nextObjectID plus the count of dependent objects beneath this
        ' one; e.g. nextObjectID 10, one kid whose count is 0 and an appearance dictionary whose
        ' count is 2 give 10 + (1+0) + (1+2) = 14. It has to be set here, before any dwd call
        ' below, because dwd receives this number.
        Me.objectID = nextObjectID + Me.pdf4net_symbol00005(sessionID)

        ' Kids are written before this dictionary, so their numbers are in place when the /Kids
        ' array is built below. Each kid receives Me.document for its write and Nothing
        ' afterwards, the reset going through the base-class method because of the cast.
        If Me.Kids IsNot Nothing Then
            Dim kidIndex As Integer = 0
            While kidIndex < Me.Kids.Count
                Dim kid As pdf4net_symbol00010 = CType(Me.Kids(kidIndex), pdf4net_symbol00010)
                kid.pdf4net_symbol00006(Me.document)
                kid.pdf4net_symbol00003(pdfStream, nextObjectID)
                CType(kid, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
                kidIndex += 1
            End While
        End If
        ' Child objects follow the same pattern of document, write, reset; default resources are
        ' written through pdf4net_symbol00002 instead of pdf4net_symbol00003. nextObjectID is
        ' passed by reference throughout, so any change a child makes is seen by the children
        ' after it and by the base call.
        If Me.DefaultResources IsNot Nothing Then
            Me.DefaultResources.pdf4net_symbol00006(Me.document)
            Me.DefaultResources.pdf4net_symbol00002(pdfStream, nextObjectID)
            CType(Me.DefaultResources, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.BorderStyle IsNot Nothing Then
            Me.BorderStyle.pdf4net_symbol00006(Me.document)
            Me.BorderStyle.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.BorderStyle, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.AppearanceDictionary IsNot Nothing Then
            Me.AppearanceDictionary.pdf4net_symbol00006(Me.document)
            Me.AppearanceDictionary.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.AppearanceDictionary, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.FieldAction IsNot Nothing Then
            Me.FieldAction.pdf4net_symbol00006(Me.document)
            Me.FieldAction.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.FieldAction, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.AdditionalActions IsNot Nothing Then
            Me.AdditionalActions.pdf4net_symbol00006(Me.document)
            Me.AdditionalActions.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.AdditionalActions, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.Popup IsNot Nothing Then
            Me.Popup.pdf4net_symbol00006(Me.document)
            Me.Popup.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.Popup, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        If Me.AppearanceCharacteristics IsNot Nothing Then
            Me.AppearanceCharacteristics.pdf4net_symbol00006(Me.document)
            Me.AppearanceCharacteristics.pdf4net_symbol00003(pdfStream, nextObjectID)
            CType(Me.AppearanceCharacteristics, GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject).pdf4net_symbol00006(Nothing)
        End If
        ' The base write runs after all children and before this object's own dictionary text is
        ' built and written.
        MyBase.pdf4net_symbol00003(pdfStream, nextObjectID)
        Dim sb As New System.Text.StringBuilder()
        ' Opens the object with generation 0, matching the "N 0 R" form used for every reference
        ' in this dictionary.
        sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
        ' FieldType is copied verbatim, so it must carry its name slash; the choice-field test
        ' below compares against "/Ch".
        If Me.FieldType <> "" Then
            sb.AppendFormat("/FT {0}" & vbLf, Me.FieldType)
        End If

        ' The number returned by pdf4net_symbol00001 on the parent becomes an indirect reference,
        ' in the same way as for kids and child objects below.
        If Me.ParentField IsNot Nothing Then sb.AppendFormat("/Parent {0} 0 R" & vbLf, Me.ParentField.pdf4net_symbol00001())
        Dim text As String = ""
        If Me.Kids IsNot Nothing Then
            sb.Append("/Kids [")
            Dim kidIndex As Integer = 0
            While kidIndex < Me.Kids.Count
                Dim kid As pdf4net_symbol00010 = CType(Me.Kids(kidIndex), pdf4net_symbol00010)
                sb.AppendFormat("{0} 0 R ", kid.pdf4net_symbol00001())
                kidIndex += 1
            End While
            sb.Append("]" & vbLf)
        End If

        ' Each text entry is converted by pdf4net_symbol00009.pdf4net_symbol00001 and then passed
        ' to dwd with the document's security manager, this object's number and generation 0, so
        ' the same text may come out differently for different objects.
        If Me.FieldName <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.FieldName))
            sb.AppendFormat("/T {0}" & vbLf, text)
        End If

        If Me.AlternateName <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.AlternateName))
            sb.AppendFormat("/TU {0}" & vbLf, text)
        End If

        If Me.MappingName <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.MappingName))
            sb.AppendFormat("/TM {0}" & vbLf, text)
        End If

        ' Zero flags are left out.
        If Me.FieldFlags <> 0 Then
            sb.AppendFormat("/Ff {0}" & vbLf, Me.FieldFlags)
        End If

        If Me.FieldValue <> "" Then
            ' Line breaks are reduced to carriage returns: CRLF is replaced first so that it
            ' becomes one CR rather than two, then any remaining LF; e.g. "a" CRLF "b" LF "c"
            ' becomes "a" CR "b" CR "c".
            Dim normalizedValue As String = Me.FieldValue.Replace(vbCrLf, vbCr)
            normalizedValue = normalizedValue.Replace(vbLf, vbCr)
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(normalizedValue))
            sb.AppendFormat("/V {0}" & vbLf, text)
        End If

        If Me.DefaultValue <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.DefaultValue))
            sb.AppendFormat("/DV {0}" & vbLf, text)
        End If

        If Me.DefaultResources IsNot Nothing Then sb.AppendFormat("/DR {0} 0 R" & vbLf, Me.DefaultResources.pdf4net_symbol00001())
        If Me.DefaultAppearance <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.DefaultAppearance))
            sb.AppendFormat("/DA {0}" & vbLf, text)
        End If

        ' The -1 sentinel omits /Q.
        If Me.TextAlignment <> -1 Then sb.AppendFormat("/Q {0}" & vbLf, Me.TextAlignment)
        If Me.OptionsText <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.OptionsText))
            sb.AppendFormat("/Opt {0}" & vbLf, text)
        End If

        ' A missing or empty Options list writes nothing from this block, whatever the field type.
        If Me.Options IsNot Nothing AndAlso Me.Options.Count > 0 Then
            ' For choice fields the entries come from FormField, cast to PDFListField, and not
            ' from Options; the type of Options(0) alone decides whether every item is written as
            ' a single value or as a [value name] pair.
            If Me.FieldType = "/Ch" Then
                Dim listField As GARSALIX.Components.PDF4NET.Forms.PDFListField = CType(Me.FormField, GARSALIX.Components.PDF4NET.Forms.PDFListField)
                ' An empty item list writes no /Opt key at all.
                If listField.Items.Count > 0 Then
                    sb.Append("/Opt [")
                    Dim itemIndex As Integer = 0
                    While itemIndex < listField.Items.Count
                        If TypeOf Me.Options(0) Is String Then
                            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(listField.Items(itemIndex).Value))
                            sb.AppendFormat("{0} ", text)
                        Else
                            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(listField.Items(itemIndex).Value))
                            Dim itemName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(listField.Items(itemIndex).Name))
                            sb.AppendFormat("[{0} {1}] ", text, itemName)
                        End If

                        ' A line break follows entries 3, 6, 9 and so on, so the first line holds
                        ' four entries and each later line three; e.g. seven entries split as 0 to
                        ' 3 and 4 to 6.
                        If itemIndex Mod 3 = 0 AndAlso itemIndex <> 0 Then sb.Append(vbLf)
                        itemIndex += 1
                    End While

                    sb.Append("]")
                End If
            Else
                sb.Append("/Opt [")
                Dim optionIndex As Integer = 0
                While optionIndex < Me.Options.Count
                    ' Outside choice fields each entry is checked on its own: a String gives one
                    ' encoded string, and anything else is cast to Object() and its first two
                    ' elements become a bracketed pair.
                    If TypeOf Me.Options(optionIndex) Is String Then
                        text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(CStr(Me.Options(optionIndex))))
                        sb.AppendFormat("{0} ", text)
                    Else
                        Dim optionPair As Object() = CType(Me.Options(optionIndex), Object())
                        text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(CStr(optionPair(0))))
                        Dim optionName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(CStr(optionPair(1))))
                        sb.AppendFormat("[{0} {1}] ", text, optionName)
                    End If

                    ' Same line-breaking rule as for choice-field items above.
                    If optionIndex Mod 3 = 0 AndAlso optionIndex <> 0 Then sb.Append(vbLf)
                    optionIndex += 1
                End While

                sb.Append("]" & vbLf)
            End If
        End If

        ' These integer entries use -1 to mean absent; any other value is written as a plain
        ' number.
        If Me.MaxLength <> -1 Then sb.AppendFormat("/MaxLen {0}" & vbLf, Me.MaxLength)
        If Me.TopIndex <> -1 Then sb.AppendFormat("/TI {0}" & vbLf, Me.TopIndex)
        ' The subtype is copied verbatim, so it needs its name slash.
        If Me.SelectedIndices <> "" Then sb.AppendFormat("/I {0}" & vbLf, Me.SelectedIndices)
        If Me.AnnotationSubtype <> "" Then sb.AppendFormat("/Subtype {0}" & vbLf, Me.AnnotationSubtype)
        If Me.Contents <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.Contents))
            sb.AppendFormat("/Contents {0}" & vbLf, text)
        End If
        ' Rect is copied verbatim, so it must already be PDF array text.
        If Me.Rect <> "" Then sb.AppendFormat("/Rect {0}" & vbLf, Me.Rect)
        If Me.AnnotationName <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.AnnotationName))
            sb.AppendFormat("/NM {0}" & vbLf, text)
        End If
        If Me.ModifiedDate <> "" Then
            text = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.ModifiedDate))
            sb.AppendFormat("/M {0}" & vbLf, text)
        End If
        ' Only -1 omits /F; 0 is still written.
        If Me.AnnotationFlags <> -1 Then sb.AppendFormat("/F {0}" & vbLf, Me.AnnotationFlags)
        If Me.BorderStyle IsNot Nothing Then sb.AppendFormat("/BS {0} 0 R" & vbLf, Me.BorderStyle.pdf4net_symbol00001())
        If Me.Border <> "" Then sb.AppendFormat("/Border {0}" & vbLf, Me.Border)
        If Me.AppearanceDictionary IsNot Nothing Then sb.AppendFormat("/AP {0} 0 R" & vbLf, Me.AppearanceDictionary.pdf4net_symbol00001())

        ' The appearance state is copied verbatim as a name.
        If Me.AppearanceState <> "" Then sb.AppendFormat("/AS {0}" & vbLf, Me.AppearanceState)
        If Me.AnnotationColor <> "" Then sb.AppendFormat("/C {0}" & vbLf, Me.AnnotationColor)
        ' Invariant culture and three decimals keep the decimal separator a period on any machine;
        ' e.g. 0.5 gives "/CA 0.500". The -1 sentinel omits the key.
        If Me.Opacity <> -1.0F Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/CA {0:0.000}" & vbLf, Me.Opacity)
        If Me.Popup IsNot Nothing Then sb.AppendFormat("/Popup {0} 0 R" & vbLf, Me.Popup.pdf4net_symbol00001())
        If Me.FieldAction IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" & vbLf, Me.FieldAction.pdf4net_symbol00001())
        If Me.AdditionalActions IsNot Nothing Then sb.AppendFormat("/AA {0} 0 R" & vbLf, Me.AdditionalActions.pdf4net_symbol00001())

        If Me.HighlightMode <> "" Then sb.AppendFormat("/H {0}" & vbLf, Me.HighlightMode)
        ' Every child reference here uses the number the child reports through pdf4net_symbol00001
        ' after its own write above.
        If Me.AppearanceCharacteristics IsNot Nothing Then sb.AppendFormat("/MK {0} 0 R" & vbLf, Me.AppearanceCharacteristics.pdf4net_symbol00001())

        ' Closes the dictionary and object, then writes the whole text in one call.
        sb.Append(">>" & vbLf & "endobj" & vbLf)
        Me.writeStringToStream(pdfStream, sb.ToString())
    End Sub

    ''' <inheritdoc/>
    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As System.IO.Stream)
        ' Visits the same children as the save override and in the same order: kids, default
        ' resources through the one-argument pdf4net_symbol00002, border style, appearance
        ' dictionary, action, additional actions, popup, appearance characteristics, then the
        ' base. A new child property has to be added here, in the save override and in the
        ' counting override.
        If Me.Kids IsNot Nothing Then
            Dim kidIndex As Integer = 0
            While kidIndex < Me.Kids.Count
                Dim kid As pdf4net_symbol00010 = CType(Me.Kids(kidIndex), pdf4net_symbol00010)
                kid.pdf4net_symbol00004(pdfStream)
                kidIndex += 1
            End While
        End If
        If Me.DefaultResources IsNot Nothing Then Me.DefaultResources.pdf4net_symbol00002(pdfStream)

        If Me.BorderStyle IsNot Nothing Then Me.BorderStyle.pdf4net_symbol00004(pdfStream)
        If Me.AppearanceDictionary IsNot Nothing Then Me.AppearanceDictionary.pdf4net_symbol00004(pdfStream)

        If Me.FieldAction IsNot Nothing Then Me.FieldAction.pdf4net_symbol00004(pdfStream)
        If Me.AdditionalActions IsNot Nothing Then Me.AdditionalActions.pdf4net_symbol00004(pdfStream)
        If Me.Popup IsNot Nothing Then Me.Popup.pdf4net_symbol00004(pdfStream)
        If Me.AppearanceCharacteristics IsNot Nothing Then Me.AppearanceCharacteristics.pdf4net_symbol00004(pdfStream)
        MyBase.pdf4net_symbol00004(pdfStream)
    End Sub

    ''' <inheritdoc/>
    Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As Guid) As Integer
        ' The base is called first with the same session; the total below counts only this
        ' object's kids and child objects.
        MyBase.pdf4net_symbol00005(sessionID)
        Dim num As Integer = 0

        If Me.Kids IsNot Nothing Then
            Dim kidIndex As Integer = 0
            While kidIndex < Me.Kids.Count
                Dim kid As pdf4net_symbol00010 = CType(Me.Kids(kidIndex), pdf4net_symbol00010)
                ' A kid for which dua returns True adds nothing, and neither does anything beneath
                ' it; otherwise it adds one for itself plus its own recursive count.
                If Not kid.dua(sessionID) Then
                    num += 1
                    num += kid.pdf4net_symbol00005(sessionID)
                End If
                kidIndex += 1
            End While
        End If

        ' Each child object follows the same rule as kids, so nested structures add up through
        ' repeated calls with the same session ID.
        If Me.DefaultResources IsNot Nothing AndAlso Not Me.DefaultResources.dua(sessionID) Then
            num += 1
            num += Me.DefaultResources.pdf4net_symbol00005(sessionID)
        End If
        If Me.BorderStyle IsNot Nothing AndAlso Not Me.BorderStyle.dua(sessionID) Then
            num += 1
            num += Me.BorderStyle.pdf4net_symbol00005(sessionID)
        End If
        If Me.AppearanceDictionary IsNot Nothing AndAlso Not Me.AppearanceDictionary.dua(sessionID) Then
            num += 1
            num += Me.AppearanceDictionary.pdf4net_symbol00005(sessionID)
        End If
        If Me.FieldAction IsNot Nothing AndAlso Not Me.FieldAction.dua(sessionID) Then
            num += 1
            num += Me.FieldAction.pdf4net_symbol00005(sessionID)
        End If
        If Me.AdditionalActions IsNot Nothing AndAlso Not Me.AdditionalActions.dua(sessionID) Then
            num += 1
            num += Me.AdditionalActions.pdf4net_symbol00005(sessionID)
        End If
        If Me.Popup IsNot Nothing AndAlso Not Me.Popup.dua(sessionID) Then
            num += 1
            num += Me.Popup.pdf4net_symbol00005(sessionID)
        End If
        If Me.AppearanceCharacteristics IsNot Nothing AndAlso Not Me.AppearanceCharacteristics.dua(sessionID) Then
            num += 1
            num += Me.AppearanceCharacteristics.pdf4net_symbol00005(sessionID)
        End If
        ' The total leaves out this object itself, so the save adds it straight to nextObjectID to
        ' get this object's own number.
        Me.isObjectCounted = True
        Return num
    End Function
End Class
End Namespace
