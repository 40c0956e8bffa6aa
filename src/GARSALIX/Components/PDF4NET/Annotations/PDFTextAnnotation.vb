Option Strict Off
Option Explicit On 

Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports pdf4net

Namespace GARSALIX.Components.PDF4NET.Annotations

''' <summary>
''' PDFTextAnnotation class implements simplest annotation - a text annotation.
''' It can be considered as annotation by itself (as a note, or comment), as well
''' as a popup window for ‘main', markup annotation. There are no special requirements
''' for Text annotation - only those defined by PDFBaseMarkupAnnotation class and its
''' base classes (see documentation for these classes form basic/common annotation
''' functionality). 
''' </summary>
''' <remarks>
''' Text annotation can also be customized by using icons/symbols from predefined IconSet.
''' TextAnnotationIcon enumeration defines icons that can be displayed on annotation
''' appearance. Also, Open flag can be set, thus to indicate whether the associated
''' text is visible when the document is opened.
''' </remarks>
<ComVisible(True)> _
Public Class PDFTextAnnotation
    Inherits PDFBaseMarkupAnnotation

#Region " Fields "

    ''' <summary> Specifies the initial state (if this annotation  is displayed open or closed when a viewer application first opens it) of text annotation popup window</summary>
    Protected _open As Boolean

    ''' <summary>icon name  - a name object specifying the annotations icon name</summary>
    Private _pdfName As String
    ''' <summary>state value - a string describing the state of the annotation. See the PDF spec. for possible values and their meanings.</summary>
    Private _pdfState As String = ""
    ''' <summary>model, a string identifying the state model to which the state value</summary>
    Private _pdfStateModel As String = ""

    ''' <summary>Icon of the annotation, see Icon property (default value is Note)</summary>
    Protected _icon As TextAnnotationIcon = TextAnnotationIcon.Note
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Creates and initilizes new instance of PDFTextAnnotation with caption or contents</summary>
    ''' <param name="caption">Text annotation caption (property Caption is set to this value)</param>
    ''' <param name="contents">Text annotation contents (property Contents is set to this value)</param>
    Public Sub New(ByVal caption As String, ByVal contents As String)
        MyBase.New()
        Me.caption = caption
        Me.contents = contents
    End Sub

#Region " Properties "
    ''' <summary>true, if this annotation  is displayed open or closed when a viewer application first opens it</summary>
    Public Property Open() As Boolean
        Get
            Return _open
        End Get
        Set(ByVal Value As Boolean)
            _open = Value
        End Set
    End Property

    ''' <summary>Icon displayed for the text annotation, an option from the TextAnnotationIcon enumeration</summary>
    Public Property Icon() As TextAnnotationIcon
        Get
            Return _icon
        End Get
        Set(ByVal Value As TextAnnotationIcon)
            _icon = Value
        End Set
    End Property

    ''' <summary>Icon name written as is instead of the Icon value, when set</summary>
    Friend Property PDFName() As String
        Get
            Return _pdfName
        End Get
        Set(ByVal Value As String)
            _pdfName = Value
        End Set
    End Property

    ''' <summary>State value of the annotation</summary>
    Friend Property PDFState() As String
        Get
            Return _pdfState
        End Get
        Set(ByVal Value As String)
            _pdfState = Value
        End Set
    End Property

    ''' <summary>State model to which the state value belongs</summary>
    Friend Property PDFStateModel() As String
        Get
            Return _pdfStateModel
        End Get
        Set(ByVal Value As String)
            _pdfStateModel = Value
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

        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, Page, rotate)

        ' Boolean.ToString gives True or False, which are lowercased to the PDF keywords true and
        ' false. /Name is left out of this header and written just below.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                "/Subtype /Text" & (ChrW(10)) & _
                "/F {5}" & (ChrW(10)) & _
                "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                "/Open {6}" & (ChrW(10)) & "/CA {7:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), Me._open.ToString.ToLower, opacity / 100)

        ' With no PDFName, Icon's enum name is written after a slash. Otherwise PDFName is written
        ' as given with no slash added, so it must carry its own, as in "/Comment".
        If String.IsNullOrEmpty(_pdfName) Then
            sb.AppendFormat("/Name /{0}" & (ChrW(10)), Me._icon.ToString)
        Else
            sb.AppendFormat("/Name {0}" & (ChrW(10)), Me._pdfName)
        End If

        If annotationBorder IsNot Nothing Then
            ' The style is cut to the first letter of its enum name. Both dash values are three
            ' times the width, so width 2 gives /D [6 6]. /W follows only for a non-zero width.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
            If annotationBorder.Width > 0 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
            End If
            sb.Append(">>" & (ChrW(10)))
        End If

        If page IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & (ChrW(10)), page.ObjectNumber)
        End If

        If Popup IsNot Nothing Then
            sb.AppendFormat("/Popup {0} 0 R" & (ChrW(10)), Popup.ObjectNumber)
        End If

        If Me.caption <> "" Then
            ' CR LF is collapsed first, then lone LF. The reverse order would turn every CR LF
            ' into two breaks.
            Dim captionWithEol As String = Me.caption.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            captionWithEol = captionWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_caption() As Byte = PdfCore.PdfUtils.EncodeText(captionWithEol)
            ' page.Document is dereferenced here, so page must be set whenever a caption exists.
            ' Generation 0 and objectID must match the header, since PDF string encryption is
            ' keyed per object.
            sb.AppendFormat("/T {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_caption))
        End If

        If Me.contents <> "" Then
            Dim contentsWithEol As String = Me.contents.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            contentsWithEol = contentsWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_contentsWithEol() As Byte = PdfCore.PdfUtils.EncodeText(contentsWithEol)
            sb.AppendFormat("/Contents {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_contentsWithEol))
        End If

        If Me.subject <> "" Then
            Dim b_subject() As Byte = PdfCore.PdfUtils.EncodeText(Me.subject)
            sb.AppendFormat("/Subj {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, b_subject))
        End If

        If Me.id IsNot Nothing AndAlso Me.id <> "" Then
            ' U+FEFF in big-endian encoding becomes bytes FE FF, marking the id as UTF-16BE text.
            ' An id of "A" gives FE FF 00 41.
            Dim idWithUnicodeMarker As String = ChrW(&HFEFF) & Me.id
            Dim idData() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(idWithUnicodeMarker)
            sb.AppendFormat("/NM {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, idData))
        End If

        Dim lmData() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
        ' /M is always written and page.Document is read without a check, so page must be set even
        ' with no optional text.
        sb.AppendFormat("/M {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, lmData))

        If (Me.borderColor IsNot Nothing) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & (ChrW(10)), Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
        End If

        ' /IRT refers to the annotation replied to by its object number, and /RT is only written
        ' alongside it. replyType is written with no slash added, so it must be a complete name.
        ' It must not be Nothing while inReplyTo is set, because its Length is read.
        If inReplyTo IsNot Nothing Then
            sb.AppendFormat("/IRT {0} 0 R" & (ChrW(10)), inReplyTo.ObjectNumber)
            If Me.replyType.Length > 0 Then
                sb.AppendFormat("/RT {0}" & (ChrW(10)), Me.replyType)
            End If
        End If

        ' _pdfState starts as "", but setting PDFState to Nothing makes this Length check throw.
        ' ASCII encoding turns every non-ASCII character into "?".
        If Me._pdfState.Length > 0 Then
            Dim stateData() As Byte = System.Text.Encoding.ASCII.GetBytes(Me._pdfState)
            sb.AppendFormat("/State {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, stateData))
        End If

        ' /StateModel is written on its own whenever it is non-empty. Nothing here requires /State
        ' to be present with it.
        If Me._pdfStateModel.Length > 0 Then
            Dim stateModelData() As Byte = System.Text.Encoding.ASCII.GetBytes(Me._pdfStateModel)
            sb.AppendFormat("/StateModel {0}" & (ChrW(10)), PdfUtils.EncryptString(page.Document.SecurityManager, CInt(objectID), 0, stateModelData))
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

        Dim sb As New StringBuilder

        Dim adjustedRect As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, Page, rotate)

        ' In this path /Name always comes from Icon and PDFName is not consulted. The security
        ' manager comes from doc, so the text entries below do not depend on page.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & (ChrW(10)) & "<<" & (ChrW(10)) & "/Type /Annot" & (ChrW(10)) & _
                "/Subtype /Text" & (ChrW(10)) & _
                "/F {5}" & (ChrW(10)) & _
                "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & (ChrW(10)) & _
                "/Name /{6}" & (ChrW(10)) & "/Open {7}" & (ChrW(10)) & "/CA {8:0.###}" & (ChrW(10)), objectID, adjustedRect.LLX, _
                adjustedRect.LLY, adjustedRect.URX, adjustedRect.URY, CInt(flags), Me._icon.ToString, Me._open.ToString.ToLower, opacity / 100)

        If annotationBorder IsNot Nothing Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
            If annotationBorder.Width > 0 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
            End If
            sb.Append(">>" & (ChrW(10)))
        End If

        If page IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & (ChrW(10)), page.ObjectNumber)
        End If

        If Popup IsNot Nothing Then
            sb.AppendFormat("/Popup {0} 0 R" & (ChrW(10)), Popup.ObjectNumber)
        End If

        If Me.caption <> "" Then
            Dim captionWithEol As String = Me.caption.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            captionWithEol = captionWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_caption() As Byte = PdfCore.PdfUtils.EncodeText(captionWithEol)
            sb.AppendFormat("/T {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_caption))
        End If

        If Me.contents <> "" Then
            Dim contentsWithEol As String = Me.contents.Replace((ChrW(13)) & (ChrW(10)), (ChrW(13)))
            contentsWithEol = contentsWithEol.Replace((ChrW(10)), (ChrW(13)))
            Dim b_contentsWithEol() As Byte = PdfCore.PdfUtils.EncodeText(contentsWithEol)
            sb.AppendFormat("/Contents {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_contentsWithEol))
        End If

        If Me.subject <> "" Then
            Dim b_subject() As Byte = PdfCore.PdfUtils.EncodeText(Me.subject)
            sb.AppendFormat("/Subj {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, b_subject))
        End If

        If Me.id IsNot Nothing AndAlso Me.id <> "" Then
            Dim idWithUnicodeMarker As String = ChrW(&HFEFF) & Me.id
            Dim idData() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(idWithUnicodeMarker)
            sb.AppendFormat("/NM {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, idData))
        End If

        Dim lmData() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
        sb.AppendFormat("/M {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, lmData))

        If (borderColor IsNot Nothing) Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & (ChrW(10)), borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
        End If

        If inReplyTo IsNot Nothing Then
            sb.AppendFormat("/IRT {0} 0 R" & (ChrW(10)), inReplyTo.ObjectNumber)
            If Me.replyType.Length > 0 Then
                sb.AppendFormat("/RT {0}" & (ChrW(10)), replyType)
            End If
        End If

        If Me._pdfState.Length > 0 Then
            Dim stateData() As Byte = System.Text.Encoding.ASCII.GetBytes(Me._pdfState)
            sb.AppendFormat("/State {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, stateData))
        End If

        If Me._pdfStateModel.Length > 0 Then
            Dim stateModelData() As Byte = System.Text.Encoding.ASCII.GetBytes(Me._pdfStateModel)
            sb.AppendFormat("/StateModel {0}" & (ChrW(10)), PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, stateModelData))
        End If

        sb.Append(">>" & (ChrW(10)) & "endobj" & (ChrW(10)))

        ' Position is read on both sides of the write, so pdfStream must support Position.
        Dim offset As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        ' The xref update receives the byte length of the object, not its start. For example, 2000
        ' before and 2310 after passes 310.
        Dim offsetAfterNewObject As Long = pdfStream.Position
        doc.UpdateCrossRefList(objectID, offsetAfterNewObject - offset)
    End Sub

End Class

End Namespace
