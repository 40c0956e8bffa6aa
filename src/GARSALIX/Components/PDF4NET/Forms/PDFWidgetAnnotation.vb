' Represents one widget annotation of a form field and writes it out as a PDF object. The
' annotation holds its parent field, an ordered list of appearance objects whose slot layout
' depends on the field kind, a set of widget actions, and border, color, rotation and visibility
' settings. Saving runs in a fixed order. AssignObjectID numbers the appearances, then the
' actions, then the widget. SaveObject or _SaveObjectInStream then writes those children before
' the widget dictionary that references them by number, and _SaveXReference follows the same
' order. SerializeWidgetEntries and SerializeChildren offer a reduced variant that returns the
' widget's entries as text for a caller to embed.
#Region "Imports"

Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Forms
#End Region

Namespace GARSALIX.Components.PDF4NET.Forms

    ''' <summary>
    ''' This class represents field annotation.
    ''' It consists of references to corresponding field and appearances
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFWidgetAnnotation
        Inherits PDFAnnotation

#Region "Variables"

        ''' <summary>
        ''' Written as /Q only when its numeric value is nonzero. The constructor starts it at
        ''' FieldTextAlign.Left.
        ''' </summary>
        Protected Friend align As FieldTextAlign
        ''' <summary>
        ''' Created in the constructor with this annotation as owner. The writers test IsEmpty to
        ''' decide whether an /AA entry and the action objects are saved, and read MouseUp
        ''' separately for /A.
        ''' </summary>
        Protected Friend actions As PDFWidgetActions
        ''' <summary>
        ''' Its runtime type decides which branches of the writers run. It also supplies the /DA
        ''' text and, in SaveObject, the /Parent object number, so it must be set before saving.
        ''' </summary>
        Protected Friend field As PDFField
        ''' <summary>
        ''' Appearance state name written as /AS for check boxes; it starts as "Off". Radio items
        ''' compute /AS from Checked instead of reading this.
        ''' </summary>
        Protected appearanceState As String
        ''' <summary>
        ''' Slot layout by field kind, as the writers read it. Text, list, drop-down and signature
        ''' fields use slot 0. Push buttons use 0 for normal, 1 for rollover and 2 for down. Check
        ''' boxes and radio items use 0 (on) and 1 (off) for normal, 2 and 3 for rollover, and 4 and
        ''' 5 for down. A slot may hold Nothing where a state is absent, but the index must exist or
        ''' the writers throw ArgumentOutOfRangeException.
        ''' </summary>
        Protected Friend appearances As New ArrayList
        ''' <summary>
        ''' Degrees, kept to 0, 90, 180 or 270 by RotationAngle. It feeds MapRectangle and the /MK
        ''' /R entry, which is left out at 0.
        ''' </summary>
        Protected Friend rotation As Integer
        ''' <summary>
        ''' When Nothing, neither a /BS entry nor a /BC color is written.
        ''' </summary>
        Protected Friend border As PDFFieldBorder
        ''' <summary>
        ''' When Nothing, /MK gets no /BG entry.
        ''' </summary>
        Protected Friend backColor As PDFColor
        Protected Friend foreColor As PDFColor

        ''' <summary>
        ''' The states of visibility affecting both display and printing.
        ''' </summary>
        Protected Friend visibilityStatus As FieldVisibilityStatus = FieldVisibilityStatus.Visible

        ''' <summary>
        ''' Outer list of inner ArrayLists whose items are converted with CStr. It is written under
        ''' the /HWEP_KV key only when the outer list has at least one entry.
        ''' </summary>
        Private keyValueArrays As ArrayList

        ''' <summary>
        ''' Index into appearances of the appearance that Appearance returns.
        ''' </summary>
        Protected m_activeAppearanceIndex As Integer = 0

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Sets defaults only. The appearance list starts empty and is filled by callers, so saving
        ''' a widget whose /AP entry reads slot 0 fails until slot 0 exists.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            actions = New PDFWidgetActions(Me)
            rotation = 0
            appearanceState = "Off"
            align = FieldTextAlign.Left
        End Sub

        ''' <summary>
        ''' Chains to the protected constructor for the defaults, then links the parent field whose
        ''' type steers every writer.
        ''' </summary>
        Friend Sub New(ByVal field As PDFField)
            Me.New()
            Me.field = field
        End Sub

#End Region


        ''' <summary>
        ''' Drops references so the widget, its appearances and its actions can be collected.
        ''' Afterwards appearances and actions are Nothing, so any save, ID or page-assignment
        ''' method called on this instance throws NullReferenceException.
        ''' </summary>
        Friend Sub Free()
            If appearances IsNot Nothing Then
                appearances.Clear()
                appearances = Nothing
            End If
            field = Nothing
            actions = Nothing
            page = Nothing
        End Sub


        ''' <summary>
        ''' Maps an imported flag value to a visibility status. Long.MaxValue in WidgetFlags means
        ''' the widget carries no value of its own, so the parent's flags are tested instead. Only
        ''' 4, 6, 0 and 36 are recognized. Any other value leaves visibilityStatus as it was; for
        ''' example, a WidgetFlags of 5 keeps the current status.
        ''' </summary>
        Friend Overridable Overloads Sub Import(ByVal source As FDFField)
            If source.WidgetFlags <> Long.MaxValue Then
                If source.WidgetFlags = 4L Then visibilityStatus = FieldVisibilityStatus.Visible
                If source.WidgetFlags = 6L Then visibilityStatus = FieldVisibilityStatus.Hidden
                If source.WidgetFlags = 0L Then visibilityStatus = FieldVisibilityStatus.VisibleNonPrintable
                If source.WidgetFlags = 36L Then visibilityStatus = FieldVisibilityStatus.HiddenPrintable
            Else
                If source.ParentWidgetFlags = 4L Then visibilityStatus = FieldVisibilityStatus.Visible
                If source.ParentWidgetFlags = 6L Then visibilityStatus = FieldVisibilityStatus.Hidden
                If source.ParentWidgetFlags = 0L Then visibilityStatus = FieldVisibilityStatus.VisibleNonPrintable
                If source.ParentWidgetFlags = 36L Then visibilityStatus = FieldVisibilityStatus.HiddenPrintable
            End If
        End Sub

#Region "Overriden methods"


        ''' <summary>
        ''' Writes the appearances and actions first, then the base annotation content, then this
        ''' widget's dictionary text, all into the given stream. Offset is passed by reference
        ''' through each child writer. The dictionary branches on the runtime type of field, so the
        ''' appearance slots must follow the layout described on the appearances field.
        ''' </summary>
        Friend Overrides Sub _SaveObjectInStream(ByVal fdfAnnotation As System.IO.Stream, ByRef offset As Integer)
            ' One mapped rectangle serves both the /Rect entry and the appearance sizes, so each
            ' appearance box matches the widget box. Example: a mapped rect of 10 20 110 50 sizes
            ' every appearance to 100 by 30.
            Dim rect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, Me.rotation)

            For i As Integer = 0 To appearances.Count - 1 Step 1
                Dim appearance As PDFFieldAppearance = CType(appearances(i), PDFFieldAppearance)

                If appearance IsNot Nothing Then
                    ' Sizing happens before each appearance writes itself, so the saved form
                    ' bounds reflect the current rectangle.
                    appearance.Appearance.Width = rect.Width
                    appearance.Appearance.Height = rect.Height
                    appearance._SaveObjectInStream(fdfAnnotation, offset)
                End If
            Next

            If Not actions.IsEmpty() Then
                ' The actions get the page's document only while they write themselves, and the
                ' reference is released right after.
                actions.Document = page.Document
                actions._SaveObjectInStream(fdfAnnotation, offset)
                actions.Document = Nothing
            End If

            Dim sb As New StringBuilder()
            ' Base content reaches the stream before this dictionary text, which stays in memory
            ' until the final write.
            MyBase._SaveObjectInStream(fdfAnnotation, offset)
            ' Rect values use the 0.### format, which keeps at most three decimals: 12.34567
            ' becomes 12.346 and 100 stays 100. /F receives the numeric value of visibilityStatus
            ' directly.
            sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + _
                "<<" + ControlChars.Lf + _
                "/Type /Annot" + ControlChars.Lf + _
                "/Parent <0000000000>" + ControlChars.Lf + _
                "/P <0000000000>" + ControlChars.Lf + _
                "/Subtype /Widget" + ControlChars.Lf + _
                "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + ControlChars.Lf + _
                "/F {5}" + ControlChars.Lf, _
                Me.objectID, rect.LLX, rect.LLY, rect.URX, rect.URY, CInt(Me.visibilityStatus))

            ' Every field kind except signatures gets /DA. The text from GetFieldAppearance is
            ' encoded, then encrypted through the security manager with this object's number and
            ' generation 0.
            If TypeOf field IsNot PDFSignatureField Then
                Dim s As String = Me.field.GetFieldAppearance(Me)
                sb.AppendFormat("/DA {0}" + ControlChars.Lf, PdfUtils.EncryptString(Me.field.Document.SecurityManager, CInt(objectID), 0, PdfCore.PdfUtils.EncodeText(s)))
            End If

            ' Single-appearance kinds reference only slot 0 as the normal appearance. Its XObject
            ' must already hold a number from AssignObjectID.
            If TypeOf field Is PDFTextBoxField OrElse TypeOf Me.field Is PDFSignatureField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFDropDownListField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFListBoxField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFPushbuttonField Then
                Dim buttonField As PDFPushbuttonField = CType(Me.field, PDFPushbuttonField)
                ' The first letter of the highlight mode's name becomes the /H name; for example,
                ' HighlightMode.Push writes /H /P.
                sb.AppendFormat("/H /{0}" + ControlChars.Lf, buttonField.HighlightMode.ToString().Substring(0, 1))

                ' Without an appearance dictionary on slot 0, no /AP is written for the button.
                ' The /R and /D references are added only in Push mode, and each only when its
                ' slot is not Nothing. Slots 1 and 2 must still exist as indexes.
                If CType(appearances(0), PDFPushbuttonAppearance).HasAppearanceDictionary Then
                    sb.AppendFormat("/AP <</N {0} 0 R ", CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    If buttonField.HighlightMode = HighlightMode.Push Then
                        If appearances(1) IsNot Nothing Then sb.AppendFormat("/R {0} 0 R ", CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                        If appearances(2) IsNot Nothing Then sb.AppendFormat("/D {0} 0 R", CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
            End If
            If TypeOf Me.field Is PDFCheckBoxField Then
                Dim cbField As PDFCheckBoxField = CType(Me.field, PDFCheckBoxField)
                ' The on-state name comes from slot 0's export value. That same name keys the on
                ' appearances in /N, /R and /D, while Off keys the off appearances.
                Dim name As String = Util.PDFUtil.ToPDFString(CType(Me.appearances(0), PDFCheckBoxAppearance).ExportValue)
                ' The normal state always needs slots 0 and 1. Example: with an export value that
                ' ToPDFString leaves as Yes, and appearance numbers 12 and 13, this writes /AP
                ' <</N <</Yes 12 0 R /Off 13 0 R>>.
                sb.AppendFormat("/AP <</N <</{0} {1} 0 R /Off {2} 0 R>>" + ControlChars.Lf, name, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID, CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                ' Each sub-dictionary is written only when at least one of its two slots is set,
                ' and inside it only the set slots are referenced.
                If (Me.appearances(2) IsNot Nothing) OrElse (Me.appearances(3) IsNot Nothing) Then
                    sb.Append("  /R <<")
                    If (Me.appearances(2) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(3) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(3), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                If (Me.appearances(4) IsNot Nothing) OrElse (Me.appearances(5) IsNot Nothing) Then
                    sb.Append("  /D <<")
                    If (Me.appearances(4) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(4), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(5) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(5), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                ' Closes the outer /AP dictionary opened together with /N.
                sb.Append(">>" + ControlChars.Lf)
                ' The state comes from the stored appearanceState, which starts as Off, not from
                ' any checked value.
                sb.AppendFormat("/AS /{0}" + ControlChars.Lf, Util.PDFUtil.ToPDFString(appearanceState))
            End If

            If TypeOf Me.field Is PDFRadioButtonListField Then
                ' For radio fields the widget itself must be a PDFRadioButtonItem; any other
                ' widget type makes this cast throw InvalidCastException.
                Dim radioButton As PDFRadioButtonItem = CType(Me, PDFRadioButtonItem)
                ' Each radio item's own Value names its on state, so items sharing one field are
                ' told apart by that name.
                Dim name As String = Util.PDFUtil.ToPDFString(radioButton.Value)
                sb.AppendFormat("/AP <</N <</{0} {1} 0 R /Off {2} 0 R>>" + ControlChars.Lf, name, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID, CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                If (Me.appearances(2) IsNot Nothing) OrElse (Me.appearances(3) IsNot Nothing) Then
                    sb.Append("  /R <<")
                    If (Me.appearances(2) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(3) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(3), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                If (Me.appearances(4) IsNot Nothing) OrElse (Me.appearances(5) IsNot Nothing) Then
                    sb.Append("  /D <<")
                    If (Me.appearances(4) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(4), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(5) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(5), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                sb.Append(">>" + ControlChars.Lf)
                ' A checked item shows its own on-state name; an unchecked one shows Off.
                Dim value As String = If(radioButton.Checked, name, "Off")
                sb.AppendFormat("/AS /{0}" + ControlChars.Lf, value)
            End If

            ' The dash array is always written, with three times the width for both dash and gap.
            ' For example, width 1.5 writes /W 1.5 and /D [4.5 4.5]. /S takes the first letter of
            ' the style's name. Invariant culture keeps a decimal point regardless of the thread's
            ' locale.
            If border IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /W {0:0.###} /S /{1} /D [{2:0.###} {2:0.###}]>>" + ControlChars.Lf, border.Width, border.Style.ToString("g").Substring(0, 1), 3.0F * border.Width)

            If align <> 0 Then sb.AppendFormat("/Q {0}" + ControlChars.Lf, CInt(align))

            ' /MK is always opened and closed, so with no colors, rotation, caption or symbol it
            ' is written as an empty dictionary.
            sb.Append("/MK <<")
            If (border IsNot Nothing AndAlso border.Color IsNot Nothing) OrElse (backColor IsNot Nothing) Then
                ' Color channels are scaled from 0–255 to 0–1 with three decimals: R 255, G 128, B
                ' 0 writes [1 0.502 0].
                If border IsNot Nothing AndAlso border.Color IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BC [{0:0.###} {1:0.###} {2:0.###}] ", border.Color.R / 255.0F, border.Color.G / 255.0F, border.Color.B / 255.0F)
                If backColor IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BG [{0:0.###} {1:0.###} {2:0.###}]", backColor.R / 255.0F, backColor.G / 255.0F, backColor.B / 255.0F)
            End If
            ' Rotation goes inside /MK; at 0 the entry is left out.
            If rotation <> 0 Then sb.AppendFormat("/R {0} ", rotation)

            ' Push buttons always get the normal caption. /TP and an icon reference follow only
            ' when the layout is not NoIcon.
            If TypeOf Me.field Is PDFPushbuttonField Then
                Dim mainAp As PDFPushbuttonAppearance = CType(Me.appearances(0), PDFPushbuttonAppearance)
                Dim captionBytes As Byte() = PdfCore.PdfUtils.EncodeText(mainAp.Caption)
                sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, captionBytes))
                If mainAp.IconLayout <> IconLayoutMode.NoIcon Then
                    sb.AppendFormat("/TP {0}" + ControlChars.Lf, CInt(mainAp.IconLayout))
                    If mainAp.Icon IsNot Nothing Then
                        ' An icon without an XObject is referenced by its own object number;
                        ' otherwise the number of its XObject is used.
                        If mainAp.Icon.XObject Is Nothing Then
                            sb.AppendFormat("/I {0} 0 R" + ControlChars.Lf, mainAp.Icon.ObjectID)
                        Else
                            sb.AppendFormat("/I {0} 0 R" + ControlChars.Lf, mainAp.Icon.XObject.ObjectID)
                        End If
                    End If
                End If
                ' Extra captions and icons are written only in Push mode. Slot 1 supplies /RC and
                ' /RI, and slot 2 supplies /AC and /IX, matching the /R and /D appearance entries.
                ' TryCast gives Nothing for an empty slot, so that slot is skipped.
                If TryCast(Me.field, PDFPushbuttonField).HighlightMode = HighlightMode.Push Then
                    Dim pushedAp As PDFPushbuttonAppearance = TryCast(Me.appearances(1), PDFPushbuttonAppearance)
                    If pushedAp IsNot Nothing Then
                        captionBytes = PdfCore.PdfUtils.EncodeText(pushedAp.Caption)
                        sb.AppendFormat("/RC {0}" + ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, captionBytes))
                        If pushedAp.IconLayout <> IconLayoutMode.NoIcon AndAlso pushedAp.Icon IsNot Nothing Then
                            If pushedAp.Icon.XObject Is Nothing Then
                                sb.AppendFormat("/RI {0} 0 R" + ControlChars.Lf, pushedAp.Icon.ObjectID)
                            Else
                                sb.AppendFormat("/RI {0} 0 R" + ControlChars.Lf, pushedAp.Icon.XObject.ObjectID)
                            End If
                        End If
                    End If
                    Dim rolloverAp As PDFPushbuttonAppearance = TryCast(Me.appearances(2), PDFPushbuttonAppearance)
                    If rolloverAp IsNot Nothing Then
                        captionBytes = PdfCore.PdfUtils.EncodeText(rolloverAp.Caption)
                        sb.AppendFormat("/AC {0}" + ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, captionBytes))
                        If rolloverAp.IconLayout <> IconLayoutMode.NoIcon AndAlso rolloverAp.Icon IsNot Nothing Then
                            If rolloverAp.Icon.XObject Is Nothing Then
                                sb.AppendFormat("/IX {0} 0 R" + ControlChars.Lf, rolloverAp.Icon.ObjectID)
                            Else
                                sb.AppendFormat("/IX {0} 0 R" + ControlChars.Lf, rolloverAp.Icon.XObject.ObjectID)
                            End If
                        End If
                    End If
                End If
            End If

            ' A check box's style picks its symbol through GetSymbolValue. An empty result writes
            ' no /CA.
            If TypeOf Me.field Is PDFCheckBoxField Then
                Dim checkboxField As PDFCheckBoxField = CType(Me.field, PDFCheckBoxField)
                Dim s As String = PDFCheckBoxField.GetSymbolValue(checkboxField.Style)
                If s <> "" Then
                    Dim symbolBytes As Byte() = PdfCore.PdfUtils.EncodeText(s)
                    sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, symbolBytes))
                End If
            End If
            ' Radio fields reuse the check box symbol lookup with their own style.
            If TypeOf Me.field Is PDFRadioButtonListField Then
                Dim radioField As PDFRadioButtonListField = CType(Me.field, PDFRadioButtonListField)
                Dim s As String = PDFCheckBoxField.GetSymbolValue(radioField.Style)
                If s <> "" Then
                    Dim symbolBytes As Byte() = PdfCore.PdfUtils.EncodeText(s)
                    sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, symbolBytes))
                End If
            End If

            ' Closes /MK.
            sb.Append(">>" + ControlChars.Lf)

            ' /AA points at the whole actions object. /A points at the MouseUp action alone and is
            ' written whenever that action is set.
            If Not actions.IsEmpty() Then sb.AppendFormat("/AA {0} 0 R" + ControlChars.Lf, actions.ObjectID)
            If actions.MouseUp IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" + ControlChars.Lf, actions.MouseUp.ObjectID)

            ' Example: an outer list holding one inner list of two items writes /HWEP_KV [[xy]],
            ' where x and y are the encrypted forms. Items are appended back to back with no
            ' separator between them.
            If keyValueArrays IsNot Nothing AndAlso keyValueArrays.Count > 0 Then
                sb.Append("/HWEP_KV [")

                For i As Integer = 0 To keyValueArrays.Count - 1 Step 1
                    sb.Append("[")
                    Dim vector As ArrayList = CType(keyValueArrays(i), ArrayList)

                    For j As Integer = 0 To vector.Count - 1 Step 1
                        ' Each item is converted with CStr, taken as ASCII bytes and encrypted
                        ' with this object's number, like the other strings.
                        Dim strValue As String = PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(CStr(vector(j))))
                        sb.AppendFormat("{0}", strValue)
                    Next

                    sb.Append("]")
                Next

                sb.Append("]" + ControlChars.Lf)
            End If

            ' Closes the widget dictionary and the object.
            sb.Append(">>" + ControlChars.Lf & "endobj" + ControlChars.Lf)

            writeStringToStream(fdfAnnotation, sb.ToString())
        End Sub

        ''' <summary>
        ''' Writes the appearances, the actions and the annotation itself.
        ''' </summary>
        ''' <param name="pdfStream">Stream to write Annotation</param>
        Friend Overrides Sub _SaveXReference(ByVal pdfStream As System.IO.Stream)
            ' Same order as the object writers: appearances, then non-empty actions, then the
            ' widget itself through the base class.
            For i As Integer = 0 To appearances.Count - 1 Step 1
                Dim appearance As PDFFieldAppearance = CType(appearances(i), PDFFieldAppearance)
                If appearance IsNot Nothing Then appearance._SaveXReference(pdfStream)
            Next
            If Not actions.IsEmpty() Then actions._SaveXReference(pdfStream)
            MyBase._SaveXReference(pdfStream)
        End Sub

        ''' <summary>
        ''' Writes the appearances and actions into the stream as _SaveObjectInStream does, but
        ''' returns the widget's entries as text instead of writing a full object. It omits the
        ''' object header, /Type, /Parent, /P, /DA, /H, /AS, /Q, captions and symbols. /AP always
        ''' names only slot 0. The caller must wrap the returned text in its own dictionary, and
        ''' SerializeChildren writes the matching cross-reference entries.
        ''' </summary>
        Friend Function SerializeWidgetEntries(ByVal fdfAnnotation As Stream, ByRef offset As Integer) As String
            Dim rect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, Me.rotation)

            For i As Integer = 0 To appearances.Count - 1 Step 1
                Dim appearance As PDFFieldAppearance = CType(appearances(i), PDFFieldAppearance)

                If appearance IsNot Nothing Then
                    appearance.Appearance.Width = rect.Width
                    appearance.Appearance.Height = rect.Height
                    appearance._SaveObjectInStream(fdfAnnotation, offset)
                End If
            Next

            If Not actions.IsEmpty() Then
                actions.Document = page.Document
                actions._SaveObjectInStream(fdfAnnotation, offset)
                actions.Document = Nothing
            End If

            Dim sb As New StringBuilder()
            sb.AppendFormat("/Subtype /Widget" + ControlChars.Lf + _
                "/Rect [{0:0.###} {1:0.###} {2:0.###} {3:0.###}]" + ControlChars.Lf + _
                "/F {4}" + ControlChars.Lf, rect.LLX, rect.LLY, rect.URX, rect.URY, _
                CInt(Me.visibilityStatus))

            ' Slot 0 is read for every field kind here, so the appearance list must not be empty.
            sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)

            If border IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /W {0:0.###} /S /{1} /D [{2:0.###} {2:0.###}]>>" + ControlChars.Lf, border.Width, border.Style.ToString("g").Substring(0, 1), 3.0F * border.Width)

            sb.Append("/MK <<")
            If (border IsNot Nothing AndAlso border.Color IsNot Nothing) OrElse (backColor IsNot Nothing) Then
                If border IsNot Nothing AndAlso border.Color IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BC [{0:0.###} {1:0.###} {2:0.###}] ", border.Color.R / 255.0F, border.Color.G / 255.0F, border.Color.B / 255.0F)
                If backColor IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BG [{0:0.###} {1:0.###} {2:0.###}]", backColor.R / 255.0F, backColor.G / 255.0F, backColor.B / 255.0F)
            End If

            If rotation <> 0 Then sb.AppendFormat("/R {0} ", rotation)
            ' /MK closes right after rotation here, since no caption or symbol entries are
            ' written.
            sb.Append(">>" + ControlChars.Lf)

            If Not actions.IsEmpty() Then sb.AppendFormat("/AA {0} 0 R" + ControlChars.Lf, actions.ObjectID)
            If actions.MouseUp IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" + ControlChars.Lf, actions.MouseUp.ObjectID)

            If keyValueArrays IsNot Nothing AndAlso keyValueArrays.Count > 0 Then
                sb.Append("/HWEP_KV [")

                For i As Integer = 0 To keyValueArrays.Count - 1 Step 1
                    sb.Append("[")
                    Dim vector As ArrayList = CType(keyValueArrays(i), ArrayList)

                    For j As Integer = 0 To vector.Count - 1 Step 1
                        Dim strValue As String = PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(CStr(vector(j))))
                        sb.AppendFormat("{0}", strValue)
                    Next

                    sb.Append("]")
                Next

                sb.Append("]" + ControlChars.Lf)
            End If
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Writes cross-reference entries for the appearances and for non-empty actions, but not
        ''' for the widget. The widget's text is returned by SerializeWidgetEntries for embedding
        ''' elsewhere.
        ''' </summary>
        Friend Sub SerializeChildren(ByVal pdfStream As Stream)
            For i As Integer = 0 To appearances.Count - 1 Step 1
                Dim appearance As PDFFieldAppearance = CType(appearances(i), PDFFieldAppearance)
                If appearance IsNot Nothing Then appearance._SaveXReference(pdfStream)
            Next

            If Not actions.IsEmpty() Then actions._SaveXReference(pdfStream)
        End Sub

        ''' <summary>
        ''' Passes the first page's ID to the base annotation, to each non-Nothing appearance, and
        ''' to the actions when they are not empty. Empty actions are skipped here as in every
        ''' writer.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            For i As Integer = 0 To appearances.Count - 1
                Dim fieldApp As PDFFieldAppearance = TryCast(appearances(i), PDFFieldAppearance)
                If fieldApp IsNot Nothing Then fieldApp.AssignObjectToFirstPage(firstPageID)
            Next
            If Not actions.IsEmpty() Then actions.AssignObjectToFirstPage(firstPageID)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' Appearances take IDs first, then actions, then this annotation. The shared counter
            ' pdfObjectID advances through each, so reordering changes every number the writers
            ' reference.
            ' The field draws its appearances first, so the fonts they use are numbered with them.
            If field IsNot Nothing Then field.PrepareAppearancesForSave(saveSessionID)
            ' TryCast skips Nothing slots, so an absent state takes no object number.
            For i As Integer = 0 To appearances.Count - 1
                Dim fieldApp As PDFFieldAppearance = TryCast(appearances(i), PDFFieldAppearance)
                If fieldApp IsNot Nothing Then fieldApp.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
            If Not actions.IsEmpty() Then actions.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' A widget already written in this save session returns at once, so a shared object is
            ' not written twice into the same output.
            If IsSaved(doc.GetSaveSessionID()) Then Return

            Dim rect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, Me.rotation)

            For i As Integer = 0 To appearances.Count - 1 Step 1
                Dim appearance As PDFFieldAppearance = CType(appearances(i), PDFFieldAppearance)

                If appearance IsNot Nothing Then
                    appearance.Appearance.Width = rect.Width
                    appearance.Appearance.Height = rect.Height
                    appearance.SaveObject(doc, pdfStream)
                End If
            Next

            If Not actions.IsEmpty() Then actions.SaveObject(doc, pdfStream)

            ' The base annotation is saved after the children and before this dictionary is built.
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            ' Unlike _SaveObjectInStream, this writer emits /Parent and /P as references built
            ' from the field's and the page's object numbers. Both must have numbers assigned, and
            ' page must be set.
            sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + _
                            "<<" + ControlChars.Lf + _
                            "/Type /Annot" + ControlChars.Lf + _
                            "/Subtype /Widget" + ControlChars.Lf + _
                            "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + ControlChars.Lf + _
                            "/F {5}" + ControlChars.Lf + _
                            "/Parent {6} 0 R" + ControlChars.Lf + _
                            "/P {7} 0 R" + ControlChars.Lf, _
                            Me.objectID, rect.LLX, rect.LLY, rect.URX, rect.URY, CInt(Me.visibilityStatus), _
                            field.ObjectID, page.ObjectID)

            If TypeOf field IsNot PDFSignatureField Then
                Dim s As String = Me.field.GetFieldAppearance(Me)
                sb.AppendFormat("/DA {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, PdfCore.PdfUtils.EncodeText(s)))
            End If

            If TypeOf Me.field Is PDFTextBoxField OrElse TypeOf Me.field Is PDFSignatureField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFDropDownListField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFListBoxField Then
                sb.AppendFormat("/AP <</N {0} 0 R>>" + ControlChars.Lf, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
            End If
            If TypeOf Me.field Is PDFPushbuttonField Then
                Dim buttonField As PDFPushbuttonField = CType(Me.field, PDFPushbuttonField)
                sb.AppendFormat("/H /{0}" + ControlChars.Lf, buttonField.HighlightMode.ToString().Substring(0, 1))
                If CType(appearances(0), PDFPushbuttonAppearance).HasAppearanceDictionary Then
                    sb.AppendFormat("/AP <</N {0} 0 R ", CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    If buttonField.HighlightMode = HighlightMode.Push Then
                        If Me.appearances(1) IsNot Nothing Then sb.AppendFormat("/R {0} 0 R ", CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                        If Me.appearances(2) IsNot Nothing Then sb.AppendFormat("/D {0} 0 R", CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
            End If
            If TypeOf Me.field Is PDFCheckBoxField Then
                Dim checkboxField As PDFCheckBoxField = CType(Me.field, PDFCheckBoxField)
                Dim name As String = Util.PDFUtil.ToPDFString(CType(Me.appearances(0), PDFCheckBoxAppearance).ExportValue)
                sb.AppendFormat("/AP <</N <</{0} {1} 0 R /Off {2} 0 R>>" + ControlChars.Lf, name, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID, CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                If (Me.appearances(2) IsNot Nothing) OrElse (Me.appearances(3) IsNot Nothing) Then
                    sb.Append("  /R <<")
                    If (Me.appearances(2) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(3) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(3), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                If (Me.appearances(4) IsNot Nothing) OrElse (Me.appearances(5) IsNot Nothing) Then
                    sb.Append("  /D <<")
                    If (Me.appearances(4) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(4), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(5) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(5), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                sb.Append(">>" + ControlChars.Lf)
                sb.AppendFormat("/AS /{0}" + ControlChars.Lf, Util.PDFUtil.ToPDFString(appearanceState))
            End If

            If TypeOf Me.field Is PDFRadioButtonListField Then
                Dim radioButton As PDFRadioButtonItem = CType(Me, PDFRadioButtonItem)
                Dim name As String = Util.PDFUtil.ToPDFString(radioButton.Value)
                sb.AppendFormat("/AP <</N <</{0} {1} 0 R /Off {2} 0 R>>" + ControlChars.Lf, name, CType(Me.appearances(0), PDFFieldAppearance).Appearance.XObject.ObjectID, CType(Me.appearances(1), PDFFieldAppearance).Appearance.XObject.ObjectID)
                If (Me.appearances(2) IsNot Nothing) OrElse (Me.appearances(3) IsNot Nothing) Then
                    sb.Append("  /R <<")
                    If (Me.appearances(2) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(2), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(3) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(3), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                If (Me.appearances(4) IsNot Nothing) OrElse (Me.appearances(5) IsNot Nothing) Then
                    sb.Append("  /D <<")
                    If (Me.appearances(4) IsNot Nothing) Then
                        sb.AppendFormat("/{0} {1} 0 R", name, CType(Me.appearances(4), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    If (Me.appearances(5) IsNot Nothing) Then
                        sb.AppendFormat("/Off {0} 0 R", CType(Me.appearances(5), PDFFieldAppearance).Appearance.XObject.ObjectID)
                    End If
                    sb.Append(">>" + ControlChars.Lf)
                End If
                sb.Append(">>" + ControlChars.Lf)
                Dim value As String = If(radioButton.Checked, name, "Off")
                ' Here the radio state name passes through ToPDFString, as the check box state
                ' does.
                sb.AppendFormat("/AS /{0}" + ControlChars.Lf, Util.PDFUtil.ToPDFString(value))
            End If

            ' Border, alignment and /MK follow the same rules as in _SaveObjectInStream.
            If border IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /W {0:0.###} /S /{1} /D [{2:0.###} {2:0.###}]>>" + ControlChars.Lf, border.Width, border.Style.ToString("g").Substring(0, 1), 3.0F * border.Width)

            If align <> 0 Then sb.AppendFormat("/Q {0}" + ControlChars.Lf, CInt(align))

            sb.Append("/MK <<")
            If (border IsNot Nothing AndAlso border.Color IsNot Nothing) OrElse (backColor IsNot Nothing) Then
                If border IsNot Nothing AndAlso border.Color IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BC [{0:0.###} {1:0.###} {2:0.###}] ", border.Color.R / 255.0F, border.Color.G / 255.0F, border.Color.B / 255.0F)
                If backColor IsNot Nothing Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BG [{0:0.###} {1:0.###} {2:0.###}]", backColor.R / 255.0F, backColor.G / 255.0F, backColor.B / 255.0F)
            End If
            If rotation <> 0 Then sb.AppendFormat("/R {0} ", rotation)

            If TypeOf Me.field Is PDFPushbuttonField Then
                Dim mainAp As PDFPushbuttonAppearance = CType(Me.appearances(0), PDFPushbuttonAppearance)
                Dim captionBytes As Byte() = PdfCore.PdfUtils.EncodeText(mainAp.Caption)
                ' Captions and symbols here are encrypted through doc.SecurityManager, the
                ' document passed in, rather than through page.Document.
                sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, captionBytes))
                If mainAp.IconLayout <> IconLayoutMode.NoIcon Then
                    sb.AppendFormat("/TP {0}" + ControlChars.Lf, CInt(mainAp.IconLayout))
                    If mainAp.Icon IsNot Nothing Then
                        If mainAp.Icon.XObject Is Nothing Then
                            sb.AppendFormat("/I {0} 0 R" + ControlChars.Lf, mainAp.Icon.ObjectID)
                        Else
                            sb.AppendFormat("/I {0} 0 R" + ControlChars.Lf, mainAp.Icon.XObject.ObjectID)
                        End If
                    End If
                End If
                If TryCast(Me.field, PDFPushbuttonField).HighlightMode = HighlightMode.Push Then
                    Dim pushedAp As PDFPushbuttonAppearance = TryCast(Me.appearances(1), PDFPushbuttonAppearance)
                    If pushedAp IsNot Nothing Then
                        captionBytes = PdfCore.PdfUtils.EncodeText(pushedAp.Caption)
                        sb.AppendFormat("/RC {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, captionBytes))
                        If pushedAp.IconLayout <> IconLayoutMode.NoIcon AndAlso pushedAp.Icon IsNot Nothing Then
                            If pushedAp.Icon.XObject Is Nothing Then
                                sb.AppendFormat("/RI {0} 0 R" + ControlChars.Lf, pushedAp.Icon.ObjectID)
                            Else
                                sb.AppendFormat("/RI {0} 0 R" + ControlChars.Lf, pushedAp.Icon.XObject.ObjectID)
                            End If
                        End If
                    End If
                    Dim rolloverAp As PDFPushbuttonAppearance = TryCast(Me.appearances(2), PDFPushbuttonAppearance)
                    If rolloverAp IsNot Nothing Then
                        captionBytes = PdfCore.PdfUtils.EncodeText(rolloverAp.Caption)
                        sb.AppendFormat("/AC {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, captionBytes))
                        If rolloverAp.IconLayout <> IconLayoutMode.NoIcon AndAlso rolloverAp.Icon IsNot Nothing Then
                            If rolloverAp.Icon.XObject Is Nothing Then
                                sb.AppendFormat("/IX {0} 0 R" + ControlChars.Lf, rolloverAp.Icon.ObjectID)
                            Else
                                sb.AppendFormat("/IX {0} 0 R" + ControlChars.Lf, rolloverAp.Icon.XObject.ObjectID)
                            End If
                        End If
                    End If
                End If
            End If

            If TypeOf Me.field Is PDFCheckBoxField Then
                Dim checkboxField As PDFCheckBoxField = CType(Me.field, PDFCheckBoxField)
                Dim s As String = PDFCheckBoxField.GetSymbolValue(checkboxField.Style)
                If s <> "" Then
                    Dim symbolBytes As Byte() = PdfCore.PdfUtils.EncodeText(s)
                    sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, symbolBytes))
                End If
            End If
            If TypeOf Me.field Is PDFRadioButtonListField Then
                Dim radioField As PDFRadioButtonListField = CType(Me.field, PDFRadioButtonListField)
                Dim s As String = PDFCheckBoxField.GetSymbolValue(radioField.Style)
                If s <> "" Then
                    Dim symbolBytes As Byte() = PdfCore.PdfUtils.EncodeText(s)
                    sb.AppendFormat("/CA {0}" + ControlChars.Lf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, symbolBytes))
                End If
            End If

            sb.Append(">>" + ControlChars.Lf)

            If Not actions.IsEmpty() Then sb.AppendFormat("/AA {0} 0 R" + ControlChars.Lf, actions.ObjectID)
            If actions.MouseUp IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" + ControlChars.Lf, actions.MouseUp.ObjectID)

            If keyValueArrays IsNot Nothing AndAlso keyValueArrays.Count > 0 Then
                sb.Append("/HWEP_KV [")

                For i As Integer = 0 To keyValueArrays.Count - 1 Step 1
                    sb.Append("[")
                    Dim vector As ArrayList = CType(keyValueArrays(i), ArrayList)

                    For j As Integer = 0 To vector.Count - 1 Step 1
                        Dim strValue As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(CStr(vector(j))))
                        sb.AppendFormat("{0}", strValue)
                    Next

                    sb.Append("]")
                Next

                sb.Append("]" + ControlChars.Lf)
            End If

            sb.Append(">>" + ControlChars.Lf & "endobj" + ControlChars.Lf)
            ' Measures the bytes written so the cross-reference list can record this object's
            ' length.
            Dim startOffset As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Long = pdfStream.Position
            ' UpdateCrossRefList receives the object number and the written length. For example, a
            ' start of 1000 and an end of 1180 records 180.
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub




#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets or sets the paragraph alignment for this annotation.
        ''' </summary>
        Friend Property TextAlign() As FieldTextAlign
            Get
                Return Me.align
            End Get
            Set(ByVal value As FieldTextAlign)
                ' No range check. The numeric value is written to /Q on save when it is nonzero.
                Me.align = value
            End Set
        End Property

        ''' <summary>
        ''' Gets an object defines the supported additional actions for this annotation.
        ''' </summary>
        Friend ReadOnly Property WidgetActions() As PDFWidgetActions
            Get
                Return Me.actions
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets reference to the field object
        ''' </summary>
        Friend Property ParentField() As PDFField
            Get
                Return Me.field
            End Get
            Set(ByVal value As PDFField)
                ' Replacing the field changes which branch the writers take on the next save.
                Me.field = value
            End Set
        End Property

        ''' <summary>
        ''' The name of this annotation's appearance state.
        ''' </summary>
        Friend Property Value() As String
            Get
                Return Me.appearanceState
            End Get
            Set(ByVal value As String)
                ' Stored without validation. For check boxes it becomes /AS after ToPDFString, and
                ' a name matching neither the export value nor Off names no entry in /N.
                Me.appearanceState = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the field appearances corresponding to annotation state and value
        ''' </summary>
        Friend ReadOnly Property AppearanceList() As ArrayList
            Get
                ' Returns the live list, so callers that add or remove slots change what the
                ' writers index.
                Return Me.appearances
            End Get
        End Property

        ''' <summary>
        ''' Gets the appearance that defines visual representation of an annotation in normal state.
        ''' </summary>
        Friend ReadOnly Property NormalAppearance() As PDFFieldAppearance
            Get
                ' Always slot 0; an empty list makes this throw ArgumentOutOfRangeException.
                Return CType(appearances(0), PDFFieldAppearance)
            End Get
        End Property

        ''' <summary>
        ''' A number specifies how many degrees 
        ''' the annotation appearance is rotated counterclockwise relative 
        ''' to the page, default value – 0, valid values are 0, 90, 180, 270.
        ''' </summary>
        Friend Property RotationAngle() As Integer
            Get
                Return Me.rotation
            End Get
            Set(ByVal value As Integer)
                ' Any value other than the four right angles is ignored without error. For
                ' example, setting 45 leaves the previous rotation in place.
                Select Case value
                    Case 0, 90, 180, 270
                        Me.rotation = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The border style for annotation.
        ''' </summary>
        Friend Property FieldBorder() As PDFFieldBorder
            Get
                Return Me.border
            End Get
            Set(ByVal value As PDFFieldBorder)
                Me.border = value
            End Set
        End Property

        ''' <summary>
        ''' The background color of annotation or null if none.
        ''' </summary>
        Friend Property BackgroundColor() As PDFColor
            Get
                Return Me.backColor
            End Get
            Set(ByVal value As PDFColor)
                Me.backColor = value
            End Set
        End Property

        ''' <summary>
        ''' The foreground color of annotation or null if none.
        ''' </summary>
        Friend Property ForegroundColor() As PDFColor
            Get
                Return Me.foreColor
            End Get
            Set(ByVal value As PDFColor)
                Me.foreColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the states of visibility affecting both display and printing.
        ''' </summary>
        Friend Property Visibility() As FieldVisibilityStatus
            Get
                Return Me.visibilityStatus
            End Get
            Set(ByVal value As FieldVisibilityStatus)
                ' The numeric value goes straight into /F on save.
                Me.visibilityStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets list from HWEP_KV keys.
        ''' </summary>
        Friend Property HwepKeyValues() As ArrayList
            Get
                Return Me.keyValueArrays
            End Get
            Set(ByVal value As ArrayList)
                ' Stores the caller's list itself, so later changes to that list show up in the
                ' next save.
                Me.keyValueArrays = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the index into the appearance list of the appearance that Appearance
        ''' returns. It starts at 0, the normal appearance.
        ''' </summary>
        Friend Property ActiveAppearanceIndex() As Integer
            Get
                Return Me.m_activeAppearanceIndex
            End Get
            Set(ByVal value As Integer)
                ' Not range checked. Appearance throws ArgumentOutOfRangeException when this
                ' points past the list.
                Me.m_activeAppearanceIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the active appearance of this annotation.
        ''' </summary>
        Friend ReadOnly Property Appearance() As PDFFieldAppearance
            Get
                ' Reads the slot chosen by ActiveAppearanceIndex; a slot holding Nothing returns
                ' Nothing.
                Return CType(appearances(Me.m_activeAppearanceIndex), PDFFieldAppearance)
            End Get
        End Property

        ''' <summary>
        ''' Gets the calculation order index of the field this annotation belongs to.
        ''' </summary>
        Friend ReadOnly Property CalcOrderIndex() As Integer
            Get
                ' Delegates to the parent field, so it throws NullReferenceException when no field
                ' is set.
                Return Me.field.CalcOrderIndex
            End Get
        End Property


#End Region

#Region "Tab order"

        ''' <summary>
        ''' Starts at -1 until TabOrder is set.
        ''' </summary>
        Protected Friend tabOrderIndex As Integer = -1

        ''' <summary>
        ''' Gets or sets annotation 'tab' order index.
        ''' </summary>
        Friend Property TabOrder() As Integer
            Get
                Return Me.tabOrderIndex
            End Get
            Set(ByVal value As Integer)
                Me.tabOrderIndex = value
            End Set
        End Property

#End Region

    End Class

End Namespace
