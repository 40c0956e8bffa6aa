Imports GARSALIX.Components.PDF4NET.Util
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.IO



Namespace GARSALIX.Components.PDF4NET.Annotations

    ''' <summary>
    ''' Represents a PDF Markup Annotation.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFMarkupAnnotation
        Inherits PDFBaseMarkupAnnotation

        ''' <summary>
        ''' The values are read in groups of eight, four x/y corner pairs per rectangle. A null
        ''' array or a length that is not a multiple of 8 makes both write methods throw.
        ''' </summary>
        Private aQuadPoints() As Single
        Private msStyle As MarkupStyle

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFMarkupAnnotation"/> class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFMarkupAnnotation"/> class.
        ''' </summary>
        ''' <param name="caption">The title for the annotation.</param>
        ''' <param name="contents">The text that is displayed for the annotation.</param>
        Public Sub New(ByVal caption As String, ByVal contents As String)
            MyBase.New()
            Me.caption = caption
            Me.contents = contents
        End Sub

        ''' <summary>
        ''' Gets or sets the coordinates of the bounding rectangle on which the annotation is drawn, in normalized coordinates form.
        ''' </summary>
        ''' <value>An array of floating point values that specifies the coordinates for each rectangle. The number of values in the array must be a multiple of eight. The default is null (no rectangle).</value>
        ''' <remarks>Each set of four pairs of floating point values represents the x and y coordinates of the four corners of the bounding rectangle on which the annotation is drawn. This is the annotation bounding rectangle that the QuadPoints property refers to, so it must bound exactly 100 percent of the QuadPoint rectangle.</remarks>
        ''' <example>The following example demonstrates how to specify two <strong>QuadPoints</strong> rectangles for an annotation. The annotation has a bounding rectangle with an origin at (477,628). It also has a width of 289 units and a height of 92 units. Combined, the quadpoint rectangles have an origin at (480,710). They also have a width of 281 units and a height of 61 units.
        ''' <example>
        ''' <para>[Vb.net]</para>
        ''' <code source="..\Vbnet\examples.vbnet.pdf4net_pdfung\PDFMarkupAnnotation_QuadPoints_Example1.vb" region="PDFMarkupAnnotation QuadPoints Example 1" language="VB" />
        ''' </example>
        ''' </example>
        Public Property QuadPoints() As Single()
            Get
                Return aQuadPoints
            End Get
            Set(ByVal value As Single())
                aQuadPoints = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the markup style for the text markup annotation.
        ''' </summary>
        ''' <value>One of the <strong>MarkupStyle</strong> values. The default is <strong>Nothing</strong>.</value>
        Public Property MarkupStyle() As MarkupStyle
            Get
                Return msStyle
            End Get
            Set(ByVal value As MarkupStyle)
                msStyle = value
            End Set
        End Property

        ''' <summary>
        ''' The base annotation is written first. If the QuadPoints check below fails, that output
        ''' has already gone to the stream.
        ''' </summary>
        Friend Overrides Sub savePDFObjectToStream(ByVal pdfStream As Stream, ByRef objCount As Integer)
            MyBase.savePDFObjectToStream(pdfStream, objCount)

            Dim ip As PDFImportedPage = TryCast(page, PDFImportedPage)
            If ip IsNot Nothing Then
                Dim lx As Single = ip.Mediabox.LLX
                Dim ly As Single = ip.Mediabox.LLY
                Dim ux As Single = ip.Mediabox.URX
                Dim uy As Single = ip.Mediabox.URY
            End If

            Dim content As New StringBuilder
            Dim annotRect As PDFRect = PDFUtil.MapRectangle(Rectangle, page, rotate)

            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" + constNewLine + "<<" + constNewLine + "/Type /Annot" + constNewLine + "/Subtype /{6}" + constNewLine + _
            "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + constNewLine + "/F {5}" + constNewLine + _
            "/CA {7:0.###}" + constNewLine, objectID, annotRect.LLX, annotRect.LLY, annotRect.URX, annotRect.URY, CInt(Me.flags), msStyle, Me.opacity / 100)

            ' An empty array passes this check, because 0 Mod 8 = 0, and writes "/QuadPoints []".
            If Me.aQuadPoints IsNot Nothing AndAlso Me.aQuadPoints.Length Mod 8 = 0 Then
                content.Append("/QuadPoints [")
                ' Each corner goes through MapPointToAnnotation with the page, the same mapping
                ' used for /Rect, so both stay in one coordinate space.
                For k As Integer = 0 To Me.aQuadPoints.Length - 1 Step 8
                    'Normalmente vienen deI izquierda-abajo, derecha-abajo, izquierda-arriba, derecha-arriba
                    Dim point1 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k), aQuadPoints(k + 1)), page)
                    Dim point2 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 2), aQuadPoints(k + 3)), page)
                    Dim point3 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 4), aQuadPoints(k + 5)), page)
                    Dim point4 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 6), aQuadPoints(k + 7)), page)
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###} {4:0.###} {5:0.###} {6:0.###} {7:0.###}", point1.X, point1.Y, _
                    point2.X, point2.Y, point3.X, point3.Y, point4.X, point4.Y)
                    ' Groups are separated by LF with none after the last, so 16 values produce
                    ' two lines inside the brackets.
                    If k + 8 < Me.aQuadPoints.Length Then
                        content.Append(vbLf)
                    End If
                Next
                content.Append("]" + constNewLine)
            Else
                Throw New PDFException("QuadPoints property in a markup annotation can not be null and it must be a multiple of 8.")
            End If

            If Me.annotationBorder IsNot Nothing Then
                ' The dash array is three times the border width for both entries and is written
                ' for every border style. A width of 2 writes "/D [6 6]".
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", Me.annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * Me.annotationBorder.Width)
                ' Unlike the link annotation, a width of 0 leaves out /W here, while /D [0 0] is
                ' still written.
                If Me.annotationBorder.Width > 0 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", Me.annotationBorder.Width)
                End If
                content.Append(">>" + constNewLine)
            End If

            If Not Me.page Is Nothing Then
                content.AppendFormat("/P {0} 0 R" + constNewLine, page.objectID)
            End If
            If Not Me.popup Is Nothing Then
                ' The popup must already have its objectID assigned when this reference is
                ' written.
                content.AppendFormat("/Popup {0} 0 R" + constNewLine, popup.objectID)
            End If

            If Me.caption <> "" Then
                Dim strCaption As String = Me.caption.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                ' Caption, contents and subject are encoded through getPDFTextBytes here, unlike
                ' the link annotation's explicit Unicode check.
                Dim byteCaption() As Byte = PdfCore.PdfUtils.EncodeText(strCaption)

                content.AppendFormat("/T {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, Me.objectID, 0, _
                byteCaption))
            End If

            If Not Me.contents = "" Then
                Dim content1 As String = Me.contents.Replace(ChrW(13) & ChrW(10), ChrW(13))
                content1 = content1.Replace(ChrW(10), ChrW(13))
                Dim byteContents() As Byte = PdfCore.PdfUtils.EncodeText(content1)

                content.AppendFormat("/Contents {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, Me.objectID, 0, _
                byteContents))
            End If

            ' The subject is written without the CR/LF normalisation applied to the caption and
            ' contents.
            If Not Me.subject = "" Then
                Dim byteSubj() As Byte = PdfCore.PdfUtils.EncodeText(subject)

                content.AppendFormat("/Subj {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, Me.objectID, 0, _
                byteSubj))
            End If

            If Not Me.id = "" AndAlso Not Me.id Is Nothing Then
                Dim byteId() As Byte = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + id)
                content.AppendFormat("/NM {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, Me.objectID, 0, byteId))
            End If

            'byteM lo ponemos así (de momento), porque el String Date siempre estará en formato ASCII.
            'Así, el método para encriptar no se va a molestar mucho, ya que no va a tener por qué desciframrar "cadenas" con formato extraño.
            Dim byteM() As Byte = Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            content.AppendFormat("/M {0}" + constNewLine, PdfUtils.EncryptString(Me.page.document.SecurityManager, Me.objectID, 0, byteM))

            If Me.borderColor IsNot Nothing Then
                ' Colours here always carry three decimals, so 255 writes 1.000 and 128 writes
                ' 0.502.
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" + constNewLine, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

            content.Append(">>" + constNewLine + "endobj" + constNewLine)
            writeStringToStream(pdfStream, content.ToString)
        End Sub

        ''' <exclude />
        ''' <remarks>Functions to save the object (in xref table) and manage the stream.</remarks>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' The object is written once per save session. Skipping repeats keeps the stream and
            ' the xref table from getting a second copy of this object.
            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim ip As PDFImportedPage = TryCast(page, PDFImportedPage)
            If ip IsNot Nothing Then
                Dim lx As Single = ip.Mediabox.LLX
                Dim ly As Single = ip.Mediabox.LLY
                Dim ux As Single = ip.Mediabox.URX
                Dim uy As Single = ip.Mediabox.URY
            End If

            Dim content As New StringBuilder

            Dim annotRect As PDFRect = PDFUtil.MapRectangle(Rectangle, page, rotate)

            ' This must build the same dictionary as writeAnnotationToStream. Keep the two in
            ' step.
            content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" + constNewLine + "<<" + constNewLine + "/Type /Annot" + constNewLine + "/Subtype /{6}" + constNewLine + _
            "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" + constNewLine + "/F {5}" + constNewLine + _
            "/CA {7:0.###}" + constNewLine, objectID, annotRect.LLX, annotRect.LLY, annotRect.URX, annotRect.URY, CInt(Me.flags), msStyle, Me.opacity / 100)

            If Me.aQuadPoints IsNot Nothing AndAlso Me.aQuadPoints.Length Mod 8 = 0 Then
                content.Append("/QuadPoints [")
                For k As Integer = 0 To Me.aQuadPoints.Length - 1 Step 8
                    'Normalmente vienen deI izquierda-abajo, derecha-abajo, izquierda-arriba, derecha-arriba
                    Dim point1 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k), aQuadPoints(k + 1)), page)
                    Dim point2 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 2), aQuadPoints(k + 3)), page)
                    Dim point3 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 4), aQuadPoints(k + 5)), page)
                    Dim point4 As System.Drawing.PointF = PDFUtil.MapPoint(New System.Drawing.PointF(aQuadPoints(k + 6), aQuadPoints(k + 7)), page)
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.###} {1:0.###} {2:0.###} {3:0.###} {4:0.###} {5:0.###} {6:0.###} {7:0.###}", point1.X, point1.Y, _
                    point2.X, point2.Y, point3.X, point3.Y, point4.X, point4.Y)
                    If k + 8 < Me.aQuadPoints.Length Then
                        content.Append(vbLf)
                    End If
                Next
                content.Append("]" + constNewLine)
            Else
                Throw New PDFException("QuadPoints property in a markup annotation can not be null and it must be a multiple of 8.")
            End If

            If Me.annotationBorder IsNot Nothing Then
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/BS <</Type /Border /S /{0} /D [{1:0.###} {1:0.###}]", Me.annotationBorder.BorderStyle.ToString("g").Substring(0, 1), 3 * Me.annotationBorder.Width)
                If Me.annotationBorder.Width > 0 Then
                    content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.###}", Me.annotationBorder.Width)
                End If
                content.Append(">>" + constNewLine)
            End If

            If Not Me.page Is Nothing Then
                content.AppendFormat("/P {0} 0 R" + constNewLine, page.objectID)
            End If
            If Not Me.popup Is Nothing Then
                content.AppendFormat("/Popup {0} 0 R" + constNewLine, popup.objectID)
            End If

            If Me.caption <> "" Then
                Dim strCaption As String = Me.caption.Replace(ChrW(13) & ChrW(10), ChrW(13))
                strCaption = strCaption.Replace(ChrW(10), ChrW(13))
                Dim byteCaption() As Byte = PdfCore.PdfUtils.EncodeText(strCaption)

                ' In SaveObject, strings use the SecurityManager of the document being saved
                ' rather than the page's document.
                content.AppendFormat("/T {0}" + constNewLine, PdfUtils.EncryptString(doc.SecurityManager, Me.objectID, 0, byteCaption))
            End If

            If Not Me.contents = "" Then
                Dim content1 As String = Me.contents.Replace(ChrW(13) & ChrW(10), ChrW(13))
                content1 = content1.Replace(ChrW(10), ChrW(13))
                Dim byteContents() As Byte = PdfCore.PdfUtils.EncodeText(content1)

                content.AppendFormat("/Contents {0}" + constNewLine, PdfUtils.EncryptString(doc.SecurityManager, Me.objectID, 0, byteContents))
            End If

            If Not Me.subject = "" Then
                Dim byteSubj() As Byte = PdfCore.PdfUtils.EncodeText(subject)

                content.AppendFormat("/Subj {0}" + constNewLine, PdfUtils.EncryptString(doc.SecurityManager, Me.objectID, 0, byteSubj))
            End If

            If Not Me.id = "" AndAlso Not Me.id Is Nothing Then
                Dim byteId() As Byte = Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) + id)
                content.AppendFormat("/NM {0}" + constNewLine, PdfUtils.EncryptString(doc.SecurityManager, Me.objectID, 0, byteId))
            End If

            'byteM lo ponemos así (de momento), porque el String Date siempre estará en formato ASCII.
            'Así, el método para encriptar no se va a molestar mucho, ya que no va a tener por qué desciframrar "cadenas" con formato extraño.
            Dim byteM() As Byte = Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            content.AppendFormat("/M {0}" + constNewLine, PdfUtils.EncryptString(doc.SecurityManager, Me.objectID, 0, byteM))

            If Me.borderColor IsNot Nothing Then
                content.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.000} {1:0.000} {2:0.000}]" + constNewLine, Me.borderColor.R / 255, Me.borderColor.G / 255, Me.borderColor.B / 255)
            End If

            content.Append(">>" + constNewLine + "endobj" + constNewLine)

            ' The bytes between these two Position reads become the object's size in the xref
            ' table, so nothing else may be written in between.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, content)
            Dim [end] As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, [end] - start)

        End Sub


    End Class

End Namespace
