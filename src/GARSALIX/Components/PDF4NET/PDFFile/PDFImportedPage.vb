Imports System.IO
Imports System.Text

Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Resources
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.PDFFile.PDFObjects
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Decoration

Namespace GARSALIX.Components.PDF4NET.PDFFile
''' <summary>
'''   This class represents a special type of PDFPage (ie. PDFImportedPage).
'''   It has specific properties and restrictions.
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFImportedPage
    Inherits PDFPage

#Region "Variables"
  ''' <summary>
  ''' Canvas created in the constructor and bound to this page. Its content, layer, link and
  ''' resource references are always emitted before those of the base page canvas. In PDF, streams
  ''' later in /Contents paint over earlier ones. Clear sets it to Nothing, and almost every other
  ''' member dereferences it, so the page cannot be saved or queried after Clear.
  ''' </summary>
  Private m_canvas As PDFCanvas

  ''' <summary>
  ''' Each item must be a PDFImportedContentStream, because GetContentStream and GetByteCount cast
  ''' every element to that type. GetContentStream loops over it without a null check, so
  ''' ContentStream needs this list set first; GetByteCount treats Nothing as zero bytes.
  ''' </summary>
  Private m_contentIndirectRefs As ArrayList
  ''' <summary>
  ''' Resources of the original page. Each reference list holds PDFImportedReference items whose
  ''' ReferedObject is cast to a fixed type per list: fonts to PDFFontObject, XObjects to
  ''' PDFXObjectStream, graphics states to PDFGraphicsState, colour spaces to PDFImportedColorSpace,
  ''' patterns to PDFArtificialTiling, shadings to PDFShading and properties to PDFImportedObject.
  ''' Nothing means the page brought no resources, and every method here that reads it checks for
  ''' that first.
  ''' </summary>
  Private m_rawResources As PDFImportedResources
  Private m_pageObjectLength As Integer
  Private m_pageContentLength As Integer

  ''' <summary>
  ''' Visible (crop) area in the page's rotated frame, measured from the media box: left from its
  ''' left edge, top from its top edge. All four values are written only by UpdateImportedPageValues
  ''' or the Friend setters.
  ''' </summary>
  Private m_visibleLeft As Single
  Private m_visibleTop As Single
  Private m_visibleWidth As Single
  Private m_visibleHeight As Single

  ''' <summary>
  ''' Both rectangles are written as /MediaBox and /CropBox arrays when not Nothing.
  ''' UpdateImportedPageValues reads them without null checks, so both must be set before it is
  ''' called.
  ''' </summary>
  Private m_cropBoxCoords As Shapes.PDFRect
  Private m_mediaBoxCoords As Shapes.PDFRect

  ''' <summary>
  ''' The box and tab strings are written verbatim after their keys, so they must already hold valid
  ''' PDF syntax such as an array. In VB, comparing Nothing with "" gives True, so both an unset and
  ''' an empty string suppress the key.
  ''' </summary>
  Private m_bleedbox As String
  Private m_trimBox As String
  Private m_artBox As String
  Private m_tabs As String
  ''' <summary>
  ''' Written as /Rotate when non-zero. It also picks which branch of UpdateImportedPageValues
  ''' computes the visible area.
  ''' </summary>
  Private m_rotationDegree As Integer

  Private m_pageResources As PDFImportedPageResources

#End Region

#Region " Constructor "
    ''' <summary>
    '''   Initializes a new instance with a visible under canvas.
    ''' </summary>
  Friend Sub New()
    MyBase.New()
    ' The canvas is given this page as its owner and is made visible at once.
    m_canvas = New PDFCanvas(Me)
    m_canvas.Visible = True
  End Sub
#End Region

#Region "Public Properties"


  Public ReadOnly Property UnderCanvas() As PDFCanvas
    Get
      ' Returns the same instance for the life of the page, until Clear drops it.
      Return m_canvas
    End Get
  End Property

#End Region

#Region " Friend Properties "
  Friend Property ContentIndirectReferences() As ArrayList
    Get
      ' The same ArrayList instance is stored and returned, not a copy. Clear empties it before
      ' releasing it, so any other holder of this list sees it emptied too.
      Return m_contentIndirectRefs
    End Get

    Set(ByVal Value As ArrayList)
      m_contentIndirectRefs = Value
    End Set
  End Property

  Friend Property IndirectResourcesObjects() As PDFImportedResources
    Get
      ' Setting this changes what GetImages, GetByteCount, SetFontFile, ReplaceImage and every
      ' resource walk see. GetResourcesReferencesFromImportedPage returns "" while it is Nothing.
      Return m_rawResources
    End Get

    Set(ByVal Value As PDFImportedResources)
      m_rawResources = Value
    End Set
  End Property

  Friend Property PageObjectLength() As Integer
    Get
      Return m_pageObjectLength
    End Get

    Set(ByVal Value As Integer)
      m_pageObjectLength = Value
    End Set
  End Property

  Friend Property PageContentLength() As Integer
    Get
      Return m_pageContentLength
    End Get

    Set(ByVal Value As Integer)
      m_pageContentLength = Value
    End Set
  End Property
#End Region

#Region "Public Properties"
  ''' <summary>
  '''   Gets the left x-coordinate of the visible page part.
  ''' </summary>
  Public Property VisibleLeft() As Single
    Get
      ' Offset of the crop box from the media box's left edge after rotation; see
      ' UpdateImportedPageValues for how each rotation maps it.
      Return m_visibleLeft
    End Get
    Friend Set(ByVal Value As Single)
      m_visibleLeft = Value
    End Set
  End Property

    ''' <summary>
    '''   Gets the top y-coordinate of the visible page part.
    ''' </summary>
  Public Property VisibleTop() As Single
    Get
      Return m_visibleTop
    End Get
    Friend Set(ByVal Value As Single)
      m_visibleTop = Value
    End Set
  End Property

    ''' <summary>
    '''   Gets the visible part width.
    ''' </summary>
  Public Property VisibleWidth() As Single
    Get
      Return m_visibleWidth
    End Get
    Friend Set(ByVal Value As Single)
      m_visibleWidth = Value
    End Set
  End Property

    ''' <summary>
    '''   Gets the visible part height.
    ''' </summary>
  Public Property VisibleHeight() As Single
    Get
      Return m_visibleHeight
    End Get
    Friend Set(ByVal Value As Single)
      m_visibleHeight = Value
    End Set
  End Property

    ''' <summary>
    '''   Gets the CropBox of the page
    ''' </summary>
  Friend Property CropBox() As Shapes.PDFRect
    Get
      ' Also drives the visible-area values and the /CropBox entry written on save.
      Return m_cropBoxCoords
    End Get
    Set(ByVal Value As Shapes.PDFRect)
      m_cropBoxCoords = Value
    End Set
  End Property

    Friend Property Mediabox() As Shapes.PDFRect
        Get
            ' Its size becomes pageWidth and pageHeight in UpdateImportedPageValues.
            Return m_mediaBoxCoords
        End Get
        Set(ByVal Value As Shapes.PDFRect)
            m_mediaBoxCoords = Value
        End Set
    End Property

    Friend Property PageBleedbox() As String
        Get
            ' Written raw after /BleedBox, so it must already be PDF array syntax.
            Return m_bleedbox
        End Get
        Set(ByVal Value As String)
            m_bleedbox = Value
        End Set
    End Property

    ''' <summary>
    '''   Gets the Trimbox of the page
    ''' </summary>
  Friend Property PageTrimbox() As String
    Get
      Return m_trimBox
    End Get
    Set(ByVal Value As String)
      m_trimBox = Value
    End Set
  End Property

    ''' <summary>
    '''   Gets the Artbox of the page
    ''' </summary>
  Friend Property PageArtbox() As String
    Get
      Return m_artBox
    End Get
    Set(ByVal Value As String)
      m_artBox = Value
    End Set
  End Property

    Friend Property PageTabs() As String
        Get
            ' Written raw after /Tabs when not empty or Nothing.
            Return m_tabs
        End Get
        Set(ByVal Value As String)
            m_tabs = Value
        End Set
    End Property

    ''' <summary>
    '''   Gets the separation information for the page image.
    ''' </summary>
    Public ReadOnly Property SeparationInfo() As PDFSeparationInfo
        Get
            ' Exposes the base page's field. Both save paths write /SeparationInfo only when this
            ' is set and its SeparationID is non-empty.
            Return MyBase.separationInfo
        End Get
    End Property

    ''' <summary>
    '''   Gets the byte count of a page.
    ''' </summary>
  Public ReadOnly Property ByteCount() As Integer
    Get
      ' Recomputed on every read by walking all content streams and imported resources; nothing is
      ' cached.
      Return GetByteCount()
    End Get
  End Property

    Friend Property RotationDegree() As Integer
        Get
            Return m_rotationDegree
        End Get
        Set(ByVal Value As Integer)
            ' The stored value is not normalised. 450 or -180 are kept exactly as given and
            ' written as /Rotate unchanged.
            m_rotationDegree = Value
            ' Only 90, 270 and -90 switch the orientation to Landscape, and no value switches it
            ' back. Setting 90 and then 0 leaves the page Landscape.
            If m_rotationDegree = 90 OrElse m_rotationDegree = 270 OrElse m_rotationDegree = -90 Then
                orientation = GARSALIX.Components.PDF4NET.PageOrientation.Landscape
            End If
        End Set
    End Property

    Friend Property PageResources() As PDFImportedPageResources
        Get
            ' Stored and released in Clear; nothing in this class reads it otherwise.
            Return m_pageResources
        End Get
        Set(ByVal Value As PDFImportedPageResources)
            m_pageResources = Value
        End Set
    End Property

#End Region

#Region " Friend Methods "
  ''' <summary>
  '''   Assign imported values for visible page area
  ''' </summary>
  Friend Sub UpdateImportedPageValues()

    ''Init the pagesize
    pageWidth = m_mediaBoxCoords.URX - m_mediaBoxCoords.LLX
    ' Page size comes from the media box. The visible area comes from the crop box relative to the
    ' media box, with width/height and the offsets swapped or mirrored for the rotation. The
    ' worked examples below all use media [0 0 612 792] and crop [10 20 600 780]. A rotation
    ' outside 0, ±90, ±180, ±270 (for example 360) matches no branch, so the visible fields keep
    ' their previous values.
    pageHeight = m_mediaBoxCoords.URY - m_mediaBoxCoords.LLY

        ' Unrotated: width 600-10=590, height 780-20=760, left 10-0=10, top measured down from the
        ' media top 792-780=12.
        If m_rotationDegree = 0 Then
            m_visibleWidth = m_cropBoxCoords.URX - m_cropBoxCoords.LLX
            m_visibleHeight = m_cropBoxCoords.URY - m_cropBoxCoords.LLY

            m_visibleLeft = m_cropBoxCoords.LLX - m_mediaBoxCoords.LLX
            m_visibleTop = m_mediaBoxCoords.URY - m_cropBoxCoords.URY
        End If
        ' Quarter turn clockwise: the crop height becomes the visible width, so width 780-20=760
        ' and height 600-10=590. Left is taken from the bottom offset 20-0=20, and top from the
        ' left offset 10-0=10.
        If m_rotationDegree = 90 OrElse m_rotationDegree = -270 Then
            m_visibleWidth = m_cropBoxCoords.URY - m_cropBoxCoords.LLY
            m_visibleHeight = m_cropBoxCoords.URX - m_cropBoxCoords.LLX

            m_visibleLeft = m_cropBoxCoords.LLY - m_mediaBoxCoords.LLY
            m_visibleTop = m_cropBoxCoords.LLX - m_mediaBoxCoords.LLX
        End If
        ' Half turn: the size is unchanged (590 x 760), but the offsets come from the opposite
        ' edges. Left is 612-600=12 and top is the bottom offset 20-0=20.
        If m_rotationDegree = 180 OrElse m_rotationDegree = -180 Then
            m_visibleWidth = m_cropBoxCoords.URX - m_cropBoxCoords.LLX
            m_visibleHeight = m_cropBoxCoords.URY - m_cropBoxCoords.LLY

            m_visibleLeft = m_mediaBoxCoords.URX - m_cropBoxCoords.URX
            m_visibleTop = m_cropBoxCoords.LLY - m_mediaBoxCoords.LLY
        End If
        ' Three-quarter turn (also -90): width 760, height 590, left from the top gap 792-780=12,
        ' and top from the right gap 612-600=12.
        If m_rotationDegree = 270 OrElse m_rotationDegree = -90 Then
            m_visibleWidth = m_cropBoxCoords.URY - m_cropBoxCoords.LLY
            m_visibleHeight = m_cropBoxCoords.URX - m_cropBoxCoords.LLX

            m_visibleLeft = m_mediaBoxCoords.URY - m_cropBoxCoords.URY
            m_visibleTop = m_mediaBoxCoords.URX - m_cropBoxCoords.URX
        End If
  End Sub
#End Region

#Region "Methods"

  ''' <summary>
  ''' Decoded bytes of all original content streams joined in list order. Built fresh on each read.
  ''' </summary>
  Public ReadOnly Property ContentStream() As Byte()
    Get

      Return GetContentStream()
    End Get
  End Property

  ''' <summary>
  ''' Each stream's bytes go into one MemoryStream in list order, with nothing inserted between
  ''' streams. If two streams yield 100 and 50 bytes, the result is a 150-byte array.
  ''' </summary>
  Private Function GetContentStream() As Byte()
    Dim returnBytes As Byte() = Nothing
    Dim bytes As Byte()
    Dim s As New MemoryStream

    For i As Integer = 0 To m_contentIndirectRefs.Count - 1
      Dim item As PDFImportedContentStream = CType(m_contentIndirectRefs(i), PDFImportedContentStream)

      ' A zero-length stream is written as is, so ExtractStream is called only when there are
      ' bytes to process.
      If item.Contents.Length = 0 Then
        bytes = item.Contents
      Else
        ' Non-empty contents are passed to ExtractStream together with the stream's own
        ' dictionary. Its output, not the stored bytes, is what ContentStream returns.
        bytes = PDFObjectsFunctions.ExtractStream(item.Contents, item.InfoDict)
      End If

      s.Write(bytes, 0, bytes.Length)
    Next

    ' ToArray is taken before Close so the buffered bytes are captured first.
    returnBytes = s.ToArray

    s.Close()
    s = Nothing

    Return returnBytes
  End Function


#End Region

#Region " Internal Methods "

  Friend Overrides Sub Clear()
    ' Drops this page's own references first and calls the base Clear last, so base cleanup runs
    ' after the under canvas and imported lists are gone.
    If Not m_rawResources Is Nothing Then
      m_rawResources = Nothing
    End If

    ' The canvas is asked to clear its own contents before the reference is dropped.
    m_canvas.Clear()
    m_canvas = Nothing
    m_pageResources = Nothing
    ' The shared list is emptied, not just dereferenced, so callers that passed it in through
    ' ContentIndirectReferences also see no items afterwards.
    If Not m_contentIndirectRefs Is Nothing Then
      Me.m_contentIndirectRefs.Clear()
      m_contentIndirectRefs = Nothing
    End If

    MyBase.Clear()

  End Sub

#End Region

#Region " Get Imported Page Images(XObject images) "
  '''<summary>
  '''  Gets all image objects in the page collection Resources->XObjects->Images.
  '''   Method does not create images with alpha component.
  '''</summary> 
  Public Function GetImages() As Bitmap()
    Dim imageList As New ArrayList
    ' With no imported resources or no XObject list, the loop is skipped and an empty Bitmap array
    ' is returned, never Nothing.
    If Not Me.m_rawResources Is Nothing AndAlso Not Me.m_rawResources.XObjectsReferences Is Nothing Then
      For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
        Dim currentObject As PDFImportedReference = TryCast(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
        Dim xObject As PDFXObjectStream = TryCast(currentObject.ReferedObject, PDFXObjectStream)
        ' XObjects whose Subtype is "/Form" are passed over, so only non-form XObjects are turned
        ' into bitmaps.
        If xObject.Subtype <> "/Form" Then
          Dim imageProps As ImageProperties = New ImageProperties(xObject)
          Dim alphaExist As Boolean = False
          ' alphaExist starts False and is handed to GetImage with True as the second argument.
          ' Per the summary, no alpha images are produced.
          Dim imageBmp As Bitmap = imageProps.GetImage(alphaExist, True)
          ' An image that ImageProperties cannot turn into a bitmap comes back as Nothing and is
          ' left out, so the result can be shorter than the XObject list.
          If Not imageBmp Is Nothing Then
            imageList.Add(imageBmp)
          End If
        End If
      Next

    End If

    ' The typed ToArray overload yields a real Bitmap() that the CType can convert directly.
    Return CType(imageList.ToArray(GetType(Bitmap)), Bitmap())
  End Function
#End Region

#Region " Save Imported Page "

  ''' <summary>
  ''' Uses two object numbers: objID for the page and objID+1 for its resource dictionary. On return
  ''' objID has advanced by 2. The page dictionary is fully written before the resource dictionary
  ''' is built.
  ''' </summary>
  Friend Overrides Sub SavePageAndResources(ByVal outputStream As Stream, ByRef objID As Integer)
    ' objectID keeps this page's number. After the increment, objID equals objectID+1, which is
    ' both the /Resources reference below and the value later stored in resourceDictionaryID.
    objectID = objID
    objID = objID + 1
    ' Offset captured before anything is written, so it points at the start of this page object.
    inStreamOffset = outputStream.Position

    Dim objStringBuffer As New System.Text.StringBuilder(128)
    ' Read into a local, handed to both GetAnnotationReferences calls, then written back to
    ' Document.NextObjectID once the page dictionary is complete.
    Dim nextObjectID As Long = Document.NextObjectID

    Dim templateContentReferences As String = ""
    ' Template content is referenced only when applyTemplate is True and a template exists.
    ' Otherwise the placeholder contributes "".
    If applyTemplate AndAlso Not template Is Nothing Then
      templateContentReferences = template.Canvas.GetContentReferences()
    End If

    ' One extra object is counted when the owner document has a SecurityManager; it moves the
    ' parent number computed below.
    Dim securityObjectsCount As Integer
    If ownerDocument.SecurityManager Is Nothing Then
      securityObjectsCount = 0
    Else
      securityObjectsCount = 1
    End If

    Dim outlinesObjectsCount As Integer = 0
    ' With any outline, the count is 1 plus what GetObjectsCount reports for a fresh Guid. An
    ' empty outline tree adds nothing.
    If Not ownerDocument.Outlines.IsEmpty() Then
      outlinesObjectsCount = 1 + ownerDocument.Outlines.GetObjectsCount(Guid.NewGuid())
    End If

    ' Each later page is counted as 2 objects. Example: objID 10 on entry, page index 0 of 3, no
    ' security, no outlines. objID is now 11, so parentID = 11 + 2*(3-0-1) + 1 + 1 + 0 + 0 = 17.
    Dim parentID As Integer = objID + 2 * (ownerDocument.Pages.Count - ownerDocument.Pages.IndexOf(Me) - 1) + 1 + 1 + securityObjectsCount + outlinesObjectsCount

    ' /Contents lists, in this order: the under canvas, its layers, the template, the base canvas,
    ' and the base canvas's layers. In PDF the streams are concatenated, so the under canvas is
    ' drawn first and the rest paint over it.
    objStringBuffer.AppendFormat( _
        "{0} 0 obj" & vbLf & _
         "<<" & vbLf & _
        "/Type /Page" & vbLf & _
        "/Parent {1} 0 R" & vbLf & _
        "/Resources {2} 0 R" & vbLf & _
        "/Contents [{3}]" & vbLf, _
        objectID, parentID, objectID + 1L, _
        m_canvas.GetContentReferences() & _
        m_canvas.Layers.GetContentReferences() & _
        templateContentReferences & _
        canvas.GetContentReferences() & _
        canvas.Layers.GetContentReferences())

    ' InvariantCulture keeps a dot as the decimal separator whatever the machine's culture.
    ' "0.####" gives at most four decimals: 612 becomes "612", 612.5 becomes "612.5", and 0.123456
    ' becomes "0.1235".
    If Not m_mediaBoxCoords Is Nothing Then
      objStringBuffer.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, _
          "/MediaBox [{0:0.####} {1:0.####} {2:0.####} {3:0.####}]" & vbLf, _
          m_mediaBoxCoords.LLX, m_mediaBoxCoords.LLY, _
          m_mediaBoxCoords.URX, m_mediaBoxCoords.URY)
    End If

    If Not m_cropBoxCoords Is Nothing Then
      objStringBuffer.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, _
          "/CropBox [{0:0.####} {1:0.####} {2:0.####} {3:0.####}]" & vbLf, _
          m_cropBoxCoords.LLX, m_cropBoxCoords.LLY, _
          m_cropBoxCoords.URX, m_cropBoxCoords.URY)
    End If
    ' The box and tab strings are written raw only when not empty or Nothing; they are not
    ' formatted or checked here.
    If Me.m_trimBox <> "" Then
      objStringBuffer.AppendFormat("/TrimBox {0}" & vbLf, m_trimBox)
    End If
    If Me.m_artBox <> "" Then
      objStringBuffer.AppendFormat("/ArtBox {0}" & vbLf, m_artBox)
    End If
    If Me.m_bleedbox <> "" Then
      objStringBuffer.AppendFormat("/BleedBox {0}" & vbLf, m_bleedbox)
    End If
    If Me.m_tabs <> "" Then
      objStringBuffer.AppendFormat("/Tabs {0}" & vbLf, m_tabs)
    End If
    If m_rotationDegree <> 0 Then
      objStringBuffer.AppendFormat("/Rotate {0}" & vbLf, m_rotationDegree)
    End If

    ' Annotation references from the under canvas come first, then the base canvas, gathered into
    ' one builder. The base page's own references are taken with False here; SavePageObject passes
    ' True instead.
    Dim canvasAnnotations As System.Text.StringBuilder = UnderCanvas.GetAnnotationReferences(nextObjectID)
    canvasAnnotations.Append(Canvas.GetAnnotationReferences(nextObjectID).ToString())
    Dim pageAnnotations As String = MyBase.GetAnnotationReferences(False)

    ' /Annots is written when any of the three sources has something. Raw imported annotations are
    ' appended after the generated ones as "id 0 R", always with generation 0.
    If (Not rawAnnotations Is Nothing AndAlso rawAnnotations.Count > 0) OrElse _
     (canvasAnnotations.Length > 0 OrElse pageAnnotations <> "") Then
      objStringBuffer.AppendFormat("/Annots [{0} ", canvasAnnotations.ToString() & pageAnnotations)

      If Not rawAnnotations Is Nothing Then
        For i As Integer = 0 To rawAnnotations.Count - 1
          Dim annotItem As PDFImportedObject = CType(rawAnnotations(i), PDFImportedObject)
          objStringBuffer.AppendFormat("{0} 0 R ", annotItem.ObjectID)

          ' Breaks the line after indices 10, 20, 30 and so on. With 25 raw annotations, newlines
          ' follow the 11th and 21st references.
          If i Mod 10 = 0 AndAlso i > 0 Then
            objStringBuffer.Append(vbLf)
          End If

        Next
      End If
      objStringBuffer.Append("]" & vbLf)
    End If

    ' An /AA subdictionary is emitted only when at least one of the open or close actions exists.
    ' Each action is referenced by its ObjectID under /O or /C.
    If Not Me.openAction Is Nothing OrElse Not Me.closeAction Is Nothing Then
      objStringBuffer.Append("/AA <<" & vbLf)
      If Not Me.openAction Is Nothing Then
        objStringBuffer.AppendFormat("/O {0} 0 R" & vbLf, openAction.ObjectID)
      End If
      If Not Me.closeAction Is Nothing Then
        objStringBuffer.AppendFormat("/C {0} 0 R" & vbLf, closeAction.ObjectID)
      End If
      objStringBuffer.Append(">>" & vbLf)
    End If

    ' A separation info object with an empty SeparationID is skipped entirely, so no dangling
    ' reference is written.
    If Not separationInfo Is Nothing AndAlso separationInfo.SeparationID.Length > 0 Then
      objStringBuffer.AppendFormat("/SeparationInfo {0} 0 R" & vbLf, separationInfo.ObjectID)
    End If

    ' /Group points at the page group object by its ObjectID; nothing is written when there is no
    ' group.
    If Not pageGroup Is Nothing Then
      objStringBuffer.AppendFormat("/Group {0} 0 R" & vbLf, pageGroup.ObjectID)
    End If

    ' Only entries whose key and value are both String are written. Names for which
    ' CheckIsCustomProperty returns True are skipped. The value becomes Unicode bytes, is passed
    ' with the owner's SecurityManager, this page's object number and generation 0, and the
    ' returned string is written after the converted name.
    For Each imProp As DictionaryEntry In customProperties
      If TypeOf (imProp.Key) Is String AndAlso TypeOf (imProp.Value) Is String Then

        Dim propName As String = CType(imProp.Key, String)
        Dim propValue As String = CType(imProp.Value, String)

        If Not PDFObjectsFunctions.CheckIsCustomProperty(propName) Then
          Dim valBytes As Byte() = Util.PDFUtil.StringToUnicodeBytes(propValue)
          Dim pdfStr As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(ownerDocument.SecurityManager, CInt(Me.ObjectID), 0, valBytes)

          objStringBuffer.AppendFormat("/{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(propName), pdfStr)
        End If
      End If
    Next

    objStringBuffer.Append(">>" & vbLf & _
                           "endobj" & vbLf)

    ' Stores the local counter back after both annotation reference builders have used it.
    Document.NextObjectID = nextObjectID

    ' The page object is on the stream before the resource dictionary is built, so
    ' resourcesDictionaryOffset below is always after inStreamOffset.
    writeStringToStream(outputStream, objStringBuffer.ToString())

    Dim resourcesBuffer As New System.Text.StringBuilder(128)

    ' Canvas-generated subdictionaries from the overrides below. getXObject always returns an
    ' "/XObject << ... >>" block, while the others return "" when nothing contributes. Shading
    ' starts empty because no canvas shading list is gathered.
    Dim xObjectReferences As String = getXObject()
    Dim fontsReferences As String = getFontsReferences()
    Dim patternsReferences As String = getPatternsReferences()
    Dim graphicsReferences As String = getGraphicStatesReferences()
    Dim colorSpacesReferences As String = getColorSpacesReferences()
    Dim shadingsReferences As String = ""
    Dim propertiesReferences As String = getPropertiesReferences()

    ' Equals objectID+1, the number already written after /Resources in the page dictionary.
    resourceDictionaryID = objID

    ' Imported layers on the base canvas are merged with the base implementation. The under canvas
    ' uses this class's override, and the template uses its own, so each source's imported
    ' resources are spliced in turn.
    If Canvas.ImportedLayers.Count > 0 Then
      xObjectReferences = MyBase.CombinePDFDictionaryEntries(xObjectReferences, "/XObject")
      fontsReferences = MyBase.CombinePDFDictionaryEntries(fontsReferences, "/Font")
      graphicsReferences = MyBase.CombinePDFDictionaryEntries(graphicsReferences, "/ExtGState")
      colorSpacesReferences = MyBase.CombinePDFDictionaryEntries(colorSpacesReferences, "/ColorSpace")
      patternsReferences = MyBase.CombinePDFDictionaryEntries(patternsReferences, "/Pattern")
      shadingsReferences = MyBase.CombinePDFDictionaryEntries(shadingsReferences, "/Shading")
      propertiesReferences = MyBase.CombinePDFDictionaryEntries(propertiesReferences, "/Properties")
    End If
    If UnderCanvas.ImportedLayers.Count > 0 Then
      xObjectReferences = Me.CombinePDFDictionaryEntries(xObjectReferences, "/XObject")
      fontsReferences = Me.CombinePDFDictionaryEntries(fontsReferences, "/Font")
      graphicsReferences = Me.CombinePDFDictionaryEntries(graphicsReferences, "/ExtGState")
      colorSpacesReferences = Me.CombinePDFDictionaryEntries(colorSpacesReferences, "/ColorSpace")
      patternsReferences = Me.CombinePDFDictionaryEntries(patternsReferences, "/Pattern")
      shadingsReferences = Me.CombinePDFDictionaryEntries(shadingsReferences, "/Shading")
      propertiesReferences = Me.CombinePDFDictionaryEntries(propertiesReferences, "/Properties")
    End If
    ' Template imported layers are merged only when the template is applied and its canvas holds
    ' imported layers.
    If applyTemplate AndAlso Not template Is Nothing AndAlso template.Canvas.ImportedLayers.Count > 0 Then
      xObjectReferences = template.CombinePDFDictionaryEntries(xObjectReferences, "/XObject")
      fontsReferences = template.CombinePDFDictionaryEntries(fontsReferences, "/Font")
      graphicsReferences = template.CombinePDFDictionaryEntries(graphicsReferences, "/ExtGState")
      colorSpacesReferences = template.CombinePDFDictionaryEntries(colorSpacesReferences, "/ColorSpace")
      patternsReferences = template.CombinePDFDictionaryEntries(patternsReferences, "/Pattern")
      shadingsReferences = template.CombinePDFDictionaryEntries(shadingsReferences, "/Shading")
      propertiesReferences = template.CombinePDFDictionaryEntries(propertiesReferences, "/Properties")
    End If

    ' Built once and used for all seven keys, so the original page's resource objects must already
    ' have their object numbers at this point.
    Dim importedResourcesString As String = Me.GetResourcesReferencesFromImportedPage()

    ' The original page's entries are spliced in last, so in each subdictionary they follow the
    ' canvas-generated and layer entries.
    xObjectReferences = AppendResourcesFromImportedPage(importedResourcesString, xObjectReferences, "/XObject")
    fontsReferences = AppendResourcesFromImportedPage(importedResourcesString, fontsReferences, "/Font")
    graphicsReferences = AppendResourcesFromImportedPage(importedResourcesString, graphicsReferences, "/ExtGState")
    colorSpacesReferences = AppendResourcesFromImportedPage(importedResourcesString, colorSpacesReferences, "/ColorSpace")
    patternsReferences = AppendResourcesFromImportedPage(importedResourcesString, patternsReferences, "/Pattern")
    shadingsReferences = AppendResourcesFromImportedPage(importedResourcesString, shadingsReferences, "/Shading")
    propertiesReferences = AppendResourcesFromImportedPage(importedResourcesString, propertiesReferences, "/Properties")

    'Resourse dictionary for page
    resourcesBuffer.AppendFormat _
      ("{0} 0 obj" & vbLf & _
              "<<" & vbLf & _
              "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & _
              "{1}{2}{3}{4}{5}{6}{7}" & _
              ">>" & vbLf & _
              "endobj" & vbLf, _
              resourceDictionaryID, xObjectReferences, fontsReferences, _
              graphicsReferences, colorSpacesReferences, patternsReferences, _
              shadingsReferences, propertiesReferences)

    ' Captured just before writing, so it is the start offset of the resource dictionary object.
    resourcesDictionaryOffset = outputStream.Position

    writeStringToStream(outputStream, resourcesBuffer.ToString())

    ' Moves past the resource dictionary's number; the caller's next object starts at objectID+2.
    objID = objID + 1
  End Sub

  ''' <summary>
  ''' Writes the page dictionary using numbers assigned earlier: its own objectID, the page tree's
  ''' ObjectID as parent, and resourceDictionaryID. /Contents comes from this class's
  ''' GetContentStreamReferences, so the under canvas streams come first.
  ''' </summary>
  Protected Friend Overrides Sub SavePageObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
    Dim objStringBuffer As New System.Text.StringBuilder(128)

    Dim contentStreamsReferences As String = Me.GetContentStreamReferences

    objStringBuffer.AppendFormat( _
        "{0} 0 obj" & vbLf & _
         "<<" & vbLf & _
        "/Type /Page" & vbLf & _
        "/Parent {1} 0 R" & vbLf & _
        "/Resources {2} 0 R" & vbLf & _
        "/Contents [{3}]" & vbLf, _
        objectID, _
        doc.PageTree.ObjectID, resourceDictionaryID, contentStreamsReferences)


        If (m_mediaBoxCoords IsNot Nothing) Then
            objStringBuffer.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, _
             "/MediaBox [{0:0.####} {1:0.####} {2:0.####} {3:0.####}]" & vbLf, _
             m_mediaBoxCoords.LLX, m_mediaBoxCoords.LLY, _
             m_mediaBoxCoords.URX, m_mediaBoxCoords.URY)

        End If

    If Not Me.m_cropBoxCoords Is Nothing Then
      objStringBuffer.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, _
          "/CropBox [{0:0.####} {1:0.####} {2:0.####} {3:0.####}]" & vbLf, _
          m_cropBoxCoords.LLX, m_cropBoxCoords.LLY, _
          m_cropBoxCoords.URX, m_cropBoxCoords.URY)
    End If
    If Me.m_trimBox <> "" Then
      objStringBuffer.AppendFormat("/TrimBox {0}" & vbLf, m_trimBox)
    End If
    If Me.m_artBox <> "" Then
      objStringBuffer.AppendFormat("/ArtBox {0}" & vbLf, m_artBox)
    End If
    If Me.m_bleedbox <> "" Then
      objStringBuffer.AppendFormat("/BleedBox {0}" & vbLf, m_bleedbox)
    End If
    If Me.m_tabs <> "" Then
            objStringBuffer.AppendFormat("/Tabs {0}" & vbLf, m_tabs)
    End If
    If m_rotationDegree <> 0 Then
        objStringBuffer.AppendFormat("/Rotate {0}" & vbLf, m_rotationDegree)
    End If

    ' Link references from the under canvas and then the base canvas are followed by the base page
    ' annotations fetched with True. This differs from SavePageAndResources, which uses
    ' GetAnnotationReferences and False.
    Dim annotReferences As String = _
     m_canvas.GetLinkReferences() & _
       canvas.GetLinkReferences() & _
       MyBase.GetAnnotationReferences(True)

    If (Not rawAnnotations Is Nothing AndAlso rawAnnotations.Count > 0) OrElse _
     (annotReferences <> "") Then
      objStringBuffer.AppendFormat("/Annots [{0} ", annotReferences)

      If Not rawAnnotations Is Nothing Then
        For i As Integer = 0 To rawAnnotations.Count - 1
          Dim annotItem As PDFImportedObject = CType(rawAnnotations(i), PDFImportedObject)
          objStringBuffer.AppendFormat("{0} 0 R ", annotItem.ObjectID)

          If i Mod 10 = 0 AndAlso i > 0 Then
            objStringBuffer.Append(vbLf)
          End If

        Next
      End If
      objStringBuffer.Append("]" & vbLf)
    End If


        If Not Me.openAction Is Nothing OrElse Not Me.closeAction Is Nothing Then
            objStringBuffer.Append("/AA <<" & vbLf)
            If Not Me.openAction Is Nothing Then
                objStringBuffer.AppendFormat("/O {0} 0 R" & vbLf, openAction.ObjectID)
            End If
            If Not Me.closeAction Is Nothing Then
                objStringBuffer.AppendFormat("/C {0} 0 R" & vbLf, closeAction.ObjectID)
            End If
            objStringBuffer.Append(">>" & vbLf)
        End If

        If Not separationInfo Is Nothing AndAlso separationInfo.SeparationID.Length > 0 Then
            objStringBuffer.AppendFormat("/SeparationInfo {0} 0 R" & vbLf, separationInfo.ObjectID)
        End If

        If Not pageGroup Is Nothing Then
            objStringBuffer.AppendFormat("/Group {0} 0 R" & vbLf, pageGroup.ObjectID)
        End If

        For Each imProp As DictionaryEntry In customProperties
            If TypeOf (imProp.Key) Is String AndAlso TypeOf (imProp.Value) Is String Then

                Dim propName As String = CType(imProp.Key, String)
                Dim propValue As String = CType(imProp.Value, String)

                If Not PDFObjectsFunctions.CheckIsCustomProperty(propName) Then
                    Dim valBytes As Byte() = Util.PDFUtil.StringToUnicodeBytes(propValue)
                    ' Uses doc.SecurityManager and this page's objectID, where
                    ' SavePageAndResources uses the owner document's manager.
                    Dim pdfStr As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, valBytes)

                    objStringBuffer.AppendFormat("/{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(propName), pdfStr)
                End If
            End If
        Next

    objStringBuffer.Append(">>" & vbLf & _
                           "endobj" & vbLf)

    ' The offset is taken before writing, and the position after writing is subtracted from it. An
    ' object starting at 1000 and ending at 1350 is recorded with length 350.
    Dim objOffset As Long = pdfStream.Position

    WriteObjectToStream(pdfStream, objStringBuffer)

    Dim streamLen As Long = pdfStream.Position

    ' Records this page's entry in the document's cross-reference list under objectID.
    doc.UpdateCrossRefList(objectID, streamLen - objOffset)

  End Sub

  ''' <summary>
  ''' Builds the same merged resource dictionary as SavePageAndResources, but under the previously
  ''' assigned resourceDictionaryID. Only the base canvas and under canvas imported layers are
  ''' merged here; there is no template step.
  ''' </summary>
  Protected Friend Overrides Sub SaveResourceDictionaryObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

    Dim objStringBuffer As New System.Text.StringBuilder(128)

    Dim xObjectReferences As String = getXObject()
    Dim fontsReferences As String = getFontsReferences()
    Dim patternsReferences As String = getPatternsReferences()
    Dim graphicsReferences As String = getGraphicStatesReferences()
    Dim colorSpacesReferences As String = getColorSpacesReferences()
    Dim shadingsReferences As String = ""
    Dim propertiesReferences As String = getPropertiesReferences()

    If canvas.ImportedLayers.Count > 0 Then
      xObjectReferences = MyBase.CombinePDFDictionaryEntries(xObjectReferences, "/XObject")
      fontsReferences = MyBase.CombinePDFDictionaryEntries(fontsReferences, "/Font")
      graphicsReferences = MyBase.CombinePDFDictionaryEntries(graphicsReferences, "/ExtGState")
      colorSpacesReferences = MyBase.CombinePDFDictionaryEntries(colorSpacesReferences, "/ColorSpace")
      patternsReferences = MyBase.CombinePDFDictionaryEntries(patternsReferences, "/Pattern")
      shadingsReferences = MyBase.CombinePDFDictionaryEntries(shadingsReferences, "/Shading")
      propertiesReferences = MyBase.CombinePDFDictionaryEntries(propertiesReferences, "/Properties")
    End If
    If m_canvas.ImportedLayers.Count > 0 Then
      xObjectReferences = Me.CombinePDFDictionaryEntries(xObjectReferences, "/XObject")
      fontsReferences = Me.CombinePDFDictionaryEntries(fontsReferences, "/Font")
      graphicsReferences = Me.CombinePDFDictionaryEntries(graphicsReferences, "/ExtGState")
      colorSpacesReferences = Me.CombinePDFDictionaryEntries(colorSpacesReferences, "/ColorSpace")
      patternsReferences = Me.CombinePDFDictionaryEntries(patternsReferences, "/Pattern")
      shadingsReferences = Me.CombinePDFDictionaryEntries(shadingsReferences, "/Shading")
      propertiesReferences = Me.CombinePDFDictionaryEntries(propertiesReferences, "/Properties")
    End If

    ' Must run after the imported resources were numbered, since their current ObjectIDs are
    ' written into the dictionary.
    Dim importedResourcesString As String = Me.GetResourcesReferencesFromImportedPage


    xObjectReferences = AppendResourcesFromImportedPage(importedResourcesString, xObjectReferences, "/XObject")
    fontsReferences = AppendResourcesFromImportedPage(importedResourcesString, fontsReferences, "/Font")
    graphicsReferences = AppendResourcesFromImportedPage(importedResourcesString, graphicsReferences, "/ExtGState")
    colorSpacesReferences = AppendResourcesFromImportedPage(importedResourcesString, colorSpacesReferences, "/ColorSpace")
    patternsReferences = AppendResourcesFromImportedPage(importedResourcesString, patternsReferences, "/Pattern")
    shadingsReferences = AppendResourcesFromImportedPage(importedResourcesString, shadingsReferences, "/Shading")
    propertiesReferences = AppendResourcesFromImportedPage(importedResourcesString, propertiesReferences, "/Properties")

    'Resourse dictionary for page
    objStringBuffer.AppendFormat _
      ("{0} 0 obj" & vbLf & _
              "<<" & vbLf & _
              "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & _
              "{1}{2}{3}{4}{5}{6}{7}" & _
              ">>" & vbLf & _
              "endobj" & vbLf, _
              Me.resourceDictionaryID, xObjectReferences, fontsReferences, _
              graphicsReferences, colorSpacesReferences, patternsReferences, _
              shadingsReferences, propertiesReferences)

    ' Offset before writing and position after writing give the object's length for the
    ' cross-reference entry.
    Dim resourcesDictOffset As Long = pdfStream.Position

    WriteObjectToStream(pdfStream, objStringBuffer)

    Dim resourcesDictLen As Long = pdfStream.Position

    doc.UpdateCrossRefList(Me.resourceDictionaryID, resourcesDictLen - resourcesDictOffset)

  End Sub

#End Region

#Region " Imported Page Resources Methods "
  ''' <summary>
  ''' Splices the under canvas's imported resources for one key into an existing subdictionary
  ''' string. If the key does not occur in the source, entries come back unchanged. Empty entries
  ''' first become "key &lt;&lt;&gt;&gt;" plus a line feed. The text between the first "&lt;&lt;"
  ''' after the key and the next "&gt;&gt;" is then inserted three characters from the end. entries
  ''' must therefore end with "&gt;&gt;" and a line feed, and the source section must not contain
  ''' "&gt;&gt;" of its own.
  ''' </summary>
  Friend Overrides Function CombinePDFDictionaryEntries(ByVal entries As String, ByVal resourceKey As String) As String
    Dim canvasResources As String = UnderCanvas.GetImportedResourcesReferences()
    Dim index As Integer = canvasResources.IndexOf(resourceKey)
    If index = -1 Then
      Return entries
    End If

    ' For an empty input, "/Font <<>>" plus a line feed is 11 characters. Inserting at 11-3=8 puts
    ' the new entries between "<<" and ">>".
    If entries = "" Then
      entries = resourceKey & " <<>>" & vbLf
    End If

    index = canvasResources.IndexOf("<<", index)
    Dim newEntries As String = canvasResources.Substring(index + 2, canvasResources.IndexOf(">>", index) - index - 2)

    ' Inserting before the final ">>" and line feed keeps earlier entries first. "/Font << /F1 5 0
    ' R" plus newline and ">>" gains "/F9 40 0 R" just before its closing ">>".
    entries = entries.Insert(entries.Length - 3, newEntries)

    Return entries
  End Function

  ''' <summary>
  ''' Same splice as CombinePDFDictionaryEntries, but the source is the string passed in, normally
  ''' the output of GetResourcesReferencesFromImportedPage. A key missing from importedResources
  ''' leaves newResourceRefs unchanged, and an empty target becomes "key &lt;&lt;&gt;&gt;" with a
  ''' line feed before insertion.
  ''' </summary>
  Protected Function AppendResourcesFromImportedPage(ByVal importedResources As String, ByVal newResourceRefs As String, ByVal resourceKey As String) As String
    Dim index As Integer = importedResources.IndexOf(resourceKey)
    If index = -1 Then
      Return newResourceRefs
    End If

    If newResourceRefs = String.Empty Then
      newResourceRefs = resourceKey + " <<>>" + vbLf
    End If

    index = importedResources.IndexOf("<<", index)
    Dim newResources As String = importedResources.Substring(index + 2, importedResources.IndexOf(">>", index) - index - 2)

    newResourceRefs = newResourceRefs.Insert(newResourceRefs.Length - 3, newResources)

    Return newResourceRefs
  End Function

  ''' <summary>
  ''' Rebuilds the original page's resource subdictionaries from m_rawResources. Each non-empty list
  ''' becomes "/Key &lt;&lt;", one "name id 0 R" line per reference, then "&gt;&gt;". The sections
  ''' are joined in the order Font, XObject, ExtGState, ColorSpace, Pattern, Shading, Properties.
  ''' Object numbers are read at call time, so call this after numbering.
  ''' </summary>
  Friend Function GetResourcesReferencesFromImportedPage() As String

    Dim fontsReferences As New System.Text.StringBuilder

    Dim xObjectReferences As New System.Text.StringBuilder

    Dim graphicStateReferences As New System.Text.StringBuilder

    Dim colorSpaceReferences As New System.Text.StringBuilder

    Dim propertiesReferences As New System.Text.StringBuilder

    Dim patternsReferences As New System.Text.StringBuilder

    Dim shadingsReferences As New System.Text.StringBuilder
    ' Without imported resources the result is "". AppendResourcesFromImportedPage then finds no
    ' key and changes nothing.
    If Me.m_rawResources Is Nothing Then
      Return ""
    End If
    If Not Me.m_rawResources.FontsReferences Is Nothing AndAlso Me.m_rawResources.FontsReferences.Count > 0 Then
      fontsReferences.Append("/Font <<" & vbLf)
      For i As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(i), PDFImportedReference)
        Dim referedFont As PDFFontObject = CType(currentObject.ReferedObject, PDFFontObject)
        ' ReferenceName is written as stored, with no slash added. A name "/F1" on a font numbered
        ' 12 gives "/F1 12 0 R".
        fontsReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, referedFont.ObjectID)
      Next

      fontsReferences.Append(">>" & vbLf)
    End If

    If Not Me.m_rawResources.XObjectsReferences Is Nothing AndAlso Me.m_rawResources.XObjectsReferences.Count > 0 Then
      xObjectReferences.Append("/XObject <<" & vbLf)
      For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
        Dim xObject As PDFXObjectStream = CType(currentObject.ReferedObject, PDFXObjectStream)

        xObjectReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, xObject.ObjectID)
      Next
      xObjectReferences.Append(">>" & vbLf)
    End If

    If Not Me.m_rawResources.GraphicsStatesReferences Is Nothing AndAlso Me.m_rawResources.GraphicsStatesReferences.Count > 0 Then
      graphicStateReferences.Append("/ExtGState <<" & vbLf)

      For i As Integer = 0 To Me.m_rawResources.GraphicsStatesReferences.Count - 1

        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.GraphicsStatesReferences(i), PDFImportedReference)
        Dim exState As PDFGraphicsState = CType(currentObject.ReferedObject, PDFGraphicsState)


        graphicStateReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, exState.ObjectID)
      Next
      graphicStateReferences.Append(">>" & vbLf)

    End If

    If Not Me.m_rawResources.ColorSpacesReferences Is Nothing AndAlso Me.m_rawResources.ColorSpacesReferences.Count > 0 Then
      colorSpaceReferences.Append("/ColorSpace <<" & vbLf)

      For i As Integer = 0 To Me.m_rawResources.ColorSpacesReferences.Count - 1

        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.ColorSpacesReferences(i), PDFImportedReference)
        ' Every colour space reference must hold a PDFImportedColorSpace, and every property reference
        ' a PDFImportedObject, or these casts throw.
        Dim cs As PDFImportedColorSpace = CType(currentObject.ReferedObject, PDFImportedColorSpace)

        colorSpaceReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, cs.ObjectID)

      Next
      colorSpaceReferences.Append(">>" & vbLf)
    End If

    If Not Me.m_rawResources.PropertiesReferences Is Nothing AndAlso Me.m_rawResources.PropertiesReferences.Count > 0 Then
      propertiesReferences.Append("/Properties <<" & vbLf)

      For i As Integer = 0 To Me.m_rawResources.PropertiesReferences.Count - 1

        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.PropertiesReferences(i), PDFImportedReference)
        Dim impobj As PDFImportedObject = CType(currentObject.ReferedObject, PDFImportedObject)

        propertiesReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, impobj.ObjectID)
      Next

      propertiesReferences.Append(">>" & vbLf)
    End If


    If Not Me.m_rawResources.PatternsReferences Is Nothing AndAlso Me.m_rawResources.PatternsReferences.Count > 0 Then
      patternsReferences.Append("/Pattern <<" & vbLf)

      For i As Integer = 0 To Me.m_rawResources.PatternsReferences.Count - 1

        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.PatternsReferences(i), PDFImportedReference)
        Dim tiling As PDFArtificialTiling = CType(currentObject.ReferedObject, PDFArtificialTiling)

        patternsReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, tiling.ObjectID)
      Next

      patternsReferences.Append(">>" & vbLf)
    End If

    If Not Me.m_rawResources.ShadingsReferences Is Nothing AndAlso Me.m_rawResources.ShadingsReferences.Count > 0 Then
      shadingsReferences.Append("/Shading <<" & vbLf)

      For i As Integer = 0 To Me.m_rawResources.ShadingsReferences.Count - 1

        Dim currentObject As PDFImportedReference = CType(Me.m_rawResources.ShadingsReferences(i), PDFImportedReference)
        Dim sh As PDFShading = CType(currentObject.ReferedObject, PDFShading)

        shadingsReferences.AppendFormat("{0} {1} 0 R" & vbLf, currentObject.ReferenceName, sh.ObjectID)
      Next

      shadingsReferences.Append(">>" & vbLf)
    End If

    Return fontsReferences.ToString & _
           xObjectReferences.ToString & _
           graphicStateReferences.ToString & _
           colorSpaceReferences.ToString & _
           patternsReferences.ToString & _
           shadingsReferences.ToString & _
           propertiesReferences.ToString

  End Function

  ''' <summary>
  ''' Always returns a "/XObject &lt;&lt; ... &gt;&gt;" block, even when empty, so the XObject
  ''' subdictionary is always present. Images and forms each follow the order under canvas, its
  ''' layers, base canvas, its layers, then template. Block XObjects are named "/" plus Name, and
  ''' page images "/Image_" plus Name.
  ''' </summary>
  Protected Overrides Function getXObject() As String
    Dim xObjectReferences As StringBuilder = New StringBuilder("")
    xObjectReferences.Append("/XObject << ")

    ' The template's canvas image count can make this test pass. The template's layers are
    ' appended when it passes but do not make it pass by themselves.
    If Me.canvas.ImagesCount <> 0 OrElse Me.canvas.Layers.ImagesCount <> 0 OrElse _
      Me.m_canvas.ImagesCount <> 0 OrElse Me.m_canvas.Layers.ImagesCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.ImagesCount <> 0) Then
      xObjectReferences.Append(Me.m_canvas.GetImageReferences())
      xObjectReferences.Append(Me.m_canvas.Layers.GetImageReferences())
      xObjectReferences.Append(Me.canvas.GetImageReferences())
      xObjectReferences.Append(Me.canvas.Layers.GetImageReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        xObjectReferences.Append(Me.Template.Canvas.GetImageReferences())
        xObjectReferences.Append(Me.Template.Canvas.Layers.GetImageReferences())
      End If
    End If

    If Me.canvas.FormsCount <> 0 OrElse Me.canvas.Layers.FormsCount <> 0 OrElse _
      Me.m_canvas.FormsCount <> 0 OrElse Me.m_canvas.Layers.FormsCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.FormsCount <> 0) Then
      xObjectReferences.Append(Me.m_canvas.GetFormReferences())
      xObjectReferences.Append(Me.m_canvas.Layers.GetFormReferences())
      xObjectReferences.Append(Me.canvas.GetFormReferences())
      xObjectReferences.Append(Me.canvas.Layers.GetFormReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        xObjectReferences.Append(Me.Template.Canvas.GetFormReferences())
        xObjectReferences.Append(Me.Template.Canvas.Layers.GetFormReferences())
      End If
    End If

    ' Block data is appended after images and forms with a leading slash added here. A block named
    ' "B1" numbered 30 gives "/B1 30 0 R".
    If Me.blocksData.Count > 0 Then
      For i As Integer = 0 To blocksData.Count - 1
        Dim currentPDFBlock As PDFBlockData = CType(Me.blocksData(i), PDFBlockData)
        xObjectReferences.AppendFormat("/{0} {1} 0 R" & vbLf, currentPDFBlock.Name, currentPDFBlock.ObjectID)
      Next
    End If

    If Me.imagesData.Count > 0 Then
      For i As Integer = 0 To imagesData.Count - 1
        Dim currentImage As PDFImageData = CType(Me.imagesData(i), PDFImageData)
        xObjectReferences.AppendFormat("/Image_{0} {1} 0 R" & vbLf, currentImage.Name, currentImage.ObjectID)
      Next
    End If
    ' The closing ">>" and line feed keep the three-character insertion point that the splice
    ' methods depend on.
    xObjectReferences.Append(">>" & vbLf)
    Return xObjectReferences.ToString

  End Function

  ''' <summary>
  ''' Returns "" when no source has fonts. Otherwise it returns a "/Font &lt;&lt; ... &gt;&gt;"
  ''' block in under canvas, layers, base canvas, layers, template order. An empty string lets the
  ''' splice methods create the section only when imported fonts exist.
  ''' </summary>
  Protected Overrides Function getFontsReferences() As String
    Dim fontsReferences As StringBuilder = New StringBuilder("")

    If Me.m_canvas.Fonts.Count <> 0 OrElse Me.m_canvas.Layers.FontsCount <> 0 OrElse _
      Me.canvas.Fonts.Count <> 0 OrElse Me.canvas.Layers.FontsCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.Fonts.Count <> 0) Then
      fontsReferences.Append("/Font << ")
      fontsReferences.Append(Me.m_canvas.GetFontReferences())
      fontsReferences.Append(Me.m_canvas.Layers.GetFontReferences())
      fontsReferences.Append(Me.canvas.GetFontReferences())
      fontsReferences.Append(Me.canvas.Layers.GetFontReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        fontsReferences.Append(Me.Template.Canvas.GetFontReferences())
        fontsReferences.Append(Me.Template.Canvas.Layers.GetFontReferences())
      End If
      fontsReferences.Append(">>" & vbLf)

    End If
    Return fontsReferences.ToString
  End Function

  ''' <summary>
  ''' Same pattern as the font references, for pattern resources. The result ends with "&gt;&gt;"
  ''' and a line feed so later splicing inserts before the close.
  ''' </summary>
  Protected Overrides Function getPatternsReferences() As String
    Dim patternsReferences As StringBuilder = New StringBuilder("")
    If Me.m_canvas.Patterns.Count <> 0 OrElse Me.m_canvas.Layers.PatternsCount <> 0 OrElse _
      Me.canvas.Patterns.Count <> 0 OrElse Me.canvas.Layers.PatternsCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.Patterns.Count <> 0) Then
      patternsReferences.Append("/Pattern << ")
      patternsReferences.Append(Me.m_canvas.GetPatternReferences())
      patternsReferences.Append(Me.m_canvas.Layers.GetPatternReferences())
      patternsReferences.Append(Me.canvas.GetPatternReferences())
      patternsReferences.Append(Me.canvas.Layers.GetPatternReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        patternsReferences.Append(Me.Template.Canvas.GetPatternReferences())
        patternsReferences.Append(Me.Template.Canvas.Layers.GetPatternReferences())
      End If
      patternsReferences.Append(">>" + vbLf)
    End If

    Return patternsReferences.ToString
  End Function

  ''' <summary>
  ''' Gathers ExtGState references from all canvases in the same source order. The result is "" when
  ''' every source count is zero.
  ''' </summary>
  Protected Overrides Function getGraphicStatesReferences() As String
    Dim graphicStateReferences As StringBuilder = New StringBuilder("")

    If Me.m_canvas.GraphicStates.Count <> 0 OrElse Me.m_canvas.Layers.GraphicStatesCount <> 0 OrElse _
   Me.canvas.GraphicStates.Count <> 0 OrElse Me.canvas.Layers.GraphicStatesCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.GraphicStates.Count <> 0) Then
      graphicStateReferences.Append("/ExtGState << ")
      graphicStateReferences.Append(Me.m_canvas.GetGraphicStateReferences())
      graphicStateReferences.Append(Me.m_canvas.Layers.GetGraphicStateReferences())
      graphicStateReferences.Append(Me.canvas.GetGraphicStateReferences())
      graphicStateReferences.Append(Me.canvas.Layers.GetGraphicStateReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        graphicStateReferences.Append(Me.Template.Canvas.GetGraphicStateReferences())
        graphicStateReferences.Append(Me.Template.Canvas.Layers.GetGraphicStateReferences())
      End If
      graphicStateReferences.Append(">>" & vbLf)
    End If

    Return graphicStateReferences.ToString
  End Function


  ''' <summary>
  ''' Colour space references follow the same source order. Only the template canvas's own count is
  ''' tested, not its layers' count.
  ''' </summary>
  Protected Overrides Function getColorSpacesReferences() As String
    Dim colorSpaceReferences As StringBuilder = New StringBuilder("")


    If Me.m_canvas.ColorSpaces.Count <> 0 OrElse Me.m_canvas.Layers.ColorSpacesCount <> 0 OrElse _
      Me.canvas.ColorSpaces.Count <> 0 OrElse Me.canvas.Layers.ColorSpacesCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.ColorSpaces.Count <> 0) Then
      colorSpaceReferences.Append("/ColorSpace << ")
      colorSpaceReferences.Append(Me.m_canvas.GetColorSpaceReferences())
      colorSpaceReferences.Append(Me.m_canvas.Layers.GetColorSpaceReferences())
      colorSpaceReferences.Append(Me.canvas.GetColorSpaceReferences())
      colorSpaceReferences.Append(Me.canvas.Layers.GetColorSpaceReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        colorSpaceReferences.Append(Me.Template.Canvas.GetColorSpaceReferences())
        colorSpaceReferences.Append(Me.Template.Canvas.Layers.GetColorSpaceReferences())
      End If
      colorSpaceReferences.Append(">>" & vbLf)
    End If

    Return colorSpaceReferences.ToString
  End Function

  ''' <summary>
  ''' Any layer on the under canvas, base canvas or template canvas is enough to emit /Properties,
  ''' even if no properties count is non-zero.
  ''' </summary>
  Protected Overrides Function getPropertiesReferences() As String
    Dim propertiesReferences As StringBuilder = New StringBuilder("")
    If Me.m_canvas.Layers.Count <> 0 OrElse Me.m_canvas.Layers.PropertiesCount <> 0 OrElse _
      Me.canvas.Layers.Count <> 0 OrElse Me.canvas.Layers.PropertiesCount <> 0 OrElse _
      (Me.ApplyTemplate AndAlso Not Me.Template Is Nothing AndAlso Me.Template.Canvas.Layers.Count <> 0) Then
      propertiesReferences.Append("/Properties << ")
      propertiesReferences.Append(Me.m_canvas.GetPropertiesReferences())
      propertiesReferences.Append(Me.m_canvas.Layers.GetPropertiesReferences())
      propertiesReferences.Append(Me.canvas.GetPropertiesReferences())
      propertiesReferences.Append(Me.canvas.Layers.GetPropertiesReferences())
      If Me.ApplyTemplate AndAlso Not Me.Template Is Nothing Then
        propertiesReferences.Append(Me.Template.Canvas.GetPropertiesReferences())
        propertiesReferences.Append(Me.Template.Canvas.Layers.GetPropertiesReferences())
      End If
      propertiesReferences.Append(">>" & vbLf)
    End If

    Return propertiesReferences.ToString
  End Function


#End Region

#Region " Init Page Images  ImageBlocks Fonts Patterns ClolorSpaces "
  ''' <summary>
  ''' Turns imported annotations that the field factory recognises into form fields, then removes
  ''' them from rawAnnotations so they are not also written as raw annotation references. The walk
  ''' runs backwards so Remove does not shift indexes not yet visited.
  ''' </summary>
  Friend Sub InitializeTabOrderObjects()
    If Not Me.rawAnnotations Is Nothing Then
      ' Creation indexes start at Count*100 and drop by 100 per created field. With 3 convertible
      ' annotations: index 2 gets 300, index 1 gets 200, index 0 gets 100, and maxTabOrderIndex is
      ' 300.
      Dim tabOrderIndex As Integer = Me.rawAnnotations.Count * 100
      Me.maxTabOrderIndex = tabOrderIndex
      For i As Integer = Me.rawAnnotations.Count - 1 To 0 Step -1
        If TypeOf Me.rawAnnotations(i) Is PDFImportedAnnotation Then
          Dim impWidgetAnnot As PDFImportedAnnotation = CType(Me.rawAnnotations(i), PDFImportedAnnotation)
          Dim fieldFactory As New PDFFieldFactory(Me)
          Dim newField As PDFField = fieldFactory.CreateField(impWidgetAnnot)
          ' An annotation that is not a PDFImportedAnnotation, or for which CreateField returns
          ' Nothing, stays in rawAnnotations and uses up no index. If index 1 fails, index 2 gets
          ' 300 and index 0 gets 200.
          If Not newField Is Nothing Then
            newField.CreationOrderIndex = tabOrderIndex
            tabOrderIndex -= 100
            ' Fields are added last-annotation-first, so Fields order is the reverse of the
            ' annotation order; CreationOrderIndex restores the forward order.
            Me.Fields.Add(newField)
            Me.rawAnnotations.Remove(impWidgetAnnot)
          End If
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Sums stored byte lengths, not decoded sizes, of the content streams and of the buffers behind
  ''' the imported resources. Dictionary text and object headers are not counted. Any null container
  ''' or buffer on the way is treated as contributing nothing.
  ''' </summary>
  Private Function GetByteCount() As Integer
    Dim totalBytes As Integer = 0

    If Not Me.m_contentIndirectRefs Is Nothing Then
      For i As Integer = 0 To Me.m_contentIndirectRefs.Count - 1
        Dim item As PDFImportedContentStream = CType(Me.m_contentIndirectRefs(i), PDFImportedContentStream)
        totalBytes += item.Contents.Length
      Next
    End If

    If Not Me.m_rawResources Is Nothing Then
      If Not Me.m_rawResources.FontsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
          Dim item As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(i), PDFImportedReference)
          Dim fontObject As PDFFontObject = CType(item.ReferedObject, PDFFontObject)
          ' A font adds the length of its embedded font file contents only when FontData, its
          ' Buffer and Contents are all present.
          If Not fontObject.FontData Is Nothing AndAlso Not fontObject.FontData.Buffer Is Nothing AndAlso Not fontObject.FontData.Buffer.Contents Is Nothing Then
            totalBytes += fontObject.FontData.Buffer.Contents.Length
          End If

        Next
      End If

      If Not Me.m_rawResources.XObjectsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
          Dim item As PDFImportedReference = CType(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
          Dim cStream As PDFXObjectStream = CType(item.ReferedObject, PDFXObjectStream)

          totalBytes += cStream.Contents.Length

          If Not cStream.InfoDict Is Nothing AndAlso Not cStream.InfoDict.Buffer Is Nothing AndAlso Not cStream.InfoDict.Buffer.Contents Is Nothing Then
            totalBytes += cStream.InfoDict.Buffer.Contents.Length
          End If
          If Not cStream.InfoDict Is Nothing AndAlso Not cStream.InfoDict.Buffer Is Nothing AndAlso Not cStream.InfoDict.Buffer.Contents Is Nothing Then
            totalBytes += cStream.InfoDict.Buffer.Contents.Length
          End If

        Next
      End If

      If Not Me.m_rawResources.GraphicsStatesReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.GraphicsStatesReferences.Count - 1
          Dim item As PDFImportedReference = CType(Me.m_rawResources.GraphicsStatesReferences(i), PDFImportedReference)
          Dim exState As PDFGraphicsState = CType(item.ReferedObject, PDFGraphicsState)

          ' Each graphics state adds the buffer lengths of whichever of its function, blend mode,
          ' font, soft mask, halftone and transfer entries are set.
          If Not exState.Functions Is Nothing AndAlso Not exState.Functions.Buffer Is Nothing Then
            totalBytes += exState.Functions.Buffer.Length
          End If

          If Not exState.BlendMode Is Nothing AndAlso Not exState.BlendMode.Buffer Is Nothing Then
            totalBytes += exState.BlendMode.Buffer.Length
          End If

          If Not exState.Font Is Nothing AndAlso Not exState.Font.Buffer Is Nothing Then
            totalBytes += exState.Font.Buffer.Length
          End If

          If Not exState.SoftMask Is Nothing AndAlso Not exState.SoftMask.Buffer Is Nothing Then
            totalBytes += exState.SoftMask.Buffer.Length
          End If

          If Not exState.Halftone Is Nothing AndAlso Not exState.Halftone.Buffer Is Nothing Then
            totalBytes += exState.Halftone.Buffer.Length
          End If

          If Not exState.TransferFunctions Is Nothing AndAlso Not exState.TransferFunctions.Buffer Is Nothing Then
            totalBytes += exState.TransferFunctions.Buffer.Length
          End If
        Next
      End If

      If Not Me.m_rawResources.ColorSpacesReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.ColorSpacesReferences.Count - 1
          Dim item As PDFImportedReference = CType(Me.m_rawResources.ColorSpacesReferences(i), PDFImportedReference)
          Dim icc As PDFImportedColorSpace = CType(item.ReferedObject, PDFImportedColorSpace)

          If Not icc.AlternativeColorSpace Is Nothing Then
            totalBytes += icc.AlternativeColorSpace.Buffer.Length
          End If

          If Not icc.Tint Is Nothing Then
            totalBytes += icc.Tint.Buffer.Length
          End If

        Next
      End If

      If Not Me.m_rawResources.PatternsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.PatternsReferences.Count - 1
          Dim item As PDFImportedReference = CType(Me.m_rawResources.PatternsReferences(i), PDFImportedReference)
          Dim pattern As PDFArtificialTiling = CType(item.ReferedObject, PDFArtificialTiling)

          ' A pattern adds its own contents plus the contents behind its colour space buffer, each
          ' only when present.
          If Not pattern.Contents Is Nothing Then
            totalBytes += pattern.Contents.Length
          End If

          If Not pattern.SColorspace Is Nothing AndAlso Not pattern.SColorspace.Buffer Is Nothing AndAlso Not pattern.SColorspace.Buffer.Contents Is Nothing Then
            totalBytes += pattern.SColorspace.Buffer.Contents.Length
          End If

        Next
      End If

      If Not Me.m_rawResources.ShadingsReferences Is Nothing Then
        For i As Integer = 0 To m_rawResources.ShadingsReferences.Count - 1
          Dim item As PDFImportedReference = CType(m_rawResources.ShadingsReferences(i), PDFImportedReference)

          Dim shade As PDFShading = CType(item.ReferedObject, PDFShading)
          If Not shade.Functions Is Nothing AndAlso Not shade.Functions.Buffer Is Nothing Then
            totalBytes += shade.Functions.Buffer.Length
          End If
        Next
      End If
    End If

    Return totalBytes


  End Function

    ''' <summary>
    ''' Replaces the embedded data of the first TrueType font named "/" plus fontName that has
    ''' FontData. "Arial" matches a font whose FontName is "/Arial". A matching font with an
    ''' existing buffer is left alone unless overrideExistingData is True, and the loop then keeps
    ''' looking at later fonts. Returns True only when a replacement was made.
    ''' </summary>
    Public Function SetFontFile(ByVal fontName As String, ByVal fontFile As Byte(), _
          ByVal overrideExistingData As Boolean) As Boolean

        Dim ret As Boolean = False
        If Not Me.m_rawResources Is Nothing AndAlso Not Me.m_rawResources.FontsReferences Is Nothing Then
            For j As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
                Dim fontReference As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(j), PDFImportedReference)
                Dim fontObject As PDFFontObject = CType(fontReference.ReferedObject, PDFFontObject)

                If fontObject.FontName = "/" + fontName AndAlso fontObject.FontType = "/TrueType" AndAlso _
                    Not fontObject.FontData Is Nothing Then

                    If overrideExistingData OrElse fontObject.FontData.Buffer Is Nothing Then
                        Dim fontStream As New PDFImportedStream
                        ' StreamLength is set from the input array length. The contents come from
                        ' EncryptBytes with no security manager and object number 0, and the
                        ' stream is marked "/FlateDecode".
                        fontStream.StreamLength = fontFile.Length
                        fontStream.Filter = "/FlateDecode"
                        fontStream.Contents = Util.PDFUtil.EncryptBytes(fontFile, Nothing, 0)
                        fontObject.FontData.Buffer = fontStream
                        ret = True
                        ' Stops at the first replacement, so duplicates of the same font name keep
                        ' their old data.
                        Exit For
                    End If
                End If
            Next
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Does nothing when the page has no imported resources. The colour space comes from the owner
    ''' document, or RGB when the page has no owner, and the replacement itself is done by
    ''' ReplaceXObject.
    ''' </summary>
    Public Sub ReplaceImage(ByVal imageID As String, ByVal newImage As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFImage)

        If Not (Me.m_rawResources Is Nothing) Then

            Dim colorSpaceValue As ColorSpace
            If Not ownerDocument Is Nothing Then
                colorSpaceValue = ownerDocument.ColorSpace
            Else
                colorSpaceValue = ColorSpace.RGB
            End If
            Me.m_rawResources.ReplaceXObject(imageID, newImage, colorSpaceValue)

        End If

    End Sub


    ''' <summary>
    ''' Same as the ID overload but selects the XObject by position, with the same RGB fallback when
    ''' there is no owner document.
    ''' </summary>
    Public Sub ReplaceImage(ByVal imageIndex As Integer, ByVal newImage As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFImage)
        If Not (Me.m_rawResources Is Nothing) Then
            Dim colorSpaceValue As ColorSpace
            If Not ownerDocument Is Nothing Then
                colorSpaceValue = ownerDocument.ColorSpace
            Else
                colorSpaceValue = ColorSpace.RGB
            End If
            Me.m_rawResources.ReplaceXObject(imageIndex, newImage, colorSpaceValue)

        End If
    End Sub

    ''' <summary>
    ''' Under canvas objects are processed first, then its layers, then the base page, all with the
    ''' same starting objID.
    ''' </summary>
    Friend Overrides Sub AssignIDToFontsAndImagesObjects(ByVal objID As Integer)

        m_canvas.AssignIDToImagesAndFontsObjects(objID)

        m_canvas.Layers.AssignIDToImagesAndFontsObjects(objID)

        MyBase.AssignIDToFontsAndImagesObjects(objID)

    End Sub

    ''' <summary>
    ''' Calls AssignObjectToFirstPage(firstPageID) on every resource object this page owns. The
    ''' lists are visited in the order of AssignIDToResourceObjects and SaveObjects, plus the block
    ''' data. The base page runs last.
    ''' </summary>
    Friend Overrides Sub AssignResourcesToFirstPage(ByVal firstPageID As Integer)
        If Not pageGroup Is Nothing Then
            pageGroup.AssignObjectToFirstPage(firstPageID)
        End If

        If Not Me.m_rawResources Is Nothing Then

            If Not m_rawResources.FontsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(i), PDFImportedReference)
                    Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.XObjectsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
                    Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.GraphicsStatesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.GraphicsStatesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.GraphicsStatesReferences(i), PDFImportedReference)
                    Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.ColorSpacesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.ColorSpacesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ColorSpacesReferences(i), PDFImportedReference)
                    Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.PatternsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.PatternsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PatternsReferences(i), PDFImportedReference)
                    Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.ShadingsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.ShadingsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ShadingsReferences(i), PDFImportedReference)
                    Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not m_rawResources.PropertiesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.PropertiesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PropertiesReferences(i), PDFImportedReference)
                    Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

        End If

        For Each fontentry As DictionaryEntry In m_canvas.Fonts
            ' Every value in the under canvas font table is expected to be a PDFFontResource.
            Dim currPDFFont As PDFFontResource = TryCast(fontentry.Value, PDFFontResource)
            currPDFFont.AssignObjectToFirstPage(firstPageID)
        Next

        For i As Integer = 0 To Me.m_canvas.Images.Count - 1
            TryCast(Me.m_canvas.Images(i), PDFImageData).AssignObjectToFirstPage(firstPageID)
        Next

        For i As Integer = 0 To blocksData.Count - 1
            TryCast(Me.blocksData(i), PDFBlockData).AssignObjectToFirstPage(firstPageID)
        Next

        For i As Integer = 0 To Me.m_canvas.Patterns.Count - 1
            Dim currBrush As PDFCustomBrush = CType(Me.m_canvas.Patterns(i), PDFCustomBrush)
            currBrush.Pattern.AssignObjectToFirstPage(firstPageID)
        Next

        For i As Integer = 0 To Me.m_canvas.GraphicStates.Count - 1
            Dim currGState As PDFGraphicState = CType(Me.m_canvas.GraphicStates(i), PDFGraphicState)
            currGState.AssignObjectToFirstPage(firstPageID)
        Next

        For i As Integer = 0 To Me.m_canvas.ColorSpaces.Count - 1
            Dim currCSpace As PDFColorSpace = CType(Me.m_canvas.ColorSpaces(i), PDFColorSpace)
            ' For an imported separation colour space, the call goes to the wrapped ImportedObject
            ' instead of the wrapper, matching how numbering and saving treat it.
            Dim importedCspace As PDFImportedSeparationColorSpace = TryCast(currCSpace, PDFImportedSeparationColorSpace)
            If Not importedCspace Is Nothing Then
                importedCspace.ImportedObject.AssignObjectToFirstPage(firstPageID)
            Else
                currCSpace.AssignObjectToFirstPage(firstPageID)
            End If
        Next

        For i As Integer = 0 To m_canvas.Layers.Count - 1
            m_canvas.Layers(i).AssignObjectToFirstPage(firstPageID)
        Next

        ' Content imported onto the under canvas carries its own resource lists, walked with the
        ' same per-list casts as the page's raw resources.
        For i As Integer = 0 To m_canvas.ImportedLayers.Count - 1
            Dim contentItem As PDFImportedContentLayer = CType(m_canvas.ImportedLayers(i), PDFImportedContentLayer)
            Dim impContent As PDFImportedContent = contentItem.Layer

            If Not impContent.Resources.FontsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.FontsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.FontsReferences(j), PDFImportedReference)
                    Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.XObjectsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.XObjectsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.XObjectsReferences(j), PDFImportedReference)
                    Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.GraphicsStatesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.GraphicsStatesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.GraphicsStatesReferences(j), PDFImportedReference)
                    Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.ColorSpacesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.ColorSpacesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ColorSpacesReferences(j), PDFImportedReference)
                    Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.PatternsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.PatternsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PatternsReferences(j), PDFImportedReference)
                    Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.ShadingsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.ShadingsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ShadingsReferences(j), PDFImportedReference)
                    Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If

            If Not impContent.Resources.PropertiesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.PropertiesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PropertiesReferences(j), PDFImportedReference)
                    Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
                    currItem.AssignObjectToFirstPage(firstPageID)
                Next
            End If
        Next

        ' Layer-imported resources are handled in a second pass after the imported content, the
        ' same position they take in the numbering and saving walks.
        For i As Integer = 0 To m_canvas.Layers.Count - 1
            m_canvas.Layers(i).AssignImportedResourceObjectsToFirstPage(firstPageID)
        Next

        MyBase.AssignResourcesToFirstPage(firstPageID)
    End Sub


    ''' <summary>
    ''' Numbers the resources this page writes, in the same walk order SaveObjects uses. Each object
    ''' is numbered only when MatchesSaveMode(objectMode) is True, and SaveObjects applies the same test
    ''' with the same mode. Keep the two walks in step, so every object numbered here is also
    ''' written there. pdfObjectID is ByRef and advances as numbers are taken.
    ''' </summary>
    Friend Overrides Sub AssignIDToResourceObjects(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer, ByVal objectMode As PDFSaveMode)
        ' The page group is numbered first, before any raw resource, and SaveObjects writes it
        ' first too.
        If Not pageGroup Is Nothing AndAlso pageGroup.MatchesSaveMode(objectMode) Then
            pageGroup.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If Not Me.m_rawResources Is Nothing Then

            If Not m_rawResources.FontsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(i), PDFImportedReference)
                    Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.XObjectsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
                    Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.GraphicsStatesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.GraphicsStatesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.GraphicsStatesReferences(i), PDFImportedReference)
                    Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.ColorSpacesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.ColorSpacesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ColorSpacesReferences(i), PDFImportedReference)
                    Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.PatternsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.PatternsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PatternsReferences(i), PDFImportedReference)
                    Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.ShadingsReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.ShadingsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ShadingsReferences(i), PDFImportedReference)
                    Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not m_rawResources.PropertiesReferences Is Nothing Then
                For i As Integer = 0 To Me.m_rawResources.PropertiesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PropertiesReferences(i), PDFImportedReference)
                    Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

        End If

        For Each fontentry As DictionaryEntry In m_canvas.Fonts
            Dim currPDFFont As PDFFontResource = TryCast(fontentry.Value, PDFFontResource)
            If currPDFFont.MatchesSaveMode(objectMode) Then
                currPDFFont.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next

        For i As Integer = 0 To Me.m_canvas.Images.Count - 1
            Dim currImage As PDFImageData = TryCast(Me.m_canvas.Images(i), PDFImageData)
            If currImage.MatchesSaveMode(objectMode) Then
                currImage.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next

        For i As Integer = 0 To Me.m_canvas.Patterns.Count - 1
            Dim currBrush As PDFCustomBrush = CType(Me.m_canvas.Patterns(i), PDFCustomBrush)
            If currBrush.Pattern.MatchesSaveMode(objectMode) Then
                currBrush.Pattern.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next

        For i As Integer = 0 To Me.m_canvas.GraphicStates.Count - 1
            Dim currGState As PDFGraphicState = CType(Me.m_canvas.GraphicStates(i), PDFGraphicState)
            If currGState.MatchesSaveMode(objectMode) Then
                currGState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next

        For i As Integer = 0 To Me.m_canvas.ColorSpaces.Count - 1
            Dim currCSpace As PDFColorSpace = CType(Me.m_canvas.ColorSpaces(i), PDFColorSpace)
            ' For an imported separation colour space, the test runs on the wrapper but the number
            ' goes to its ImportedObject. SaveObjects writes that same ImportedObject, so the
            ' number and the written object agree.
            Dim importedCspace As PDFImportedSeparationColorSpace = TryCast(currCSpace, PDFImportedSeparationColorSpace)
            If Not importedCspace Is Nothing Then
                If importedCspace.MatchesSaveMode(objectMode) Then
                    importedCspace.ImportedObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            ElseIf currCSpace.MatchesSaveMode(objectMode) Then
                currCSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next

        ' Each under canvas layer numbers its own resources with the same save mode filter before
        ' the imported content is reached.
        For i As Integer = 0 To m_canvas.Layers.Count - 1
            m_canvas.Layers(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode, objectMode)
        Next

        For i As Integer = 0 To m_canvas.ImportedLayers.Count - 1
            Dim contentItem As PDFImportedContentLayer = CType(m_canvas.ImportedLayers(i), PDFImportedContentLayer)
            Dim impContent As PDFImportedContent = contentItem.Layer

            If Not impContent.Resources.FontsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.FontsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.FontsReferences(j), PDFImportedReference)
                    Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.XObjectsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.XObjectsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.XObjectsReferences(j), PDFImportedReference)
                    Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.GraphicsStatesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.GraphicsStatesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.GraphicsStatesReferences(j), PDFImportedReference)
                    Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.ColorSpacesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.ColorSpacesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ColorSpacesReferences(j), PDFImportedReference)
                    Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.PatternsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.PatternsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PatternsReferences(j), PDFImportedReference)
                    Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.ShadingsReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.ShadingsReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ShadingsReferences(j), PDFImportedReference)
                    Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If

            If Not impContent.Resources.PropertiesReferences Is Nothing Then
                For j As Integer = 0 To impContent.Resources.PropertiesReferences.Count - 1
                    Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PropertiesReferences(j), PDFImportedReference)
                    Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
                    If currItem.MatchesSaveMode(objectMode) Then
                        currItem.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                Next
            End If
        Next

        ' Layers' imported resources are numbered after all imported content, mirroring
        ' SaveImportedResources in SaveObjects.
        For i As Integer = 0 To m_canvas.Layers.Count - 1
            m_canvas.Layers(i).AssignIDToImportedResources(saveSessionID, pdfObjectID, assignMode, objectMode)
        Next

        ' The base page's resources are numbered last, after everything this class adds, and
        ' SaveObjects also writes them last.
        MyBase.AssignIDToResourceObjects(saveSessionID, pdfObjectID, assignMode, objectMode)

    End Sub

    ''' <summary>
    ''' Content streams are numbered in the order under canvas, its layers, then the base page.
    ''' SaveContentStreams, GetContentStreamReferences and CreateContentStreams use the same order,
    ''' so the /Contents references line up with the numbered streams.
    ''' </summary>
    Protected Friend Overrides Sub AssignIDToContentStreams(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        m_canvas.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
        m_canvas.Layers.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
        MyBase.AssignIDToContentStreams(saveSessionID, pdfObjectID, assignMode)
    End Sub

#End Region
#Region "Save Objects"


  ''' <summary>
  ''' Writes every resource object that passes MatchesSaveMode(saveID), in the order used by
  ''' AssignIDToResourceObjects. The raw imported resources come first, then the under canvas lists
  ''' and layers, then content imported onto the under canvas, then the layers' imported resources,
  ''' and finally the base page.
  ''' </summary>
  Friend Overrides Sub SaveObjects(ByVal doc As PDFDocument, ByVal pdfStream As Stream, ByVal saveID As PDFSaveMode)
    ' The page group is written first, in the same position it takes in the numbering walk.
    If Not pageGroup Is Nothing AndAlso pageGroup.MatchesSaveMode(saveID) Then
      pageGroup.SaveObject(doc, pdfStream)
    End If

    If Not Me.m_rawResources Is Nothing Then

      If Not m_rawResources.FontsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.FontsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.FontsReferences(i), PDFImportedReference)
          Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.XObjectsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.XObjectsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.XObjectsReferences(i), PDFImportedReference)
          Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.GraphicsStatesReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.GraphicsStatesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.GraphicsStatesReferences(i), PDFImportedReference)
          Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.ColorSpacesReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.ColorSpacesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ColorSpacesReferences(i), PDFImportedReference)
          Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.PatternsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.PatternsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PatternsReferences(i), PDFImportedReference)
          Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.ShadingsReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.ShadingsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.ShadingsReferences(i), PDFImportedReference)
          Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not m_rawResources.PropertiesReferences Is Nothing Then
        For i As Integer = 0 To Me.m_rawResources.PropertiesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(Me.m_rawResources.PropertiesReferences(i), PDFImportedReference)
          Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

    End If

    For Each fontentry As DictionaryEntry In m_canvas.Fonts
      Dim currPDFFont As PDFFontResource = TryCast(fontentry.Value, PDFFontResource)
      If currPDFFont.MatchesSaveMode(saveID) Then
        currPDFFont.SaveObject(doc, pdfStream)
      End If
    Next

    For i As Integer = 0 To Me.m_canvas.Images.Count - 1
      Dim currImage As PDFImageData = TryCast(Me.m_canvas.Images(i), PDFImageData)
      If currImage.MatchesSaveMode(saveID) Then
        currImage.SaveObject(doc, pdfStream)
      End If
    Next

    For i As Integer = 0 To Me.m_canvas.Patterns.Count - 1
      Dim currBrush As PDFCustomBrush = CType(Me.m_canvas.Patterns(i), PDFCustomBrush)
      If currBrush.Pattern.MatchesSaveMode(saveID) Then
        currBrush.Pattern.SaveObject(doc, pdfStream)
      End If
    Next

    For i As Integer = 0 To Me.m_canvas.GraphicStates.Count - 1
      Dim currGState As PDFGraphicState = CType(Me.m_canvas.GraphicStates(i), PDFGraphicState)
      If currGState.MatchesSaveMode(saveID) Then
        currGState.SaveObject(doc, pdfStream)
      End If
    Next

    For i As Integer = 0 To Me.m_canvas.ColorSpaces.Count - 1
      Dim currCSpace As PDFColorSpace = CType(Me.m_canvas.ColorSpaces(i), PDFColorSpace)
      Dim impCspace As PDFImportedSeparationColorSpace = TryCast(currCSpace, PDFImportedSeparationColorSpace)

      ' As in numbering, a separation colour space that passes the save mode test is written
      ' through its ImportedObject instead of itself.
      If Not impCspace Is Nothing Then
        If impCspace.MatchesSaveMode(saveID) Then
          impCspace.ImportedObject.SaveObject(doc, pdfStream)
        End If
      ElseIf currCSpace.MatchesSaveMode(saveID) Then
        currCSpace.SaveObject(doc, pdfStream)
      End If
    Next

    For i As Integer = 0 To m_canvas.Layers.Count - 1
      m_canvas.Layers(i).SaveResources(doc, pdfStream, saveID)
    Next

    For i As Integer = 0 To m_canvas.ImportedLayers.Count - 1
      Dim contentItem As PDFImportedContentLayer = CType(m_canvas.ImportedLayers(i), PDFImportedContentLayer)
      Dim impContent As PDFImportedContent = contentItem.Layer

      If Not impContent.Resources.FontsReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.FontsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.FontsReferences(j), PDFImportedReference)
          Dim currItem As PDFFontObject = CType(currInfoObj.ReferedObject, PDFFontObject)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.XObjectsReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.XObjectsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.XObjectsReferences(j), PDFImportedReference)
          Dim currItem As PDFXObjectStream = CType(currInfoObj.ReferedObject, PDFXObjectStream)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.GraphicsStatesReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.GraphicsStatesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.GraphicsStatesReferences(j), PDFImportedReference)
          Dim currItem As PDFGraphicsState = CType(currInfoObj.ReferedObject, PDFGraphicsState)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.ColorSpacesReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.ColorSpacesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ColorSpacesReferences(j), PDFImportedReference)
          Dim currItem As PDFImportedColorSpace = CType(currInfoObj.ReferedObject, PDFImportedColorSpace)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.PatternsReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.PatternsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PatternsReferences(j), PDFImportedReference)
          Dim currItem As PDFArtificialTiling = CType(currInfoObj.ReferedObject, PDFArtificialTiling)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.ShadingsReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.ShadingsReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.ShadingsReferences(j), PDFImportedReference)
          Dim currItem As PDFShading = CType(currInfoObj.ReferedObject, PDFShading)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If

      If Not impContent.Resources.PropertiesReferences Is Nothing Then
        For j As Integer = 0 To impContent.Resources.PropertiesReferences.Count - 1
          Dim currInfoObj As PDFImportedReference = CType(impContent.Resources.PropertiesReferences(j), PDFImportedReference)
          Dim currItem As PDFImportedObject = CType(currInfoObj.ReferedObject, PDFImportedObject)
          If currItem.MatchesSaveMode(saveID) Then
            currItem.SaveObject(doc, pdfStream)
          End If
        Next
      End If
    Next

    For i As Integer = 0 To m_canvas.Layers.Count - 1
      m_canvas.Layers(i).SaveImportedResources(doc, pdfStream, saveID)
    Next

    ' The base page's own objects go last, the same position they take in
    ' AssignIDToResourceObjects.
    MyBase.SaveObjects(doc, pdfStream, saveID)

  End Sub


#End Region

#Region " Save Annotation Objects "

  ''' <summary>
  ''' Writes under canvas links and then base canvas links. That is the order SavePageObject uses
  ''' when it lists link references in /Annots.
  ''' </summary>
  Protected Friend Overrides Sub SaveLinkObjects(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

    For i As Integer = 0 To m_canvas.Links.Count - 1
      Dim link As PDFLink = TryCast(m_canvas.Links(i), PDFLink)

      link.SaveObject(doc, pdfStream)
    Next

    For i As Integer = 0 To canvas.Links.Count - 1
      Dim link As PDFLink = TryCast(canvas.Links(i), PDFLink)

      link.SaveObject(doc, pdfStream)
    Next

  End Sub

#End Region
#Region " Save Page Contents "

  ''' <summary>
  ''' Under canvas streams come first, then its layers, then the base page, matching the numbering
  ''' and /Contents order.
  ''' </summary>
  Protected Friend Overrides Sub SaveContentStreams(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        m_canvas.SaveContentStreams(doc, pdfStream)
        m_canvas.Layers.SaveContentStreams(doc, pdfStream)
        MyBase.SaveContentStreams(doc, pdfStream)

    End Sub

#End Region

#Region "ContentStreamsProcessing"
    ''' <summary>
    ''' Joins the references in under canvas, layers, base order. SavePageObject places this string
    ''' inside /Contents, so the under canvas is painted first.
    ''' </summary>
    Protected Friend Overrides Function GetContentStreamReferences() As String
        Dim conStreams As String = ""

        conStreams &= m_canvas.GetContentStreamReferences()
        conStreams &= m_canvas.Layers.GetContentStreamReferences
        conStreams &= MyBase.GetContentStreamReferences()

        Return conStreams

    End Function

    ''' <summary>
    ''' Streams are created in the same under canvas, layers, base order used for numbering,
    ''' referencing and saving them.
    ''' </summary>
    Protected Friend Overrides Sub CreateContentStreams()

        m_canvas.CreateContentStreams()
        m_canvas.Layers.CreateContentStreams()
        MyBase.CreateContentStreams()

    End Sub
#End Region
End Class

End Namespace
