Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports pdf4net

Namespace GARSALIX.Components.PDF4NET.Annotations

''' <summary>
''' This class implements the square annotation - a rectangle drawn on the page,
''' optionally filled with an interior color.
''' Target appearance is achieved with opacity/transparency directive, opacity property of
''' the base class.
''' </summary>
<ComVisible(True)> _
Public Class PDFSquareAnnotation
    Inherits PDFBaseMarkupAnnotation

#Region " Fields "

    ''' <summary>Interior (fill) color of the square annotation</summary>
    Private _interiorColor As PDFColor

#End Region
#Region " Public constructors "
    ''' <summary>Creates and initializes a new instance of the PDFSquareAnnotation class with no coption or contents</summary>
    ''' <remarks>Default class constructor</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Creates and initilizes new instance of PDFSquareAnnotation with caption or contents</summary>
    ''' <param name="caption">Square annotation caption (property Caption is set to this value)</param>
    ''' <param name="contents">Square annotation contents (property Contents is set to this value)</param>
    Public Sub New(ByVal caption As String, ByVal contents As String)
        MyBase.New()
        Me.caption = caption
        Me.contents = contents
    End Sub

#End Region
#Region " Properties "
    ''' <summary>Interior (fill) color of the square annotation</summary>
    Public Property InteriorColor() As PDFColor
        Get
            Return _interiorColor
        End Get
        Set(ByVal Value As PDFColor)
            _interiorColor = Value
        End Set
    End Property

#End Region
    ''' <summary>Writes bject definition/body to the page's content stream</summary>
    ''' <param name="outputStream">Stream to write to</param>
    ''' <param name="objID">Object number passed on to the base class</param>
    ''' <remarks>Writes object definition to the pages content stream, without corresponding changes in document's xref table</remarks>
    Friend Overrides Sub savePDFObjectToStream(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
        ' The base class writes first, so its output precedes this object. The header uses the
        ' objectID field, not objID.
        MyBase.savePDFObjectToStream(outputStream, objID)


        Dim sb As New StringBuilder
        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Rectangle, Page, rotate)

        ' Coordinates get up to three decimals with trailing zeros dropped. VB's / is floating
        ' division, so an opacity of 40 gives /CA 0.4. A square has no /Name entry.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                        "/Subtype /Square" & (ChrW(10)) & _
                        "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                        "/F {5}" & (ChrW(10)) & _
                        "/CA {6:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                        adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), opacity / 100)


        If annotationBorder IsNot Nothing Then
            ' The style is cut to the first letter of its enum name. Both dash values are three
            ' times the width, so width 1.5 gives /D [4.5 4.5], whatever the style.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
            ' A zero width omits /W.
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
            ' CR LF must be collapsed before lone LF is converted, or each CR LF would turn into
            ' two breaks.
            captionWithEol = caption.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            captionWithEol = captionWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_caption() As Byte = PdfCore.PdfUtils.EncodeText(captionWithEol)
            ' page.Document is dereferenced here, so page must be set whenever a caption exists.
            ' The object number and generation 0 must match the header, since PDF string
            ' encryption is keyed per object.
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
            ' The U+FEFF prefix becomes bytes FE FF under big-endian encoding, which marks the
            ' string as UTF-16BE text.
            Dim idWithUnicodeMarker As String = ChrW(&HFEFF) & id
            Dim idData() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(idWithUnicodeMarker)
            sb.AppendFormat("/NM {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, idData))
        End If

        'last modification datetime
        Dim lmData() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
        ' /M is always written and page.Document is read without a check, so this path needs page
        ' set in every case.
        sb.AppendFormat("/M {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, lmData))

        'annotation inner/interior color
        If _interiorColor IsNot Nothing Then
            ' When InteriorColor is unset, /IC is absent and the square is not filled. Channels
            ' are written with three fixed decimals, so 51 gives 0.200.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.000} {1:0.000} {2:0.000}]" & (ChrW(10)), _interiorColor.R / 255, _interiorColor.G / 255, _interiorColor.B / 255)
        End If


        'annotation border color
        If borderColor IsNot Nothing Then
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
        ' Stops a second write for the same document, which would register one object number twice
        ' in the cross-reference table.
        If IsSaved(doc.GetSaveSessionID()) = True Then Exit Sub
        MyBase.SaveObject(doc, pdfStream)

        'write annotation
        Dim sb As New StringBuilder
        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Rectangle, Page, rotate)

        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                        "/Subtype /Square" & (ChrW(10)) & _
                        "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                        "/F {5}" & (ChrW(10)) & _
                        "/CA {6:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                        adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), opacity / 100)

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
            ' The security manager comes from doc here, so the text entries do not depend on page.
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

        'annotation inner/interior color
        If _interiorColor IsNot Nothing Then
            ' This path uses up to four decimals, while the page-content path uses a fixed three.
            ' 1/255 gives 0.0039 here and 0.004 there.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.####} {1:0.####} {2:0.####}]" & (ChrW(10)), _interiorColor.R / 255, _interiorColor.G / 255, _interiorColor.B / 255)
        End If


        'annotation border color
        If borderColor IsNot Nothing Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & (ChrW(10)), borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
        End If
        sb.Append(">>" & (ChrW(10)) & "endobj" & (ChrW(10)))

        ' Position is read before and after the write, so pdfStream must support Position.
        Dim offset As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        ' The xref update receives the object's byte length, not its offset. For example, 500
        ' before and 812 after passes 312.
        Dim offsetAfterNewObject As Long = pdfStream.Position
        'add this object to xref table
        doc.UpdateCrossRefList(objectID, offsetAfterNewObject - offset)
    End Sub
End Class

End Namespace
