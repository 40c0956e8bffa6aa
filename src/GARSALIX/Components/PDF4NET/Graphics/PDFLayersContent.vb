Imports System.IO
Imports System.Text
Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET.Graphics

    ''' <summary>
    ''' What the page reads off the layers of its canvas when it is saved. Every member covers
    ''' each layer and, depth first, the layers nested on its canvas.
    ''' </summary>
    Partial Public NotInheritable Class PDFLayers

        ''' <summary>
        ''' The layers of this collection and, after each, the layers nested in it.
        ''' </summary>
        Private Function AllLayers() As ArrayList
            Dim result As New ArrayList
            For i As Integer = 0 To Me.Count - 1
                result.Add(Me.Item(i))
                result.AddRange(Me.Item(i).Canvas.Layers.AllLayers())
            Next
            Return result
        End Function

#Region "Resource counts and references"

        ''' <summary>
        ''' The sum of count over the canvases of the layers.
        ''' </summary>
        Private Function Total(ByVal count As Func(Of PDFCanvas, Integer)) As Integer
            Dim n As Integer = 0
            For Each layer As PDFLayer In AllLayers()
                n += count(layer.Canvas)
            Next
            Return n
        End Function

        Friend ReadOnly Property FontsCount() As Integer
            Get
                Return Total(Function(canvas) canvas.Fonts.Count)
            End Get
        End Property

        Friend ReadOnly Property ImagesCount() As Integer
            Get
                Return Total(Function(canvas) canvas.ImagesCount)
            End Get
        End Property

        Friend ReadOnly Property FormsCount() As Integer
            Get
                Return Total(Function(canvas) canvas.FormsCount)
            End Get
        End Property

        Friend ReadOnly Property PatternsCount() As Integer
            Get
                Return Total(Function(canvas) canvas.Patterns.Count)
            End Get
        End Property

        Friend ReadOnly Property GraphicStatesCount() As Integer
            Get
                Return Total(Function(canvas) canvas.GraphicStates.Count)
            End Get
        End Property

        ''' <summary>
        ''' The layers' optional content groups, which the /Properties resources name.
        ''' </summary>
        Friend ReadOnly Property PropertiesCount() As Integer
            Get
                Return AllLayers().Count
            End Get
        End Property

        Friend ReadOnly Property FormContentsCount() As Integer
            Get
                Return Total(Function(canvas) canvas.FormContents.Count)
            End Get
        End Property

        ''' <summary>
        ''' The entries category gives for each layer's canvas that neither the canvas of the page
        ''' nor an earlier layer has: a resource drawn on both is named once.
        ''' </summary>
        Private Function References(ByVal category As Func(Of PDFCanvas, String)) As String
            Dim named As New List(Of String)(category(m_page.Canvas).Split(ChrW(10)))
            Dim sb As New StringBuilder
            For Each layer As PDFLayer In AllLayers()
                For Each entry As String In category(layer.Canvas).Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                    If Not named.Contains(entry) Then
                        named.Add(entry)
                        sb.Append(entry).Append(vbLf)
                    End If
                Next
            Next
            Return sb.ToString()
        End Function

        Friend Function GetImageReferences() As String
            Return References(Function(canvas) canvas.GetImageReferences())
        End Function

        Friend Function GetFormReferences() As String
            Return References(Function(canvas) canvas.GetFormReferences())
        End Function

        Friend Function GetFontReferences() As String
            Return References(Function(canvas) canvas.GetFontReferences())
        End Function

        Friend Function GetPatternReferences() As String
            Return References(Function(canvas) canvas.GetPatternReferences())
        End Function

        Friend Function GetGraphicStateReferences() As String
            Return References(Function(canvas) canvas.GetGraphicStateReferences())
        End Function

        Friend Function GetColorSpaceReferences() As String
            Return References(Function(canvas) canvas.GetColorSpaceReferences())
        End Function

        ''' <summary>
        ''' "/name n 0 R" for each layer's optional content group.
        ''' </summary>
        Friend Function GetPropertiesReferences() As String
            Dim sb As New StringBuilder
            For Each layer As PDFLayer In AllLayers()
                sb.AppendFormat(CultureInfo.InvariantCulture, "/{0} {1} 0 R" & vbLf, layer.ContentGroup.ResourceName, layer.ContentGroup.ObjectNumber)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The entries under key ("/Font", "/XObject", ...) of the resources of the imported
        ''' content drawn on the layers and the layers nested in them, for
        ''' PDFCanvas.BuildPageResourcesStr; the layers' own resources are Get*References.
        ''' </summary>
        Private Function ImportedEntries(ByVal key As String) As String
            Dim sb As New StringBuilder
            For i As Integer = 0 To Me.Count - 1
                Dim resources As String = Me.Item(i).Canvas.BuildPageResourcesStr()
                Dim start As Integer = resources.IndexOf(key & " <<") + key.Length + 3
                sb.Append(resources, start, resources.IndexOf(">>", start) - start)
            Next
            Return sb.ToString()
        End Function

        Friend Function strXObject() As String
            Return ImportedEntries("/XObject")
        End Function

        Friend Function strFont() As String
            Return ImportedEntries("/Font")
        End Function

        Friend Function strExtGState() As String
            Return ImportedEntries("/ExtGState")
        End Function

        Friend Function strColorSpace() As String
            Return ImportedEntries("/ColorSpace")
        End Function

        Friend Function strPattern() As String
            Return ImportedEntries("/Pattern")
        End Function

        Friend Function strShading() As String
            Return ImportedEntries("/Shading")
        End Function

        Friend Function strProperties() As String
            Return ImportedEntries("/Properties")
        End Function

#End Region

#Region "Content streams"

        ''' <summary>
        ''' Builds each layer's content (marked as its optional content) and the streams that
        ''' close the marked content of layers with nested layers.
        ''' </summary>
        Friend Sub CreateContentStreams()
            For Each layer As PDFLayer In AllLayers()
                layer.Canvas.CreateContentStreams()
            Next
        End Sub

        Friend Sub SaveContentStreams(ByVal doc As PDFDocument, ByVal stream As Stream)
            For Each layer As PDFLayer In AllLayers()
                layer.Canvas.SaveContentStreams(doc, stream)
            Next
        End Sub

        Friend Function GetContentStreamReferences() As String
            Dim sb As New StringBuilder
            For Each layer As PDFLayer In AllLayers()
                sb.Append(layer.Canvas.GetContentStreamReferences())
            Next
            Return sb.ToString()
        End Function

        Friend Sub AssignIDToContentStreams(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            For Each layer As PDFLayer In AllLayers()
                layer.Canvas.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
            Next
        End Sub

        Friend Sub AssignContentStreamsToFirstPage(ByVal firstPageID As Integer)
            For Each layer As PDFLayer In AllLayers()
                layer.Canvas.AssignContentStreamsToFirstPage(firstPageID)
            Next
        End Sub

        ''' <summary>
        ''' The references of the content the layers wrote in the stream-order save.
        ''' </summary>
        Friend Function GetContentReferences() As String
            Dim sb As New StringBuilder
            For Each layer As PDFLayer In AllLayers()
                sb.Append(layer.Canvas.GetContentReferences())
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Releases the layers' canvases.
        ''' </summary>
        Friend Sub FinalizeObject()
            For i As Integer = 0 To Me.Count - 1
                Me.Item(i).Canvas.FinalizeCanvas()
            Next
        End Sub

#End Region

    End Class

    Partial Public Class PDFLayer

        ''' <summary>
        ''' Numbers the resources of the layer (and nested layers) and its content group.
        ''' </summary>
        Friend Sub AssignIDToResources(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal saveMode As PDFSaveMode)
            Me.AssignObjectID(saveSessionID, pdfObjectID, assignMode, saveMode)
        End Sub

        Friend Sub AssignIDToImportedResources(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal saveMode As PDFSaveMode)
            Me.AssignImportedContentResourceManager(saveSessionID, pdfObjectID, assignMode, saveMode)
        End Sub

        Friend Sub SaveResources(ByVal doc As PDFDocument, ByVal stream As Stream, ByVal saveMode As PDFSaveMode)
            Me.SaveObject(doc, stream, saveMode)
        End Sub

        Friend Sub SaveImportedResources(ByVal doc As PDFDocument, ByVal stream As Stream, ByVal saveMode As PDFSaveMode)
            Me.SaveObjectAndResources(doc, stream, saveMode)
        End Sub

    End Class

End Namespace

Namespace pdf4net_symbol00005
    ''' <summary>
    ''' The optional content group (ISO 32000-1, 8.11.2) of a layer: its name and whether it is
    ''' shown when the document opens.
    ''' </summary>
    Friend Class pdf4net_symbol000021
        Inherits GARSALIX.Components.PDF4NET.PDFObject

        Private m_layer As GARSALIX.Components.PDF4NET.Graphics.PDFLayer
        Private m_name As String = ""
        Private m_visible As Boolean = True
        Private m_resourceName As String = "OC_" & GARSALIX.Components.PDF4NET.PDFObject._NewCodeID()

        Friend Sub New(ByVal layer As GARSALIX.Components.PDF4NET.Graphics.PDFLayer)
            m_layer = layer
        End Sub

        Friend Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = If(value Is Nothing, "", value)
            End Set
        End Property

        Friend Property Visible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        ''' <summary>
        ''' The key of the group in the /Properties resources; content is marked "/OC /key BDC".
        ''' </summary>
        Friend ReadOnly Property ResourceName() As String
            Get
                Return m_resourceName
            End Get
        End Property

        Friend ReadOnly Property Layer() As GARSALIX.Components.PDF4NET.Graphics.PDFLayer
            Get
                Return m_layer
            End Get
        End Property

        ''' <summary>
        ''' Writes "&lt;&lt; /Type /OCG /Name (name) &gt;&gt;".
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim text As String = GARSALIX.Components.PDF4NET.PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.GetEncoding(1252).GetBytes(m_name))
            Dim s As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /OCG" & vbLf & "/Name {1}" & vbLf & ">>" & vbLf & "endobj" & vbLf, objectID, text)
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, s)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
        End Sub
    End Class
End Namespace
