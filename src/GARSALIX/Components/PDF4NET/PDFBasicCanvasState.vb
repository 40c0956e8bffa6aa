Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' The graphics state that the canvas carries from one graphic to the next while its content
    ''' is written, and the members through which pages, forms and graphics reach the canvas.
    ''' </summary>
    Partial Public Class PDFBasicCanvas

        ' Height of the page or form, in PDF points, recorded when writing starts.
        Private m_pageHeight As Single
        ' Counters kept by the writer for the colours written last.
        Private m_strokeColorIndex As Integer
        Private m_fillColorIndex As Integer
        Private m_shadings As New ArrayList

#Region "Current graphics state"

        ''' <summary>
        ''' The page that owns the canvas (same as ContainerPage).
        ''' </summary>
        Friend Property Page() As PDFPage
            Get
                Return ownerPage
            End Get
            Set(ByVal value As PDFPage)
                ownerPage = value
            End Set
        End Property

        ''' <summary>
        ''' The document of the owner page; for the canvas of a form without a page, the form's
        ''' document (Nothing when it has none).
        ''' </summary>
        Friend ReadOnly Property Document() As PDFDocument
            Get
                If ownerPage IsNot Nothing Then Return ownerPage.Document
                If xObjectData IsNot Nothing AndAlso xObjectData.FormXObject IsNot Nothing Then Return xObjectData.FormXObject.Document
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The factor y coordinates are written with: -1 while y grows downwards (the content of
        ''' a page canvas is moved to the top of the page), 1 while it grows upwards.
        ''' </summary>
        Friend ReadOnly Property PageScaleFactor() As Single
            Get
                Return CurrentYAxisDirection
            End Get
        End Property

        ''' <summary>
        ''' Height of the page or form in PDF points; graphics flip y against it.
        ''' </summary>
        Friend Property PageHeight() As Single
            Get
                Return m_pageHeight
            End Get
            Set(ByVal value As Single)
                m_pageHeight = value
            End Set
        End Property

        Friend Property StrokeColorIndex() As Integer
            Get
                Return m_strokeColorIndex
            End Get
            Set(ByVal value As Integer)
                m_strokeColorIndex = value
            End Set
        End Property

        Friend Property FillColorIndex() As Integer
            Get
                Return m_fillColorIndex
            End Get
            Set(ByVal value As Integer)
                m_fillColorIndex = value
            End Set
        End Property

        ''' <summary>
        ''' The fill state last written (same as DefaultBrush).
        ''' </summary>
        Friend Property DrawColor() As PDFBrush
            Get
                Return fillBrush
            End Get
            Set(ByVal value As PDFBrush)
                fillBrush = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the line width of the stroke state, so the next graphic with another width
        ''' writes its own.
        ''' </summary>
        Friend Sub SetLineWidth(ByVal width As Single)
            If strokePen Is Nothing Then
                strokePen = New PDFPen(New PDFColor(CByte(0), CByte(0), CByte(0)), width)
            Else
                strokePen.Width = width
            End If
        End Sub

        ''' <summary>
        ''' The shading objects painted with the sh operator, written with the resources.
        ''' </summary>
        Friend ReadOnly Property Shadings() As ArrayList
            Get
                Return m_shadings
            End Get
        End Property

        ''' <summary>
        ''' Removes every graphic and resource from the canvas.
        ''' </summary>
        Friend Overridable Sub Clear()
            graphics.Clear()
            usedFonts.Clear()
            images.Clear()
            patterns.Clear()
            graphicStates.Clear()
            colorSpaces.Clear()
            m_shadings.Clear()
        End Sub

        Friend Sub SetOverprint(ByVal strokeOverprint As Boolean, ByVal fillOverprint As Boolean)
            SetStrokeOverprint(strokeOverprint, fillOverprint)
        End Sub

#End Region

#Region "Resources"

        ''' <summary>
        ''' The font resources used, by resource name.
        ''' </summary>
        Friend ReadOnly Property Fonts() As Hashtable
            Get
                Return usedFonts
            End Get
        End Property

        ''' <summary>
        ''' The forms the graphics draw, each once.
        ''' </summary>
        Friend Overridable Function FormXObjects() As ArrayList
            Dim result As New ArrayList
            For Each gr As Object In graphics
                Dim form As PDFFormXObject = TryCast(gr, PDFFormXObject)
                If form IsNot Nothing AndAlso result.IndexOf(form.XObject) = -1 Then result.Add(form.XObject)
            Next
            Return result
        End Function

        ' The entries of the resource dictionaries of the content, "/name n 0 R" a line.

        Friend Function GetImageReferences() As String
            Dim sb As New StringBuilder
            For Each image As PDFImageData In images
                sb.AppendFormat(CultureInfo.InvariantCulture, "/Image_{0} {1} 0 R" & vbLf, image.Name, image.ObjectNumber)
            Next
            Return sb.ToString()
        End Function

        Friend Function GetFormReferences() As String
            Dim sb As New StringBuilder
            For Each form As PDFFormXObject In FormXObjects()
                sb.AppendFormat(CultureInfo.InvariantCulture, "/{0} {1} 0 R" & vbLf, form.ResourceName, form.ObjectNumber)
            Next
            Return sb.ToString()
        End Function

        Friend Function GetFontReferences() As String
            Return GetFontDictionaryEntries().ToString()
        End Function

        Friend Function GetPatternReferences() As String
            Return GetPatternDictionaryEntries().ToString()
        End Function

        Friend Function GetGraphicStateReferences() As String
            Return GetGraphicStateDictionaryEntries().ToString()
        End Function

        Friend Function GetColorSpaceReferences() As String
            Return GetColorSpaceDictionaryEntries().ToString()
        End Function

#End Region

#Region "Registration and writing"

        ''' <summary>
        ''' Registers the colour spaces and the graphic state a graphic uses; pattern, images and
        ''' fonts are registered by the caller.
        ''' </summary>
        Friend Sub RegisterGraphic(ByVal graphic As PDFGraphic)
            AddColorSpace(graphic)
            If TypeOf graphic Is GraphicStateObject Then
                AddGraphicsState(CType(graphic, GraphicStateObject))
            End If
        End Sub

        ''' <summary>
        ''' Adds a graphic to the canvas; a page canvas registers it with its page and document.
        ''' </summary>
        Friend Overridable Sub SaveGraphics(ByVal graphic As PDFGraphic)
            AddDictionarySources(graphic)
        End Sub

        ''' <summary>
        ''' Writes the graphics of the canvas as content to the stream.
        ''' </summary>
        Friend Overridable Sub SaveCanvas(ByVal outputStream As Stream, ByRef gen As Integer)
            SaveObject(outputStream, gen)
        End Sub

        ''' <summary>
        ''' Releases the fonts and lists of the canvas; it can not draw or save afterwards.
        ''' </summary>
        Friend Overridable Sub FinalizeCanvas()
            DisposeCanvas()
        End Sub

#End Region

    End Class
End Namespace
