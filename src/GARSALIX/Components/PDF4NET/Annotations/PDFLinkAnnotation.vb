' Builds the PDF dictionary for a link annotation and writes it to a stream. The link's target
' lives in the base class's action field, which the Action and URI properties read and write.
' There are two save paths. In the first, IncrementObjectCount numbers the action before the
' annotation, then savePDFObjectToStream and saveOffsetsToFile handle the action ahead of the
' annotation. In the second, SaveObject also records the written length in the document's
' cross-reference list. Text entries have their line breaks normalized, are encoded as ASCII or
' UTF-16BE, and pass through the document's security manager.
Imports GARSALIX.Components.PDF4NET.Util
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports System.Text
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Annotations
    ''' <summary>
    ''' Represents a PDF Link Annotation.
    ''' </summary>
    ''' <remarks>Link annotations represent either hypertext links to destinations elsewhere in the document (...). 
    ''' When the user activates the link (by clicking it with the mouse or via other keyboard interactions), the viewer will either jump to a new destination or perform the specified action.</remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFLinkAnnotation
        Inherits PDFAnnotation

        ''' <summary>
        ''' Written as /H using the first letter of the enum name, so the default Invert gives "/H
        ''' /I".
        ''' </summary>
        Private lhmHighlightMode As LinkHighlightMode = LinkHighlightMode.Invert
        ''' <summary>
        ''' Held only for the Title property; the /T entry the save methods write comes from
        ''' caption, not from this field.
        ''' </summary>
        Private strTitle As String = ""

        ''' <summary>
        ''' Gets or sets the action that it will be executed when the user clicks in the annotation.
        ''' </summary>
        ''' <value>Reference to a PDFAction object that represents the action to be performed when the user clicks the annotation. It can be set to <strong>Nothing</strong>.</value>
        ''' <seealso cref="PDFAction">PDFAction Class</seealso>
        Public Property Action() As PDFAction
            Get
                ' Shares the base field with URI and with both save paths, so setting either
                ' property replaces the link target.
                Return MyBase.action
            End Get
            Set(ByVal value As PDFAction)
                MyBase.action = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the web address the link opens: the URI of its action, which setting makes a
        ''' URI action. Empty when the action is of another kind or there is none.
        ''' </summary>
        Friend Property URI() As String
            Get
                ' TryCast returns Nothing for a missing action or one of any other kind, which the
                ' next line turns into an empty string.
                Dim uriAction As PDFURIAction = TryCast(MyBase.action, PDFURIAction)
                If uriAction Is Nothing Then Return ""
                Return uriAction.URI
            End Get
            Set(ByVal value As String)
                ' Always creates a new URI action and discards any existing action, including a
                ' GoTo action; an empty string still yields a URI action.
                Dim uriAction As New PDFURIAction()
                uriAction.URI = value
                MyBase.action = uriAction
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the title for the annotation.
        ''' </summary>
        ''' <value>The title as a String.</value>
        Friend Property Title() As String
            Get
                Return strTitle
            End Get
            Set(ByVal value As String)
                strTitle = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the mode to highlight the annotation.
        ''' </summary>
        ''' <value>One of the <strong>LinkHighlightMode</strong> values. The default is <strong>LinkHighlightMode.Invert</strong>.</value>
        Public Property HighlightMode() As LinkHighlightMode
            Get
                Return lhmHighlightMode
            End Get
            Set(ByVal value As LinkHighlightMode)
                lhmHighlightMode = value
            End Set
        End Property

        ''' <summary>
        ''' The action takes its object number from objCount before the annotation does, so
        ''' action.objectID is set by the time /A is written.
        ''' </summary>
        Friend Overrides Sub IncrementObjectCount(ByRef objCount As Integer)
            If action IsNot Nothing Then
                action.AssignID(objCount)
            End If
            MyBase.IncrementObjectCount(objCount)
        End Sub

        Friend Overrides Sub savePDFObjectToStream(ByVal pdfStream As Stream, ByRef objCount As Integer)
            If Not Me.action Is Nothing Then
                ' The action gets the page's document only while it saves, and the link is cleared
                ' again right after Save.
                action.ActionDocument = page.Document
                If TypeOf Me.action Is PDFGoToAction Then
                    ' A GoTo action has NPageIndex set to -2 before every save through this path.
                    CType(action, PDFGoToAction).NPageIndex = -2
                End If
                ' The action object goes to the stream before the annotation's own dictionary and
                ' may advance objCount.
                action.Save(pdfStream, objCount)
                action.ActionDocument = Nothing
            End If
            MyBase.savePDFObjectToStream(pdfStream, objCount)

            Dim content As New StringBuilder
            ' Converts Rectangle into the page's PDF coordinates, taking the annotation's rotation
            ' into account.
            Dim annotRect As PDFRect = PDFUtil.MapRectangle(Rectangle, page, rotate)

            ' InvariantCulture keeps a dot as the decimal separator, and 0.### keeps at most three
            ' decimals, e.g. 12.34567 becomes 12.346. Opacity is a percentage scaled to 0–1, so 75
            ' writes "/CA 0.75". Flags are written as their integer value.
            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" + constNewLine + "<<" + constNewLine + "/Type /Annot" + constNewLine + "/Subtype /Link" + constNewLine + _
            "/F {5}" + constNewLine + "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + constNewLine + "/CA {6:0.###}" + constNewLine, objectID, annotRect.LLX, annotRect.LLY, annotRect.URX, annotRect.URY, CInt(Me.flags), Me.opacity / 100)

            If Me.annotationBorder IsNot Nothing Then
                ' The style name is cut to its first letter, e.g. Dashed gives "/S /D".
                content.AppendFormat("/BS <</Type /Border /S /{0} ", Me.annotationBorder.BorderStyle.ToString("g").Substring(0, 1))
                ' A width of zero is still written; a negative width leaves /W out.
                If Me.annotationBorder.Width >= 0 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###} ", Me.annotationBorder.Width)
                End If
                ' The dash array is written only for the Dashed style with a non-null pattern.
                ' Each value is followed by a space, so {3, 2} gives "/D [3 2 ]".
                If Me.annotationBorder.BorderStyle = Annotations.BorderStyle.Dashed Then
                    If Me.annotationBorder.DashPattern IsNot Nothing Then
                        content.Append("/D [")
                        For i As Integer = 0 To Me.annotationBorder.DashPattern.Length - 1
                            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me.annotationBorder.DashPattern(i))
                        Next
                        content.Append("]")
                    End If
                End If
                content.Append(">>" + constNewLine)
            End If

            If Not Me.page Is Nothing Then
                ' Indirect reference to the owning page's object.
                content.AppendFormat("/P {0} 0 R" + constNewLine, page.objectID)
            End If
            If Not Me.action Is Nothing Then
                ' Uses the number the action received in IncrementObjectCount.
                content.AppendFormat("/A {0} 0 R" + constNewLine, action.objectID)
            End If

            ' /Rotate is left out when the rotation is 0.
            If Not Me.rotate = 0 Then
                content.AppendFormat("/Rotate {0}" + constNewLine, Me.rotate)
            End If

            content.AppendFormat("/H /{0}" + constNewLine, lhmHighlightMode.ToString.Substring(0, 1))

            If Me.caption <> "" Then
                ' Windows line breaks are replaced first, so CR LF becomes a single CR rather than
                ' two; the next line then turns any remaining LF into CR.
                Dim strCaption As String = Me.caption.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                Dim byteCaption() As Byte

                ' Text that needs Unicode is written as UTF-16BE with a leading FEFF byte-order
                ' mark; otherwise it is written as single-byte ASCII.
                If PdfCore.PdfUtils.IsUnicode(strCaption) Then
                    byteCaption = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + strCaption)
                Else
                    byteCaption = PDFUtil.StringToAsciiBytes(strCaption)
                End If

                ' The caption goes out as /T, encrypted with this annotation's object number and
                ' generation 0.
                content.AppendFormat("/T {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, objectID, 0, byteCaption))
            End If

            ' Contents get the same line-break normalization and encoding choice as the caption.
            If Not Me.contents = "" Then
                Dim strCaption As String = Me.contents.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                Dim byteCaption() As Byte

                If PdfCore.PdfUtils.IsUnicode(strCaption) Then
                    byteCaption = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + strCaption)
                Else
                    byteCaption = PDFUtil.StringToAsciiBytes(strCaption)
                End If


                content.AppendFormat("/Contents {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, objectID, 0, byteCaption))
            End If

            ' The name is always encoded as UTF-16BE with a byte-order mark, even when it is plain
            ' ASCII.
            If Not Me.id = "" AndAlso Not Me.id Is Nothing Then
                Dim byteId() As Byte = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + id)
                content.AppendFormat("/NM {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, objectID, 0, byteId))
            End If

            'byteM lo ponemos así (de momento), porque el String Date siempre estará en formato ASCII.
            'Así, el método para encriptar no se va a molestar mucho, ya que no va a tener por qué desciframrar "cadenas" con formato extraño.
            Dim byteM() As Byte = Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            ' The modification date is always written, passed through the same encryption as the
            ' other strings.
            content.AppendFormat("/M {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, objectID, 0, byteM))

            If Me.borderColor IsNot Nothing Then
                ' Color channels are divided by 255, so R=255, G=128, B=0 gives "/C [1 0.502 0]".
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" + constNewLine, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

            ' Closes the dictionary; the whole object is written in one call.
            content.Append(">>" + constNewLine + "endobj" + constNewLine)
            writeStringToStream(pdfStream, content.ToString)
        End Sub

        ''' <summary>
        ''' Records the action's offset before the annotation's, matching the order in which
        ''' savePDFObjectToStream wrote them.
        ''' </summary>
        Friend Overrides Sub saveOffsetsToFile(ByVal pdfStream As Stream)
            If Not Me.action Is Nothing Then
                action.SetPositionInFile(pdfStream)
            End If
            MyBase.saveOffsetsToFile(pdfStream)
        End Sub

        ''' <exclude />
        ''' <remarks>Functions to save the object (in xref table) and manage the stream.</remarks>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Writes the action object first so that the /A reference below points at an object
            ' already in the stream.
            If Not Me.action Is Nothing Then
                action.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim content As New StringBuilder
            ' From here the dictionary is built the same way as in savePDFObjectToStream.
            Dim annotRect As PDFRect = PDFUtil.MapRectangle(Rectangle, page, rotate)

            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" + constNewLine + "<<" + constNewLine + "/Type /Annot" + constNewLine + "/Subtype /Link" _
            + constNewLine + "/F {5}" + constNewLine + "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + constNewLine + "/CA {6:0.###}" + constNewLine, objectID, annotRect.LLX, annotRect.LLY, annotRect.URX, annotRect.URY, CInt(Me.flags), Me.opacity / 100)

            If Me.annotationBorder IsNot Nothing Then
                content.AppendFormat("/BS <</Type /Border /S /{0} ", Me.annotationBorder.BorderStyle.ToString("g").Substring(0, 1))
                If Me.annotationBorder.Width >= 0 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###} ", Me.annotationBorder.Width)
                End If
                If Me.annotationBorder.BorderStyle = Annotations.BorderStyle.Dashed Then
                    If Me.annotationBorder.DashPattern IsNot Nothing Then
                        content.Append("/D [")
                        For i As Integer = 0 To Me.annotationBorder.DashPattern.Length - 1
                            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} ", Me.annotationBorder.DashPattern(i))
                        Next
                        content.Append("]")
                    End If
                End If
                content.Append(">>" + constNewLine)
            End If

            If Not Me.page Is Nothing Then
                content.AppendFormat("/P {0} 0 R" + constNewLine, page.objectID)
            End If
            If Not Me.action Is Nothing Then
                content.AppendFormat("/A {0} 0 R" + constNewLine, action.objectID)
            End If

            If Not Me.rotate = 0 Then
                content.AppendFormat("/Rotate {0}" + constNewLine, Me.rotate)
            End If

            ' Same first-letter encoding as above, e.g. Push gives "/H /P".
            content.AppendFormat("/H /{0}" + constNewLine, lhmHighlightMode.ToString.Substring(0, 1))

            ' The caption and contents blocks below use the same CR normalization and
            ' ASCII/UTF-16BE choice as the other path.
            If Me.caption <> "" Then
                Dim strCaption As String = Me.caption.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                Dim byteCaption() As Byte

                If PdfCore.PdfUtils.IsUnicode(strCaption) Then
                    byteCaption = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + strCaption)
                Else
                    byteCaption = PDFUtil.StringToAsciiBytes(strCaption)
                End If

                content.AppendFormat("/T {0}" + constNewLine, PdfUtils.EncryptString(Me.page.Document.SecurityManager, Me.objectID, 0, _
                byteCaption))
            End If

            If Not Me.contents = "" Then
                Dim strCaption As String = Me.contents.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                Dim byteCaption() As Byte

                If PdfCore.PdfUtils.IsUnicode(strCaption) Then
                    byteCaption = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + strCaption)
                Else
                    byteCaption = PDFUtil.StringToAsciiBytes(strCaption)
                End If

                content.AppendFormat("/Contents {0}" + constNewLine, PdfUtils.EncryptString(Me.page.Document.SecurityManager, Me.objectID, 0, _
                byteCaption))
            End If

            If Not Me.id = "" AndAlso Not Me.id Is Nothing Then
                Dim byteId() As Byte = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + id)
                content.AppendFormat("/NM {0}" + constNewLine, PdfUtils.EncryptString(Me.page.Document.SecurityManager, Me.objectID, 0, byteId))
            End If

            'byteM lo ponemos así (de momento), porque el String Date siempre estará en formato ASCII.
            'Así, el método para encriptar no se va a molestar mucho, ya que no va a tener por qué desciframrar "cadenas" con formato extraño.
            Dim byteM() As Byte = Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            ' The date is ASCII and is always written, even when no other text entries are
            ' present.
            content.AppendFormat("/M {0}" + constNewLine, PdfUtils.EncryptString(Me.page.Document.SecurityManager, Me.objectID, 0, byteM))

            If Me.borderColor IsNot Nothing Then
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" + constNewLine, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

            content.Append(">>" + constNewLine + "endobj" + constNewLine)

            ' The object's size is measured as the change in stream position around the write.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, content)
            Dim [end] As Long = pdfStream.Position

            ' The cross-reference list gets this object's number and its byte length.
            doc.UpdateCrossRefList(objectID, [end] - start)
        End Sub
    End Class
End Namespace
