' Writes a free-text annotation as a PDF annotation dictionary, either through
' savePDFObjectToStream or through SaveObject, which builds the same entries and also records the
' object's byte length in the document's cross-reference list. Both paths first let the base class
' write its own output, then assemble the dictionary text in a StringBuilder in a fixed order:
' mapped rectangle, border, page and appearance references, encrypted text strings, default
' appearance, timestamp, colors, rich text, style, intent and callout line. The public color and
' subject setters stamp lastModified, which every save writes as /M, while the Friend properties
' change state without touching it. A save rebuilds the default appearance string and stores the
' result back into its field, so that field carries state from one save into the next.
#Region "Imports"
Imports GARSALIX.Components.PDF4NET.Util
Imports System.Text
Imports System.IO

Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.IO
Imports System.Globalization
Imports FormXObjectStyle = GARSALIX.Components.PDF4NET.PDFFontResource
#End Region

Namespace GARSALIX.Components.PDF4NET.Annotations
	'''-----------------------------------------------------------------------------
	''' <summary>
    ''' Represents a PDFFreeTextAnnotation
	''' </summary>
	''' <remarks>
	''' </remarks>
	'''-----------------------------------------------------------------------------
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFFreeTextAnnotation

		Inherits PDFAnnotation

#Region "Private fields"

		''' <summary>
		''' Written as /C with each channel divided by 255; Nothing leaves /C out.
		''' </summary>
		Protected m_fillColor As GARSALIX.Components.PDF4NET.Graphics.PDFColor
        Protected m_textColor As GARSALIX.Components.PDF4NET.Graphics.PDFColor
        ''' <summary>
        ''' Starts empty, so the IsNullOrEmpty test in both save paths leaves /Subj out until a
        ''' subject is set; Subject and SubjectText both write this field.
        ''' </summary>
        Protected m_subject As String = ""

        ''' <summary>
        ''' Supplies the /AP normal appearance reference and, through its canvas font table, the
        ''' font resource name used in /DA.
        ''' </summary>
        Protected m_formXObject As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject
        ''' <summary>
        ''' Only its Size is read, when the default appearance is rebuilt; a non-Nothing font also
        ''' forces that rebuild even when a /DA string was supplied.
        ''' </summary>
        Protected m_font As GARSALIX.Components.PDF4NET.Graphics.PDFFont
        ''' <summary>
        ''' Written as /DA; a save replaces it whenever it is empty or Font is set, then writes
        ''' whatever it holds.
        ''' </summary>
        Protected m_defaultAppearance As String = ""
        ''' <summary>
        ''' Non-empty rich content is written as /RC and makes the /AP reference depend on the form
        ''' canvas holding drawn objects.
        ''' </summary>
        Protected m_richContent As String = ""
        ''' <summary>
        ''' Written as /DS when non-empty, encoded and encrypted like the other text strings.
        ''' </summary>
        Protected m_defaultStyle As String = ""
        ''' <summary>
        ''' Written verbatim after /IT, with no encoding or encryption, so it must already be valid
        ''' PDF syntax.
        ''' </summary>
        Protected intent As String = ""

#End Region

#Region "Ctor"

		'''-----------------------------------------------------------------------------
		' <summary>
		' Default class constructor
		' </summary>
		' <remarks>
		' </remarks>
		' <returns></returns>
		'''-----------------------------------------------------------------------------
		Public Sub New()
			' initial date of annotation creation
			lastModified = DateTime.Now
		End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Creates new instance of the <see cref="PDFFreeTextAnnotation" /> class with the specified values
        ''' </summary>
        ''' <param name="contents"></param>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Sub New(ByVal contents As String)
            ' Chaining to the default constructor stamps lastModified before the contents are
            ' assigned.
            Me.New()

            Me.Contents = contents
        End Sub

#End Region

#Region "Public properties"

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Get or set fill color for annotation.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Property FillColor() As GARSALIX.Components.PDF4NET.Graphics.PDFColor
            Get
                Return Me.m_fillColor
            End Get
            Set(ByVal Value As GARSALIX.Components.PDF4NET.Graphics.PDFColor)
                ' Compares references, so assigning a different instance with the same channels
                ' still restamps lastModified, while reassigning the same instance does not.
                If (Not Value Is m_fillColor) Then
                    m_fillColor = Value
                    lastModified = DateTime.Now
                End If
            End Set
        End Property

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Get or set text color for annotation.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Property TextColor() As GARSALIX.Components.PDF4NET.Graphics.PDFColor
            Get
                Return Me.m_textColor
            End Get
            Set(ByVal Value As GARSALIX.Components.PDF4NET.Graphics.PDFColor)
                ' Same reference test as FillColor: the timestamp moves only when a different
                ' instance is assigned.
                If (Not Value Is m_textColor) Then
                    m_textColor = Value
                    lastModified = DateTime.Now
                End If
            End Set
        End Property

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets annotation subject.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Property Subject() As String
            Get
                Return Me.m_subject
            End Get
            Set(ByVal Value As String)
                ' Unlike the colors, this compares string values, so assigning an identical
                ' subject leaves lastModified untouched.
                If Not m_subject = Value Then
                	m_subject = Value
                	lastModified = DateTime.Now
            	End If
			End Set
		End Property

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets style form xobject.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Property FormXObject() As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject
            Get
                Return Me.m_formXObject
            End Get
            Set(ByVal Value As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFFormXObject)
                ' No change check and no timestamp, unlike the public setters.
                Me.m_formXObject = Value
            End Set
        End Property

#End Region

        Public Property Font() As PDFFont
            Get
                Return m_font
            End Get
            Set(ByVal Value As PDFFont)
                ' Stored without a timestamp; its presence alone changes how /DA is produced at
                ' save time.
                m_font = Value
            End Set
        End Property

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets default appearance string.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Property DefaultAppearance() As String
            Get
                Return m_defaultAppearance
            End Get
            Set(ByVal Value As String)
                m_defaultAppearance = Value
            End Set
        End Property
        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets rich text content.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Property RichContent() As String
            Get
                Return m_richContent
            End Get
            Set(ByVal Value As String)
                m_richContent = Value
            End Set
        End Property
        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets default style string.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Property DefaultStyle() As String
            Get
                Return m_defaultStyle
            End Get
            Set(ByVal Value As String)
                m_defaultStyle = Value
            End Set
        End Property
        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets annotation intent.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Property Intend() As String
            Get
                Return intent
            End Get
            Set(ByVal Value As String)
                intent = Value
            End Set
        End Property

#Region "Internal methods"

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Update buffer with annotation definition
        ''' </summary>
        ''' <param name="stream"></param>
        ''' <param name="annotationObjectsCount"></param>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Friend Overrides Sub savePDFObjectToStream(ByVal stream As Stream, ByRef annotationObjectsCount As Integer)

            ' The base class writes to the stream first, so its output comes before this
            ' dictionary.
            MyBase.savePDFObjectToStream(stream, annotationObjectsCount)

            Dim sb As New StringBuilder()

            ' The rectangle is mapped through the page and rotation; the result supplies the four
            ' /Rect numbers.
            Dim rc As PDFRect = PDFUtil.MapRectangle(Me.Rectangle, Me.Page, Me.rotate)

            ' The invariant culture keeps dots as decimal separators; Opacity is a percentage, so
            ' 75 gives /CA 0.75, and '0.###' drops trailing zeros, so 12.5 prints as 12.5 and 12.0
            ' as 12.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /FreeText" & vbLf & "/F {5}" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/CA {6:0.###}" & vbLf, Me.objectID, rc.LLX, rc.LLY, rc.URX, rc.URY, CType(Me.flags, Integer), Me.Opacity / 100)

            If Not annotationBorder Is Nothing Then
                ' The first letter of the border style's enum name becomes the /S name, e.g.
                ' Dashed gives /S /D.
                sb.AppendFormat("/BS <</Type /Border /S /{0} ", annotationBorder.BorderStyle.ToString("g").Substring(0, 1))
                ' A zero or negative width omits /W.
                If (annotationBorder.Width > 0) Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/W {0:0.###} ", annotationBorder.Width)
                End If

                ' A dash array is written only for the Dashed style with a pattern set; each value
                ' gets a trailing space, so a pattern of 3 and 2 gives /D [3 2 ].
                If (annotationBorder.BorderStyle = BorderStyle.Dashed AndAlso Not (annotationBorder.DashPattern Is Nothing)) Then
                    sb.Append("/D [")
                    For i As Integer = 0 To annotationBorder.DashPattern.Length - 1
                        sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.###} ", annotationBorder.DashPattern(i))
                    Next
                    sb.Append("]")
                End If

                sb.Append(">>" & vbLf)
            End If

            'write page reference (if specified ...).
            If Not Me.page Is Nothing Then
                ' Indirect reference to the page object with generation 0.
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectID)
            End If

            ' A rotation of 0 leaves /Rotate out.
            If rotate <> 0 Then
                sb.AppendFormat("/Rotate {0}" & vbLf, rotate)
            End If

            'write annotation's AP
            If Not Me.FormXObject Is Nothing Then
                ' AndAlso binds tighter than OrElse. /AP is written when there is no rich content,
                ' or when there is rich content and the form's canvas holds drawn objects.
                If (m_richContent.Length > 0 AndAlso FormXObject.Canvas.FormContentList.Count > 0 OrElse m_richContent.Length = 0) Then
                    'there is no objects for freeText annotation with rich content
                    sb.AppendFormat("/AP <</N {0} 0 R>>" & vbLf, Me.FormXObject.XObject.ObjectID)
                End If
            End If

            Dim tempstr As String
            Dim byteContents As Byte()
            'set caption
            If Not Me.caption = "" Then
                ' CRLF must be collapsed before lone LFs are replaced; the reverse order would
                ' turn each CRLF into two CRs, an extra blank line.
                tempstr = Me.caption.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                ' Text that IsUnicode flags is written as UTF-16 big-endian behind a FEFF byte
                ' order mark; other text goes out as single bytes.
                If PdfCore.PdfUtils.IsUnicode(tempstr) = True Then
                    byteContents = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & tempstr)
                Else
                    byteContents = PDFUtil.StringToAsciiBytes(tempstr)
                End If

                ' Encrypted with this object's number and generation 0; the security manager is
                ' reached through page.Document, so page must be set here.
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation contents
            If Not Me.contents = "" Then
                ' Same line-break and encoding rules as the caption.
                tempstr = Me.contents.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(tempstr) = True Then
                    byteContents = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & tempstr)
                Else
                    byteContents = PDFUtil.StringToAsciiBytes(tempstr)
                End If

                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation subject
            If Not String.IsNullOrEmpty(Me.m_subject) Then
                ' The subject goes through EncodeText rather than the IsUnicode test used for
                ' caption and contents.
                Dim byteNM As Byte() = PdfCore.PdfUtils.EncodeText(Me.m_subject)

                sb.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteNM))
            End If

            Dim enumerator As IDictionaryEnumerator
            Dim layerStyle As FormXObjectStyle
            ' The appearance string is rebuilt when none was supplied or when a Font is set;
            ' otherwise a supplied /DA string is written unchanged.
            If Me.m_defaultAppearance = "" OrElse Not Me.Font Is Nothing Then
                If (Not (Me.borderColor Is Nothing)) Then
                    ' This assigns rather than appends, so a border color discards any earlier /DA
                    ' text; e.g. R=255, G=0, B=128 gives '1 0 0.502 rg '.
                    Me.m_defaultAppearance = String.Format(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} rg ", Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
                End If

                If Not m_formXObject Is Nothing Then
                    ' Only the first font of the form's canvas is used, and its name becomes the font
                    ' resource in Tf. m_font must be set whenever the form has a style, because
                    ' its size is read. Style N and size 12 append "/N 12 Tf".
                    enumerator = Me.FormXObject.Canvas.FontTable.GetEnumerator()
                    If enumerator.MoveNext() Then
                        layerStyle = CType(enumerator.Value, FormXObjectStyle)

                        ' Appends to the color operator if one was set, so a red border color with
                        ' a 10-point font yields '1 0 0 rg /' followed by the style name and ' 10
                        ' Tf'.
                        Me.m_defaultAppearance = Me.m_defaultAppearance & "/" & layerStyle.Name() & " " & m_font.Size.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) & " Tf"
                    End If
                End If
            End If

            ' An empty result, e.g. no border color and no fonts in the form, leaves /DA out.
            If Not Me.m_defaultAppearance = "" Then
                Dim byteDA As Byte() = PDFUtil.StringToAsciiBytes(Me.m_defaultAppearance)

                sb.AppendFormat("/DA {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteDA))
            End If

            ' In VB a Nothing string compares equal to "", so the first test already rules out
            ' Nothing; the name is always UTF-16 big-endian with a byte order mark.
            If Not Me.id = "" AndAlso Not (Me.id Is Nothing) Then
                Dim byteID As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)

                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteID))
            End If

            Dim byteM As Byte()
            ' /M is written on every save, taken from lastModified in PDF date form.
            byteM = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteM))

            If Not Me.m_fillColor Is Nothing Then
                ' Three fixed decimals per channel: R=255, G=128, B=0 gives /C [1.000 0.502
                ' 0.000].
                sb.AppendFormat(CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.m_fillColor.R / 255, Me.m_fillColor.G / 255, Me.m_fillColor.B / 255)
            End If

            ' Rich content goes through EncodeText and the object's encryption like the other text
            ' strings.
            If Not m_richContent = "" Then
                Dim bytesRC As Byte() = PdfCore.PdfUtils.EncodeText(m_richContent)
                sb.AppendFormat("/RC {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, bytesRC))
            End If

            If Not m_defaultStyle = "" Then
                Dim bytesDS As Byte() = PdfCore.PdfUtils.EncodeText(m_defaultStyle)
                sb.AppendFormat("/DS {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, bytesDS))
            End If

            If Not intent = "" Then
                sb.AppendFormat("/IT {0}" & vbLf, intent)
            End If
            ' Appends /CL only when a callout end point is set; the returned text carries its own
            ' line feed.
            sb.Append(GetCalloutLine())

            ' Closes the dictionary and the indirect object.
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            'write to stream
            writeStringToStream(stream, sb.ToString())

        End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Writes page items objects to stream
        ''' </summary>
        ''' <param name="doc"></param>
        ''' <param name="pdfStream"></param>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' To prevent "double save" bug
            If Me.IsSaved(doc.GetSaveSessionID()) Then Return

            ' The session check runs before the base call, so a second call in the same save
            ' writes nothing at all; otherwise the base output precedes this dictionary.
            MyBase.SaveObject(doc, pdfStream)


            Dim sb As New StringBuilder()

            Dim rc As PDFRect = PDFUtil.MapRectangle(Me.Rectangle, Me.Page, Me.rotate)

            ' Same header as savePDFObjectToStream; in this path most strings are encrypted
            ' through doc.SecurityManager rather than through the page's document.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /FreeText" & vbLf & "/F {5}" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/CA {6:0.###}" & vbLf, Me.objectID, rc.LLX, rc.LLY, rc.URX, rc.URY, CType(Me.flags, Integer), Me.Opacity / 100)

            If Not annotationBorder Is Nothing Then
                sb.AppendFormat("/BS <</Type /Border /S /{0} ", annotationBorder.BorderStyle.ToString("g").Substring(0, 1))
                If (annotationBorder.Width > 0) Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
                End If

                If (annotationBorder.BorderStyle = BorderStyle.Dashed AndAlso Not (annotationBorder.DashPattern Is Nothing)) Then
                    sb.Append("/D [")
                    For i As Integer = 0 To annotationBorder.DashPattern.Length - 1
                        sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.###} ", annotationBorder.DashPattern(i))
                    Next
                    sb.Append("]")
                End If

                sb.Append(">>" & vbLf)
            End If

            'write page reference (if specified ...).
            If Not Me.page Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectID)
            End If
            If rotate <> 0 Then
                sb.AppendFormat("/Rotate {0}" & vbLf, rotate)
            End If

            'write annotation's AP
            If Not Me.FormXObject Is Nothing Then
                If (m_richContent.Length > 0 AndAlso FormXObject.Canvas.FormContentList.Count > 0 OrElse m_richContent.Length = 0) Then
                    'there is no objects for freeText annotation with rich content
                    sb.AppendFormat("/AP <</N {0} 0 R>>" & vbLf, Me.FormXObject.XObject.ObjectID)
                End If
            End If

            Dim tempstr As String
            Dim byteContents As Byte()
            'set caption
            If Not Me.caption = "" Then
                tempstr = Me.caption.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(tempstr) = True Then
                    byteContents = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & tempstr)
                Else
                    byteContents = PDFUtil.StringToAsciiBytes(tempstr)
                End If

                ' Encrypted with the security manager of the document being saved, with this
                ' object's number and generation 0.
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation contents
            If Not Me.contents = "" Then
                tempstr = Me.contents.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(tempstr) = True Then
                    byteContents = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & tempstr)
                Else
                    byteContents = PDFUtil.StringToAsciiBytes(tempstr)
                End If

                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation subject
            If Not String.IsNullOrEmpty(Me.m_subject) Then
                Dim byteNM As Byte() = PdfCore.PdfUtils.EncodeText(Me.m_subject)

                sb.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteNM))
            End If

            Dim enumerator As IDictionaryEnumerator
            Dim layerStyle As FormXObjectStyle
            ' Same rebuild rule as the other save path; the rebuilt string replaces
            ' m_defaultAppearance and stays there after this save.
            If Me.m_defaultAppearance = "" OrElse Not Me.Font Is Nothing Then
                If Not (Me.borderColor Is Nothing) Then
                    Me.m_defaultAppearance = String.Format(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} rg ", Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
                End If
                If Not m_formXObject Is Nothing Then
                    enumerator = Me.FormXObject.Canvas.FontTable.GetEnumerator()
                    If enumerator.MoveNext() Then
                        layerStyle = CType(enumerator.Value, FormXObjectStyle)

                        Me.m_defaultAppearance = Me.m_defaultAppearance & "/" & layerStyle.Name() & " " & m_font.Size.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) & " Tf"
                    End If
                End If
            End If

            If Not Me.m_defaultAppearance = "" Then
                Dim byteDA As Byte() = PDFUtil.StringToAsciiBytes(Me.m_defaultAppearance)

                sb.AppendFormat("/DA {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteDA))
            End If

            If Not Me.id = "" AndAlso Not (Me.id Is Nothing) Then
                Dim byteID As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)

                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteID))
            End If

            Dim byteM As Byte()
            byteM = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteM))

            If Not Me.m_fillColor Is Nothing Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.m_fillColor.R / 255, Me.m_fillColor.G / 255, Me.m_fillColor.B / 255)
            End If

            ' The string fields start as empty strings, which these Length tests treat as absent.
            If (m_richContent.Length > 0) Then
                Dim bytes As Byte() = PdfCore.PdfUtils.EncodeText(m_richContent)

                sb.AppendFormat("/RC {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, bytes))
            End If

            If (m_defaultStyle.Length > 0) Then
                Dim bytes As Byte() = PdfCore.PdfUtils.EncodeText(m_defaultStyle)

                sb.AppendFormat("/DS {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, bytes))
            End If

            ' The intent is written raw, as in the other path.
            If (intent.Length > 0) Then
                sb.AppendFormat("/IT {0}" & vbLf, intent)
            End If
            ' The callout line is the last entry before the dictionary closes.
            sb.Append(GetCalloutLine())

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            'write to stream
            Dim sPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim ePos As Long = pdfStream.Position
            ' sPos and ePos bracket the write, so their difference is this object's byte count;
            ' e.g. positions 1000 and 1250 record 250 bytes against objectID.
            doc.UpdateCrossRefList(objectID, ePos - sPos)
        End Sub

#End Region

#Region "Import and callout"

        ''' <summary>
        ''' The subject as read from a source annotation; unlike Subject it leaves LastModified.
        ''' </summary>
        Friend Property SubjectText() As String
            Get
                Return m_subject
            End Get
            Set(ByVal Value As String)
                m_subject = Value
            End Set
        End Property

        ''' <summary>
        ''' The callout line (/CL): its start point, knee and end point, in PDF page coordinates.
        ''' Empty start and end points leave /CL out; an empty knee gives a straight line.
        ''' </summary>
        Friend Property CalloutPoint1() As PointF
            Get
                Return m_calloutPoint1
            End Get
            Set(ByVal Value As PointF)
                m_calloutPoint1 = Value
            End Set
        End Property

        ''' <summary>
        ''' Optional middle point of the callout line; the empty rules from CalloutPoint1 apply.
        ''' </summary>
        Friend Property CalloutKnee() As PointF
            Get
                Return m_calloutKnee
            End Get
            Set(ByVal Value As PointF)
                m_calloutKnee = Value
            End Set
        End Property

        ''' <summary>
        ''' End point of the callout line, always written last inside /CL when the entry is written.
        ''' </summary>
        Friend Property CalloutPoint2() As PointF
            Get
                Return m_calloutPoint2
            End Get
            Set(ByVal Value As PointF)
                m_calloutPoint2 = Value
            End Set
        End Property

        ''' <summary>
        ''' PointF.IsEmpty is true for any point at 0,0, so a callout point placed exactly at the
        ''' origin counts as unset.
        ''' </summary>
        Private m_calloutPoint1 As PointF = PointF.Empty
        Private m_calloutKnee As PointF = PointF.Empty
        Private m_calloutPoint2 As PointF = PointF.Empty

        ''' <summary>
        ''' Builds the /CL entry with four numbers for a straight line or six with a knee; e.g.
        ''' start (10,20), knee (30,40), end (50,40) gives /CL [10 20 30 40 50 40].
        ''' </summary>
        Private Function GetCalloutLine() As String
            ' Both end points must be empty to omit /CL; if only one is set, the other is written
            ' as 0 0.
            If m_calloutPoint1.IsEmpty AndAlso m_calloutPoint2.IsEmpty Then Return ""
            Dim line As New StringBuilder("/CL [")
            line.AppendFormat(CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} ", m_calloutPoint1.X, m_calloutPoint1.Y)
            ' A knee equal to the start point adds no bend, so it is dropped and the line stays
            ' straight.
            If Not m_calloutKnee.IsEmpty AndAlso m_calloutKnee <> m_calloutPoint1 Then
                line.AppendFormat(CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} ", m_calloutKnee.X, m_calloutKnee.Y)
            End If
            ' The closing bracket and line feed are written with the end point, so the entry is
            ' complete in either case.
            line.AppendFormat(CultureInfo.InvariantCulture, "{0:0.###} {1:0.###}]" & vbLf, m_calloutPoint2.X, m_calloutPoint2.Y)
            Return line.ToString()
        End Function


#End Region

    End Class
End Namespace
