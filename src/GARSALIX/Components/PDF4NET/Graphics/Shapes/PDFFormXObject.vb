Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' A form XObject (ISO 32000-1, 8.10): content drawn once on its own canvas and placed on
    ''' pages as often as needed. A placement made with New(form) shares the content of the form
    ''' and carries its own position, size, orientation and mirroring.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFFormXObject
        Inherits PDFRectangularObject

        Private m_content As PDFFormXObject
        Protected m_canvas As FormXObjectCanvas
        Private m_name As String = "Fm_" & PDFObject._NewCodeID()
        Private m_scaleWidth As Single = -1
        Private m_scaleHeight As Single = -1
        Private m_orientation As Single
        Private m_mirroring As ContentMirroring = PDFFile.ContentMirroring.NoMirroring
        Private m_document As PDFDocument
        Private m_importedContent As PDFImportedContent
        Private m_properties As PDFFormXObjectProperties
        Private m_fontCollection As New PDFFormFontCollection

        ''' <summary>
        ''' An empty form; draw on its Canvas.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Pen = Nothing
            Me.Brush = Nothing
            m_content = Me
            m_canvas = New FormXObjectCanvas(Me)
            m_properties = New PDFFormXObjectProperties
        End Sub

        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.New()
            Me.Width = width
            Me.Height = height
        End Sub

        ''' <summary>
        ''' A placement of the form: it draws the same content.
        ''' </summary>
        Public Sub New(ByVal form As PDFFormXObject)
            Me.New()
            m_canvas = Nothing
            m_content = form.XObject
            Me.Left = form.Left
            Me.Top = form.Top
            Me.Width = form.Width
            Me.Height = form.Height
            m_scaleWidth = form.m_scaleWidth
            m_scaleHeight = form.m_scaleHeight
            m_orientation = form.m_orientation
            m_mirroring = form.m_mirroring
        End Sub

        ''' <summary>
        ''' A form that draws content imported from another document.
        ''' </summary>
        Friend Sub New(ByVal importedContent As PDFImportedContent)
            Me.New()
            m_importedContent = importedContent
            If importedContent IsNot Nothing Then
                Me.Width = importedContent.Width
                Me.Height = importedContent.Height
                m_canvas.Add(New PDFImportedContentLayer(importedContent))
            End If
        End Sub

#Region "Properties"

        ''' <summary>
        ''' The canvas the content of the form is drawn on.
        ''' </summary>
        Public Shadows ReadOnly Property Canvas() As FormXObjectCanvas
            Get
                Return m_content.m_canvas
            End Get
        End Property

        ''' <summary>
        ''' The form whose content this object draws: the form itself, or the form a placement
        ''' was made from.
        ''' </summary>
        Friend ReadOnly Property XObject() As PDFFormXObject
            Get
                Return m_content
            End Get
        End Property

        Friend ReadOnly Property FormXObjectDictionary() As PDFFormXObject
            Get
                Return m_content
            End Get
        End Property

        ''' <summary>
        ''' The name the form has in the /XObject resources.
        ''' </summary>
        Friend ReadOnly Property ResourceName() As String
            Get
                Return m_content.m_name
            End Get
        End Property

        Friend ReadOnly Property Name() As String
            Get
                Return m_content.m_name
            End Get
        End Property

        Friend ReadOnly Property ObjectIndex() As Long
            Get
                Return m_content.ObjectNumber
            End Get
        End Property

        Friend ReadOnly Property ObjectBase() As Long
            Get
                Return m_content.ObjectNumber
            End Get
        End Property

        Friend Property Document() As PDFDocument
            Get
                Return m_document
            End Get
            Set(ByVal value As PDFDocument)
                m_document = value
            End Set
        End Property

        ''' <summary>
        ''' The imported content the form draws, or Nothing.
        ''' </summary>
        Friend ReadOnly Property ImportedContent() As PDFImportedContent
            Get
                Return m_content.m_importedContent
            End Get
        End Property

        ''' <summary>
        ''' Width the form is drawn with; the form is scaled from Width to it.
        ''' </summary>
        Public Property ScaleWidth() As Single
            Get
                Return If(m_scaleWidth < 0, Me.Width, m_scaleWidth)
            End Get
            Set(ByVal value As Single)
                m_scaleWidth = value
            End Set
        End Property

        Public Property ScaleHeight() As Single
            Get
                Return If(m_scaleHeight < 0, Me.Height, m_scaleHeight)
            End Get
            Set(ByVal value As Single)
                m_scaleHeight = value
            End Set
        End Property

        Friend Property DisplayWidth() As Single
            Get
                Return Me.ScaleWidth
            End Get
            Set(ByVal value As Single)
                m_scaleWidth = value
            End Set
        End Property

        Friend Property DisplayHeight() As Single
            Get
                Return Me.ScaleHeight
            End Get
            Set(ByVal value As Single)
                m_scaleHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Angle the form is turned by about its top-left corner, degrees counterclockwise.
        ''' </summary>
        Public Property Orientation() As Single
            Get
                Return m_orientation
            End Get
            Set(ByVal value As Single)
                m_orientation = value
            End Set
        End Property

        Public Property ContentMirroring() As ContentMirroring
            Get
                Return m_mirroring
            End Get
            Set(ByVal value As ContentMirroring)
                m_mirroring = value
            End Set
        End Property

        Friend ReadOnly Property ContentProperties() As PDFFormXObjectProperties
            Get
                Return m_content.m_properties
            End Get
        End Property

        ''' <summary>
        ''' The fonts the form's texts use.
        ''' </summary>
        Friend ReadOnly Property FontCollection() As PDFFormFontCollection
            Get
                Return m_content.m_fontCollection
            End Get
        End Property

#End Region

#Region "Drawing"

        ''' <summary>
        ''' The content canvas takes the page of the canvas the form is placed on.
        ''' </summary>
        Friend Overrides Sub attachCanvas(ByVal canvas As PDFBasicCanvas)
            MyBase.attachCanvas(canvas)
            If canvas IsNot Nothing AndAlso Me.Canvas IsNot Nothing AndAlso Me.Canvas.ContainerPage Is Nothing Then
                Me.Canvas.ContainerPage = canvas.ContainerPage
            End If
        End Sub

        ''' <summary>
        ''' Writes "q cm /name Do Q": the form's lower left corner at (Left, Top + ScaleHeight),
        ''' turned by Orientation, scaled from Width x Height to ScaleWidth x ScaleHeight and
        ''' mirrored as ContentMirroring says.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            Dim w As Single = Math.Abs(Me.XObject.Width)
            Dim h As Single = Math.Abs(Me.XObject.Height)
            Dim lu As PDFLogicalUnitBase = ownerCanvas.LogicalUnit
            Dim sx As Single = If(w = 0, 1.0F, lu.ToPDFUnitX(Me.ScaleWidth) / lu.ToPDFUnitX(w))
            Dim sy As Single = If(h = 0, 1.0F, lu.ToPDFUnitY(Me.ScaleHeight) / lu.ToPDFUnitY(h))
            Dim angle As Double = m_orientation * Math.PI / 180.0
            Dim cosA As Single = CSng(Math.Cos(angle))
            Dim sinA As Single = CSng(Math.Sin(angle))
            Dim x As Single = ownerCanvas.CurrentXAxisDirection * lu.ToPDFUnitX(Me.Left)
            Dim y As Single = ownerCanvas.CurrentYAxisDirection * lu.ToPDFUnitY(Me.Top)
            Dim sb As New StringBuilder(128)
            sb.Append("q" & vbLf)
            ' Turn about the top-left corner, then move down to the bottom of the form.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} cm" & vbLf, cosA, sinA, -sinA, cosA, x, y)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} 0 0 {1:0.####} 0 {2:0.####} cm" & vbLf, sx, sy, -lu.ToPDFUnitY(Me.ScaleHeight))
            If m_mirroring = PDFFile.ContentMirroring.YAxisMirroring Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "-1 0 0 1 {0:0.####} 0 cm" & vbLf, lu.ToPDFUnitX(w))
            End If
            If m_mirroring = PDFFile.ContentMirroring.XAxisMirroring Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "1 0 0 -1 0 {0:0.####} cm" & vbLf, lu.ToPDFUnitY(h))
            End If
            sb.AppendFormat("/{0} Do" & vbLf & "Q" & vbLf, Me.ResourceName)
            writeStringToStream(stream, sb.ToString())
            ' The state saved by q is back: the canvas writes the next pen and brush again.
            ownerCanvas.StrokeColorspaceName = ""
            ownerCanvas.FillColorspaceName = ""
        End Sub

#End Region

#Region "Saving"

        ''' <summary>
        ''' Numbers the form and, for the form itself, the fonts, images, patterns, graphic
        ''' states and colour spaces its content uses.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            If m_content IsNot Me Then
                m_content.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                Return
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            For Each resource As PDFObject In m_canvas.ResourceObjects()
                resource.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
            For i As Integer = 0 To m_properties.PropertyResources.Items.Count - 1
                m_properties.PropertyResources.Items(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If m_content IsNot Me Then
                m_content.AssignObjectToFirstPage(firstPageID)
                Return
            End If
            For Each resource As PDFObject In m_canvas.ResourceObjects()
                resource.AssignObjectToFirstPage(firstPageID)
            Next
        End Sub

        ''' <summary>
        ''' Writes the form stream with its /BBox, /Resources and content, then its resources.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If m_content IsNot Me Then
                m_content.SaveObject(doc, pdfStream)
                Return
            End If
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)

            Dim content As New MemoryStream
            If m_properties.MarkedContent.Enabled AndAlso m_properties.PropertyResources.Items.Count > 0 Then
                writeStringToStream(content, "/OC /" & m_properties.PropertyResources.Items(0).Name & " BDC" & vbLf)
            End If
            Dim objectNumber As Integer = 0
            m_canvas.SaveObject(content, objectNumber)
            If m_properties.MarkedContent.Enabled AndAlso m_properties.PropertyResources.Items.Count > 0 Then
                writeStringToStream(content, vbLf & "EMC")
            End If
            Dim data As Byte() = content.ToArray()
            Dim filter As String = ""
            If doc.UseCompression AndAlso data.Length > 0 Then
                data = PDFDocument.Compress(data)
                filter = "/Filter /FlateDecode" & vbLf
            End If
            If doc.SecurityManager IsNot Nothing Then data = doc.SecurityManager.encryptData(data, CInt(objectID), 0)

            Dim lu As PDFLogicalUnitBase = If(m_canvas.LogicalUnit, New PDFPointLogicalUnit)
            Dim sb As New StringBuilder(256)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /XObject" & vbLf & "/Subtype /Form" & vbLf & "/BBox [0 0 {1:0.####} {2:0.####}]" & vbLf, _
                            objectID, lu.ToPDFUnitX(Math.Abs(Me.Width)), lu.ToPDFUnitY(Math.Abs(Me.Height)))
            sb.Append("/Resources <<" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf)
            sb.Append(m_canvas.GetResourceEntries())
            If m_properties.PropertyResources.Items.Count > 0 Then
                sb.Append("/Properties <<")
                For i As Integer = 0 To m_properties.PropertyResources.Items.Count - 1
                    Dim item As PDFResourceItem = m_properties.PropertyResources.Items(i)
                    sb.AppendFormat(CultureInfo.InvariantCulture, " /{0} {1} 0 R", item.Name, item.ObjectNumber)
                Next
                sb.Append(" >>" & vbLf)
            End If
            sb.Append(">>" & vbLf)
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Length {0}" & vbLf & "{1}>>" & vbLf & "stream" & vbLf, data.Length, filter)

            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            pdfStream.Write(data, 0, data.Length)
            WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)

            For Each resource As PDFObject In m_canvas.ResourceObjects()
                resource.SaveObject(doc, pdfStream)
            Next
            For i As Integer = 0 To m_properties.PropertyResources.Items.Count - 1
                m_properties.PropertyResources.Items(i).SaveObject(doc, pdfStream)
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The optional content the form's content is marked as.
    ''' </summary>
    Friend Class PDFFormXObjectProperties

        Private m_markedContent As New PDFMarkedContent
        Private m_resources As New PDFResourceContainer

        Friend Property MarkedContent() As PDFMarkedContent
            Get
                Return m_markedContent
            End Get
            Set(ByVal value As PDFMarkedContent)
                m_markedContent = value
            End Set
        End Property

        Friend Property PropertyResources() As PDFResourceContainer
            Get
                Return m_resources
            End Get
            Set(ByVal value As PDFResourceContainer)
                m_resources = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The fonts used by the texts of a form.
    ''' </summary>
    Friend Class PDFFormFontCollection
        Inherits CollectionBase

        Friend Sub AddFont(ByVal font As PDFFont)
            If Not List.Contains(font) Then List.Add(font)
        End Sub

        Default Friend ReadOnly Property Item(ByVal index As Integer) As PDFFont
            Get
                Return CType(List(index), PDFFont)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The canvas a form XObject is drawn on.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class FormXObjectCanvas
        Inherits PDFBasicCanvas

        Friend Sub New(ByVal form As PDFFormXObject)
            MyBase.New(New FormXObjectData(form))
        End Sub

        ''' <summary>
        ''' The canvas itself, for the callers that reach the drawing canvas through it.
        ''' </summary>
        Friend ReadOnly Property PDFCanvas() As PDFBasicCanvas
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Draws the graphic on the form.
        ''' </summary>
        Public Sub Add(ByVal graphic As PDFGraphic)
            AddDictionarySources(graphic)
        End Sub

        ''' <summary>
        ''' Makes the canvas draw for the document before a metafile or other content is played
        ''' on it: the form's graphics are drawn again from the start.
        ''' </summary>
        Friend Sub Prepare(ByVal doc As PDFDocument)
            Me.FormData.FormXObject.Document = doc
            Clear()
        End Sub

        Friend ReadOnly Property FontTable() As Hashtable
            Get
                Return usedFonts
            End Get
        End Property

        Friend ReadOnly Property FormContentList() As ArrayList
            Get
                Return graphics
            End Get
        End Property

        Friend ReadOnly Property PatternList() As ArrayList
            Get
                Return patterns
            End Get
        End Property

        Friend ReadOnly Property GraphicStateList() As ArrayList
            Get
                Return graphicStates
            End Get
        End Property

        ''' <summary>
        ''' A font is used through its resource; equal fonts share one by name.
        ''' </summary>
        Protected Friend Overrides Sub CacheFont(ByVal cachedFont As PDFFont)
            If Me.FormData IsNot Nothing Then Me.FormData.FormXObject.FontCollection.AddFont(cachedFont)
            Dim name As String = cachedFont.pdfFont.Name
            Dim used As PDFFontResource = TryCast(usedFonts(name), PDFFontResource)
            If used Is Nothing Then
                usedFonts(name) = cachedFont.pdfFont
            ElseIf used IsNot cachedFont.pdfFont Then
                cachedFont.SetCacheFont(used)
            End If
        End Sub

        ''' <summary>
        ''' The objects the form's content refers to, which are written with the form.
        ''' </summary>
        Friend Function ResourceObjects() As ArrayList
            Dim result As New ArrayList
            For Each entry As DictionaryEntry In usedFonts
                If TypeOf entry.Value Is PDFObject Then result.Add(entry.Value)
            Next
            For Each image As Object In images
                If TypeOf image Is PDFObject Then result.Add(image)
            Next
            For Each brush As PDFCustomBrush In patterns
                result.Add(brush.Pattern)
            Next
            For Each gs As Object In graphicStates
                result.Add(gs)
            Next
            For Each cs As Object In colorSpaces
                result.Add(cs)
            Next
            result.AddRange(FormXObjects())
            Return result
        End Function

        ''' <summary>
        ''' The /Font, /XObject, /Pattern, /ExtGState and /ColorSpace entries of the form's
        ''' resource dictionary.
        ''' </summary>
        Friend Function GetResourceEntries() As String
            Return Entries("/Font", GetFontReferences()) & Entries("/XObject", GetImageReferences() & GetFormReferences()) & _
                Entries("/Pattern", GetPatternReferences()) & Entries("/ExtGState", GetGraphicStateReferences()) & _
                Entries("/ColorSpace", GetColorSpaceReferences())
        End Function

        Private Shared Function Entries(ByVal key As String, ByVal references As String) As String
            If references.Length = 0 Then Return ""
            Return key & " <<" & vbLf & references & ">>" & vbLf
        End Function

    End Class

End Namespace
