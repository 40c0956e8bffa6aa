Option Strict Off
Option Explicit On 

Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports pdf4net

Namespace GARSALIX.Components.PDF4NET.Annotations
''' <summary>
''' This class implements the Rubber Stamp annotation - a text annotation with predefined
''' appearance: caption and custom icons. Class inherits caption and contents functionality
''' from PDFBaseMarkupAnnotation, and adds an icon chosen from the RubberStampAnnotationIcon
''' enumeration.
''' </summary>
''' <remarks>
''' Rubber Stamp annotations should be used to "virtually stamp" document pages as Approved,
''' Confidential etc.
''' </remarks>
<ComVisible(True)> _
Public Class PDFRubberStampAnnotation
    Inherits PDFBaseMarkupAnnotation

#Region " Fields "

    ''' <summary>Appearance of the rubber stamp annotation (default value is Draft)</summary>
    Protected _icon As RubberStampAnnotationIcon = RubberStampAnnotationIcon.Draft

#End Region
#Region " Constructors "
    ''' <summary>Default class constructor</summary>
    ''' <remarks>Creates and initializes a new instance of the PDFRubberStampAnnotation class with no caption or contents</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Creates and initilizes new instance of PDFRubberStampAnnotation with caption or contents</summary>
    ''' <param name="caption">Rubber stamp annotation caption (property Caption is set to this value)</param>
    ''' <param name="contents">Rubber stamp annotation contents (property Contents is set to this value)</param>
    Public Sub New(ByVal caption As String, ByVal contents As String)
        MyBase.New()
        Me.caption = caption
        Me.contents = contents
    End Sub

#End Region
#Region " Properties "
    ''' <summary>Rubber stamp icon - an option from the RubberStampAnnotationIcon enumeration</summary>
    ''' <remarks>Getter/setter property - gets value from and sets the icon field</remarks>
    Public Property Icon() As RubberStampAnnotationIcon
        Get
            Return _icon
        End Get
        Set(ByVal Value As RubberStampAnnotationIcon)
            _icon = Value
        End Set
    End Property

#End Region
    ''' <summary>Writes bject definition/body to the page's content stream</summary>
    ''' <param name="outputStream">Stream to write to</param>
    ''' <param name="objID">Object number passed on to the base class</param>
    ''' <remarks>Writes object definition to the pages content stream, without corresponding changes in document's xref table</remarks>
    Friend Overrides Sub savePDFObjectToStream(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
        ' The base class writes first, so its output comes before this object in the stream. The
        ' header below uses the objectID field, not the objID argument.
        MyBase.savePDFObjectToStream(outputStream, objID)

        Dim sb As New StringBuilder
        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Rectangle, Page, rotate)

        ' Coordinates get at most three decimals with trailing zeros dropped, so 100.12345 becomes
        ' 100.123 and 12.0 becomes 12. VB's / is floating division, so an opacity of 75 gives /CA
        ' 0.75. The icon is written as its enum member name, so Draft gives /Name /Draft.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                        "/Subtype /Stamp" & (ChrW(10)) & _
                        "/F {5}" & (ChrW(10)) & _
                        "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                        "/Name /{6}" & (ChrW(10)) & "/CA {7:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                        adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), _icon.ToString(), opacity / 100)


        Dim import_page As PDFImportedPage = TryCast(Page, PDFImportedPage)
        If import_page IsNot Nothing Then
            ' A zero rotation is left out, and only imported pages contribute this entry.
            If import_page.RotationDegree <> 0 Then
                sb.AppendFormat("/Rotate {0}" & (ChrW(10)), import_page.RotationDegree)
            End If
        End If

        If annotationBorder IsNot Nothing Then
            ' The style is cut to the first letter of its enum name. Both dash entries are three
            ' times the border width, so width 2 gives /D [6 6]. The dash array is written
            ' whatever the style.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
            ' A zero width leaves /W out of the border dictionary.
            If annotationBorder.Width > 0 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
            End If
            sb.Append(">>" & (ChrW(10)))
        End If

        If page IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & (ChrW(10)), page.ObjectNumber)
        End If

        'popup annotation reference
        If Popup IsNot Nothing Then
            sb.AppendFormat("/Popup {0} 0 R" & (ChrW(10)), Popup.ObjectNumber)
        End If

        'annotation caption
        If caption <> "" Then
            Dim captionWithEol As String
            ' CR LF is collapsed before lone LF is converted. In the other order CR LF would
            ' become two CRs, a double line break. "a CR LF b LF c" becomes "a CR b CR c".
            captionWithEol = caption.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            captionWithEol = captionWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_caption() As Byte = PdfCore.PdfUtils.EncodeText(captionWithEol)
            ' The object number and generation 0 must match the header above, because PDF string
            ' encryption derives its key per object. page is dereferenced here, so it must be set
            ' whenever a caption exists.
            sb.AppendFormat("/T {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_caption))
        End If

        'annotation contents
        If contents <> "" Then
            Dim contentsWithEol As String
            contentsWithEol = contents.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            contentsWithEol = contentsWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_contentsWithEol() As Byte = PdfCore.PdfUtils.EncodeText(contentsWithEol)
            sb.AppendFormat("/Contents {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_contentsWithEol))
        End If

        'annotation subject
        If subject <> "" Then
            Dim b_subject() As Byte = PdfCore.PdfUtils.EncodeText(subject)
            sb.AppendFormat("/Subj {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_subject))
        End If

        'annotation ID
        If id IsNot Nothing AndAlso id <> "" Then
            ' Prefixing U+FEFF and encoding big-endian gives the FE FF marker that flags a PDF
            ' text string as UTF-16BE. An id of "A" yields bytes FE FF 00 41.
            Dim idWithUnicodeMarker As String = ChrW(&HFEFF) & id
            Dim idData() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(idWithUnicodeMarker)
            sb.AppendFormat("/NM {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, idData))
        End If

        'last modification datetime
        Dim lmData() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
        ' /M is always written, and page.Document is read without a check. page must therefore be
        ' set even when every optional text field is empty.
        sb.AppendFormat("/M {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, lmData))

        'annotation border color
        If borderColor IsNot Nothing Then
            ' Channels are scaled from 0..255 to 0..1 with three fixed decimals: 255 gives 1.000
            ' and 128 gives 0.502.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & (ChrW(10)), borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
        End If
        sb.Append(">>" & (ChrW(10)) & "endobj" & (ChrW(10)))
        WriteStringToStream(outputStream, sb.ToString())
    End Sub

    ''' <summary>Writes bject definition/body to the Stream</summary>
    ''' <param name="doc">Document object</param>
    ''' <param name="pdfStream">Stream to write to</param>
    ''' <remarks>Changes the current position in stream. Writes object definition to the stream and updates document's xref table</remarks>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' Stops a second write for the same document, which would give one object number two
        ' cross-reference entries.
        If IsSaved(doc.GetSaveSessionID()) = True Then Exit Sub
        MyBase.SaveObject(doc, pdfStream)

        'write annotation
        Dim sb As New StringBuilder
        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Rectangle, Page, rotate)

        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                        "/Subtype /Stamp" & (ChrW(10)) & _
                        "/F {5}" & (ChrW(10)) & _
                        "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                        "/Name /{6}" & (ChrW(10)) & "/CA {7:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                        adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), _icon.ToString(), opacity / 100)

        Dim import_page As PDFImportedPage = TryCast(Page, PDFImportedPage)
        If import_page IsNot Nothing Then
            If import_page.RotationDegree <> 0 Then
                sb.AppendFormat("/Rotate {0}" & (ChrW(10)), import_page.RotationDegree)
            End If
        End If

        If annotationBorder IsNot Nothing Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
            If annotationBorder.Width > 0 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
            End If
            sb.Append(">>" & (ChrW(10)))
        End If

        'annotations page reference
        If page IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & (ChrW(10)), page.ObjectNumber)
        End If

        'popup annotation reference
        If Popup IsNot Nothing Then
            sb.AppendFormat("/Popup {0} 0 R" & (ChrW(10)), Popup.ObjectNumber)
        End If

        'annotation caption
        If caption <> "" Then
            Dim captionWithEol As String
            captionWithEol = caption.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            captionWithEol = captionWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_caption() As Byte = PdfCore.PdfUtils.EncodeText(captionWithEol)
            ' The security manager comes from doc here, so this block does not depend on page
            ' being set.
            sb.AppendFormat("/T {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_caption))
        End If

        'annotation contents
        If contents <> "" Then
            Dim contentsWithEol As String
            contentsWithEol = contents.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            contentsWithEol = contentsWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_contentsWithEol() As Byte = PdfCore.PdfUtils.EncodeText(contentsWithEol)
            sb.AppendFormat("/Contents {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_contentsWithEol))
        End If

        'annotation subject
        If subject <> "" Then
            Dim b_subject() As Byte = PdfCore.PdfUtils.EncodeText(subject)
            sb.AppendFormat("/Subj {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_subject))
        End If

        'annotation ID
        If id IsNot Nothing AndAlso id <> "" Then
            Dim idWithUnicodeMarker As String = ChrW(&HFEFF) & id
            Dim idData() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(idWithUnicodeMarker)
            sb.AppendFormat("/NM {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, idData))
        End If

        'last modification datetime
        Dim lmData() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
        sb.AppendFormat("/M {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, lmData))

        'annotation border color
        If borderColor IsNot Nothing Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & (ChrW(10)), borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
        End If
        sb.Append(">>" & (ChrW(10)) & "endobj" & (ChrW(10)))
        ' Position is read on both sides of the write, so pdfStream must support Position.
        Dim offset As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        ' The xref update receives the byte length of the object, not its start position. For
        ' example, 1000 before and 1240 after passes 240.
        Dim offsetAfterNewObject As Long = pdfStream.Position
        'add this object to xref table
        doc.UpdateCrossRefList(objectID, offsetAfterNewObject - offset)
    End Sub
End Class
End Namespace
