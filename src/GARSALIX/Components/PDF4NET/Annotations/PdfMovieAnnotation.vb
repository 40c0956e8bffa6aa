' Builds a PDF screen annotation that embeds a movie and can show a poster image in its place.
' Callers set the movie file or bytes, the type, the poster and the playback options. At save time
' PrepareData copies these into the movie action's rendition. OpenObject then builds an
' appearance-characteristics form (MK) that draws the poster, and an appearance form (AP) that
' fits MK's form into the annotation rectangle. There are two save paths: savePDFObjectToStream
' followed by saveOffsetsToFile, and AssignObjectID followed by SaveObject. Each path writes the
' poster image, MK, AP and action before the annotation dictionary, which refers to them by object
' number.
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Annotations
	''' <summary>
	''' Represents the movie annotation.
	''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFMovieAnnotation
        Inherits PDFAnnotation

        ''' <summary>
        ''' PrepareData reads this path when MovieData is Nothing. Its file-name part also becomes
        ''' the rendition title and the file spec name.
        ''' </summary>
        Protected _movieFile As String = ""
        ''' <summary>
        ''' When set, these bytes are embedded as they are and the file at _movieFile is never
        ''' opened.
        ''' </summary>
        Protected _movieData() As Byte
        Protected _movieType As MovieType
        Protected _poster As PDFImage
        ''' <summary>
        ''' A ready-made stream used as the /Poster resource when no PDFImage poster is set.
        ''' IncrementObjectCount reserves a different object count for this case.
        ''' </summary>
        Friend _posterContents As PdfStreams.PDFStream
        Private _showPlayerControls As Boolean
        ''' <summary>
        ''' Set to -1 by the constructor and copied unchanged to the rendition's Duration by
        ''' PrepareData.
        ''' </summary>
        Private _duration As Single
        ''' <summary>
        ''' The appearance (/AP) and appearance characteristics (/MK) made from the poster.
        ''' </summary>
        Friend AP As PdfAppearances.PDFAppearance
        ''' <summary>
        ''' The image XObject made in the document for the poster.
        ''' </summary>
        Friend Property PosterImage() As PDFImageData
            Get
                Return _posterImage
            End Get
            Set(ByVal value As PDFImageData)
                _posterImage = value
            End Set
        End Property
        Private _posterImage As PDFImageData
        ''' <summary>
        ''' Built by CreateMK. Its FormStream draws the poster and also serves as the /FormPoster
        ''' resource inside AP.
        ''' </summary>
        Friend MK As PdfDictionaries.PDFAppearanceCharacteristics
        ''' <summary>
        ''' The dictionary the movie was imported from, by its number in the source file.
        ''' </summary>
        Private ReadOnly _dictionary As New PDFImportedDictionaryType()

        ''' <summary>
        ''' Constructs a new instance of PDFMovieAnnotation class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' The movie action is created here so PrepareData can cast it to MovieAction and fill
            ' its rendition. The back reference ties the action to this annotation.
            action = New Global.pdf4net.MovieAction
            action.ActionAnnotation = Me
            _showPlayerControls = False
            _duration = -1
        End Sub

        ''' <summary>
        ''' Constructs a new instance of PDFMovieAnnotation class. Creates a new PDFMovieAnnotation object with the specified movie file, movie type and poster.
        ''' </summary>
        ''' <param name="movieFile">Movie document to be embedded.</param>
        ''' <param name="movieType">Type of the movie to be embedded.</param>
        ''' <param name="poster">Static image which will be shown if player can not be loaded or is not available.</param>
        Public Sub New(ByVal movieFile As String, ByVal movieType As MovieType, ByVal poster As PDFImage)
            ' Chaining to the parameterless constructor makes sure the movie action exists and the
            ' defaults are set before the arguments are stored.
            Me.New()
            Me._movieFile = movieFile
            Me._movieType = movieType
            Me._poster = poster
        End Sub

        ''' <summary>
        ''' Gets or sets the full path of the movie to be embedded into the pdf document.
        ''' </summary>
        ''' <value>Full path to a movie file.</value>
        Public Property MovieFile() As String
            Get
                Return _movieFile
            End Get
            Set(ByVal Value As String)
                _movieFile = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the byte array of movie data to be embedded into the pdf document.
        ''' </summary>
        ''' <value>Byte array of movie data.</value>
        Public Property MovieData() As Byte()
            Get
                Return _movieData
            End Get
            Set(ByVal Value As Byte())
                _movieData = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the movie type.
        ''' </summary>
        ''' <value>The type of the movie.</value>
        Public Property MovieType() As MovieType
            Get
                Return _movieType
            End Get
            Set(ByVal Value As MovieType)
                _movieType = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the static image which will be shown if player can not be loaded or is not available.
        ''' </summary>
        ''' <value>The <see cref="PDFImage"/> poster image displayed when the player can not be loaded or is unavailable.</value>
        Public Property Poster() As PDFImage
            Get
                Return _poster
            End Get
            Set(ByVal value As PDFImage)
                If Not _poster Is value Then
                    _poster = value
                    If Not page Is Nothing Then
                        If Not page.Document Is Nothing Then
                            ' When the page already belongs to a document, the poster is
                            ' registered at once as an image XObject and kept in PosterImage.
                            ' Later writes read the poster's object ID from it. Without a page or
                            ' document, this setter leaves PosterImage untouched.
                            Dim imageXObject As PDFImageStream = _poster.createImageDefinition()
                            imageXObject.Document = page.Document
                            page.Document.XObjectCollection.Add(imageXObject)
                            _posterImage = imageXObject
                        End If
                    End If
                End If
            End Set
        End Property

        Friend Property PosterContents() As PdfStreams.PDFStream
            Get
                Return _posterContents
            End Get
            Set(ByVal Value As PdfStreams.PDFStream)
                _posterContents = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a value indicating whether the player controls should be visible.
        ''' </summary>
        ''' <value><b>true</b> if the player controls should be visible; otherwise, <b>false</b>.</value>
        Public Property ShowPlayerControls() As Boolean
            Get
                Return _showPlayerControls
            End Get
            Set(ByVal Value As Boolean)
                _showPlayerControls = Value
            End Set
        End Property

        ''' <summary>
        ''' Specifies the duration, in seconds, for which to play the movie from the start of the clip.
        ''' </summary>
        ''' <value>Specifies the duration, in seconds, for which to play the movie from the start of the clip.</value>
        Public Property Duration() As Single
            Get
                Return _duration
            End Get
            Set(ByVal Value As Single)
                _duration = Value
            End Set
        End Property

        ''' <summary>
        ''' The font of the title the source annotation's appearance showed, kept with the movie
        ''' imported from it.
        ''' </summary>
        Friend Sub SetAppearanceTitle(ByVal font As PDFFontObject)
            _appearanceTitleFont = font
        End Sub

        Private _appearanceTitleFont As PDFFontObject

        Friend ReadOnly Property Dictionary() As PDFImportedDictionaryType
            Get
                Return _dictionary
            End Get
        End Property

        ''' <summary>
        ''' Gives code in the assembly read and write access to the inherited action field.
        ''' </summary>
        Friend Property _Action() As PDFAction
            Get
                Return action
            End Get
            Set(ByVal Value As PDFAction)
                action = Value
            End Set
        End Property

        ''' <summary>
        ''' Lower-cases the enum name, turns "video_" into "video/" and any remaining underscores
        ''' into hyphens. For example, Video_Mpeg gives "video/mpeg", or "video#2Fmpeg" when encode
        ''' is True, because a slash must be escaped inside a PDF name object.
        ''' </summary>
        Friend Shared Function GetMovieTypeString(ByVal m As MovieType, ByVal encode As Boolean) As String
            Dim sb As Text.StringBuilder = New Text.StringBuilder(m.ToString.ToLower)
            sb.Replace("video_", "video/")
            sb.Replace("_", "-")
            If encode Then
                sb.Replace("/", "#2F")
            End If
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Matches the string against the unencoded form of each MovieType value, so the comparison
        ''' is exact and case-sensitive ("video/mpeg" matches, "Video/MPEG" does not).
        ''' </summary>
        Friend Shared Function GetMovieTypeEnum(ByVal typeString As String) As MovieType
            Dim movieTypes As MovieType() = [Enum].GetValues(GetType(MovieType))
            For index As Integer = 0 To movieTypes.Length - 1
                If typeString = GetMovieTypeString(movieTypes(index), False) Then
                    Return movieTypes(index)
                End If
            Next
            ' Any string that matches no value falls back to Video_Mpeg instead of failing.
            Return MovieType.Video_Mpeg
        End Function

        ''' <summary>
        ''' Returns early when there is neither a poster image nor poster contents, so MK and AP
        ''' stay as they were. CreateMK must run first because CreateAppearance uses MK.FormStream
        ''' as its resource.
        ''' </summary>
        Friend Sub OpenObject()
            If _poster Is Nothing AndAlso _posterContents Is Nothing Then
                Return
            End If
            CreateMK()
            CreateAppearance()
        End Sub

        Private Sub CreateAppearance()
            Dim rect As RectangleF = New RectangleF(0, 0, 1, 1)
            ' A PDFImage poster takes precedence over poster contents when both are set.
            If Not _poster Is Nothing Then
                rect = New RectangleF(0, 0, _poster.Width, _poster.Height)
            ElseIf Not _posterContents Is Nothing Then
                rect = New RectangleF(0, 0, _posterContents.Width, _posterContents.Height)
            End If

            ' On an imported page rotated by 90, -90 or 270 degrees the width and height are
            ' swapped, so the form fits the page's unrotated coordinate space.
            Dim formWidth As Single = width
            Dim formHeight As Single = height
            If TypeOf page Is PDFImportedPage Then
                Dim ip As PDFImportedPage = page
                If ip.RotationDegree = 90 OrElse ip.RotationDegree = -90 OrElse ip.RotationDegree = 270 Then
                    formWidth = height
                    formHeight = width
                End If
            End If
            Dim strm As New MemoryStream
            Util.PDFUtil.WriteToStream(strm, "q" & vbLf, Encoding.ASCII)
            ' Scales MK's centered form to the annotation size and moves its center to the middle.
            ' For example, a 200x100 poster in a 400x300 annotation gives "2.000 0 0 3.000 200.000
            ' 150.000 cm", mapping MK's span of -100..100 across 0..400.
            Util.PDFUtil.WriteToStream(strm, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} 0 0 {1:0.000} {2:0.000} {3:0.000} cm" & vbLf, formWidth / rect.Width, formHeight / rect.Height, formWidth / 2, formHeight / 2), Encoding.ASCII)
            Util.PDFUtil.WriteToStream(strm, "/FormPoster Do" & vbLf & "Q", Encoding.ASCII)

            Dim form As New PdfStreams.PDFStream
            form.BBox = String.Format(System.Globalization.CultureInfo.InvariantCulture, "[0 0 {0:0.000} {1:0.000}]", formWidth, formHeight)
            form.Subtype = "/Form"
            form.Filter = ""
            form.SetData(strm.ToArray)

            Dim resourceEntry As New PdfDictionaries.PDFDictionaryEntry
            resourceEntry.Option = "/FormPoster"
            ' The AP form draws the MK form, so any later change to MK.FormStream also shows
            ' through AP.
            resourceEntry.Value = MK.FormStream
            form.Resources = New PdfStreams.PDFResources()
            form.Resources.ProcSet = "[/PDF /ImageC /ImageB]"
            form.Resources.StreamList = New ArrayList
            form.Resources.StreamList.Add(resourceEntry)

            AP = New PdfAppearances.PDFAppearance()
            AP.SetStream(form)
        End Sub

        Private Sub CreateMK()
            Dim rect As RectangleF = New RectangleF(0, 0, 1, 1)
            If Not _poster Is Nothing Then
                rect = New RectangleF(0, 0, _poster.Width, _poster.Height)
            ElseIf Not _posterContents Is Nothing Then
                rect = New RectangleF(0, 0, _posterContents.Width, _posterContents.Height)
            End If

            Dim strm As New MemoryStream
            Util.PDFUtil.WriteToStream(strm, "q" & vbLf, Encoding.ASCII)
            ' The image is drawn as a unit square, and scaling by the poster size makes it fill
            ' the form's BBox [0 0 w h].
            Util.PDFUtil.WriteToStream(strm, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.000} 0 0 {1:0.000} 0 0 cm" & vbLf, rect.Width, rect.Height), Encoding.ASCII)
            Util.PDFUtil.WriteToStream(strm, "/Poster Do" & vbLf & "Q", Encoding.ASCII)

            Dim form As New PdfStreams.PDFStream
            form.BBox = String.Format(System.Globalization.CultureInfo.InvariantCulture, "[0 0 {0:0.000} {1:0.000}]", rect.Width, rect.Height)
            form.Subtype = "/Form"
            ' Shifts the form by half its size so it is centered on the origin. For example,
            ' 200x100 gives [1 0 0 1 -100.000 -50.000], which is the offset CreateAppearance's
            ' translation undoes.
            form.Matrix = String.Format(System.Globalization.CultureInfo.InvariantCulture, "[1 0 0 1 {0:0.000} {1:0.000}]", -rect.Width / 2, -rect.Height / 2)
            form.Filter = ""
            form.SetData(strm.ToArray)

            Dim resourceEntry As New PdfDictionaries.PDFDictionaryEntry
            resourceEntry.Option = "/Poster"
            ' With no poster contents this is an empty placeholder stream. The save methods later
            ' point it at the poster image's object number.
            resourceEntry.Value = If(_posterContents Is Nothing, New PdfStreams.PDFStream(), _posterContents)
            form.Resources = New PdfStreams.PDFResources()
            form.Resources.ProcSet = "[/PDF /ImageC /ImageB]"
            form.Resources.StreamList = New ArrayList
            form.Resources.StreamList.Add(resourceEntry)

            MK = New PdfDictionaries.PDFAppearanceCharacteristics()
            MK.FormStream = form
        End Sub

        ''' <summary>
        ''' Fills the MovieAction's rendition from the current settings, so it must run before the
        ''' action is numbered or saved. The movie bytes come from MovieData when set, otherwise
        ''' from the whole file at MovieFile.
        ''' </summary>
        Friend Sub PrepareData()
            Dim data() As Byte = Nothing
            If _movieData Is Nothing Then
                Using fs As FileStream = New FileStream(_movieFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                    ' A file longer than Integer.MaxValue bytes makes CInt throw
                    ' OverflowException.
                    ReDim data(CInt(fs.Length) - 1)
                    fs.Read(data, 0, data.Length)
                    fs.Close()
                End Using
            Else
                data = _movieData
            End If
            ' The title and file spec name come from the file-name part of MovieFile, even when
            ' the bytes come from MovieData.
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Title = System.IO.Path.GetFileName(_movieFile)
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Show = _showPlayerControls
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Duration = _duration
            ' ContentType gets the plain MIME-style string, while the embedded file subtype below
            ' gets the form with the slash escaped as #2F.
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Movie.ContentType = PDFMovieAnnotation.GetMovieTypeString(_movieType, False)
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Movie.FileSpecName = System.IO.Path.GetFileName(_movieFile)
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Movie.FileSpec.EmbeddedFile = data
            TryCast(action, Global.pdf4net.MovieAction).Rendition.Movie.FileSpec.EmbeddedFileSubtype = PDFMovieAnnotation.GetMovieTypeString(_movieType, True)
        End Sub

        ''' <summary>
        ''' Reserves object numbers in the running count: 6 with a poster image, 7 with poster
        ''' contents only, none otherwise. The action then takes an ID from that count, and the base
        ''' class adds its own objects last.
        ''' </summary>
        Friend Overrides Sub IncrementObjectCount(ByRef length As Integer)
            If Not _poster Is Nothing Then
                length += 6
            ElseIf Not _posterContents Is Nothing Then
                length += 7
            End If
            If Not action Is Nothing Then
                action.AssignID(length)
            End If

            MyBase.IncrementObjectCount(length)
        End Sub

        ''' <summary>
        ''' Rebuilds the rendition data, MK and AP each time it runs. It writes them and the action
        ''' as objects of their own before the annotation dictionary that references them.
        ''' </summary>
        Friend Overrides Sub savePDFObjectToStream(ByVal objectStream As Stream, ByRef xrefOffset As Integer)
            PrepareData()
            OpenObject()
            If Not Me.MK Is Nothing Then

                If Not Me._poster Is Nothing Then
                    ' The /Poster resource is pointed at the poster image object, taking its
                    ' number, and is left uncompressed. This needs PosterImage to be set, which
                    ' the Poster setter does when a document is attached.
                    CType(MK.FormStream.Resources.StreamList(0), PdfDictionaries.PDFDictionaryEntry).Value.ObjNum = CInt(Me._posterImage.ObjectNumber)
                    CType(MK.FormStream.Resources.StreamList(0), PdfDictionaries.PDFDictionaryEntry).Value.DoNotCompress = True
                End If
                ' The document is attached only while MK is written, so that writing has access to
                ' the document, and is cleared afterwards.
                MK.Document = page.Document
                MK.WriteToStream(objectStream, xrefOffset)
                MK.Document = Nothing
            End If
            If Not AP Is Nothing Then

                AP.Document = page.Document
                AP.WriteToStream(objectStream, xrefOffset)
                AP.Document = Nothing
            End If

            If Not action Is Nothing Then

                action.Document = page.Document
                action.Save(objectStream, xrefOffset)
                action.Document = Nothing
            End If
            MyBase.savePDFObjectToStream(objectStream, xrefOffset)

            Dim sb As New Text.StringBuilder
            ' Maps the annotation rectangle into page space, taking the page and the annotation
            ' rotation into account.
            Dim r As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, page, Me.rotate)

            ' /F 4 sets the Print flag. /CA is the opacity percentage as a fraction, so opacity 50
            ' is written as /CA 0.5.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Screen" & vbLf & "/F 4" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/CA {5:0.###}" & vbLf, Me.objectID, r.LLX, r.LLY, r.URX, r.URY, opacity / 100)
            If Not borderColor Is Nothing Then
                ' Color channels run from 0..255 and are written as 0..1 fractions. For example,
                ' R=255, G=128, B=0 gives /C [1 0.502 0].
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.###} {1:0.###} {2:0.###}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
            End If
            If Not (action Is Nothing) Then
                sb.AppendFormat("/A {0} 0 R" & vbLf, action.ObjectNumber)
            End If
            If Not (page Is Nothing) Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
            End If
            Dim txt As String
            ' Line breaks are normalized to CR. Text that needs Unicode is written as UTF-16BE
            ' with a FEFF byte-order mark; other text is written as ASCII bytes.
            If caption <> "" Then
                Dim bytes() As Byte
                txt = Me.caption.Replace(vbCrLf, vbCr)
                txt = txt.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(txt) Then
                    bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & txt)
                Else
                    bytes = Util.PDFUtil.StringToAsciiBytes(txt)
                End If
                ' Encrypted with this annotation's object number and generation 0 under the
                ' document's security manager.
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(Me.objectID), 0, bytes))
            End If
            If contents <> "" Then
                Dim bytes() As Byte
                txt = contents.Replace(vbCrLf, vbCr)
                txt = txt.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(txt) Then
                    bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & txt)
                Else
                    bytes = Util.PDFUtil.StringToAsciiBytes(txt)
                End If
                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(Me.objectID), 0, bytes))
            End If
            If Not (Me.AP Is Nothing) Then
                sb.AppendFormat("/AP {0} 0 R" & vbLf, Me.AP.ObjectNumber)
            End If
            If Not (Me.MK Is Nothing) Then
                sb.AppendFormat("/MK {0} 0 R" & vbLf, Me.MK.ObjectNumber)
            End If
            Dim idBytes() As Byte
            ' The name (/NM) is always written as UTF-16BE with a byte-order mark, whatever
            ' characters it contains.
            If Me.id <> "" AndAlso Not Me.id Is Nothing Then
                idBytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)
                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(Me.objectID), 0, idBytes))
            End If
            ' The modification date (/M) is always written, formatted as a PDF date string and
            ' encrypted like the other strings.
            Dim dateBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(page.Document.SecurityManager, CInt(Me.objectID), 0, dateBytes))
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            WriteStringToStream(objectStream, sb.ToString)
        End Sub

        ''' <summary>
        ''' Runs after savePDFObjectToStream and updates offsets in the same order the objects were
        ''' written: MK, AP, action, then the base class. With a poster image, the /Poster entry is
        ''' marked as having an offset first.
        ''' </summary>
        Friend Overrides Sub saveOffsetsToFile(ByVal objectStream As Stream)
            If Not MK Is Nothing Then
                If Not Me._poster Is Nothing Then
                    CType(MK.FormStream.Resources.StreamList(0), PdfDictionaries.PDFDictionaryEntry).Value.HasOffset = True
                End If
                MK.UpdateStreamOffsets(objectStream)
            End If
            If Not Me.AP Is Nothing Then
                AP.UpdateStreamOffsets(objectStream)
            End If
            If Not action Is Nothing Then
                action.SetPositionInFile(objectStream)
            End If
            MyBase.saveOffsetsToFile(objectStream)
        End Sub

        ''' <summary>
        ''' Builds the rendition data, MK and AP before they are assigned, then assigns the base
        ''' object, the poster image, MK, AP and action in that order.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            PrepareData()
            OpenObject()
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not _poster Is Nothing Then
                ' This relies on PosterImage already being set by the Poster setter.
                _posterImage.AssignObjectToFirstPage(firstPageID)
            End If
            If Not Me.MK Is Nothing Then
                Me.MK.AssignObjectToFirstPage(firstPageID)
            End If
            If Not Me.AP Is Nothing Then
                AP.AssignObjectToFirstPage(firstPageID)
            End If
            If Not Me.action Is Nothing Then
                Me.action.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' The movie data, MK and AP are built from the current settings before they are
            ' numbered, as for the first page.
            If Me.assignSessionID <> saveSessionID Then
                PrepareData()
                OpenObject()
            End If
            ' Numbers the poster image, MK, AP and action before the annotation itself, which the
            ' base call numbers last.
            If Not _poster Is Nothing Then
                _posterImage.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If Not Me.MK Is Nothing Then
                Me.MK.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If Not Me.AP Is Nothing Then
                Me.AP.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If Not Me.action Is Nothing Then
                Me.action.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Writes each object once per save session. Dependent objects go first so their object
        ''' numbers are known when the annotation dictionary refers to them.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub

            If Not _poster Is Nothing Then
                _posterImage.SaveObject(doc, pdfStream)
            End If
            If Not Me.MK Is Nothing Then
                If Not _poster Is Nothing Then
                    ' Points the /Poster resource at the poster image object and tags it with this
                    ' save session before MK is written.
                    CType(MK.FormStream.Resources.StreamList(0), PdfDictionaries.PDFDictionaryEntry).Value.ObjNum = CInt(_posterImage.ObjectNumber)
                    CType(MK.FormStream.Resources.StreamList(0), PdfDictionaries.PDFDictionaryEntry).Value.SaveSession = doc.GetSaveSessionID()
                End If
                MK.SaveObject(doc, pdfStream)
            End If
            If Not Me.AP Is Nothing Then
                AP.SaveObject(doc, pdfStream)
            End If
            If Not Me.action Is Nothing Then
                Me.action.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New Text.StringBuilder()
            Dim r As PDFRect = Util.PDFUtil.MapRectangle(Me.Rectangle, Me.page, Me.rotate)

            ' Builds the same dictionary as savePDFObjectToStream, but encrypts strings with doc's
            ' security manager instead of the page's document.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf & "/Subtype /Screen" & vbLf & "/F 4" & vbLf & "/Rect [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/CA {5:0.###}" & vbLf, Me.objectID, r.LLX, r.LLY, r.URX, r.URY, Me.opacity / 100)
            If Not Me.borderColor Is Nothing Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/C [{0:0.###} {1:0.###} {2:0.###}]" & vbLf, borderColor.R / 255, borderColor.G / 255, borderColor.B / 255)
            End If
            If Not Me.action Is Nothing Then
                sb.AppendFormat("/A {0} 0 R" & vbLf, Me.action.ObjectNumber)
            End If
            If Not Me.page Is Nothing Then
                sb.AppendFormat("/P {0} 0 R" & vbLf, page.ObjectNumber)
            End If
            Dim txt As String
            If caption <> "" Then
                Dim bytes() As Byte
                txt = Me.caption.Replace(vbCrLf, vbCr)
                txt = txt.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(txt) Then
                    bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & txt)
                Else
                    bytes = Util.PDFUtil.StringToAsciiBytes(txt)
                End If
                sb.AppendFormat("/T {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, bytes))
            End If
            If contents <> "" Then
                Dim bytes() As Byte
                txt = contents.Replace(vbCrLf, vbCr)
                txt = txt.Replace(vbLf, vbCr)
                If PdfCore.PdfUtils.IsUnicode(txt) Then
                    bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & txt)
                Else
                    bytes = Util.PDFUtil.StringToAsciiBytes(txt)
                End If
                sb.AppendFormat("/Contents {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, bytes))
            End If
            If Not Me.AP Is Nothing Then
                sb.AppendFormat("/AP {0} 0 R" & vbLf, Me.AP.ObjectNumber)
            End If
            If Not Me.MK Is Nothing Then
                sb.AppendFormat("/MK {0} 0 R" & vbLf, Me.MK.ObjectNumber)
            End If
            Dim idBytes() As Byte
            If Me.id <> "" AndAlso Not Me.id Is Nothing Then
                idBytes = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & Me.id)
                sb.AppendFormat("/NM {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, idBytes))
            End If
            Dim dateBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(PdfCore.PdfUtils.FormatPdfDate(Me.lastModified))
            sb.AppendFormat("/M {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, dateBytes))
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
