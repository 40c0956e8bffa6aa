Imports System.IO
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Math
Imports GARSALIX.Components.PDF4NET.Graphics
Imports pdf4net_symbol00001
Imports pdf4net_symbol00004

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
#If Not REMOVE_INTERACTIVE_OPERATIONS Then

'''<summary>
'''Helper class for construction links inside document.
'''</summary>
''' <remarks>This class is abstract and cannot be instantiate directly. For specific usage use one of the next sub-classes 
''' <link PDFAreaDocLink, PDF4NET>PDFAreaDocLink</link>, <link PDFAreaFileLink, PDF4NET>PDFAreaFileLink</link>.</remarks>
	<System.Runtime.InteropServices.ComVisible(True)>  _
    Public MustInherit Class PDFLink
        Inherits PDFRectangularObject
#Region "Fields Area"
        '''<summary>Holds the offset position of this link</summary>
        Private m_offset As Long
        '''<summary>Pen used to establish border lines and color.</summary>
        Private m_borderPen As PDFPen
#End Region

#Region "Constructors"
        '''<summary>Default constructor.This create a link with default border properties. Border was done with <see cref="PDFColor">black color</see> and 1 line width. 				
        ''' </summary>
        Public Sub New()
            MyBase.New()
            '''This ensure border was draw and assignee one default PDFPen.
            Me.m_borderPen = New PDFPen(New PDFColor, 1)
        End Sub

        '''<summary>Constructs a link with the specified <paramref name="left"/>, <paramref name="top"/>
        '''<paramref name="width"/>, <paramref name="height"/> and border pen.</summary>
        '''<param name="left">Left coordinate.</param>
        '''<param name="top">Top coordinate.</param>
        '''<param name="width">Width of the link.</param>
        '''<param name="height">Height of the link.</param>
        '''<param name="borderPen">Pen used to establish borderline and color.</param>
        Public Sub New(ByVal left As Single, _
                       ByVal top As Single, _
                       ByVal width As Single, _
                       ByVal height As Single, _
                       ByVal borderPen As PDFPen)
            '''Initialize base object...
            MyBase.New(Nothing, Nothing, left, top, width, height)
            '''and respective border pen.
            Me.m_borderPen = borderPen
        End Sub

        '''<summary>Constructs a link with the specified <paramref name="rect"/> and border <paramref name="borderPen"/>.</summary>
        Public Sub New(ByVal rect As RectangleF, _
                       ByVal borderPen As PDFPen)
            ''' Initialize object with zero border width and no fill.
            MyBase.New(Nothing, Nothing, rect.Left, rect.Top, rect.Width, rect.Height)
            ''' Setting pen for border.
            Me.m_borderPen = borderPen
        End Sub
#End Region

#Region "Properties Area"
        ''' <summary>Hides public property '''Brush of PDFRectangularObject class because dose not take effect in links.</summary>
        Private Overloads Property Brush() As PDFBrush
            Get
                '''Hides Brush property of base class, because links dose not take a color fill.
                Return Nothing
            End Get
            Set(ByVal Value As PDFBrush)
                '''Do nothing.
            End Set
        End Property

        ''' <summary>Gets or sets <see cref="PDFPen">pen</see> object used to draw border of this.</summary>
        Public Property BorderPen() As PDFPen
            Get
                Return Me.m_borderPen
            End Get
            Set(ByVal Value As PDFPen)
                ' Nothing is allowed here; the link is then written with a zero-width border.
                Me.m_borderPen = Value
            End Set
        End Property
#End Region

#Region "Internal Methods"

        ''' <summary>Creates the link action.</summary>
        Friend Overridable Sub CreateLinkAction()
        End Sub

        ''' <summary>
        ''' Sets the link area before the link is written; a text link measures its text here.
        ''' </summary>
        Friend Overridable Sub pdf4net_symbol00007()
        End Sub

        ''' <summary>
        ''' Writes nothing, so a link adds no drawing to the page content. Its annotation is
        ''' produced by RenderLinkObject or SaveObject.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, _
                                    ByRef bytesWritten As Integer)
        End Sub

        ''' <summary>Writes this link annotation and its action object to <paramref name="stream"/>.</summary>
        ''' <param name="stream">Stream where the object will be writing.</param>
        ''' <param name="bytesWritten"></param>
        Friend Overridable Sub RenderLinkObject(ByVal stream As Stream, _
                                                ByRef bytesWritten As Int32)
            '''Render base...
            MyBase.pdf4net_symbol00003(stream, bytesWritten)
            '''Setting width of rectangle.
            Width = Abs(Width)
            '''Setting height of rectangle.
            Height = Abs(Height)
            '''Strings builder for construction page formatted string.
            Dim sb As New System.Text.StringBuilder(64)
            ' Width and Height were just made non-negative and stay that way on this object, so
            ' the converted rectangle never has a negative size.
            Dim rect As New RectangleF(ownerCanvas.LogicalUnit.ToPDFUnitX(Left), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitY(Top), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitX(Width), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitY(Height))

            ' A PDF /Rect takes the lower-left and upper-right corners rather than a position and
            ' size, so the converted rectangle is turned into its corners here.
            Dim annotRect As PDFRect = PDFSpecificationHelper.CreatePDFRect(rect, ownerCanvas.Page, 0)

            '''Appends base link information to builder...
            sb.AppendFormat("{0} 0 obj"  + ControlChars.Lf + "<<"  + ControlChars.Lf + _
                            "/Type /Annot"  + ControlChars.Lf + "/Subtype /Link"  + ControlChars.Lf + _
                            "/Rect [{1:0.####} {2:0.####} {3:0.####} {4:0.####}]"  + ControlChars.Lf + "/A {5} 0 R"  + ControlChars.Lf, _
                            objectID, _
                            annotRect.LLX, _
                            annotRect.LLY, _
                            annotRect.URX, _
                            annotRect.URY, _
                            objectID + 1L)

            ' /Border [0 0 w] gives square corners and a border as wide as the pen. /C takes the
            ' pen color as its ToString writes it.
            If Not Me.m_borderPen Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Border [0 0 {0:0.####}]"  + ControlChars.Lf + "/C [{1}]"  + ControlChars.Lf, _
                                Me.m_borderPen.Width, _
                                Me.m_borderPen.Color.ToString)
            Else
                ' With no pen the border width is 0, so no border is drawn whatever /C holds.
                sb.Append("/Border [0 0 0]"  + ControlChars.Lf + "/C [1 1 1]"  + ControlChars.Lf)
            End If

            sb.Append(">>"  + ControlChars.Lf + "endobj"  + ControlChars.Lf)
            Me.writeStringToStream(stream, sb.ToString)
            '''works in next link action...
            Me.m_offset = stream.Position
            ' m_offset was taken at the start of this second object, so WriteObjectOffset can list
            ' the action's position right after the annotation's own entry.
            Dim linkDictBuilder As New StringBuilder(64)
            ' The action is written as its own object, numbered one above this link to match the
            ' "/A {5} 0 R" reference above. CreateLinkDictionary(True) is called so that a file
            ' link numbers its file specification for that object.
            linkDictBuilder.AppendFormat("{0} 0 obj" + ControlChars.Lf + "<<{1}>>" + Chr(13) + "endobj" + ControlChars.Lf, _
                                         Me.ObjectID + 1L, _
                                         CreateLinkDictionary(True))
            Me.writeStringToStream(stream, linkDictBuilder.ToString)
            bytesWritten += 1
        End Sub

        ''' <summary>Offset at file to write link object.</summary>
        Friend Overrides Sub WriteObjectOffset(ByVal stream As Stream)
            ' The base entry must come first, because entries follow object-number order and the
            ' action's number is one above the annotation's.
            MyBase.WriteObjectOffset(stream)
            ' The capacity matches the fixed 20-byte entry length.
            Dim sb As New StringBuilder(20)
            ' One cross-reference entry holds a ten-digit offset, generation 00000 and the in-use
            ' flag n, then a space and CR, 20 bytes in all. Offset 1234 gives "0000001234 00000 n
            ' " followed by CR.
            sb.AppendFormat("{0:0000000000} 00000 n "  + ControlChars.Cr, _
                            Me.m_offset)
            Me.writeStringToStream(stream, sb.ToString)
        End Sub

#End Region

#Region "Protected Methods"
        ''' <summary>Save this PDFLink object to the respective stream of <paramref name="doc"/>.</summary>
        ''' <param name="doc"><see cref="PDFDocument">Document</see> to save.</param>	
        ''' <remarks>If this PDFLink object return true when call <see cref="PDFBaseObject.IsSaved">PDFBaseObject.IsSaved</see>  
        ''' function then return and do not save object, else invoke <see cref="PDFBaseObject.SaveObject">PDFBaseObject.SaveObject</see> 
        ''' that do the work.</remarks>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, _
                                                  ByVal pdfStream As Stream)
            '''if already saved then return.
            If Me.IsSaved(doc.GetSaveSessionID()) Then Return
            '''save base object...
            MyBase.SaveObject(doc, pdfStream)
            '''create a link action...
            Me.CreateLinkAction()
            Me.pdf4net_symbol00007()
            '''Setting width of rectangle.
            Width = Abs(Width)
            '''Setting height of rectangle.
            Height = Abs(Height)
            '''Strings builder for construction page formatted string.
            Dim sb As New StringBuilder(64)
            ' Unlike RenderLinkObject, this path embeds the action dictionary inside the
            ' annotation. Only one object id is used, and CreateLinkDictionary gets False.
            Dim rect As New RectangleF(ownerCanvas.LogicalUnit.ToPDFUnitX(Left), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitY(Top), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitX(Width), _
                                       ownerCanvas.LogicalUnit.ToPDFUnitY(Height))

            Dim annotRect As PDFRect = PDFSpecificationHelper.CreatePDFRect(rect, ownerCanvas.Page, 0)

            '''Appends base link information to builder...
            sb.AppendFormat("{0} 0 obj"  + ControlChars.Lf + "<<"  + ControlChars.Lf + _
                            "/Type /Annot"  + ControlChars.Lf + "/Subtype /Link"  + ControlChars.Lf + _
                            "/Rect [{1:0.####} {2:0.####} {3:0.####} {4:0.####}]"  + ControlChars.Lf + "/A <<{5}>>" + ControlChars.Lf, _
                            objectID, _
                            annotRect.LLX, _
                            annotRect.LLY, _
                            annotRect.URX, _
                            annotRect.URY, _
                            CreateLinkDictionary(False))
            '''Appends information of border to link.
            If Not Me.m_borderPen Is Nothing Then
                ' The border rules here are the same as in RenderLinkObject.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Border [0 0 {0:0.####}]"  + ControlChars.Lf + "/C [{1}]"  + ControlChars.Lf, _
                                Me.m_borderPen.Width, _
                                Me.m_borderPen.Color.ToString)
            Else
                sb.Append("/Border [0 0 0]"  + ControlChars.Lf + "/C [1 1 1]"  + ControlChars.Lf)
            End If
            sb.Append(">>"  + ControlChars.Lf + "endobj"  + ControlChars.Lf)
            ' The position is read before and after writing, so the registered length is exactly
            ' the bytes WriteObjectToStream added. pdfStream must support Position.
            Dim offset As Long = pdfStream.Position
            '''Write object to output stream.
            Me.WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Long = pdfStream.Position
            '''Save link length into document
            doc.UpdateCrossRefList(objectID, endOffset - offset)
        End Sub

#End Region

#Region "Abstract Methods"
        ''' <summary>Creates link dictionary action.</summary>
        ''' <param name="objIsNothing">Defines if PDF object is defined.</param>
        ''' <remarks>For some types in link action would ve created PDF object. This method establish the
        ''' according description object referenced. if <paramref name="objIsNothing"/> is true then should
        ''' be described, else the link action dictionary must reference the object created.</remarks>
        Friend MustOverride Function CreateLinkDictionary(ByVal objIsNothing As Boolean) As String
#End Region

    End Class

#Region "Public Links classes"

    ''' <summary>Class for represent and work with a link to a page into document.</summary>
    ''' <remarks>You can add an area link object for a page in a document with method 
    ''' <link PDFPage.AddLinkToPage, PDF4NET      >AddLinkToPage</link>.
    '''</remarks>
	<System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFAreaDocLink
        Inherits PDFLink

#Region "Declaration Area"
        '''<summary>Page to link.</summary>
        Private m_pageDestination As PDFPage
        '''<summary>Distance from the top of the document.</summary>
        Private m_topDestination As Single
#End Region
#Region "Constructors"
        '''<summary>Constructs a link with the specified values.</summary>
        '''<param name="destinationPage">Page to link.</param>
        ''' <param name="left">Left coordinate.</param>
        ''' <param name="top">Top coordinate.</param>
        ''' <param name="width">Width of the link.</param>
        ''' <param name="height">Height of the link.</param>
        ''' <param name="topDestination">Distance from the top of the document.</param>
        ''' <param name="borderPen">Pen used to draw the border of this.</param>
        Public Sub New(ByVal destinationPage As PDFPage, _
                       ByVal topDestination As Single, _
                       ByVal left As Single, _
                       ByVal top As Single, _
                       ByVal width As Single, _
                       ByVal height As Single, _
                       ByVal borderPen As PDFPen)
            '''Initialize the base object.
            MyBase.New(left, top, width, height, borderPen)
            '''Assign values...
            Me.m_pageDestination = destinationPage
            ' TopDestination is taken in the same units as the destination page Height, since
            ' CreateLinkDictionary subtracts it from that height.
            Me.m_topDestination = topDestination
        End Sub

        '''<summary>Default constructor.This create a link with default border properties. Border was done with PDFColor black and 1 line width.</summary>	
        Public Sub New()
            ' DestinationPage stays Nothing here and must be assigned before the link is written,
            ' because CreateLinkDictionary reads its ObjectIdentifier and Canvas without a check.
            MyBase.New()
            ''' Page at nothing...
            ''' The responsibility of assign the page to link is into e page container.
            Me.m_pageDestination = Nothing
        End Sub

        '''<summary>Constructs a PDFAreaDocLink with the specified arguments.</summary>
        '''<param name="destinationPage">Page to link.</param>
        ''' <param name="topDestination">Distance from the top of the document.</param>
        ''' <param name="rect"></param>
        ''' <param name="borderPen"></param>
        Public Sub New(ByVal destinationPage As PDFPage, _
                       ByVal topDestination As Single, _
                       ByVal rect As RectangleF, _
                       ByVal borderPen As PDFPen)
            '''Initialize object with zero border width and no fill.
            MyBase.New(rect, borderPen)
            '''Assign values...
            Me.m_pageDestination = destinationPage
            Me.m_topDestination = topDestination
        End Sub
#End Region

#Region "Properties"
        ''' <summary>Gets or sets <see cref="PDFPage">PDFPage</see> 
        ''' that this link references.</summary>
        Public Property DestinationPage() As PDFPage
            Get
                Return Me.m_pageDestination
            End Get
            Set(ByVal value As PDFPage)
                Me.m_pageDestination = value
            End Set
        End Property

        ''' <summary>Gets or sets distance from the top of the document held by this.</summary>
        Public Property TopDestination() As Single
            Get
                Return Me.m_topDestination
            End Get
            Set(ByVal value As Single)
                Me.m_topDestination = value
            End Set
        End Property

#End Region

#Region "Internal Methods"

        ''' <summary>Inherit from PDFLink </summary>
        Friend Overrides Function CreateLinkDictionary(ByVal objIsNothing As Boolean) As String
            ''' Create a /GoTo action
            Dim sb As New StringBuilder(64)
            ' The destination is /XYZ left top zoom, and a null zoom keeps the viewer's current
            ' zoom. The top is page height minus TopDestination plus 3, which turns a distance
            ' from the top into a height from the bottom. A height of 792 and a TopDestination of
            ' 100 give 695 before ToPDFUnitY.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/S /GoTo /D [{0} 0 R /XYZ -4 {1:0.####} null]", _
                            Me.DestinationPage.ObjectNumber, _
                            Me.DestinationPage.Canvas.Page.ToPDFUnitY((Me.DestinationPage.Canvas.Page.Height - Me.TopDestination + 3)))
            CreateLinkDictionary = sb.ToString
        End Function

#End Region

    End Class

    ''' <summary>Class for represent and work with a link to an external file.</summary>
    ''' <remarks>You can add an area link object for a page in a document with method
    ''' <link PDFPage.AddLinkToFilePath, PDF4NET>AddLinkToFilePath</link>. At moment this link only works with files in pdf format.
    ''' </remarks>
	<System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFAreaFileLink
        Inherits PDFLink

#Region "Declaration Area"
        '''<summary>Path of an external filespec link to link.</summary>
        Private m_filePath As String
#End Region

#Region "Constructors"
        '''<summary>Constructs a link with the specified values.</summary>
        ''' <param name="filePath">Path to an external file that this link includes.</param>
        ''' <param name="left">Left coordinate.</param>
        ''' <param name="top">Top coordinate.</param>
        ''' <param name="width">Width of the link.</param>
        ''' <param name="height">Height of the link.</param>
        ''' <param name="borderPen">Pen used to draw the border of this.</param>	
        Public Sub New(ByVal filePath As String, _
                       ByVal left As Single, _
                       ByVal top As Single, _
                       ByVal width As Single, _
                       ByVal height As Single, _
                       ByVal borderPen As PDFPen)
            ''' Initialize the base object.
            MyBase.New(left, top, width, height, borderPen)
            ''' Assign values...
            Me.m_filePath = filePath
        End Sub

        '''<summary>Default constructor.This create a link with default border properties.</summary>	
        Public Sub New()
            ' An empty path is stored rather than Nothing, so PdfStringFacility.WriteToPDF
            ' receives a string even before FilePath is set.
            MyBase.New()
            ''' Nothing at path...
            Me.m_filePath = ""
        End Sub

        '''<summary>Constructs a link with the specified values.</summary>
        ''' <param name="filePath">Path to an external file that this link includes.</param>
        ''' <param name="borderPen">Pen used to draw the border of this.</param>
        Public Sub New(ByVal filePath As String, _
                       ByVal rect As RectangleF, _
                       ByVal borderPen As PDFPen)
            '''Initialize object with zero border width and no fill.
            MyBase.New(rect, borderPen)
            '''Assign values... 
            Me.m_filePath = filePath
        End Sub
#End Region

#Region "Properties"
        ''' <summary>Gets or set the path of an external file link held by this.</summary>
        Public Property FilePath() As String
            Get
                Return Me.m_filePath
            End Get
            Set(ByVal value As String)
                Me.m_filePath = value
            End Set
        End Property 'FilePath
#End Region

#Region "Internal Methods"

        ''' <summary>Inherit from PDFLink.</summary>
        ''' <remarks>This method returns a /Launch action dictionary, with the /D field as an array that 
        ''' contains the coordinates (0 0) and the parent page top corner position with 3 points of padding, 
        ''' and the /F field as a /FileSpec dictionary object.</remarks>
        Friend Overrides Function CreateLinkDictionary(ByVal objIsNothing As Boolean) As String
            '''As link works with files(pdf atm.) then work with object inclusion.
            Dim objIdentifier As Int32 = CInt(Me.ObjectID)
            '''When the action is written as a separate object, its id follows the id of this link.
            If objIsNothing Then objIdentifier += 1

            ' The file specification is built for the object that will contain it. That is the
            ' link itself when the action is inline, and the next id when the action is written
            ' separately. CInt throws OverflowException for ids above Int32.MaxValue.
            Dim FSpec As String = PDFSpecificationHelper.CreateFileSpecificationDictionary(ownerCanvas.Page.Document.SecurityManager, _
                                                                                           objIdentifier, _
                                                                                           0, _
                                                                                           Me.m_filePath)

            ' This is a /Launch action. The file specification string goes in /F of a nested
            ' /FileSpec dictionary, and the /D top is the owner page height plus 3.
            Dim sb As New StringBuilder(64)
            '''Create a /Launch action.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/S /Launch"  + ControlChars.Lf + "/D [0 /XYZ 0 {0} null]"  + ControlChars.Lf + _
                            "/F <</Type /FileSpec"  + ControlChars.Lf + "/F {1}"  + ControlChars.Lf + ">>"  + ControlChars.Lf, _
                            ownerCanvas.Page.ToPDFUnitY(ownerCanvas.Page.Height + 3.0F), _
                            FSpec)
            CreateLinkDictionary = sb.ToString
        End Function

#End Region

    End Class

#End Region
#End If
End Namespace
