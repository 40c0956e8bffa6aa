' Writes a popup annotation whose color comes from a parent annotation, along two save paths.
' savePDFObjectToStream emits the dictionary in the stream-and-offset path, with /Parent set to
' the object number one above its own. SaveObject writes it once per save session, with /Parent
' taken from ParentAnnotation's object number, and records the written length in the
' cross-reference list. ParentAnnotation must be set before either path runs, because both read
' its BorderColor.
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports System.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace PdfPopups
    Friend Class PdfPopupEx
        Inherits PDFAnnotation

        ''' <summary>
        ''' Supplies the /C color on both save paths and the /Parent reference in SaveObject.
        ''' </summary>
        Friend _parentAnnotation As PDFAnnotation

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Caption and contents are stored on the base annotation but are not written by either
        ''' save method here.
        ''' </summary>
        Public Sub New(ByVal caption As String, ByVal contents As String)
            Me.caption = caption
            Me.contents = contents
        End Sub

        Friend Property ParentAnnotation() As PDFAnnotation
            Get
                Return _parentAnnotation
            End Get
            Set(ByVal value As PDFAnnotation)
                _parentAnnotation = value
            End Set
        End Property

        ''' <summary>
        ''' Lets the base class write its objects first, then appends this popup's dictionary to the
        ''' same stream.
        ''' </summary>
        Friend Overrides Sub savePDFObjectToStream(ByVal objectStream As Stream, ByRef xrefOffset As Integer)
            MyBase.savePDFObjectToStream(objectStream, xrefOffset)

            Dim sb As New Text.StringBuilder
            Dim r As PDFRect = GARSALIX.Components.PDF4NET.Util.PDFUtil.MapRectangle(Me.Rectangle, Me.page, Me.rotate)

            ' /F is 8 Or 16, which is 24, the NoZoom and NoRotate flags. /Parent is written as
            ' this object's number plus one.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Popup" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & "/Parent {6} 0 R" & vbLf, Me.objectID, r.LLX, r.LLY, r.URX, r.URY, 8 Or 16, Me.objectID + 1)
            If Not Me.annotationBorder Is Nothing Then
                ' The style letter is the first character of the border style's enum name. The
                ' dash array repeats three times the border width, so width 2 gives /D [6 6].
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
                ' /W is written only for a positive width, and the border dictionary is closed
                ' after it.
                If Me.annotationBorder.Width > 0 Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", Me.annotationBorder.Width)
                End If
                sb.Append(">>" & vbLf)
            End If
            Dim idBytes() As Byte
            If Me.id <> "" AndAlso Not Me.id Is Nothing Then
                idBytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)
                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, CInt(Me.objectID), 0, idBytes))
            End If
            ' The modification date is always written and encrypted with this object's number and
            ' generation 0.
            Dim dateBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(Me.page.Document.SecurityManager, CInt(Me.objectID), 0, dateBytes))
            If Not (Me.page Is Nothing) Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectNumber)
            End If
            ' Colors are written as 0..1 fractions with three decimals; for example, R=255 gives
            ' 1.000.
            If _parentAnnotation.BorderColor IsNot Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" & vbLf, Me._parentAnnotation.BorderColor.R / 255, Me._parentAnnotation.BorderColor.G / 255, Me._parentAnnotation.BorderColor.B / 255)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            WriteStringToStream(objectStream, sb.ToString)
        End Sub

        ''' <summary>
        ''' Returns at once if this popup was already written in the current save session, so a
        ''' popup reached from several places is emitted only once.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New Text.StringBuilder()
            Dim r As PDFRect = GARSALIX.Components.PDF4NET.Util.PDFUtil.MapRectangle(Me.Rectangle, Me.page, Me.rotate)

            ' Here /Parent refers to the parent annotation's own object number, not a computed
            ' neighbor.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Popup" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/F {5}" & vbLf & "/Parent {6} 0 R" & vbLf, Me.objectID, r.LLX, r.LLY, r.URX, r.URY, 8 Or 16, _parentAnnotation.ObjectNumber)
            If Not Me.annotationBorder Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * annotationBorder.Width)
                If Me.annotationBorder.Width > 0 Then
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", Me.annotationBorder.Width)
                End If
                sb.Append(">>" & vbLf)
            End If
            Dim idBytes() As Byte
            If Me.id <> "" AndAlso Not Me.id Is Nothing Then
                idBytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)
                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, idBytes))
            End If
            Dim dateBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, dateBytes))
            If Not (Me.page Is Nothing) Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, Me.page.ObjectNumber)
            End If
            If (Me._parentAnnotation.BorderColor IsNot Nothing) Then
                ' This path writes color fractions with up to four decimals, so R=128 gives 0.502
                ' here.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.####} {1:0.####} {2:0.####}]" & vbLf, Me._parentAnnotation.BorderColor.R / 255, Me._parentAnnotation.BorderColor.G / 255, Me._parentAnnotation.BorderColor.B / 255)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The bytes written between these two stream positions are recorded as this object's
            ' length in the cross-reference list.
            Dim objStart As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim objEnd As Long = pdfStream.Position

            doc.UpdateCrossRefList(Me.objectID, objEnd - objStart)
        End Sub
    End Class
End Namespace
