Imports System.Text
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Forms.XFA
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Represents a PDF document: its pages, information, outlines, names, form and security. A save
    ''' numbers every object reachable from the catalog, writes each once, then writes the
    ''' cross-reference table and the trailer.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFDocument
        Implements IDisposable

#Region " Fields "

        ''' <summary>
        ''' Save sessions are numbered across all documents, so an object shared by two documents is
        ''' never taken as saved in a session of the other one.
        ''' </summary>
        Private Shared s_LastSaveSessionID As Integer = 0

        Private m_PageTree As PdfPageTree.PDFPagesNode
        Private m_DocumentInformation As PDFDocumentInformation
        Private m_SecurityManager As PDFSecurityManager
        Private m_ViewerPreferences As PDFViewerPreferences
        Private m_OutlineRoot As PDFOutline
        Private m_NamesDictionary As pdf4net_symbol000011.PDFNamesDictionary
        Private m_Metadata As pdf4net_symbol00002.MetadataStreamObject
        Private m_Form As PDFForm
        Private m_StructureTree As PDFStructureTree
        Private m_PageLabels As PageNumberingRangeCollection
        Private m_ColorSpace As ColorSpace = ColorSpace.RGB
        Private m_UseCompression As Boolean = True
        Private m_Actions As New ArrayList
        Private m_Objects As New ArrayList
        Private m_ImageStreams As New ArrayList
        Private m_FormObjects As New ArrayList
        Private m_FontsTable As New Hashtable
        Private m_AppearanceFonts As New Hashtable
        Private m_Signatures As New Hashtable
        Private m_DocumentID As String = ""

        ''' <summary>
        ''' The object counter of the writers that number objects while they write them
        ''' (NextObjectID).
        ''' </summary>
        Private m_ObjectCounter As Long = 0

        Private m_SaveSessionID As Integer = 0
        Private m_SaveStream As System.IO.Stream
        Private m_Offsets As New Hashtable
        Private m_ProgressStep As Single = 0

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Creates an empty document.
        ''' </summary>
        Public Sub New()
            m_PageTree = New PdfPageTree.PDFPagesNode(Me)
            m_DocumentInformation = New PDFDocumentInformation(Me)
            m_ViewerPreferences = New PDFViewerPreferences
            m_OutlineRoot = New PDFOutline
            m_OutlineRoot.Document = Me
            m_NamesDictionary = New pdf4net_symbol000011.PDFNamesDictionary(Me)
            m_Metadata = New pdf4net_symbol00002.MetadataStreamObject(Me)
            m_Form = New PDFForm(Me)
            m_StructureTree = New PDFStructureTree
            m_PageLabels = New PageNumberingRangeCollection
        End Sub

#End Region

#Region " Events "

        ''' <summary>
        ''' Raised after each page is written, with the share of the save done so far (0 to 100).
        ''' </summary>
        Public Event SaveProgress(ByVal sender As Object, ByVal e As SaveProgressEventArgs)

#End Region

#Region " Properties "

        ''' <summary>
        ''' Gets the pages of the document.
        ''' </summary>
        Public ReadOnly Property Pages() As PDFPages
            Get
                Return m_PageTree.Collection
            End Get
        End Property

        ''' <summary>
        ''' Gets the document information (title, author, subject and the rest).
        ''' </summary>
        Public ReadOnly Property DocumentInformation() As PDFDocumentInformation
            Get
                Return m_DocumentInformation
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the security manager; a document with one is encrypted when saved.
        ''' </summary>
        Public Property SecurityManager() As PDFSecurityManager
            Get
                Return m_SecurityManager
            End Get
            Set(ByVal value As PDFSecurityManager)
                m_SecurityManager = value
            End Set
        End Property

        Public ReadOnly Property ViewerPreferences() As PDFViewerPreferences
            Get
                Return m_ViewerPreferences
            End Get
        End Property

        ''' <summary>
        ''' Gets the top-level bookmarks.
        ''' </summary>
        Public ReadOnly Property Outlines() As PDFOutlines
            Get
                Return m_OutlineRoot.Outlines
            End Get
        End Property

        Public ReadOnly Property PageLabels() As PageNumberingRangeCollection
            Get
                Return m_PageLabels
            End Get
        End Property

        Public ReadOnly Property MetadataSchemas() As PDFMetadataSchemas
            Get
                Return m_Metadata.Schemas
            End Get
        End Property

        ''' <summary>
        ''' Gets the document's interactive form.
        ''' </summary>
        Public ReadOnly Property Form() As PDFForm
            Get
                Return m_Form
            End Get
        End Property

        Public ReadOnly Property Fields() As PDFFields
            Get
                Return m_Form.Fields
            End Get
        End Property

        Friend ReadOnly Property XFAForm() As XFAForm
            Get
                Return m_Form.XFAForm
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the color space that colors and images of the document are written in.
        ''' </summary>
        Public Property ColorSpace() As ColorSpace
            Get
                Return m_ColorSpace
            End Get
            Set(ByVal value As ColorSpace)
                m_ColorSpace = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether streams are written Flate-compressed.
        ''' </summary>
        Public Property UseCompression() As Boolean
            Get
                Return m_UseCompression
            End Get
            Set(ByVal value As Boolean)
                m_UseCompression = value
            End Set
        End Property

        Friend ReadOnly Property PageTree() As PdfPageTree.PDFPagesNode
            Get
                Return m_PageTree
            End Get
        End Property

        Friend ReadOnly Property StructureTree() As PDFStructureTree
            Get
                Return m_StructureTree
            End Get
        End Property

        ''' <summary>
        ''' The actions registered with the document, saved with it.
        ''' </summary>
        Friend ReadOnly Property ActionsToBeProcessed() As ArrayList
            Get
                Return m_Actions
            End Get
        End Property

        ''' <summary>
        ''' Objects that belong to the document rather than to one page (appearance forms, poster
        ''' images); each is numbered and saved with the document.
        ''' </summary>
        Friend ReadOnly Property XObjectCollection() As ArrayList
            Get
                Return m_Objects
            End Get
        End Property

        ''' <summary>
        ''' Fonts shared by the whole document, keyed by base font and subtype.
        ''' </summary>
        Friend ReadOnly Property fontsTable() As Hashtable
            Get
                Return m_FontsTable
            End Get
        End Property

        Friend ReadOnly Property AppearanceFonts() As Hashtable
            Get
                Return m_AppearanceFonts
            End Get
        End Property

        ''' <summary>
        ''' The file identifier as 32 hexadecimal digits; a new one is made at each save.
        ''' </summary>
        Friend ReadOnly Property DocumentID() As String
            Get
                If m_DocumentID.Length = 0 Then
                    m_DocumentID = PdfCore.PdfUtils.ToHexString(NewFileID())
                End If
                Return m_DocumentID
            End Get
        End Property

        ''' <summary>
        ''' The digital signatures written in the present save, keyed by object number; they are
        ''' signed when the file is complete.
        ''' </summary>
        Friend ReadOnly Property Signatures() As Hashtable
            Get
                Return m_Signatures
            End Get
        End Property

        Friend Property NextObjectID() As Long
            Get
                Return m_ObjectCounter
            End Get
            Set(ByVal value As Long)
                m_ObjectCounter = value
            End Set
        End Property

#End Region

#Region " Pages "

        ''' <summary>
        ''' Adds the page at the end of the document.
        ''' </summary>
        Friend Sub AddPage(ByVal page As PDFPage)
            InsertPage(m_PageTree.Collection.Count, page)
        End Sub

        ''' <summary>
        ''' Adds a new Letter page at the end of the document.
        ''' </summary>
        Friend Function AddPage() As PDFPage
            Return InsertPage(m_PageTree.Collection.Count)
        End Function

        Friend Sub InsertPage(ByVal index As Integer, ByVal page As PDFPage)
            If page Is Nothing Then
                Throw New ArgumentNullException("page")
            End If
            If m_PageTree.Collection.IndexOf(page) <> -1 Then
                Throw New ArgumentException("The page is already in the document.", "page")
            End If
            page.ParentDocument = Me
            ' Fields added to the page before it joined a document move to the document's form.
            Dim pageRoots As ArrayList = page.Fields.RootFields
            For Each field As PDFField In pageRoots
                field.Document = Me
                PDFFields.MergeFields(m_Form.Fields.RootFields, Nothing, field)
            Next
            pageRoots.Clear()
            m_PageTree.AddPage(index, page)
            ' A page holds three objects of its own: the page, its resources and its content.
            m_ObjectCounter += 3
            If page.OpenAction IsNot Nothing Then AddAction(page.OpenAction)
            If page.CloseAction IsNot Nothing Then AddAction(page.CloseAction)
        End Sub

        Friend Function InsertPage(ByVal index As Integer) As PDFPage
            Dim page As New PDFPage
            InsertPage(index, page)
            Return page
        End Function

        ''' <summary>
        ''' The text of the page number for the page at pageIndex, following the page label range
        ''' that covers the page; without ranges, the page's one-based number.
        ''' </summary>
        Friend Function GetPageNumberText(ByVal pageIndex As Integer) As String
            Dim range As PageNumberingRange = Nothing
            For i As Integer = 0 To m_PageLabels.Count - 1
                If m_PageLabels(i).StartPageIndex <= pageIndex Then
                    range = m_PageLabels(i)
                End If
            Next
            If range Is Nothing Then
                Return (pageIndex + 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
            End If
            Dim number As Integer = range.StartPageNumber + pageIndex - range.StartPageIndex
            Dim text As String
            Select Case range.NumberingStyle
                Case NumberingStyle.UpperCaseRoman
                    text = ToRoman(number)
                Case NumberingStyle.LowerCaseRoman
                    text = ToRoman(number).ToLower(System.Globalization.CultureInfo.InvariantCulture)
                Case NumberingStyle.UpperCaseLetter
                    text = ToLetters(number)
                Case NumberingStyle.LowerCaseLetter
                    text = ToLetters(number).ToLower(System.Globalization.CultureInfo.InvariantCulture)
                Case Else
                    text = number.ToString(System.Globalization.CultureInfo.InvariantCulture)
            End Select
            Return range.PageNumberPrefix & text & range.PageNumberSuffix
        End Function

        Private Shared Function ToRoman(ByVal number As Integer) As String
            Dim values() As Integer = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
            Dim symbols() As String = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
            Dim sb As New StringBuilder
            For i As Integer = 0 To values.Length - 1
                While number >= values(i)
                    sb.Append(symbols(i))
                    number -= values(i)
                End While
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' A to Z, then AA to ZZ, as page labels count letters: 27 is AA.
        ''' </summary>
        Private Shared Function ToLetters(ByVal number As Integer) As String
            If number < 1 Then Return ""
            Dim letter As Char = ChrW(AscW("A"c) + (number - 1) Mod 26)
            Return New String(letter, (number - 1) \ 26 + 1)
        End Function

#End Region

#Region " Fields and actions "

        ''' <summary>
        ''' The terminal fields of the document, or only those with a widget on the given page.
        ''' </summary>
        Friend Function GetFields(ByVal page As PDFPage) As ArrayList
            Dim result As New ArrayList
            CollectFields(m_Form.Fields.RootFields, page, result)
            Return result
        End Function

        Friend Shared Sub CollectFields(ByVal items As ArrayList, ByVal page As PDFPage, ByVal result As ArrayList)
            For Each item As Object In items
                Dim field As PDFField = TryCast(item, PDFField)
                If field Is Nothing Then Continue For
                Dim hasWidget As Boolean = False
                Dim onPage As Boolean = False
                For Each kid As Object In field.Kids
                    Dim widget As PDFWidgetAnnotation = TryCast(kid, PDFWidgetAnnotation)
                    If widget IsNot Nothing Then
                        hasWidget = True
                        If widget.Page Is page Then onPage = True
                    End If
                Next
                If hasWidget Then
                    If page Is Nothing OrElse onPage Then result.Add(field)
                Else
                    CollectFields(field.Kids, page, result)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The field with the given full name, or Nothing.
        ''' </summary>
        Friend Function GetField(ByVal name As String) As PDFField
            For Each field As PDFField In GetFields(Nothing)
                If field.Name = name Then Return field
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The widgets of the document's fields that lie on the page, in tab order.
        ''' </summary>
        Friend Function GetPageWidgets(ByVal page As PDFPage) As ArrayList
            Dim widgets As New ArrayList
            CollectWidgets(m_Form.Fields.RootFields, page, widgets)
            widgets.Sort(New WidgetTabOrderComparer)
            Return widgets
        End Function

        Private Sub CollectWidgets(ByVal items As ArrayList, ByVal page As PDFPage, ByVal widgets As ArrayList)
            For Each item As Object In items
                Dim widget As PDFWidgetAnnotation = TryCast(item, PDFWidgetAnnotation)
                If widget IsNot Nothing Then
                    If widget.Page Is page Then widgets.Add(widget)
                ElseIf TypeOf item Is PDFField Then
                    CollectWidgets(DirectCast(item, PDFField).Kids, page, widgets)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws each widget's appearance onto its page and removes the fields, so the form's
        ''' values become part of the page content.
        ''' </summary>
        Friend Sub FlattenFormFields()
            For Each page As PDFPage In GetPagesArray()
                For Each widget As PDFWidgetAnnotation In GetPageWidgets(page)
                    Dim appearance As PDFFieldAppearance = widget.NormalAppearance
                    If appearance IsNot Nothing AndAlso appearance.FormXObject IsNot Nothing Then
                        page.Canvas.DrawFormXObject(appearance.FormXObject, appearance.Left, appearance.Top, appearance.Width, appearance.Height)
                    End If
                Next
            Next
            m_Form.Fields.ClearAll()
        End Sub

        ''' <summary>
        ''' Registers an action so it is numbered and saved with the document.
        ''' </summary>
        Friend Sub AddAction(ByVal action As PDFBaseObject)
            If action IsNot Nothing AndAlso Not m_Actions.Contains(action) Then
                m_Actions.Add(action)
            End If
        End Sub

        ''' <summary>
        ''' Returns the document's font equal to the given one (same base font and subtype), or
        ''' registers the given font and returns Nothing.
        ''' </summary>
        Friend Function RegisterFont(ByVal font As PDFFontResource) As PDFFontResource
            If font Is Nothing Then Return Nothing
            Dim key As String = font.Subtype & "/" & font.BaseFont
            Dim known As PDFFontResource = TryCast(m_FontsTable(key), PDFFontResource)
            If known IsNot Nothing AndAlso known IsNot font Then
                Return known
            End If
            m_FontsTable(key) = font
            Return Nothing
        End Function

        ''' <summary>
        ''' Registers the font's resource with the document, so pages drawing the same font share it.
        ''' </summary>
        Friend Sub CacheFont(ByVal font As PDFFont)
            RegisterFont(font.pdfFont)
        End Sub

        ''' <summary>
        ''' The image streams drawn in the document, shared by the pages that draw the same image.
        ''' </summary>
        Friend ReadOnly Property pdfStreams() As ArrayList
            Get
                Return m_ImageStreams
            End Get
        End Property

        ''' <summary>
        ''' The form XObjects drawn in the document.
        ''' </summary>
        Friend ReadOnly Property pdfFormObjects() As ArrayList
            Get
                Return m_FormObjects
            End Get
        End Property

        ''' <summary>
        ''' The image stream already made from the same file, stream or image and frame, or Nothing.
        ''' Images have no bits-per-component choice here, so that name is not compared.
        ''' </summary>
        Friend Function RegisterPDFXObject(ByVal bitsPerComponentName As String, ByVal fileName As String, ByVal stream As System.IO.Stream, ByVal image As System.Drawing.Image, ByVal frame As Integer) As PDFImageStream
            For Each imageStream As PDFImageStream In m_ImageStreams
                Dim sameSource As Boolean
                If fileName IsNot Nothing AndAlso fileName.Length > 0 Then
                    sameSource = (imageStream.FileName = fileName)
                ElseIf stream IsNot Nothing Then
                    sameSource = (imageStream.Stream Is stream)
                Else
                    sameSource = (image IsNot Nothing AndAlso imageStream.Image Is image)
                End If
                If sameSource AndAlso imageStream.ActiveFrame = frame AndAlso Not imageStream.IsMask Then
                    Return imageStream
                End If
            Next
            Return Nothing
        End Function

        Private Function GetPagesArray() As PDFPage()
            Dim pages(m_PageTree.Collection.Count - 1) As PDFPage
            For i As Integer = 0 To pages.Length - 1
                pages(i) = m_PageTree.Collection(i)
            Next
            Return pages
        End Function

#End Region

#Region " Save session "

        ''' <summary>
        ''' The ID of the save running now; objects stamped with it are already written.
        ''' </summary>
        Friend Function GetSaveSessionID() As Integer
            Return m_SaveSessionID
        End Function

        ''' <summary>
        ''' Records where the object just written starts: its length back from the stream's
        ''' present position. Callers pass the length right after writing the object.
        ''' </summary>
        Friend Sub UpdateCrossRefList(ByVal objectID As Long, ByVal length As Long)
            If m_SaveStream Is Nothing Then Return
            m_Offsets(objectID) = m_SaveStream.Position - length
        End Sub

        ''' <summary>
        ''' Advances the save's progress by one step and reports it.
        ''' </summary>
        Friend Sub pdf4net_symbol00001(ByRef progress As Single)
            progress = Math.Min(100.0F, progress + m_ProgressStep)
            RaiseEvent SaveProgress(Me, New SaveProgressEventArgs(progress))
        End Sub

        ''' <summary>
        ''' Writes a stream object with the given number: compressed when UseCompression is set,
        ''' and encrypted under that number when the document has a security manager.
        ''' </summary>
        Friend Sub SaveStream(ByVal data As System.IO.Stream, ByVal outputStream As System.IO.Stream, ByVal objectID As Integer)
            Dim buffer As New System.IO.MemoryStream
            If data.CanSeek Then data.Position = 0
            data.CopyTo(buffer)
            Dim bytes As Byte() = buffer.ToArray()
            Dim filter As String = ""
            If m_UseCompression AndAlso bytes.Length > 0 Then
                bytes = Compress(bytes)
                filter = "/Filter /FlateDecode" & vbLf
            End If
            If m_SecurityManager IsNot Nothing Then
                bytes = m_SecurityManager.encryptData(bytes, objectID, 0)
            End If
            Dim start As Long = outputStream.Position
            Dim header As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Length {1}" & vbLf & "{2}>>" & vbLf & "stream" & vbLf, objectID, bytes.Length, filter)
            WriteText(outputStream, header)
            outputStream.Write(bytes, 0, bytes.Length)
            WriteText(outputStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            If outputStream Is m_SaveStream Then m_Offsets(CLng(objectID)) = start
        End Sub

        ''' <summary>
        ''' Flate (zlib) compression: a two-byte header, the deflated data, and the Adler-32
        ''' checksum of the input.
        ''' </summary>
        Friend Shared Function Compress(ByVal data As Byte()) As Byte()
            Dim output As New System.IO.MemoryStream
            output.WriteByte(&H78)
            output.WriteByte(&H9C)
            Using deflater As New System.IO.Compression.DeflateStream(output, System.IO.Compression.CompressionMode.Compress, True)
                deflater.Write(data, 0, data.Length)
            End Using
            Dim a As Long = 1, b As Long = 0
            For Each value As Byte In data
                a = (a + value) Mod 65521
                b = (b + a) Mod 65521
            Next
            Dim adler As Long = (b << 16) Or a
            output.WriteByte(CByte((adler >> 24) And &HFF))
            output.WriteByte(CByte((adler >> 16) And &HFF))
            output.WriteByte(CByte((adler >> 8) And &HFF))
            output.WriteByte(CByte(adler And &HFF))
            Return output.ToArray()
        End Function

#End Region

#Region " Save "

        ''' <summary>
        ''' Saves the document to a file, replacing it when it exists.
        ''' </summary>
        Public Sub SaveToFile(ByVal fileName As String)
            Using fileStream As New System.IO.FileStream(fileName, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                SaveToStream(fileStream)
            End Using
        End Sub

        ''' <summary>
        ''' Saves the document to a stream, which must report its position.
        ''' </summary>
        Public Sub SaveToStream(ByVal stream As System.IO.Stream)
            Dim pages() As PDFPage = GetPagesArray()
            m_SaveSessionID = System.Threading.Interlocked.Increment(s_LastSaveSessionID)
            m_SaveStream = stream
            m_Offsets.Clear()
            m_Signatures.Clear()
            m_ProgressStep = 100.0F / Math.Max(1, pages.Length)
            Dim progress As Single = 0

            Dim fileID As Byte() = NewFileID()
            m_DocumentID = PdfCore.PdfUtils.ToHexString(fileID)
            If m_SecurityManager IsNot Nothing Then
                m_SecurityManager.RTID = fileID
                m_SecurityManager.CreateRTO(Nothing)
            End If

            For i As Integer = 0 To pages.Length - 1
                pages(i).PageIndex = i
                pages(i).DrawPageNumber()
                pages(i).CreateContentStreams()
            Next

            ' Numbers are handed out in the order the objects are written.
            Dim nextID As Long = 1
            Dim catalogID As Long = nextID
            nextID += 1
            For Each page As PDFPage In pages
                page.AssignPageObjectIDs(m_SaveSessionID, nextID, 0, PDFSaveMode.AllObjects)
            Next
            m_PageTree.AssignObjectID(m_SaveSessionID, nextID, 0)
            Dim hasOutlines As Boolean = Not Outlines.IsEmpty()
            If hasOutlines Then m_OutlineRoot.AssignObjectID(m_SaveSessionID, nextID, 0)
            Dim hasNames As Boolean = m_NamesDictionary IsNot Nothing AndAlso Not m_NamesDictionary.IsEmpty
            If hasNames Then m_NamesDictionary.AssignObjectID(m_SaveSessionID, nextID, 0)
            Dim hasForm As Boolean = m_Form.Fields.RootFields.Count > 0
            If hasForm Then
                m_Form.AssignObjectID(m_SaveSessionID, nextID, 0)
                DirectCast(m_Form, PDFBaseObject).AssignObjectID(m_SaveSessionID, nextID, 0)
            End If
            For Each action As PDFBaseObject In m_Actions
                action.AssignObjectID(m_SaveSessionID, nextID, 0)
            Next
            For Each item As Object In m_Objects
                If TypeOf item Is PDFBaseObject Then DirectCast(item, PDFBaseObject).AssignObjectID(m_SaveSessionID, nextID, 0)
            Next
            m_ViewerPreferences.AssignObjectID(m_SaveSessionID, nextID, 0)
            Dim hasMetadata As Boolean = m_Metadata.Schemas.Count > 0
            If hasMetadata Then m_Metadata.AssignObjectID(m_SaveSessionID, nextID, 0)
            m_DocumentInformation.AssignObjectID(m_SaveSessionID, nextID, 0)
            If m_SecurityManager IsNot Nothing Then m_SecurityManager.AssignObjectID(m_SaveSessionID, nextID, 0)

            WriteText(stream, String.Format("%PDF-1.{0}" & vbLf, If(m_SecurityManager IsNot Nothing AndAlso m_SecurityManager.EncryptionAlgorithm = EncryptionAlgorithm.AES, 6, 4)))
            ' A comment of four bytes above 127 marks the file as binary.
            stream.Write(New Byte() {&H25, &HE2, &HE3, &HCF, &HD3, &HA}, 0, 6)

            For Each page As PDFPage In pages
                page.SavePage(Me, stream, PDFSaveMode.AllObjects)
                pdf4net_symbol00001(progress)
            Next
            m_PageTree.SaveObject(Me, stream)
            If hasOutlines Then SaveOutlines(stream)
            If hasNames Then m_NamesDictionary.SaveObject(Me, stream)
            If hasForm Then
                m_Form.SavePDFFields(Me, stream)
                m_Form.SaveObject(Me, stream)
            End If
            For Each action As PDFBaseObject In m_Actions
                action.SaveObject(Me, stream)
            Next
            For Each item As Object In m_Objects
                If TypeOf item Is PDFBaseObject Then DirectCast(item, PDFBaseObject).SaveObject(Me, stream)
            Next
            m_ViewerPreferences.SaveObject(Me, stream)
            If hasMetadata Then m_Metadata.SaveObject(Me, stream)
            SaveCatalog(stream, catalogID, hasOutlines, hasNames, hasForm, hasMetadata)
            m_DocumentInformation.SaveObject(Me, stream)
            If m_SecurityManager IsNot Nothing Then m_SecurityManager.SaveObject(Me, stream)

            SaveCrossReferenceAndTrailer(stream, nextID, catalogID)
            SignSignatures(stream)
            stream.Flush()
            m_SaveStream = Nothing
        End Sub

        ''' <summary>
        ''' Writes the bookmarks and the outline dictionary that holds them.
        ''' </summary>
        Private Sub SaveOutlines(ByVal stream As System.IO.Stream)
            Dim items As PDFOutlines = m_OutlineRoot.Outlines
            For i As Integer = 0 To items.Count - 1
                items(i).SaveObject(Me, stream)
            Next
            Dim root As Long = m_OutlineRoot.ObjectNumber
            Dim sb As New StringBuilder
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Outlines" & vbLf & "/First {1} 0 R" & vbLf & "/Last {2} 0 R" & vbLf & "/Count {3}" & vbLf & ">>" & vbLf & "endobj" & vbLf, _
                root, items(0).ObjectNumber, items(items.Count - 1).ObjectNumber, m_OutlineRoot.OpenCount)
            m_Offsets(root) = stream.Position
            WriteText(stream, sb.ToString())
        End Sub

        Private Sub SaveCatalog(ByVal stream As System.IO.Stream, ByVal catalogID As Long, ByVal hasOutlines As Boolean, ByVal hasNames As Boolean, ByVal hasForm As Boolean, ByVal hasMetadata As Boolean)
            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Catalog" & vbLf & "/Pages {1} 0 R" & vbLf, catalogID, m_PageTree.ObjectNumber)
            If hasOutlines Then sb.AppendFormat("/Outlines {0} 0 R" & vbLf, m_OutlineRoot.ObjectNumber)
            If hasNames Then sb.AppendFormat("/Names {0} 0 R" & vbLf, m_NamesDictionary.ObjectNumber)
            If hasForm Then sb.AppendFormat("/AcroForm {0} 0 R" & vbLf, DirectCast(m_Form, PDFBaseObject).ObjectNumber)
            If hasMetadata Then sb.AppendFormat("/Metadata {0} 0 R" & vbLf, m_Metadata.ObjectNumber)
            sb.AppendFormat("/ViewerPreferences {0} 0 R" & vbLf, m_ViewerPreferences.ObjectNumber)
            If Not m_ViewerPreferences.IsPageLayoutDefault Then
                sb.AppendFormat("/PageLayout /{0}" & vbLf, m_ViewerPreferences.PageLayout.ToString())
            End If
            Dim pageModes() As String = {"UseNone", "UseOutlines", "UseThumbs", "FullScreen", "UseOC", "UseAttachments"}
            If m_ViewerPreferences.DisplayMode <> DisplayMode.DisplayNone Then
                sb.AppendFormat("/PageMode /{0}" & vbLf, pageModes(CInt(m_ViewerPreferences.DisplayMode)))
            End If
            ' Optional content: page backgrounds (printed ones before the bar, others after; all
            ' shown) and the pages' layers, shown or hidden as each layer is visible.
            Dim backgrounds() As String = m_PageTree.Collection.GetBackgroundReferences().Split("|"c)
            Dim groupsOn As New StringBuilder(backgrounds(0) & backgrounds(1))
            Dim groupsOff As New StringBuilder
            For Each page As PDFPage In GetPagesArray()
                CollectContentGroups(page.Canvas.Layers, groupsOn, groupsOff)
            Next
            Dim groups As String = (groupsOn.ToString() & groupsOff.ToString()).Trim()
            If groups.Length > 0 Then
                sb.AppendFormat("/OCProperties << /OCGs [{0}] /D << /ON [{1}] /OFF [{2}] /AS [<< /Event /View /OCGs [{0}] /Category [/View] >> << /Event /Print /OCGs [{0}] /Category [/Print] >> << /Event /Export /OCGs [{0}] /Category [/Export] >>] >> >>" & vbLf, groups, groupsOn.ToString().Trim(), groupsOff.ToString().Trim())
            End If
            If m_PageLabels.Count > 0 Then
                Dim styles() As String = {"/R", "/r", "/A", "/a", "/D"}
                sb.Append("/PageLabels << /Nums [")
                For i As Integer = 0 To m_PageLabels.Count - 1
                    Dim range As PageNumberingRange = m_PageLabels(i)
                    sb.AppendFormat(" {0} << /S {1} /St {2}", range.StartPageIndex, styles(CInt(range.NumberingStyle)), range.StartPageNumber)
                    If range.PageNumberPrefix IsNot Nothing AndAlso range.PageNumberPrefix.Length > 0 Then
                        sb.AppendFormat(" /P {0}", PdfUtils.PdfStringUtil.GetSecureString(m_SecurityManager, CInt(catalogID), 0, DateUtils.DateUtil.ToUTF16String(range.PageNumberPrefix)))
                    End If
                    sb.Append(" >>")
                Next
                sb.Append(" ] >>" & vbLf)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            m_Offsets(catalogID) = stream.Position
            WriteText(stream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Adds the optional content group of each layer, and of the layers within it, to the shown
        ''' or the hidden ones.
        ''' </summary>
        Private Shared Sub CollectContentGroups(ByVal layers As Graphics.PDFLayers, ByVal groupsOn As StringBuilder, ByVal groupsOff As StringBuilder)
            For i As Integer = 0 To layers.Count - 1
                Dim layer As Graphics.PDFLayer = layers(i)
                If layer.Visible Then
                    groupsOn.AppendFormat("{0} 0 R ", layer.ContentGroup.ObjectNumber)
                Else
                    groupsOff.AppendFormat("{0} 0 R ", layer.ContentGroup.ObjectNumber)
                End If
                CollectContentGroups(layer.Canvas.Layers, groupsOn, groupsOff)
            Next
        End Sub

        ''' <summary>
        ''' Writes one cross-reference section for objects 0 to size - 1, numbers never written
        ''' forming the list of free entries, then the trailer.
        ''' </summary>
        Private Sub SaveCrossReferenceAndTrailer(ByVal stream As System.IO.Stream, ByVal size As Long, ByVal catalogID As Long)
            Dim xrefOffset As Long = stream.Position
            Dim sb As New StringBuilder
            sb.AppendFormat("xref" & vbLf & "0 {0}" & vbLf, size)
            ' Each free entry names the next free number; the last one names 0.
            Dim nextFree(CInt(size) - 1) As Long
            Dim following As Long = 0
            For id As Long = size - 1 To 1 Step -1
                If Not m_Offsets.ContainsKey(id) Then
                    nextFree(CInt(id)) = following
                    following = id
                End If
            Next
            sb.AppendFormat("{0:0000000000} 65535 f" & vbCr & vbLf, following)
            For id As Long = 1 To size - 1
                If m_Offsets.ContainsKey(id) Then
                    sb.AppendFormat("{0:0000000000} 00000 n" & vbCr & vbLf, CLng(m_Offsets(id)))
                Else
                    sb.AppendFormat("{0:0000000000} 00001 f" & vbCr & vbLf, nextFree(CInt(id)))
                End If
            Next
            sb.AppendFormat("trailer" & vbLf & "<<" & vbLf & "/Size {0}" & vbLf & "/Root {1} 0 R" & vbLf & "/Info {2} 0 R" & vbLf, size, catalogID, m_DocumentInformation.ObjectNumber)
            sb.AppendFormat("/ID [<{0}> <{0}>]" & vbLf, m_DocumentID)
            If m_SecurityManager IsNot Nothing Then
                sb.AppendFormat("/Encrypt {0} 0 R" & vbLf, m_SecurityManager.ObjectNumber)
            End If
            sb.AppendFormat(">>" & vbLf & "startxref" & vbLf & "{0}" & vbLf & "%%EOF" & vbLf, xrefOffset)
            WriteText(stream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Fills each signature's byte range and contents: the SHA-1 digest of the file without the
        ''' contents placeholder, signed as PKCS#7 (adbe.pkcs7.sha1) with the signature's certificate.
        ''' The offsets the signature recorded are relative to the start of its object.
        ''' </summary>
        Private Sub SignSignatures(ByVal stream As System.IO.Stream)
            For Each entry As DictionaryEntry In m_Signatures
                Dim signature As Security.PDFDigitalSignature = CType(entry.Value, Security.PDFDigitalSignature)
                Dim objectStart As Long = CLng(m_Offsets(CLng(entry.Key)))
                Dim contentsStart As Long = objectStart + signature.ContentsStartOffset
                Dim contentsEnd As Long = objectStart + signature.ContentsEndOffset
                Dim fileLength As Long = stream.Length
                Dim byteRange As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "0 {0} {1} {2}", contentsStart, contentsEnd, fileLength - contentsEnd)
                stream.Position = objectStart + signature.ByteRangeOffset + "/ByteRange [".Length
                WriteText(stream, byteRange)

                Dim signedData(CInt(contentsStart + fileLength - contentsEnd) - 1) As Byte
                stream.Position = 0
                ReadFully(stream, signedData, 0, CInt(contentsStart))
                stream.Position = contentsEnd
                ReadFully(stream, signedData, CInt(contentsStart), CInt(fileLength - contentsEnd))
                Dim digest As Byte()
                Using sha1 As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
                    digest = sha1.ComputeHash(signedData)
                End Using
                Dim cms As New System.Security.Cryptography.Pkcs.SignedCms(New System.Security.Cryptography.Pkcs.ContentInfo(digest), False)
                cms.ComputeSignature(New System.Security.Cryptography.Pkcs.CmsSigner(signature.Certificate))
                Dim hex As String = PdfCore.PdfUtils.ToHexString(cms.Encode())
                ' The placeholder is "<" and two hexadecimal zeros per byte and ">".
                If hex.Length > contentsEnd - contentsStart - 2 Then
                    Throw New PDFException("The signature does not fit in its placeholder.")
                End If
                stream.Position = contentsStart + 1
                WriteText(stream, hex)
            Next
            stream.Position = stream.Length
        End Sub

        Private Shared Sub ReadFully(ByVal stream As System.IO.Stream, ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            While count > 0
                Dim read As Integer = stream.Read(buffer, offset, count)
                If read <= 0 Then Throw New System.IO.EndOfStreamException()
                offset += read
                count -= read
            End While
        End Sub

        Private Shared Sub WriteText(ByVal stream As System.IO.Stream, ByVal text As String)
            Dim data As Byte() = Encoding.ASCII.GetBytes(text)
            stream.Write(data, 0, data.Length)
        End Sub

        ''' <summary>
        ''' A file identifier: the MD5 digest of a new GUID and the present time.
        ''' </summary>
        Private Shared Function NewFileID() As Byte()
            Dim seed As String = Guid.NewGuid().ToString() & DateTime.Now.Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Return md5.ComputeHash(Encoding.ASCII.GetBytes(seed))
            End Using
        End Function

#End Region

#Region " IDisposable "

        ''' <summary>
        ''' Releases the pages and everything the document holds; the document can't be used
        ''' afterwards.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If m_PageTree Is Nothing Then Return
            m_PageTree.Collection.Clear()
            m_Form.Dispose()
            If m_NamesDictionary IsNot Nothing Then m_NamesDictionary.Destroy()
            m_OutlineRoot.Outlines.Clear()
            m_Actions.Clear()
            m_Objects.Clear()
            m_ImageStreams.Clear()
            m_FormObjects.Clear()
            m_FontsTable.Clear()
            m_AppearanceFonts.Clear()
            m_Signatures.Clear()
            m_Offsets.Clear()
            m_PageTree = Nothing
            m_NamesDictionary = Nothing
            m_SecurityManager = Nothing
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
