' Writes a line annotation as a PDF annotation dictionary, through savePDFObjectToStream or
' through SaveObject, which also records the object's byte length in the document's
' cross-reference list. The line's endpoints are not stored separately: both paths derive /L from
' the mapped rectangle, running from its upper-left to its lower-right corner. Both paths first
' let the base class write its own output, then emit rectangle, line endings, border, page and
' popup references, encrypted text strings, timestamp and colors in a fixed order. Text strings go
' through EncodeText and the object's encryption, and colors are scaled from 0–255 channels to
' 0–1.
#Region "Imports"
Imports GARSALIX.Components.PDF4NET.Util
Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFObjects
Imports GARSALIX.Components.PDF4NET.Graphics
#End Region

Namespace GARSALIX.Components.PDF4NET.Annotations
	'''-----------------------------------------------------------------------------
	''' <summary>
    ''' Represents a PDFLineAnnotation
	''' </summary>
	''' <remarks>
	''' </remarks>
	'''-----------------------------------------------------------------------------
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFLineAnnotation

		Inherits PDFBaseMarkupAnnotation

#Region "Private fields"

		''' <summary>
		''' Written as /IC when set; Nothing omits it.
		''' </summary>
		Private m_interiorColor As PDFColor
		''' <summary>
		''' Both endings default to None; the enum value's name becomes the /LE name, so the
		''' defaults give /LE [/None /None].
		''' </summary>
		Private m_beginLineStyle As LineEndingStyle = LineEndingStyle.None
		Private m_endLineStyle As LineEndingStyle = LineEndingStyle.None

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
		End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Creates new instance of the <see cref="PDFLineAnnotation" /> class with the specified values
        ''' </summary>
        ''' <param name="caption"></param>
        ''' <param name="contents"></param>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Sub New(ByVal caption As String, ByVal contents As String)
            Me.Caption = caption
            Me.Contents = contents
        End Sub

#End Region

#Region "Public properties"

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets value specifying starting line ending style
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Property BeginLineStyle() As LineEndingStyle
            Get
                Return Me.m_beginLineStyle
            End Get
            Set(ByVal Value As LineEndingStyle)
                Me.m_beginLineStyle = Value
            End Set
        End Property

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets value specifying ending line ending style
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        '''-----------------------------------------------------------------------------
        Public Property EndLineStyle() As LineEndingStyle
            Get
                Return Me.m_endLineStyle
            End Get
            Set(ByVal Value As LineEndingStyle)
                Me.m_endLineStyle = Value
            End Set
        End Property

        Public Property InteriorColor() As PDFColor
            'PDF-927
            Get
                Return Me.m_interiorColor
            End Get
            Set(ByVal Value As PDFColor)
                Me.m_interiorColor = Value
            End Set
        End Property

#End Region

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

            ' The base class writes to the stream first, so its output precedes this dictionary.
            MyBase.savePDFObjectToStream(stream, annotationObjectsCount)

            Dim sb As New StringBuilder()

            ' The mapped rectangle feeds both /Rect and the /L endpoints below.
            Dim rc As PDFRect = PDFUtil.MapRectangle(Me.Rectangle, Me.Page, Me.rotate)

            ' /L runs from LLX,URY to URX,LLY, so a mapped rectangle of 10 20 110 70 gives /L [10
            ' 70 110 20], a line falling from left to right; opacity 50 gives /CA 0.5.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Line" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & "/L [{6:0.###} {7:0.###} {8:0.###} {9:0.###}]" & vbLf & "/LE [/{10} /{11}]" & vbLf & "/CA {12:0.###}" & vbLf, Me.objectID, rc.LLX, rc.LLY, rc.URX, rc.URY, CType(Me.flags, Integer), rc.LLX, rc.URY, rc.URX, rc.LLY, Me.m_beginLineStyle, Me.m_endLineStyle, Me.Opacity / 100)

            If Not annotationBorder Is Nothing Then
                ' The dash array is always written, with dash and gap both three times the border
                ' width, whatever the style; width 2 gives /D [6 6], and the /S name is the style
                ' name's first letter.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
                ' A zero or negative width omits /W.
                If (annotationBorder.Width > 0) Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
                End If
                sb.Append(">>" & vbLf)
            End If

            'write page reference (if specified ...).
            If Not Me.page Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectID)
            End If

            'write reference to popup annotation
            'PDF-928
            If Not Me.Popup Is Nothing Then
                ' Indirect reference to the popup annotation's object with generation 0.
                sb.AppendFormat("/Popup {0} 0 R" & vbLf, Me.Popup.ObjectID)
            End If
            'PDF-928

            Dim tempstr As String
            Dim byteContents As Byte()
            'set caption
            If Not Me.caption = "" Then
                ' CRLF is collapsed before lone LFs are replaced, so each line break becomes one
                ' CR instead of two.
                tempstr = Me.caption.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                ' Encoding is left entirely to EncodeText, for caption, contents and subject
                ' alike.
                byteContents = PdfCore.PdfUtils.EncodeText(tempstr)

                ' Encrypted with this object's number and generation 0; the security manager is
                ' reached through page.Document, so page must be set here.
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation contents
            If Not Me.contents = "" Then
                tempstr = Me.contents.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                byteContents = PdfCore.PdfUtils.EncodeText(tempstr)

                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation subject
            Dim byteNM As Byte()
            If Not Me.subject = "" Then
                byteNM = PdfCore.PdfUtils.EncodeText(Me.subject)

                sb.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteNM))
            End If

            ' In VB a Nothing string equals "", so the first test already rules out Nothing; the
            ' name is always UTF-16 big-endian behind a FEFF mark.
            If Not Me.id = "" AndAlso Not (Me.id Is Nothing) Then
                byteNM = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)

                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteNM))
            End If

            Dim byteM As Byte()
            byteM = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            ' /M is written on every save, from lastModified in PDF date form.
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, objectID, 0, byteM))

            'PDF-927
            If Not Me.m_interiorColor Is Nothing Then
                ' Channels are divided by 255 and printed with three decimals: 0, 128, 255 gives
                ' /IC [0.000 0.502 1.000].
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.m_interiorColor.R / 255, Me.m_interiorColor.G / 255, Me.m_interiorColor.B / 255)
            End If

            If Not Me.borderColor Is Nothing Then
                ' The border color is written as /C; without one no /C entry appears.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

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
            ' writes nothing; otherwise the base output comes first.
            MyBase.SaveObject(doc, pdfStream)


            Dim sb As New StringBuilder()

            Dim rc As PDFRect = PDFUtil.MapRectangle(Me.Rectangle, Me.Page, Me.rotate)

            ' Same dictionary text as savePDFObjectToStream; in this path the strings are
            ' encrypted through doc.SecurityManager.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Line" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & "/L [{6:0.###} {7:0.###} {8:0.###} {9:0.###}]" & vbLf & "/LE [/{10} /{11}]" & vbLf & "/CA {12:0.###}" & vbLf, Me.objectID, rc.LLX, rc.LLY, rc.URX, rc.URY, CType(Me.flags, Integer), rc.LLX, rc.URY, rc.URX, rc.LLY, Me.m_beginLineStyle, Me.m_endLineStyle, Me.Opacity / 100)

            If Not annotationBorder Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
                If (annotationBorder.Width > 0) Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", annotationBorder.Width)
                End If
                sb.Append(">>" & vbLf)
            End If

            'write page reference (if specified ...).
            If Not Me.page Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectID)
            End If
            'PDF-928
            If Not Me.Popup Is Nothing Then
                sb.AppendFormat("/Popup {0} 0 R" & vbLf, Me.Popup.ObjectID)
            End If
            'PDF-928

            Dim tempstr As String
            Dim byteContents As Byte()
            'set caption
            If Not Me.caption = "" Then
                tempstr = Me.caption.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                byteContents = PdfCore.PdfUtils.EncodeText(tempstr)

                ' Encrypted with the security manager of the document being saved, with this
                ' object's number and generation 0.
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation contents
            If Not Me.contents = "" Then
                tempstr = Me.contents.Replace(vbCrLf, vbCr)
                tempstr = tempstr.Replace(vbLf, vbCr)
                byteContents = PdfCore.PdfUtils.EncodeText(tempstr)

                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteContents))
            End If

            'annotation subject
            Dim byteNM As Byte()
            If Not Me.subject = "" Then
                byteNM = PdfCore.PdfUtils.EncodeText(Me.subject)

                sb.AppendFormat("/Subj {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteNM))
            End If

            If Not Me.id = "" AndAlso Not (Me.id Is Nothing) Then
                byteNM = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)

                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteNM))
            End If

            Dim byteM As Byte()
            byteM = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, objectID, 0, byteM))

            'PDF-927
            If Not Me.m_interiorColor Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/IC [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.m_interiorColor.R / 255, Me.m_interiorColor.G / 255, Me.m_interiorColor.B / 255)
            End If

            If Not Me.borderColor Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            'write to stream
            Dim sPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim ePos As Long = pdfStream.Position
            ' The difference between the positions around the write is this object's byte count;
            ' e.g. 4096 and 4400 record 304 bytes against objectID.
            doc.UpdateCrossRefList(objectID, ePos - sPos)
        End Sub

#End Region

    End Class

End Namespace
