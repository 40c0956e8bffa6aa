#Region "Imports"

Imports System.IO
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Runtime.InteropServices

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports BgMode = pdf4net_symbol00005.BackgroundMode
Imports BrushStyle = pdf4net_symbol000051.BrushStyle
Imports StockObject = pdf4net_symbol00006.StockObject
Imports MODIFY_WORLD_TRANSFORM_MODE = pdf4net_symbol00006.WorldTransformMode

#End Region ' Imports

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' The PDFMetafile Class wraps the metafile information and enables 
    ''' playback on a PDF graphics context.
    ''' </summary>
    <ComVisible(True)> _
    Public Class PDFMetafile
        Inherits PDFFormXObject

#Region "Win32 API"

        ''' <summary>
        ''' Paint opens a display device context with CreateDC and closes it with DeleteDC. While it
        ''' is open, the window, viewport and world transforms from EMF records are set on that
        ''' context, so that LPtoDP can combine them into one mapping. DPtoLP then reads that
        ''' mapping back for every EMF coordinate, so all of these calls are only meaningful while
        ''' Paint is running.
        ''' </summary>
        Private Declare Function CreateDC Lib "gdi32.dll" Alias "CreateDC" (ByVal strDevice As String, ByVal lpszOutput As String, ByVal lpszPort As String, ByVal pdm As IntPtr) As IntPtr
        Private Declare Function DeleteDC Lib "gdi32.dll" Alias "DeleteDC" (ByVal hdc As IntPtr) As Integer
        Private Declare Function SetGraphicsMode Lib "gdi32.dll" Alias "SetGraphicsMode" (ByVal hdc As IntPtr, ByVal iMode As Integer) As Integer
        ''' <summary>
        ''' Declared with one ByRef Point, so each call maps exactly one point in place. DPtoLP
        ''' passes a count of 1 to match, and it receives the mapped device coordinates in the same
        ''' variable it passed in.
        ''' </summary>
        Private Declare Function LPtoDP Lib "gdi32.dll" Alias "LPtoDP" (ByVal hdc As IntPtr, ByRef lpPoints As Point, ByVal nCount As Integer) As Boolean
        Private Declare Function SetWindowExtEx Lib "gdi32.dll" Alias "SetWindowExtEx" (ByVal hdc As IntPtr, ByVal nXExtent As Integer, ByVal nYExtent As Integer, ByVal lpSize As IntPtr) As Boolean
        Private Declare Function SetViewportExtEx Lib "gdi32.dll" Alias "SetViewportExtEx" (ByVal hdc As IntPtr, ByVal nXExtent As Integer, ByVal nYExtent As Integer, ByVal lpSize As IntPtr) As Boolean
        Private Declare Function SetWindowOrgEx Lib "gdi32.dll" Alias "SetWindowOrgEx" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal lpPoint As IntPtr) As Boolean
        Private Declare Function SetViewportOrgEx Lib "gdi32.dll" Alias "SetViewportOrgEx" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal lpPoint As IntPtr) As Boolean
        Private Declare Function ScaleWindowExtEx Lib "gdi32.dll" Alias "ScaleWindowExtEx" (ByVal hdc As IntPtr, ByVal Xnum As Integer, ByVal Xdenom As Integer, ByVal Ynum As Integer, ByVal Ydenom As Integer, ByVal lpSize As IntPtr) As Boolean
        Private Declare Function ScaleViewportExtEx Lib "gdi32.dll" Alias "ScaleViewportExtEx" (ByVal hdc As IntPtr, ByVal Xnum As Integer, ByVal Xdenom As Integer, ByVal Ynum As Integer, ByVal Ydenom As Integer, ByVal lpSize As IntPtr) As Boolean

        ''' <summary>
        ''' These three calls work together. UpdateWorldTransform reads the DC's world transform
        ''' into m_savedTransform before it first replaces it. PlayEmfModifyWorldTransform writes
        ''' that saved transform back before it applies a record's modification, and then reads the
        ''' result into m_savedTransform again.
        ''' </summary>
        Private Declare Function GetWorldTransform Lib "gdi32.dll" Alias "GetWorldTransform" (ByVal hdc As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal lpXform As XFORM) As Boolean
        Private Declare Function SetWorldTransform Lib "gdi32.dll" Alias "SetWorldTransform" (ByVal hdc As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal lpXform As XFORM) As Boolean
        Private Declare Function ModifyWorldTransform Lib "gdi32.dll" Alias "ModifyWorldTransform" (ByVal hdc As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal lpXform As XFORM, ByVal iMode As MODIFY_WORLD_TRANSFORM_MODE) As Boolean

        Private Declare Function SelectObject Lib "gdi32.dll" Alias "SelectObject" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
        Private Declare Function DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As Integer
        Private Declare Function GetObjectType Lib "gdi32.dll" Alias "GetObjectType" (ByVal hObject As IntPtr) As Integer

        Private Declare Function GetObjectHandle Lib "gdi32.dll" Alias "GetObjectType" (ByVal object_type As Integer) As IntPtr

#End Region ' Win32 API

#Region "Class members"

        ''' <summary>
        ''' Defines whether the fonts are created as Unicode fonts.
        ''' </summary>
        Private m_useUnicode As Boolean
        ''' <summary>
        ''' Defines the metafile file name that will be played back. 
        ''' </summary>
        Private m_filename As String
        ''' <summary>
        ''' Defines the metafile stream that will be played back. 
        ''' </summary>
        Private m_stream As System.IO.Stream
        ''' <summary>
        ''' Defines the pen width
        ''' </summary>
        Private m_penwidth As Single
        ''' <summary>
        ''' Defines the dash style of the pen.
        ''' </summary>
        Private m_penstyle As DashStyle
        ''' <summary>
        ''' Defines the pen line cap 
        ''' </summary>
        Private m_linecap As LineCap
        ''' <summary>
        ''' Defines the pen line join
        ''' </summary>
        Private m_linejoin As LineJoin
        ''' <summary>
        ''' Defines the fill brush style
        ''' </summary>
        Private m_brushstyle As BrushStyle
        ''' <summary>
        ''' Defines the hatch style.
        ''' </summary>
        Private m_hatchstyle As HatchType
        ''' <summary>
        ''' Defines the last created font
        ''' </summary>
        Private m_font As PDFFont
        ''' <summary>
        ''' Defines the text angle in degrees
        ''' </summary>
        Private m_textAngle As Single

#Region "State Variables"

        ''' <summary>
        ''' Holds the current path
        ''' </summary>
        Private m_path As PDFPath
        ''' <summary>
        ''' Holds the current selected pen
        ''' </summary>
        Private m_pen As PDFPen
        ''' <summary>
        ''' Holds the current selected brush
        ''' </summary>
        Private m_brush As PDFBrush
        ''' <summary>
        ''' Holds the current selected font
        ''' </summary>
        Private m_selectedFont As PDFFont
        ''' <summary>
        ''' Tells whether the world transform of the device context was modified
        ''' </summary>
        Private m_worldModified As Boolean

#End Region ' State Variables

        Private m_buffer As New MemoryStream()
        ''' <summary>
        ''' Current drawing position used by MoveTo, LineTo, PolyLineTo, PolyBezierTo and ArcTo
        ''' records. EMF handlers store it in points after DPtoLP. WMF handlers store raw logical
        ''' units, because WMF coordinates are passed to the canvas without conversion.
        ''' </summary>
        Private m_currentPoint As New PDFPoint()
        ''' <summary>
        ''' The colour and pen fields are scratch state. Each pen or brush creation record
        ''' overwrites them before it builds its PDFPen or PDFBrush, so they describe the last
        ''' created object, not the selected one. m_penwidth is also read by every Bound call to
        ''' widen the box.
        ''' </summary>
        Private m_linecolor As New PDFColor(CByte(0), CByte(0), CByte(0))
        Private m_fillcolor As New PDFColor(CByte(255), CByte(255), CByte(255))
        ''' <summary>
        ''' Background colour and mode start as opaque white. Text handlers paint a background box
        ''' in m_bgcolor while the mode is Opaque. Hatched brushes copy both values when they are
        ''' created, so later SetBkColor or SetBkMode records do not change brushes that already
        ''' exist.
        ''' </summary>
        Private m_bgcolor As New PDFColor(CByte(255), CByte(255), CByte(255))
        Private m_bgmode As BgMode = BgMode.Opaque
        Private m_textcolor As New PDFColor(CByte(0), CByte(0), CByte(0))
        ''' <summary>
        ''' Fill rule set by SetPolyFillMode records. It is applied to each PDFPolyPolygon at draw
        ''' time; simple polygons and paths do not read it. It starts as even-odd.
        ''' </summary>
        Private m_polyfill As FillMode = FillMode.EvenOdd
        ''' <summary>
        ''' Alignment used by all EMF and WMF text output. It is set through SetTextAlign from each
        ''' record's alignment code. EMF+ string records compute their own alignment from a string
        ''' format object and ignore this field.
        ''' </summary>
        Private m_textalign As TextAlign = TextAlign.TopLeft

        ''' <summary>
        ''' Fonts built by CreateFont, keyed by the lower-case face name followed by the Boolean
        ''' strings for bold, italic and underline, for example "arialTrueFalseFalse". Size and
        ''' angle are not part of the key, so a hit at another size returns a resized copy instead
        ''' of a new lookup.
        ''' </summary>
        Private m_fontCache As New Hashtable()
        Private m_mapMode As Integer = 1

#Region "Bounding"

        ''' <summary>
        ''' Running bounding box of drawn geometry, widened by Bound. The starting values lie
        ''' outside any 16-bit coordinate. The first point therefore passes both the minimum and
        ''' maximum tests on each axis and sets all four edges at once.
        ''' </summary>
        Private m_minX As Integer = 999999
        Private m_minY As Integer = 999999
        Private m_maxX As Integer = -999999
        Private m_maxY As Integer = -999999

#End Region ' Bounding

        ''' <summary>
        ''' GDI object table for EMF and WMF records, keyed by the object index as an
        ''' invariant-culture decimal string. EMF records name their index themselves; WMF records
        ''' get the lowest free slot from NextWmfObjectIndex. A value is a PDFPen, a PDFBrush, a
        ''' PDFFont, Nothing, or a Type placeholder standing for a WMF null pen or brush.
        ''' </summary>
        Private m_objects As New Hashtable()
        ''' <summary>
        ''' Window and viewport origins and extents as last set by EMF records; UpdateWorldTransform
        ''' combines them into the DC world transform. The extents start at 1 by 1, so the first
        ''' ratio computed before both extents have been set is 1 rather than a division by zero.
        ''' </summary>
        Private m_windOrg As New PointF(0.0F, 0.0F)
        Private m_viewOrg As New PointF(0.0F, 0.0F)
        Private m_windExt As New SizeF(1.0F, 1.0F)
        Private m_viewExt As New SizeF(1.0F, 1.0F)
        ''' <summary>
        ''' World transform of the DC as it was before UpdateWorldTransform first replaced it, or as
        ''' it was after the last ModifyWorldTransform. PlayEmfModifyWorldTransform restores it, so
        ''' a modification applies to the record's own transform and not to the window/viewport
        ''' mapping.
        ''' </summary>
        Private m_savedTransform As New XFORM()
        ''' <summary>
        ''' EMF+ object table, keyed by the object id taken from the low byte of a record's flags.
        ''' PlayPlusObject clears the entry before parsing. The entry can then hold a PDFBrush,
        ''' PDFPen, PDFPath, PDFRectangle, PDFImage, TrueTypeFont or StringFormat, or stay Nothing.
        ''' </summary>
        Private m_plusObjects As New Hashtable()
        ''' <summary>
        ''' EMF+ fonts keyed by family name plus "Bold", "Italic" and "Underline", in that order,
        ''' for each style bit that is set, for example "ArialBoldItalic". The first font built for
        ''' a key is kept; every later hit for that key gets a copy resized to its own em size.
        ''' </summary>
        Private m_plusFonts As New Hashtable()
        ''' <summary>
        ''' Dots per inch assumed for EMF+ coordinates: each EMF+ length is multiplied by 72 and
        ''' divided by these values. They start at 96, so 96 units become 72 points. The EMF+ header
        ''' record sets both to 72, which makes the factor 1.
        ''' </summary>
        Private m_horres As Single = 96.0F
        Private m_vertres As Single = 96.0F
        ''' <summary>
        ''' Display DC created at the start of Paint and deleted at its end. Every DC transform call
        ''' and every DPtoLP conversion uses this handle, so the EMF handlers only work correctly
        ''' inside Paint.
        ''' </summary>
        Private m_hdc As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Resolution used by DPtoLP and by Paint's size conversion. Paint sets it to 72 for EMF+
        ''' files and otherwise to the metafile's own horizontal and vertical resolution.
        ''' </summary>
        Private m_hRes As New PointF(96.0F, 96.0F)

#End Region ' Class members

#Region "Constructor(s)"

        ''' <summary>
        ''' Creates the metafile from file
        ''' </summary>
        ''' <param name="fileName">the file name</param>
        Public Sub New(ByVal fileName As String)
            ' Defaults to non-Unicode fonts. In that mode CreateFont maps common face names to the
            ' base-14 PDF fonts instead of embedding TrueType data.
            Me.New(fileName, False)
        End Sub

        ''' <summary>
        ''' Creates the metafile from file
        ''' </summary>
        ''' <param name="fileName">the file name</param>
        ''' <param name="useUnicodeFonts">whether Unicode fonts are used</param>
        Public Sub New(ByVal fileName As String, ByVal useUnicodeFonts As Boolean)
            ' Only the name is kept, and m_stream is cleared. Paint prefers a stream whenever one
            ' is set, so clearing it makes Paint reload the metafile from this file.
            m_filename = fileName
            m_stream = Nothing
            ' The metafile is opened here only to read its width and height, then disposed. Paint
            ' later overwrites both values with sizes converted to points.
            Dim mf As New Metafile(fileName)
            Width = mf.Width
            Height = mf.Height
            mf.Dispose()
            m_canvas = Nothing
            m_useUnicode = useUnicodeFonts
        End Sub

        ''' <summary>
        ''' Creates the metafile from a stream
        ''' </summary>
        ''' <param name="stream">the metafile stream</param>
        Public Sub New(ByVal stream As System.IO.Stream)
            Me.New(stream, False)
        End Sub

        ''' <summary>
        ''' Creates the metafile from a stream
        ''' </summary>
        ''' <param name="stream">the metafile stream</param>
        ''' <param name="useUnicodeFonts">whether Unicode fonts are used</param>
        Public Sub New(ByVal stream As System.IO.Stream, ByVal useUnicodeFonts As Boolean)
            ' The stream is kept so that Paint can read the metafile from it again. Paint prefers
            ' it over the empty file name set on the next line.
            m_stream = stream
            m_filename = ""
            ' Width and Height are taken from the metafile here and replaced in Paint by sizes in
            ' points. The stream is read once here and once more in Paint.
            Dim mf As New Metafile(stream)
            Width = mf.Width
            Height = mf.Height
            mf.Dispose()
            m_canvas = Nothing
            m_useUnicode = useUnicodeFonts
        End Sub

        ''' <summary>
        ''' Creates a copy of another metafile
        ''' </summary>
        ''' <param name="metafile">the source metafile</param>
        Public Sub New(ByVal metafile As PDFMetafile)
            ' Without this check the copy would fail on the Canvas access below with a less
            ' specific error.
            If metafile Is Nothing Then
                Throw New ArgumentNullException("metafile", """metafile"" parameter can not be null.")
            End If
            orientation = 0.0F
            ' The copy takes the source's canvas, size, file name and stream. The Unicode font
            ' setting is not taken over, so m_useUnicode keeps its default of False in the copy.
            m_canvas = CType(metafile, PDFFormXObject).Canvas
            Width = metafile.Width
            Height = metafile.Height
            m_filename = metafile.FileName
            m_stream = metafile.Stream
        End Sub

#End Region ' Constructor(s)

#Region "Properties"

        ''' <summary>
        ''' Gets or sets the metafile file name.
        ''' </summary>
        Friend Property FileName() As String
            Get
                Return Me.m_filename
            End Get
            Set(ByVal Value As String)
                Me.m_filename = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the metafile stream
        ''' </summary>
        Friend Property Stream() As System.IO.Stream
            Get
                Return Me.m_stream
            End Get
            Set(ByVal Value As System.IO.Stream)
                Me.m_stream = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the playback canvas.
        ''' </summary>
        Private ReadOnly Property PDFCanvas() As PDFBasicCanvas
            Get
                ' m_canvas is Nothing after the file and stream constructors and is set only by
                ' Paint. Every record handler reaches the canvas through this property, so a
                ' handler called outside Paint would fail here.
                Return Me.m_canvas.PDFCanvas
            End Get
        End Property

#End Region ' Properties

#Region "Public Methods"

        ''' <summary>
        ''' Plays the metafile on the canvas of the document.
        ''' </summary>
        ''' <param name="doc">document instance</param>
        Friend Sub Paint(ByVal doc As PDFDocument)
            ' A new canvas is created and prepared for the document on every call. It replaces any
            ' canvas left by an earlier call or taken by the copy constructor, so each Paint
            ' records the metafile's drawing afresh.
            m_canvas = New FormXObjectCanvas(Me)
            m_canvas.Prepare(doc)

            Dim img As Metafile = Nothing
            ' A stream, when one is set, takes precedence over the file name.
            If m_stream Is Nothing Then
                img = New Metafile(m_filename)
            Else
                img = New Metafile(m_stream)
            End If

            ' EMF+ files are given 72 dpi so that DPtoLP's factor 72 / m_hRes is 1 and device
            ' values pass through as points unchanged. Plain EMF and WMF files use their stated
            ' resolution; a 96 dpi file, for example, gets a factor of 0.75.
            If img.GetMetafileHeader().IsEmfPlus() Then
                m_hRes.X = 72.0F
                m_hRes.Y = 72.0F
            Else
                m_hRes.X = img.HorizontalResolution
                m_hRes.Y = img.VerticalResolution
            End If

            ' Size in points: 960 pixels at 96 dpi become 960 * 72 / 96 = 720 points. These values
            ' also set the hatch cell size used for hatched brushes created during playback.
            Me.Width = img.Width * 72 / m_hRes.X
            Me.Height = img.Height * 72 / m_hRes.Y

            ' The display DC gives GDI a context in which to compose window, viewport and world
            ' transforms. It is switched to graphics mode 2 before any world-transform call is
            ' made on it.
            m_hdc = CreateDC("DISPLAY", Nothing, Nothing, IntPtr.Zero)
            SetGraphicsMode(m_hdc, 2)

            ' GDI+ enumeration needs a Graphics to enumerate into, and a 1×1 bitmap serves.
            ' PlayMetafileRecord never invokes the play callback, so nothing is drawn on the
            ' bitmap. Every record is delivered to PlayMetafileRecord in file order, and that
            ' order carries the state between records.
            Dim bmp As New System.Drawing.Bitmap(1, 1, PixelFormat.Format32bppArgb)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
            Dim ep As New System.Drawing.Graphics.EnumerateMetafileProc(AddressOf Me.PlayMetafileRecord)
            g.EnumerateMetafile(img, New Point(0, 0), ep)

            ' The metafile, bitmap and Graphics are released once playback has finished; no record
            ' handler runs after this point.
            img.Dispose()
            bmp.Dispose()
            g.Dispose()

            ' The handle stays in m_hdc after the DC is deleted; the next Paint call replaces it.
            DeleteDC(m_hdc)
        End Sub

#End Region ' Public Methods

#Region "Private Methods"

        ''' <summary>
        ''' Maps a logical point to device units with LPtoDP, using the DC's current window,
        ''' viewport and world transforms, and then scales the result to points by 72 / m_hRes. The
        ''' coordinates are truncated to integers before mapping. Example: identity mapping at 96
        ''' dpi turns (96, 48.7) into (96, 48) and then into (72, 36).
        ''' </summary>
        Private Function DPtoLP(ByVal x As Single, ByVal y As Single) As PointF
            Dim p As New PointF(x, y)
            Dim ptx As Point = Point.Truncate(p)

            LPtoDP(m_hdc, ptx, 1)

            p.X = ptx.X * 72 / m_hRes.X
            p.Y = ptx.Y * 72 / m_hRes.Y

            Return p
        End Function

        ''' <summary>
        ''' Builds the window-to-viewport mapping, device = (logical − windOrg) × viewExt / windExt
        ''' + viewOrg, as a world transform and sets it on the DC so LPtoDP applies it. Example:
        ''' window extent 1000, viewport extent 500, window origin 100 and viewport origin 0 give
        ''' scale 0.5 and offset −100, so logical 100 maps to 0 and 300 maps to 100.
        ''' </summary>
        Private Sub UpdateWorldTransform()
            ' The DC transform is saved only on the first call. Later calls overwrite a transform
            ' this method set itself, so m_savedTransform keeps the transform from before the
            ' window/viewport mapping was applied.
            If Not m_worldModified Then
                GetWorldTransform(m_hdc, m_savedTransform)
            End If
            Dim mx As New System.Drawing.Drawing2D.Matrix(1.0F, 0.0F, 0.0F, 1.0F, 0.0F, 0.0F)

            mx.Scale(m_viewExt.Width / m_windExt.Width, m_viewExt.Height / m_windExt.Height)
            ' Matrix.Translate prepends by default, so the translation is applied before the
            ' scale. The viewport origin is therefore converted into window units first, so that
            ' it combines with the window origin in a single translation.
            Dim winOrg As New PointF(0.0F, 0.0F)
            winOrg.X = m_viewOrg.X * m_windExt.Width / m_viewExt.Width - m_windOrg.X
            winOrg.Y = m_viewOrg.Y * m_windExt.Height / m_viewExt.Height - m_windOrg.Y

            mx.Translate(winOrg.X, winOrg.Y)
            Dim xform As New XFORM(mx.Elements)

            SetWorldTransform(m_hdc, xform)
            m_worldModified = True
        End Sub

        ''' <summary>
        ''' Widens the bounding box to include (x, y) plus half the pen width (truncated) plus 1.
        ''' Example: with pen width 3, a point at x = 10 below the current minimum sets m_minX to 10
        ''' − (1 + 1) = 8. Each edge is tested on its own, so one point can move both the minimum
        ''' and the maximum of an axis.
        ''' </summary>
        Private Sub Bound(ByVal x As Integer, ByVal y As Integer)
            If (x < m_minX) Then
                m_minX = x
                m_minX -= CInt(Fix(m_penwidth / 2.0F)) + 1
            End If
            If (x > m_maxX) Then
                m_maxX = x
                m_maxX += CInt(Fix(m_penwidth / 2.0F)) + 1
            End If
            If (y < m_minY) Then
                m_minY = y
                m_minY -= CInt(Fix(m_penwidth / 2.0F)) + 1
            End If
            If (y > m_maxY) Then
                m_maxY = y
                m_maxY += CInt(Fix(m_penwidth / 2.0F)) + 1
            End If
        End Sub

        ''' <summary>
        ''' Callback handed to EnumerateMetafile for every record. The record body is copied into a
        ''' managed array during the callback, and a record without data is passed on as Nothing.
        ''' The play callback is never invoked, so GDI+ draws nothing itself. The inner overload
        ''' always returns True, which keeps the enumeration going.
        ''' </summary>
        Private Function PlayMetafileRecord(ByVal Recordtype As EmfPlusRecordType, ByVal Flags As Integer, ByVal DataSize As Integer, ByVal Data As IntPtr, ByVal Callback As PlayRecordCallback) As Boolean
            Dim datab As Byte() = Nothing

            If Data <> IntPtr.Zero Then
                ' Data holds the record body without its type and size fields. Offsets that
                ' records count from the record start are therefore reduced by 8 in the handlers,
                ' as in offString − 8, offBmi − 8 and offBits − 8.
                datab = New Byte(DataSize - 1) {}
                Marshal.Copy(Data, datab, 0, datab.Length)
            End If

            Return Me.PlayMetafileRecord(Recordtype, Flags, datab)
        End Function

        ''' <summary>
        ''' Dispatches one record to its handler by record type; types not listed are ignored. Any
        ''' exception from a handler, such as an index out of range on a short record, is written to
        ''' the console and swallowed, so one bad record does not stop playback of the records after
        ''' it.
        ''' </summary>
        Private Function PlayMetafileRecord(ByVal recordType As EmfPlusRecordType, ByVal flags As Integer, ByVal data As Byte()) As Boolean
            Dim cs As ColorSpace = m_canvas.PDFCanvas.ColorSpace
            Try
                Select Case recordType
                    ' Enhanced metafile records
                    Case EmfPlusRecordType.EmfPolyBezier
                        PlayEmfPolyBezier(data)
                    Case EmfPlusRecordType.EmfPolygon
                        PlayEmfPolygon(data)
                    Case EmfPlusRecordType.EmfPolyline
                        PlayEmfPolyline(data)
                    Case EmfPlusRecordType.EmfPolyBezierTo
                        PlayEmfPolyBezierTo(data)
                    Case EmfPlusRecordType.EmfPolyLineTo
                        PlayEmfPolyLineTo(data)
                    Case EmfPlusRecordType.EmfPolyPolyline
                        PlayEmfPolyPolyline(data)
                    Case EmfPlusRecordType.EmfPolyPolygon
                        PlayEmfPolyPolygon(data)
                    Case EmfPlusRecordType.EmfSetWindowExtEx
                        PlayEmfSetWindowExtEx(data)
                    Case EmfPlusRecordType.EmfSetWindowOrgEx
                        PlayEmfSetWindowOrgEx(data)
                    Case EmfPlusRecordType.EmfSetViewportExtEx
                        PlayEmfSetViewportExtEx(data)
                    Case EmfPlusRecordType.EmfSetViewportOrgEx
                        PlayEmfSetViewportOrgEx(data)
                    Case EmfPlusRecordType.EmfSetPixelV
                        PlayEmfSetPixelV(data)
                    Case EmfPlusRecordType.EmfSetMapMode
                        m_mapMode = BinaryData.ReadInt32(data, 0)
                    Case EmfPlusRecordType.EmfSetBkMode
                        ' Background mode and fill mode values are cast straight onto the local
                        ' enums, so those enums must use the same numbers as the records.
                        m_bgmode = CType(BinaryData.ReadInt32(data, 0), BgMode)
                    Case EmfPlusRecordType.EmfSetPolyFillMode
                        m_polyfill = CType(BinaryData.ReadInt32(data, 0), FillMode)
                    Case EmfPlusRecordType.EmfSetTextAlign
                        ' The alignment arrives as a code combining several flags. SetTextAlign
                        ' maps the supported codes and ignores any others.
                        Dim emfAlign As Integer = BinaryData.ReadInt32(data, 0)
                        SetTextAlign(emfAlign)
                    Case EmfPlusRecordType.EmfSetTextColor
                        ' Colours are taken as the first three body bytes, in red, green, blue
                        ' order, and passed straight to PDFColor.
                        m_textcolor = New PDFColor(data(0), data(1), data(2))
                    Case EmfPlusRecordType.EmfSetBkColor
                        m_bgcolor = New PDFColor(data(0), data(1), data(2))
                    Case EmfPlusRecordType.EmfMoveToEx
                        PlayEmfMoveToEx(data)
                    Case EmfPlusRecordType.EmfScaleViewportExtEx
                        PlayEmfScaleViewportExtEx(data)
                    Case EmfPlusRecordType.EmfScaleWindowExtEx
                        PlayEmfScaleWindowExtEx(data)
                    Case EmfPlusRecordType.EmfSaveDC
                        ' SaveDC and RestoreDC map onto the canvas graphics-state stack. The
                        ' object selections, colours and DC transforms kept in this class's fields
                        ' are not saved or restored along with it.
                        PlayEmfSaveDC()
                    Case EmfPlusRecordType.EmfRestoreDC
                        PlayEmfRestoreDC()
                    Case EmfPlusRecordType.EmfSetWorldTransform
                        PlayEmfSetWorldTransform(data)
                    Case EmfPlusRecordType.EmfModifyWorldTransform
                        PlayEmfModifyWorldTransform(data)
                    Case EmfPlusRecordType.EmfSelectObject
                        PlayEmfSelectObject(data)
                    Case EmfPlusRecordType.EmfCreatePen
                        PlayEmfCreatePen(data, cs)
                    Case EmfPlusRecordType.EmfCreateBrushIndirect
                        PlayEmfCreateBrushIndirect(data, cs)
                    Case EmfPlusRecordType.EmfDeleteObject
                        PlayEmfDeleteObject(data)
                    Case EmfPlusRecordType.EmfAngleArc
                        PlayEmfAngleArc(data)
                    Case EmfPlusRecordType.EmfEllipse
                        PlayEmfEllipse(data)
                    Case EmfPlusRecordType.EmfRectangle
                        PlayEmfRectangle(data)
                    Case EmfPlusRecordType.EmfRoundRect
                        PlayEmfRoundRect(data)
                    Case EmfPlusRecordType.EmfRoundArc
                        ' This arc record type is routed to PlayEmfArc, which strokes the arc
                        ' outline between its start and end radials.
                        PlayEmfArc(data)
                    Case EmfPlusRecordType.EmfChord
                        PlayEmfChord(data)
                    Case EmfPlusRecordType.EmfPie
                        PlayEmfPie(data)
                    Case EmfPlusRecordType.EmfLineTo
                        PlayEmfLineTo(data)
                    Case EmfPlusRecordType.EmfArcTo
                        PlayEmfArcTo(data)
                    Case EmfPlusRecordType.EmfBeginPath
                        PlayEmfBeginPath()
                    Case EmfPlusRecordType.EmfEndPath
                        PlayEmfEndPath()
                    Case EmfPlusRecordType.EmfCloseFigure
                        PlayEmfCloseFigure()
                    Case EmfPlusRecordType.EmfFillPath
                        PlayEmfFillPath()
                    Case EmfPlusRecordType.EmfStrokeAndFillPath
                        PlayEmfStrokeAndFillPath()
                    Case EmfPlusRecordType.EmfStrokePath
                        PlayEmfStrokePath()
                    Case EmfPlusRecordType.EmfSelectClipPath
                        PlayEmfSelectClipPath()
                    Case EmfPlusRecordType.EmfBitBlt
                        PlayEmfBitBlt(data)
                    Case EmfPlusRecordType.EmfStretchBlt
                        PlayEmfStretchBlt(data)
                    Case EmfPlusRecordType.EmfStretchDIBits
                        PlayEmfStretchDIBits(data)
                    Case EmfPlusRecordType.EmfExtCreateFontIndirect
                        PlayEmfExtCreateFontIndirect(data)
                    Case EmfPlusRecordType.EmfExtTextOutA
                        PlayEmfExtTextOutA(data)
                    Case EmfPlusRecordType.EmfExtTextOutW
                        PlayEmfExtTextOutW(data)
                    Case EmfPlusRecordType.EmfPolyBezier16
                        PlayEmfPolyBezier16(data)
                    Case EmfPlusRecordType.EmfPolygon16
                        PlayEmfPolygon16(data)
                    Case EmfPlusRecordType.EmfPolyline16
                        PlayEmfPolyline16(data)
                    Case EmfPlusRecordType.EmfPolyBezierTo16
                        PlayEmfPolyBezierTo16(data)
                    Case EmfPlusRecordType.EmfPolylineTo16
                        PlayEmfPolylineTo16(data)
                    Case EmfPlusRecordType.EmfPolyPolyline16
                        PlayEmfPolyPolyline16(data)
                    Case EmfPlusRecordType.EmfPolyPolygon16
                        PlayEmfPolyPolygon16(data)
                    Case EmfPlusRecordType.EmfExtCreatePen
                        PlayEmfExtCreatePen(data, cs)
                    Case EmfPlusRecordType.EmfSmallTextOut
                        PlayEmfSmallTextOut(data)

                    ' EMF+ records
                    Case EmfPlusRecordType.Header
                        ' EMF+ records pass their flags word along with the data. The handlers
                        ' take object ids, compressed-point and solid-colour bits from the flags.
                        PlayPlusHeader(flags, data)
                    Case EmfPlusRecordType.Object
                        PlayPlusObject(flags, data)
                    Case EmfPlusRecordType.FillRects
                        PlayPlusFillRects(flags, data)
                    Case EmfPlusRecordType.DrawRects
                        PlayPlusDrawRects(flags, data)
                    Case EmfPlusRecordType.FillPolygon
                        PlayPlusFillPolygon(flags, data)
                    Case EmfPlusRecordType.DrawLines
                        PlayPlusDrawLines(flags, data)
                    Case EmfPlusRecordType.FillEllipse
                        PlayPlusFillEllipse(flags, data)
                    Case EmfPlusRecordType.DrawEllipse
                        PlayPlusDrawEllipse(flags, data)
                    Case EmfPlusRecordType.FillPie
                        PlayPlusFillPie(flags, data)
                    Case EmfPlusRecordType.DrawPie
                        PlayPlusDrawPie(flags, data)
                    Case EmfPlusRecordType.DrawArc
                        PlayPlusDrawArc(flags, data)
                    Case EmfPlusRecordType.FillPath
                        PlayPlusFillPath(flags, data)
                    Case EmfPlusRecordType.DrawPath
                        PlayPlusDrawPath(flags, data)
                    Case EmfPlusRecordType.DrawBeziers
                        PlayPlusDrawBeziers(flags, data)
                    Case EmfPlusRecordType.DrawImage
                        PlayPlusDrawImage(flags, data)
                    Case EmfPlusRecordType.DrawImagePoints
                        PlayPlusDrawImagePoints(flags, data)
                    Case EmfPlusRecordType.DrawString
                        PlayPlusDrawString(flags, data)
                    Case EmfPlusRecordType.BeginContainer
                        PlayPlusBeginContainer(flags, data)
                    Case EmfPlusRecordType.BeginContainerNoParams
                        ' A parameterless container only saves the canvas state. EndContainer
                        ' restores the most recent saved state, so containers of both kinds must
                        ' close in the reverse order they were opened.
                        PDFCanvas.SaveState()
                    Case EmfPlusRecordType.EndContainer
                        PlayPlusEndContainer(flags, data)
                    Case EmfPlusRecordType.SetWorldTransform
                        PlayPlusSetWorldTransform(flags, data)
                    Case EmfPlusRecordType.ResetWorldTransform
                        PlayPlusResetWorldTransform(flags, data)
                    Case EmfPlusRecordType.TranslateWorldTransform
                        PlayPlusTranslateWorldTransform(flags, data)
                    Case EmfPlusRecordType.ScaleWorldTransform
                        PlayPlusScaleWorldTransform(flags, data)
                    Case EmfPlusRecordType.RotateWorldTransform
                        PlayPlusRotateWorldTransform(flags, data)
                    Case EmfPlusRecordType.ResetClip
                        PlayPlusResetClip(flags, data)
                    Case EmfPlusRecordType.SetClipRect
                        PlayPlusSetClipRect(flags, data)
                    Case EmfPlusRecordType.SetClipPath
                        ' Path clips and region clips share one handler, which looks up the object
                        ' named by the low byte of the flags.
                        PlayPlusSetClip(flags, data)
                    Case EmfPlusRecordType.SetClipRegion
                        PlayPlusSetClip(flags, data)
                    Case EmfPlusRecordType.DrawDriverString
                        PlayPlusDrawDriverString(flags, data)

                    ' Windows metafile records
                    Case EmfPlusRecordType.WmfSetBkMode
                        ' WMF records store 16-bit values, read here with ReadInt16 where the EMF
                        ' records use 32-bit fields.
                        m_bgmode = CType(BinaryData.ReadInt16(data, 0), BgMode)
                    Case EmfPlusRecordType.WmfSetROP2
                        BinaryData.ReadInt16(data, 0)
                    Case EmfPlusRecordType.WmfSetRelAbs
                        BinaryData.ReadInt16(data, 0)
                    Case EmfPlusRecordType.WmfSetPolyFillMode
                        m_polyfill = CType(BinaryData.ReadInt16(data, 0), FillMode)
                    Case EmfPlusRecordType.WmfSelectObject
                        PlayWmfSelectObject(data)
                    Case EmfPlusRecordType.WmfSetTextAlign
                        Dim wmfAlign As Integer = BinaryData.ReadInt16(data, 0)
                        SetTextAlign(wmfAlign)
                    Case EmfPlusRecordType.WmfDeleteObject
                        ' Removing the key, instead of storing Nothing, frees the slot.
                        ' NextWmfObjectIndex therefore gives the lowest deleted index to the next
                        ' object created.
                        m_objects.Remove(BinaryData.ReadInt16(data, 0).ToString(CultureInfo.InvariantCulture))
                    Case EmfPlusRecordType.WmfSetBkColor
                        m_bgcolor = New PDFColor(data(0), data(1), data(2))
                    Case EmfPlusRecordType.WmfSetTextColor
                        m_textcolor = New PDFColor(data(0), data(1), data(2))
                    Case EmfPlusRecordType.WmfSetWindowOrg
                        BinaryData.ReadInt16(data, 0)
                        BinaryData.ReadInt16(data, 2)
                    Case EmfPlusRecordType.WmfSetWindowExt
                        BinaryData.ReadInt16(data, 0)
                        BinaryData.ReadInt16(data, 2)
                    Case EmfPlusRecordType.WmfLineTo
                        PlayWmfLineTo(data)
                    Case EmfPlusRecordType.WmfMoveTo
                        PlayWmfMoveTo(data)
                    Case EmfPlusRecordType.WmfCreatePenIndirect
                        PlayWmfCreatePenIndirect(data, cs)
                    Case EmfPlusRecordType.WmfCreateFontIndirect
                        PlayWmfCreateFontIndirect(data)
                    Case EmfPlusRecordType.WmfCreateBrushIndirect
                        PlayWmfCreateBrushIndirect(data, cs)
                    Case EmfPlusRecordType.WmfCreatePalette, EmfPlusRecordType.WmfCreatePatternBrush, EmfPlusRecordType.WmfCreateRegion, EmfPlusRecordType.WmfDibCreatePatternBrush
                        ' Not played, but each takes its index in the object table.
                        m_objects(NextWmfObjectIndex().ToString(CultureInfo.InvariantCulture)) = Nothing
                    Case EmfPlusRecordType.WmfPolygon
                        PlayWmfPolygon(data)
                    Case EmfPlusRecordType.WmfPolyline
                        PlayWmfPolyline(data)
                    Case EmfPlusRecordType.WmfEllipse
                        PlayWmfEllipse(data)
                    Case EmfPlusRecordType.WmfRectangle
                        PlayWmfRectangle(data)
                    Case EmfPlusRecordType.WmfTextOut
                        PlayWmfTextOut(data)
                    Case EmfPlusRecordType.WmfArc
                        Me.PlayWmfArc(data)
                    Case EmfPlusRecordType.WmfPie
                        Me.PlayWmfPie(data)
                    Case EmfPlusRecordType.WmfChord
                        Me.PlayWmfChord(data)
                    Case EmfPlusRecordType.WmfPolyPolygon
                        Me.PlayWmfPolyPolygon(data)
                    Case EmfPlusRecordType.WmfExtTextOut
                        Me.PlayWmfExtTextOut(data)
                End Select
            Catch ex As Exception
                ' Errors are reported on the console only. The caller still gets True and moves on
                ' to the next record.
                Console.WriteLine(ex.Message & vbCrLf & ex.StackTrace)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Stock objects are not kept in the object table; each one is rebuilt when it is selected.
        ''' Stock fonts go through CreateFont with record number −1, so they are cached by face and
        ''' style but never written to m_objects, and all of them are 10 points and upright.
        ''' NullBrush and NullPen set the selection to Nothing.
        ''' </summary>
        Private Sub SelectStockObject(ByVal stockObject As StockObject)
            Select Case stockObject
                Case StockObject.AnsiFixedFont
                    m_selectedFont = Me.CreateFont(-1, "Courier", False, False, False, 10.0F, 0.0F)
                Case StockObject.AnsiVarFont
                    m_selectedFont = Me.CreateFont(-1, "Arial", False, False, False, 10.0F, 0.0F)
                Case StockObject.BlackBrush
                    m_brush = New PDFBrush(New PDFColor(CByte(0), CByte(0), CByte(0)))
                Case StockObject.BlackPen
                    m_pen = New PDFPen(New PDFColor(CByte(0), CByte(0), CByte(0)), 1.0F)
                Case StockObject.DcBrush
                    ' DcBrush and DcPen are given fixed white here, not a colour taken from the
                    ' metafile.
                    m_brush = New PDFBrush(New PDFColor(CByte(255), CByte(255), CByte(255)))
                Case StockObject.DcPen
                    m_pen = New PDFPen(New PDFColor(CByte(255), CByte(255), CByte(255)), 1.0F)
                Case StockObject.DefaultGuiFont
                    m_selectedFont = Me.CreateFont(-1, "Tahoma", False, False, False, 10.0F, 0.0F)
                Case StockObject.DeviceDefaultFont
                    m_selectedFont = Me.CreateFont(-1, "MS Sans Serif", False, False, False, 10.0F, 0.0F)
                Case StockObject.DkGrayBrush
                    m_brush = New PDFBrush(New PDFColor(CByte(64), CByte(64), CByte(64)))
                Case StockObject.GrayBrush
                    m_brush = New PDFBrush(New PDFColor(CByte(128), CByte(128), CByte(128)))
                Case StockObject.LtGrayBrush
                    m_brush = New PDFBrush(New PDFColor(CByte(192), CByte(192), CByte(192)))
                Case StockObject.NullBrush
                    m_brush = Nothing
                Case StockObject.NullPen
                    m_pen = Nothing
                Case StockObject.OemFixedFont
                    m_selectedFont = Me.CreateFont(-1, "Courier", False, False, False, 10.0F, 0.0F)
                Case StockObject.SystemFixedFont
                    m_selectedFont = Me.CreateFont(-1, "Courier", False, False, False, 10.0F, 0.0F)
                Case StockObject.SystemFont
                    m_selectedFont = Me.CreateFont(-1, "Tahoma", False, False, False, 10.0F, 0.0F)
                Case StockObject.WhiteBrush
                    m_brush = New PDFBrush(New PDFColor(CByte(255), CByte(255), CByte(255)))
                Case StockObject.WhitePen
                    m_pen = New PDFPen(New PDFColor(CByte(255), CByte(255), CByte(255)), 1.0F)
            End Select
        End Sub

        ''' <summary>
        ''' Single access point for the selected pen. Shape handlers read it when they draw, so the
        ''' pen selected most recently before a record is the one that record uses.
        ''' </summary>
        Private Function GetPen() As PDFPen
            Return m_pen
        End Function

        ''' <summary>
        ''' Single access point for the selected brush, read at draw time like GetPen. It is Nothing
        ''' after a NullBrush selection or after selecting a WMF null brush.
        ''' </summary>
        Private Function GetBrush() As PDFBrush
            Return m_brush
        End Function

        ' The angle grows counterclockwise, as GDI arcs run; the canvas's arc runs clockwise, so
        ' the arc records pass these angles to DrawArc2 negated.
        Private Function ComputeAngle(ByVal xm As Single, ByVal ym As Single, ByVal x As Single, ByVal y As Single) As Single
            ' Angle of the ray from the centre (xm, ym) to (x, y), in degrees from −180 to 180.
            ' Acos gives 0 to 180, and the sign is flipped when the point lies below the centre in
            ' y-down coordinates. Example: centre (0, 0) and point (0, −10) give 90, point (0, 10)
            ' gives −90, point (10, 0) gives 0. A point equal to the centre gives 0/0, so the
            ' result is NaN.
            Dim cosa As Double = (x - xm) / System.Math.Sqrt(CDbl((x - xm) * (x - xm) + (y - ym) * (y - ym)))
            Dim rd As Single = CSng(System.Math.Acos(cosa))  ' Angle in radians.
            Dim degrees As Single = CSng(rd / 3.141592653589793 * 180.0)
            If (y > ym) Then
                degrees = -degrees
            End If
            Return degrees
        End Function

#Region "WMF Records"

        ''' <summary>
        ''' Builds a pen from a 16-bit pen record: style at byte 0, width at byte 2, colour at bytes
        ''' 6 to 8. Styles 0 to 4 map straight onto DashStyle and any other value becomes 0. Style 5
        ''' gives width 0 and no pen. Caps and joins are fixed to flat and miter. The width stays in
        ''' raw logical units, because WMF coordinates are not converted.
        ''' </summary>
        Private Sub PlayWmfCreatePenIndirect(ByVal bytes As Byte(), ByVal cs As ColorSpace)
            Dim type As Integer = BinaryData.ReadInt16(bytes, 0)

            m_penstyle = CType(If(type <= 4, type, 0), DashStyle)
            m_penwidth = If(type = 5, 0, BinaryData.ReadInt16(bytes, 2))
            m_linecolor = New PDFColor(bytes(6), bytes(7), bytes(8))
            m_linecap = LineCap.Flat
            m_linejoin = LineJoin.Miter

            ' have to create the new pen; a null pen is held as its type, so selecting it draws no line.
            Dim pPen As PDFPen = If(type = 5, Nothing, New PDFPen(m_linecolor, m_penwidth))
            If pPen IsNot Nothing Then
                pPen.DashStyle = m_penstyle
                pPen.LineCap = m_linecap
                pPen.LineJoin = m_linejoin
            End If
            ' If(CObj(pPen), GetType(PDFPen)) stores the PDFPen Type object when there is no pen.
            ' The slot then exists, so NextWmfObjectIndex skips it, and PlayWmfSelectObject
            ' recognises the placeholder and selects no pen.
            m_objects(NextWmfObjectIndex().ToString(CultureInfo.InvariantCulture)) = If(CObj(pPen), GetType(PDFPen))
        End Sub

        ''' <summary>
        ''' Builds a brush from a 16-bit brush record: style at byte 0, colour at bytes 2 to 4,
        ''' hatch at byte 6. A hatched brush gets a pattern cell of one hundredth of the metafile
        ''' width. It takes the background colour only if the background mode is Opaque when the
        ''' brush is created. The brush goes into the lowest free WMF slot.
        ''' </summary>
        Private Sub PlayWmfCreateBrushIndirect(ByVal bytes As Byte(), ByVal cs As ColorSpace)
            m_brushstyle = CType(BinaryData.ReadInt16(bytes, 0), BrushStyle)
            m_fillcolor = New PDFColor(bytes(2), bytes(3), bytes(4))
            If (m_brushstyle = BrushStyle.Hatched) Then
                m_hatchstyle = CType(BinaryData.ReadInt16(bytes, 6), HatchType)
            End If

            If (m_brushstyle = BrushStyle.Null) Then
                ' A null brush drops its colour, so the non-hatched branch below produces no
                ' brush.
                m_fillcolor = Nothing
            End If

            ' Now create the new brush; a null brush is held as its type, so selecting it fills nothing.
            Dim pbrush As PDFBrush = Nothing
            If m_brushstyle = BrushStyle.Hatched Then
                Dim hb As New PDFHatchBrush(m_hatchstyle)
                hb.HatchHorizontalSize = Me.Width / 100.0F
                hb.HatchVerticalSize = Me.Width / 100.0F
                hb.HatchColor = m_fillcolor
                hb.Color = If(m_bgmode = BgMode.Opaque, m_bgcolor, Nothing)

                pbrush = hb
            Else
                pbrush = If(m_fillcolor Is Nothing, Nothing, New PDFBrush(m_fillcolor))
            End If
            ' Same placeholder scheme as for pens: a null brush is stored as the PDFBrush Type, so
            ' selecting it sets m_brush to Nothing.
            m_objects(NextWmfObjectIndex().ToString(CultureInfo.InvariantCulture)) = If(CObj(pbrush), GetType(PDFBrush))
        End Sub

        ''' <summary>
        ''' The lowest index of the WMF object table that holds no object; a record that creates an
        ''' object puts it there, as WMF records name no index.
        ''' </summary>
        Private Function NextWmfObjectIndex() As Integer
            ' Linear scan upward from 0. Example: with slots 0, 1 and 3 taken it returns 2, and
            ' after a WmfDeleteObject of slot 1 the next call returns 1. A slot holding Nothing
            ' still counts as taken, because the Hashtable keeps its key.
            Dim index As Integer = 0
            While m_objects.ContainsKey(index.ToString(CultureInfo.InvariantCulture))
                index += 1
            End While
            Return index
        End Function

        Private Sub PlayWmfSelectObject(ByVal bytes As Byte())
            ' An index missing from the table yields Nothing, which passes none of the tests below
            ' and leaves the selection unchanged. TryCast turns a Type placeholder into Nothing,
            ' so the placeholder selects no pen or no brush.
            Dim pobj As Object = m_objects(BinaryData.ReadInt16(bytes, 0).ToString(CultureInfo.InvariantCulture))
            If TypeOf pobj Is PDFPen OrElse GetType(PDFPen).Equals(pobj) Then
                m_pen = TryCast(pobj, PDFPen)
            End If
            If TypeOf pobj Is PDFBrush OrElse GetType(PDFBrush).Equals(pobj) Then
                m_brush = TryCast(pobj, PDFBrush)
            End If
            If TypeOf pobj Is PDFFont Then
                m_selectedFont = CType(pobj, PDFFont)
            End If
        End Sub

        ''' <summary>
        ''' Parses a 16-bit font record and registers the font in the lowest free WMF slot. The
        ''' magnitude of the height is used directly as the size, in logical units. Weight 600 or
        ''' more counts as bold, so 700 is bold and 400 is not. The face name starts at byte 18.
        ''' </summary>
        Private Sub PlayWmfCreateFontIndirect(ByVal bytes As Byte())
            Dim index As Integer = 0

            ' Now read the Font Structure.
            Dim fontSize As Single = System.Math.Abs(BinaryData.ReadInt16(bytes, index))
            index += 4
            ' Escapement in tenths of a degree becomes whole degrees by integer division, so 455
            ' gives 45. m_textAngle is shared state that WMF text output reads as its angle.
            m_textAngle = BinaryData.ReadInt16(bytes, index) \ 10
            index += 4
            Dim bold As Boolean = BinaryData.ReadInt16(bytes, index) >= 600
            index += 2
            Dim italic As Boolean = Not (bytes(index) = 0)
            index += 1
            Dim underline As Boolean = Not (bytes(index) = 0)
            index += 1
            ' These skips pass the strikeout byte, four one-byte fields and the final one-byte
            ' field, leaving index at 18, where the face name starts.
            index += 1
            index += 4
            index += 1

            ' The face name is read up to 32 bytes or up to the first zero byte, and also stops at
            ' the end of the data. It is lower-cased because CreateFont matches face substrings in
            ' lower case.
            Dim strn As Byte() = New Byte(31) {}
            Dim i As Integer = 0
            Do
                strn(i) = bytes(index + i)

                If (strn(i) = 0) Then
                    Exit Do
                End If
                i += 1
            Loop While i < strn.Length AndAlso i + index < bytes.Length
            Dim fontface As String = System.Text.Encoding.GetEncoding("windows-1252").GetString(strn, 0, i).ToLower()

            Me.CreateFont(NextWmfObjectIndex(), fontface, bold, italic, underline, fontSize, m_textAngle)
        End Sub

        ''' <summary>
        ''' Returns a PDFFont for a face, style, size and angle, cached by face and style. In
        ''' non-Unicode mode, faces containing courier, fixedsys or terminal map to Courier; arial,
        ''' helvetica, system or ms sans serif to Helvetica; times, ms serif or roman to
        ''' Times-Roman; symbol to Symbol. Each later match overrides an earlier one, so "times new
        ''' roman" ends as Times-Roman. Unmatched faces, and every face in Unicode mode, are
        ''' embedded as TrueType.
        ''' </summary>
        Private Function CreateFont(ByVal recordnumber As Integer, ByVal descriptor As String, ByVal Bold As Boolean, ByVal Italic As Boolean, ByVal Underline As Boolean, ByVal size As Single, ByVal angle As Single) As PDFFont
            ' Boolean.ToString gives "True" or "False", so a bold Arial of any size has the key
            ' "arialTrueFalseFalse".
            Dim key As String = descriptor & Bold.ToString() & Italic.ToString() & Underline.ToString()
            Dim tfont As GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont

            If m_fontCache(key) IsNot Nothing Then
                m_font = CType(m_fontCache(key), PDFFont)
                If TypeOf m_font Is GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont Then
                    tfont = CType(m_font, GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont)

                    ' A cached TrueType font that differs in size or angle is copied at the new
                    ' size instead of being changed. The cached instance therefore keeps its own
                    ' size and angle for earlier users.
                    If tfont.Size <> size OrElse CType(tfont, PDFFont).TextOrientation <> angle Then
                        m_font = New GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont(tfont, size)
                        m_font.TextOrientation = angle
                    End If
                ElseIf ((m_font.Size <> size) OrElse _
                        (m_font.Bold <> Bold) OrElse _
                        (m_font.Italic <> Italic) OrElse _
                        (m_font.Underline <> Underline) OrElse _
                        (m_font.TextOrientation <> angle)) Then
                    ' A cached base-14 font that differs in any property is copied before its size
                    ' and angle are changed, so the cached instance stays as it was.
                    m_font = New PDFFont(m_font)
                    m_font.Size = size
                    m_font.TextOrientation = angle
                End If
                ' Style flags are applied to whichever instance is returned. On an exact hit they
                ' equal the key's flags, so the cached font keeps the same values.
                m_font.Bold = Bold
                m_font.Italic = Italic
                m_font.Underline = Underline
                ' Record number −1, used for stock fonts, skips the object table; any other number
                ' stores the font at that index.
                If (recordnumber <> -1) Then
                    m_objects(recordnumber.ToString(CultureInfo.InvariantCulture)) = m_font
                End If
                Return m_font
            End If

            Dim found As Boolean = False

            If Not m_useUnicode Then
                If descriptor.IndexOf("courier") <> -1 OrElse _
                    descriptor.IndexOf("fixedsys") <> -1 OrElse _
                    descriptor.IndexOf("terminal") <> -1 Then

                    m_font = New PDFFont(FontFace.Courier, size)
                    m_font.TextOrientation = angle
                    found = True
                End If

                If (descriptor.IndexOf("arial") <> -1 OrElse _
                    descriptor.IndexOf("helvetica") <> -1 OrElse _
                    descriptor.IndexOf("system") <> -1 OrElse _
                    descriptor.IndexOf("ms sans serif") <> -1) Then

                    m_font = New PDFFont(FontFace.Helvetica, size)
                    ' "arial black" maps to Helvetica with bold forced on both the font and the
                    ' Bold parameter. The later style assignment therefore keeps it bold.
                    If (descriptor.IndexOf("arial black") <> -1) Then
                        Bold = True
                        m_font.Bold = True
                    End If
                    m_font.TextOrientation = angle
                    found = True
                End If

                If (descriptor.IndexOf("times") <> -1 OrElse _
                    descriptor.IndexOf("ms serif") <> -1 OrElse _
                    descriptor.IndexOf("roman") <> -1) Then

                    m_font = New PDFFont(FontFace.TimesRoman, size)
                    m_font.TextOrientation = angle
                    found = True
                End If

                If (descriptor.IndexOf("symbol") <> -1) Then
                    m_font = New PDFFont(FontFace.Symbol, size)
                    m_font.TextOrientation = angle
                    found = True
                End If

                ' Styles are set after the face choice, so they land on the font created by the
                ' last matching test.
                If found Then
                    m_font.Bold = Bold
                    m_font.Italic = Italic
                    m_font.Underline = Underline
                End If
            End If ' unicode off

            ' If requested font is not found among base 14 PDF fonts
            ' find it on the system and embed it to PDF
            If Not found Then
                ' The embedding path asks System.Drawing for the face at the given size and style
                ' and wraps it as a TrueType font, passing m_useUnicode on.
                Dim fontstyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
                If Bold Then
                    fontstyle = fontstyle Or System.Drawing.FontStyle.Bold
                End If
                If Italic Then
                    fontstyle = fontstyle Or System.Drawing.FontStyle.Italic
                End If
                If Underline Then
                    fontstyle = fontstyle Or System.Drawing.FontStyle.Underline
                End If

                Dim netfont As New System.Drawing.Font(descriptor, size, fontstyle)
                m_font = New GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont(netfont, True, m_useUnicode)
                m_font.TextOrientation = angle
            End If

            ' Each newly built font is cached before it is returned, so later records with the
            ' same face and style take one of the copy paths above.
            m_fontCache(key) = m_font
            If recordnumber <> -1 Then
                m_objects(recordnumber.ToString(CultureInfo.InvariantCulture)) = m_font
            End If

            Return m_font
        End Function

        ''' <summary>
        ''' WMF points are stored y first, then x; every WMF coordinate pair read below uses that
        ''' order. The current point is kept in raw logical units.
        ''' </summary>
        Private Sub PlayWmfMoveTo(ByVal Data As Byte())
            m_currentPoint.Y = BinaryData.ReadInt16(Data, 0)
            m_currentPoint.X = BinaryData.ReadInt16(Data, 2)
            Bound(CInt(Fix(m_currentPoint.X)), CInt(Fix(m_currentPoint.Y)))
        End Sub

        ''' <summary>
        ''' Draws from the current point to (x, y) at once with the selected pen, then moves the
        ''' current point there. WMF playback has no path mode.
        ''' </summary>
        Private Sub PlayWmfLineTo(ByVal Data As Byte())
            Dim y As Integer = BinaryData.ReadInt16(Data, 0)
            Dim x As Integer = BinaryData.ReadInt16(Data, 2)
            Dim dpen As PDFPen = GetPen()
            PDFCanvas.DrawLine(dpen, m_currentPoint.X, m_currentPoint.Y, CSng(x), CSng(y))
            m_currentPoint.Y = y
            m_currentPoint.X = x

            Bound(x, y)
        End Sub

        ''' <summary>
        ''' WMF rectangle parameters arrive in reverse order: bottom, right, top, left. Width and
        ''' height are right − left and bottom − top. The raw logical coordinates go to the canvas
        ''' without conversion, stroked with the selected pen and filled with the selected brush.
        ''' </summary>
        Private Sub PlayWmfRectangle(ByVal Data As Byte())
            Dim bottom As Integer = BinaryData.ReadInt16(Data, 0)
            Dim right As Integer = BinaryData.ReadInt16(Data, 2)
            Dim top As Integer = BinaryData.ReadInt16(Data, 4)
            Dim left As Integer = BinaryData.ReadInt16(Data, 6)

            Dim dpen As PDFPen = GetPen()
            Dim dbrush As PDFBrush = GetBrush()

            PDFCanvas.DrawRectangle2(dpen, dbrush, CSng(left), CSng(top), CSng(right - left), CSng(bottom - top), 0.0F)

            Bound(left, top)
            Bound(right, bottom)
        End Sub

        ''' <summary>
        ''' Same parameter order and handling as PlayWmfRectangle. The bounding box is passed to
        ''' DrawEllipse2 with the selected pen and brush.
        ''' </summary>
        Private Sub PlayWmfEllipse(ByVal Data As Byte())
            Dim bottom As Integer = BinaryData.ReadInt16(Data, 0)
            Dim right As Integer = BinaryData.ReadInt16(Data, 2)
            Dim top As Integer = BinaryData.ReadInt16(Data, 4)
            Dim left As Integer = BinaryData.ReadInt16(Data, 6)

            Dim dpen As PDFPen = GetPen()
            Dim dbrush As PDFBrush = GetBrush()

            PDFCanvas.DrawEllipse2(dpen, dbrush, CSng(left), CSng(top), CSng(right - left), CSng(bottom - top))

            Bound(left, top)
            Bound(right, bottom)
        End Sub

        ''' <summary>
        ''' The first four 16-bit values, named bottom, right, top and left here, are used as the
        ''' two points whose angles about the centre bound the arc. The next four values give the
        ''' box corners (xr1, yr1) and (xr2, yr2), whose midpoint is that centre.
        ''' </summary>
        Private Sub PlayWmfArc(ByVal Data As Byte())
            Dim bottom As Integer = BinaryData.ReadInt16(Data, 0)
            Dim right As Integer = BinaryData.ReadInt16(Data, 2)
            Dim top As Integer = BinaryData.ReadInt16(Data, 4)
            Dim left As Integer = BinaryData.ReadInt16(Data, 6)

            Dim yr2 As Integer = BinaryData.ReadInt16(Data, 8)
            Dim xr2 As Integer = BinaryData.ReadInt16(Data, 10)
            Dim yr1 As Integer = BinaryData.ReadInt16(Data, 12)
            Dim xr1 As Integer = BinaryData.ReadInt16(Data, 14)

            ' Integer division rounds the centre down; corners 0 and 101 give 50.
            Dim xm As Single = (xr2 + xr1) \ 2
            Dim ym As Single = (yr1 + yr2) \ 2

            Dim x0 As Single = Me.ComputeAngle(xm, ym, CSng(left), CSng(top))
            Dim x1 As Single = Me.ComputeAngle(xm, ym, CSng(right), CSng(bottom))

            ' Sweep = end angle − start angle, wrapped into (0, 360]. Example: start 90 and end 0
            ' give −90, which becomes 270. Equal angles give 360, a full circle.
            x1 -= x0

            If x1 <= 0.0F Then
                x1 += 360.0F
            End If

            Dim dpen As PDFPen = GetPen()

            ' The angles are negated for the canvas, as the ComputeAngle comment explains. The
            ' width xr2 − xr1 is the only size passed for the arc's box.
            PDFCanvas.DrawArc2(dpen, CSng(xr1), CSng(yr1), CSng(xr2 - xr1), -x0, -x1)

            Bound(xr1, yr1)
            Bound(xr2, yr2)
        End Sub

        ''' <summary>
        ''' Uses the same eight values and the same start and sweep computation as PlayWmfArc. The
        ''' resulting angles go to DrawPie2 together with the selected pen.
        ''' </summary>
        Private Sub PlayWmfPie(ByVal Data As Byte())
            Dim bottom As Integer = BinaryData.ReadInt16(Data, 0)
            Dim right As Integer = BinaryData.ReadInt16(Data, 2)
            Dim top As Integer = BinaryData.ReadInt16(Data, 4)
            Dim left As Integer = BinaryData.ReadInt16(Data, 6)

            Dim yr2 As Integer = BinaryData.ReadInt16(Data, 8)
            Dim xr2 As Integer = BinaryData.ReadInt16(Data, 10)
            Dim yr1 As Integer = BinaryData.ReadInt16(Data, 12)
            Dim xr1 As Integer = BinaryData.ReadInt16(Data, 14)

            Dim xm As Single = (xr2 + xr1) \ 2
            Dim ym As Single = (yr1 + yr2) \ 2

            Dim x0 As Single = Me.ComputeAngle(xm, ym, CSng(left), CSng(top))
            Dim x1 As Single = Me.ComputeAngle(xm, ym, CSng(right), CSng(bottom))

            x1 -= x0

            If x1 <= 0.0F Then
                x1 += 360.0F
            End If

            Dim dpen As PDFPen = GetPen()
            GetBrush()

            PDFCanvas.DrawPie2(dpen, CSng(xr1), CSng(yr1), CSng(xr2 - xr1), x0, x1)

            Bound(xr1, yr1)
            Bound(xr2, yr2)
        End Sub

        ''' <summary>
        ''' Uses the same layout and angle computation as PlayWmfArc. The chord is drawn through
        ''' DrawChord with the selected pen.
        ''' </summary>
        Private Sub PlayWmfChord(ByVal Data As Byte())
            Dim bottom As Integer = BinaryData.ReadInt16(Data, 0)
            Dim right As Integer = BinaryData.ReadInt16(Data, 2)
            Dim top As Integer = BinaryData.ReadInt16(Data, 4)
            Dim left As Integer = BinaryData.ReadInt16(Data, 6)

            Dim yr2 As Integer = BinaryData.ReadInt16(Data, 8)
            Dim xr2 As Integer = BinaryData.ReadInt16(Data, 10)
            Dim yr1 As Integer = BinaryData.ReadInt16(Data, 12)
            Dim xr1 As Integer = BinaryData.ReadInt16(Data, 14)

            Dim xm As Single = (xr2 + xr1) \ 2
            Dim ym As Single = (yr1 + yr2) \ 2

            Dim x0 As Single = Me.ComputeAngle(xm, ym, CSng(left), CSng(top))
            Dim x1 As Single = Me.ComputeAngle(xm, ym, CSng(right), CSng(bottom))

            x1 -= x0

            If x1 <= 0.0F Then
                x1 += 360.0F
            End If

            Dim dpen As PDFPen = GetPen()
            GetBrush()

            PDFCanvas.DrawChord(dpen, CSng(xr1), CSng(yr1), CSng(xr2 - xr1), x0, x1)

            Bound(xr1, yr1)
            Bound(xr2, yr2)
        End Sub

        ''' <summary>
        ''' The point count is the first 16-bit value, and x, y pairs follow from byte 2 at four
        ''' bytes per point, so point k sits at byte 2 + 4k. The loop runs to the end of the data,
        ''' so the data must hold exactly the counted points.
        ''' </summary>
        Private Sub PlayWmfPolygon(ByVal Data As Byte())
            Dim numberOfPoints As Integer = BinaryData.ReadInt16(Data, 0)
            Dim points As PDFPoint() = New PDFPoint(numberOfPoints - 1) {}
            Dim i As Integer
            Dim x As Integer
            Dim y As Integer
            For i = 2 To Data.Length - 1 Step 4
                x = BinaryData.ReadInt16(Data, i)
                y = BinaryData.ReadInt16(Data, i + 2)
                Bound(x, y)
                points((i - 2) \ 4) = New PDFPoint(CSng(x), CSng(y))
            Next i

            Dim dpen As PDFPen = GetPen()
            Dim dbrush As PDFBrush = GetBrush()

            PDFCanvas.DrawPolygon(dpen, dbrush, points)
        End Sub

        ''' <summary>
        ''' Layout: polygon count, then one 16-bit point count per polygon, then all points in
        ''' order. Example: two polygons of 3 and 4 points put their counts at bytes 2 and 4 and the
        ''' first point at byte 6. The polygons are drawn together as one PDFPolyPolygon using the
        ''' current fill rule.
        ''' </summary>
        Private Sub PlayWmfPolyPolygon(ByVal Data As Byte())
            Dim i As Integer = 0
            Dim numberOfPoly As Integer = BinaryData.ReadInt16(Data, i)
            i += 2
            Dim points As PDFPoint()() = New PDFPoint(numberOfPoly - 1)() {}
            Dim j As Integer
            For j = 0 To numberOfPoly - 1
                points(j) = New PDFPoint(BinaryData.ReadInt16(Data, i) - 1) {}
                i += 2
            Next j

            Dim m As Integer
            Dim slen As Integer
            Dim n As Integer
            Dim x As Integer
            Dim y As Integer
            For m = 0 To numberOfPoly - 1
                slen = points(m).Length
                For n = 0 To slen - 1
                    x = BinaryData.ReadInt16(Data, i)
                    i += 2
                    y = BinaryData.ReadInt16(Data, i)
                    i += 2
                    Bound(x, y)
                    points(m)(n) = New PDFPoint(CSng(x), CSng(y))
                Next
            Next

            Dim dpen As PDFPen = GetPen()
            Dim dbrush As PDFBrush = GetBrush()

            Dim poly As New PDFPolyPolygon(dpen, dbrush, points)
            poly.FillMode = m_polyfill

            PDFCanvas.DrawPolyPolygon(poly)
        End Sub

        ''' <summary>
        ''' Same layout as PlayWmfPolygon. The points are drawn as connected lines with the selected
        ''' pen only.
        ''' </summary>
        Private Sub PlayWmfPolyline(ByVal Data As Byte())
            Dim numberOfPoints As Integer = BinaryData.ReadInt16(Data, 0)
            Dim points As PDFPoint() = New PDFPoint(numberOfPoints - 1) {}
            Dim i As Integer
            Dim x As Integer
            Dim y As Integer
            For i = 2 To Data.Length - 1 Step 4
                x = BinaryData.ReadInt16(Data, i)
                y = BinaryData.ReadInt16(Data, i + 2)
                Bound(x, y)
                points((i - 2) \ 4) = New PDFPoint(CSng(x), CSng(y))
            Next i

            Dim dpen As PDFPen = GetPen()
            PDFCanvas.DrawLines(dpen, points)
        End Sub

        ''' <summary>
        ''' Layout: y, x, string length, options, then a rectangle when option bit 2 or 4 is set,
        ''' then the string bytes. Bit 4 clips to the rectangle during this text only. Bit 2, or an
        ''' opaque background mode, first fills the rectangle with the background colour. Text is
        ''' drawn with m_font, the most recently created font.
        ''' </summary>
        Private Sub PlayWmfExtTextOut(ByVal Data As Byte())
            Dim index As Integer = 0
            Dim y As Integer = BinaryData.ReadInt16(Data, index)
            index += 2

            Dim x As Integer = BinaryData.ReadInt16(Data, index)
            index += 2

            Dim length As Integer = BinaryData.ReadInt16(Data, index)
            index += 2

            Dim options As Integer = BinaryData.ReadInt16(Data, index)
            index += 2

            Dim left As Integer = 0
            Dim top As Integer = 0
            Dim right As Integer = 0
            Dim bottom As Integer = 0
            If (options And 6) <> 0 Then
                left = BinaryData.ReadInt16(Data, index)
                index += 2

                top = BinaryData.ReadInt16(Data, index)
                index += 2

                right = BinaryData.ReadInt16(Data, index)
                index += 2

                bottom = BinaryData.ReadInt16(Data, index)
                index += 2
            End If

            ' The text is decoded as Windows-1252, up to the given length, a zero byte, or the end
            ' of the data, whichever comes first.
            Dim output As Byte() = New Byte(length - 1) {}
            Dim i As Integer = 0
            Do
                output(i) = Data(index + i)
                If (output(i) = 0) Then
                    Exit Do
                End If
                i += 1
            Loop While i < output.Length AndAlso i + index < Data.Length
            Dim text As String = System.Text.Encoding.GetEncoding("windows-1252").GetString(output, 0, i)

            ' clipping rectangle
            Dim bounds As PDFRectangle
            If (options And 4) <> 0 Then
                bounds = New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), CSng(top), CSng(left), CSng(right - left), CSng(bottom - top), 0.0F)
                PDFCanvas.SetClipRegion(bounds)
                Bound(left, top)
                Bound(right, bottom)
            End If

            ' background
            Dim bk As PDFBrush
            If (options And 2) <> 0 OrElse m_bgmode = BgMode.Opaque Then
                ' The background box is skipped if any edge is 0, which also covers the case where
                ' no rectangle was read.
                If left <> 0 AndAlso top <> 0 AndAlso right <> 0 AndAlso bottom <> 0 Then
                    bk = New PDFBrush(m_bgcolor)
                    PDFCanvas.DrawRectangle2(bk, CSng(left), CSng(top), CSng(right - left), CSng(bottom - top))
                    Bound(left, top)
                    Bound(right, bottom)
                End If
            End If

            ' Render the string.
            Dim p As New PDFBrush(m_textcolor)
            PDFCanvas.DrawText(text, m_font, CType(Nothing, PDFPen), p, CSng(x), CSng(y), m_textAngle, m_textalign)

            If (options And 4) <> 0 Then
                PDFCanvas.ResetClipRegion()
            End If

            ' The box grows from the reference point by the text's measured width and by the font
            ' size.
            Bound(x, y)
            Bound(CInt(Fix(x + m_font.MeasureString(text))), CInt(Fix(y + m_font.Size)))
        End Sub

        ''' <summary>
        ''' Layout: string length, the string padded to an even byte count, then y and x. Example: a
        ''' 5-byte string puts y at 2 + 5 + 1 = 8 and x at 10. The text uses m_font and the shared
        ''' m_textAngle.
        ''' </summary>
        Private Sub PlayWmfTextOut(ByVal Data As Byte())
            Dim index As Integer = 0
            Dim strn As Integer = BinaryData.ReadInt16(Data, index)
            index += 2
            Dim output As Byte() = New Byte(strn - 1) {}
            Dim i As Integer = 0
            Do
                output(i) = Data(index)
                If output(i) = 0 Then
                    Exit Do
                End If
                i += 1
                index += 1
            Loop While i < output.Length AndAlso index < Data.Length
            Dim text As String = System.Text.Encoding.GetEncoding("windows-1252").GetString(output, 0, i)

            index = 2 + strn + (strn Mod 2)
            Dim y As Integer = BinaryData.ReadInt16(Data, index)
            index += 2
            Dim x As Integer = BinaryData.ReadInt16(Data, index)

            Dim p As New PDFBrush(m_textcolor)
            PDFCanvas.DrawText(text, m_font, CType(Nothing, PDFPen), p, CSng(x), CSng(y), m_textAngle, m_textalign)

            Bound(x, y)
            Bound(CInt(Fix(x + m_font.MeasureString(text))), CInt(Fix(y + m_font.Size)))
        End Sub

#End Region ' WMF Records

#Region "EMF Records"

        ''' <summary>
        ''' Builds a pen from an extended pen record: object index at byte 0, style flags at 20,
        ''' width at 24, colour at 32. The low four style bits give the dash style, and 5 means no
        ''' pen. Bit 512 gives flat caps and bit 256 square caps, with 256 winning and round as the
        ''' default. Bit 4096 gives bevel joins and 8192 miter, with 8192 winning and round as the
        ''' default. The pen is stored at the record's own index.
        ''' </summary>
        Private Sub PlayEmfExtCreatePen(ByVal Data As Byte(), ByVal cs As ColorSpace)
            Dim index As Integer = BinaryData.ReadInt32(Data, 0)
            Dim type As Integer = BinaryData.ReadInt32(Data, 20)

            m_penstyle = CType(If((type And 15) <= 4, type And 15, 0), DashStyle)

            m_linecap = LineCap.Round
            If (type And 512) = 512 Then
                m_linecap = LineCap.Flat
            End If

            If (type And 256) = 256 Then
                m_linecap = LineCap.Square
            End If

            m_linejoin = LineJoin.Round

            If (type And 4096) = 4096 Then
                m_linejoin = LineJoin.Bevel
            End If

            If (type And 8192) = 8192 Then
                m_linejoin = LineJoin.Miter
            End If

            m_penwidth = If((type And 15) = 5, 0, BinaryData.ReadInt32(Data, 24))

            ' A visible pen with zero or negative width becomes 0.1 wide; otherwise width 0 would
            ' turn it into no pen below.
            If m_penwidth <= 0.0F AndAlso (type And 15) <> 5 Then
                m_penwidth = 0.1F
            End If

            ' Convert the pen to the window coordinate system.
            Dim p0 As PointF
            Dim p1 As PointF
            ' The width is measured as the distance between the images of w and 1001·w, divided by
            ' 1000, so the window origin cancels and truncation in DPtoLP costs little. Example:
            ' scale 0.5 at 96 dpi with w = 4 maps to 2 and 2002 device units, i.e. 1.5 and 1501.5
            ' points, giving 1500 / 1000 = 1.5.
            If m_penwidth <> 0.0F Then
                p0 = Me.DPtoLP(m_penwidth, 0.0F)
                p1 = Me.DPtoLP(1001.0F * m_penwidth, 0.0F)
                m_penwidth = System.Math.Abs(p1.X - p0.X) / 1000.0F
            End If

            m_linecolor = New PDFColor(Data(32), Data(33), Data(34))

            ' have to create the new pen.
            Dim pPen As PDFPen = If(m_penwidth <> 0.0F, New PDFPen(m_linecolor, m_penwidth), Nothing)

            If pPen IsNot Nothing Then
                pPen.DashStyle = m_penstyle
                pPen.LineCap = m_linecap
                pPen.LineJoin = m_linejoin
            End If
            ' A null pen is stored as Nothing. PlayEmfSelectObject finds no PDFPen in that slot,
            ' so selecting it leaves the current pen in place.
            m_objects(index.ToString(CultureInfo.InvariantCulture)) = pPen
        End Sub

        ''' <summary>
        ''' Builds a pen from a basic pen record: index at byte 0, style at 4, width at 8, colour at
        ''' 16. Styles 0 to 4 are dash styles, any other value falls back to 0, and 5 gives no pen.
        ''' Caps and joins are round. A visible pen with a width of zero or less is given 0.1 before
        ''' conversion.
        ''' </summary>
        Private Sub PlayEmfCreatePen(ByVal Data As Byte(), ByVal cs As ColorSpace)
            Dim index As Integer = BinaryData.ReadInt32(Data, 0)
            Dim type As Integer = BinaryData.ReadInt32(Data, 4)

            m_penstyle = CType(If(type <= 4, type, 0), DashStyle)

            m_penwidth = If(type = 5, 0, BinaryData.ReadInt32(Data, 8))

            If m_penwidth <= 0.0F AndAlso type <> 5 Then
                m_penwidth = 0.1F
            End If

            ' Convert the pen to the window coordinate system.
            Dim p0 As PointF
            ' The width is converted by mapping the point (w, 0) and keeping its X. Example:
            ' identity mapping at 96 dpi turns width 4 into 3 points.
            If m_penwidth <> 0.0F Then
                p0 = Me.DPtoLP(m_penwidth, 0.0F)
                m_penwidth = p0.X
            End If

            m_linecap = LineCap.Round
            m_linejoin = LineJoin.Round

            m_linecolor = New PDFColor(Data(16), Data(17), Data(18))

            ' have to create the new pen.
            Dim pPen As PDFPen = If(m_penwidth <> 0.0F, New PDFPen(m_linecolor, m_penwidth), Nothing)

            If pPen IsNot Nothing Then
                pPen.DashStyle = m_penstyle
                pPen.LineCap = m_linecap
                pPen.LineJoin = m_linejoin
            End If
            m_objects(index.ToString(CultureInfo.InvariantCulture)) = pPen
        End Sub

        ''' <summary>
        ''' Index at byte 0, style at 4, colour at 8, hatch at 12. Construction matches
        ''' PlayWmfCreateBrushIndirect, including the hatch cell size and the background colour
        ''' taken at creation. The brush is stored at the record's own index.
        ''' </summary>
        Private Sub PlayEmfCreateBrushIndirect(ByVal Data As Byte(), ByVal cs As ColorSpace)
            Dim index As Integer = BinaryData.ReadInt32(Data, 0)
            m_brushstyle = CType(BinaryData.ReadInt32(Data, 4), BrushStyle)
            m_fillcolor = New PDFColor(Data(8), Data(9), Data(10))

            If (m_brushstyle = BrushStyle.Hatched) Then
                m_hatchstyle = CType(BinaryData.ReadInt32(Data, 12), HatchType)
            End If

            If (m_brushstyle = BrushStyle.Null) Then
                m_fillcolor = Nothing
            End If

            ' Now create the new brush.
            Dim pbrush As PDFBrush = Nothing
            If m_brushstyle = BrushStyle.Hatched Then
                Dim hb As New PDFHatchBrush(m_hatchstyle)
                hb.HatchHorizontalSize = Me.Width / 100.0F
                hb.HatchVerticalSize = Me.Width / 100.0F
                hb.HatchColor = m_fillcolor
                hb.Color = If(m_bgmode = BgMode.Opaque, m_bgcolor, Nothing)

                pbrush = hb
            Else
                pbrush = If(m_fillcolor Is Nothing, Nothing, New PDFBrush(m_fillcolor))
            End If
            ' A null brush is stored as Nothing. PlayEmfSelectObject then finds no PDFBrush in
            ' that slot, and the previously selected brush stays in place.
            m_objects(index.ToString(CultureInfo.InvariantCulture)) = pbrush
        End Sub

        ''' <summary>
        ''' Reads the object index, then the font fields: height at byte 4, escapement at 12, weight
        ''' at 20, italic and underline bytes at 24 and 25, and the UTF-16 face name from byte 32.
        ''' Weight 600 or more counts as bold. The font is created and stored at the record's index.
        ''' </summary>
        Private Sub PlayEmfExtCreateFontIndirect(ByVal Data As Byte())
            Dim index As Integer = 0

            Dim objectindex As Integer = BinaryData.ReadInt32(Data, index)
            index += 4

            Dim logHeight As Single = System.Math.Abs(BinaryData.ReadInt32(Data, index))
            ' The size is the distance between the mapped points (0, h) and (0, 2h), which cancels
            ' the origin and keeps the scale. Example: identity mapping at 96 dpi with height 16
            ' gives 12 and 24 points, so the size is 12.
            Dim p0 As PointF = Me.DPtoLP(0.0F, logHeight)
            Dim p1 As PointF = Me.DPtoLP(0.0F, 2.0F * logHeight)
            Dim fontSize As Single = System.Math.Abs(p1.Y - p0.Y)
            index += 8
            ' Escapement becomes whole degrees by integer division and is kept in m_textAngle,
            ' which also becomes the font's orientation.
            m_textAngle = BinaryData.ReadInt32(Data, index) \ 10
            index += 8
            Dim bold As Boolean = BinaryData.ReadInt32(Data, index) >= 600
            index += 4
            Dim italic As Boolean = Not (Data(index) = 0)
            index += 1
            Dim underline As Boolean = Not (Data(index) = 0)
            index += 1
            index += 1
            index += 4
            index += 1

            ' The face name field holds up to 64 bytes. Reading stops at the second of two
            ' consecutive zero bytes, so "Ab" stored as 41 00 62 00 00 00 decodes the first four
            ' bytes.
            Dim strn As Byte() = New Byte(63) {}
            Dim i As Integer = 0
            Do
                strn(i) = Data(index + i)
                If (strn(i) = 0) AndAlso (strn(i - 1) = 0) Then
                    Exit Do
                End If
                i += 1
            Loop While i < strn.Length AndAlso i + index < Data.Length
            Dim fontface As String = System.Text.Encoding.Unicode.GetString(strn, 0, i).ToLower()

            Me.CreateFont(objectindex, fontface, bold, italic, underline, fontSize, m_textAngle)
        End Sub

        ''' <summary>
        ''' A zero-length line drawn with a 1-point square-capped pen paints a one-point square at
        ''' the mapped pixel. It uses the record's colour, not the selected pen.
        ''' </summary>
        Private Sub PlayEmfSetPixelV(ByVal Data As Byte())
            Dim x As Integer = BinaryData.ReadInt32(Data, 0)
            Dim y As Integer = BinaryData.ReadInt32(Data, 4)
            Dim pt As PointF = Me.DPtoLP(CSng(x), CSng(y))
            Dim color As New PDFColor(Data(8), Data(9), Data(10))
            Dim pen As New PDFPen(color, 1.0F)
            pen.LineCap = LineCap.Square
            PDFCanvas.DrawLine(pen, pt.X, pt.Y, pt.X, pt.Y)
        End Sub

        ''' <summary>
        ''' Moves the current point, in points. Inside a path it also starts a new subpath there.
        ''' </summary>
        Private Sub PlayEmfMoveToEx(ByVal Data As Byte())
            Dim x As Integer = BinaryData.ReadInt32(Data, 0)
            Dim y As Integer = BinaryData.ReadInt32(Data, 4)
            Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
            m_currentPoint.X = p.X
            m_currentPoint.Y = p.Y
            If m_path IsNot Nothing Then
                m_path.MoveTo(m_currentPoint.X, m_currentPoint.Y)
            End If
        End Sub

        ''' <summary>
        ''' Outside a path the segment is drawn at once with the selected pen; inside a path it is
        ''' added to the path. In both cases the current point moves to the end of the segment.
        ''' </summary>
        Private Sub PlayEmfLineTo(ByVal Data As Byte())
            Dim x As Integer = BinaryData.ReadInt32(Data, 0)
            Dim y As Integer = BinaryData.ReadInt32(Data, 4)
            Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawLine(dpen, m_currentPoint.X, m_currentPoint.Y, p.X, p.Y)
            Else
                m_path.LineTo(p.X, p.Y)
            End If
            m_currentPoint.X = p.X
            m_currentPoint.Y = p.Y
        End Sub

        ''' <summary>
        ''' Layout: bounds at bytes 0 to 15, point count at 16, then 32-bit x, y pairs from byte 20,
        ''' eight bytes per point. Outside a path the points are drawn as connected lines. Inside a
        ''' path they start a new subpath at the first point. The current point is not changed.
        ''' </summary>
        Private Sub PlayEmfPolyline(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 8
                Dim x As Integer = BinaryData.ReadInt32(Data, i)
                Dim y As Integer = BinaryData.ReadInt32(Data, i + 4)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawLines(dpen, points)
                Return
            End If
            m_path.MoveTo(points(0).X, points(0).Y)
            m_path.PolyLineTo(points)
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolyline, but with 16-bit coordinates at four bytes per point from byte
        ''' 20.
        ''' </summary>
        Private Sub PlayEmfPolyline16(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 4
                Dim x As Integer = BinaryData.ReadInt16(Data, i)
                Dim y As Integer = BinaryData.ReadInt16(Data, i + 2)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawLines(dpen, points)
                Return
            End If
            m_path.MoveTo(points(0).X, points(0).Y)
            m_path.PolyLineTo(points)
        End Sub

        ''' <summary>
        ''' The current point is put first, so the drawn polyline starts where the previous drawing
        ''' ended; count + 1 slots hold it and the counted points. Inside a path the whole array is
        ''' appended. The last point becomes the new current point.
        ''' </summary>
        Private Sub PlayEmfPolyLineTo(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count) {}
            points(0) = New PDFPoint(m_currentPoint.X, m_currentPoint.Y)
            Dim n As Integer = 1
            For i As Integer = 20 To Data.Length - 1 Step 8
                Dim x As Integer = BinaryData.ReadInt32(Data, i)
                Dim y As Integer = BinaryData.ReadInt32(Data, i + 4)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawLines(dpen, points)
            Else
                m_path.PolyLineTo(points)
            End If
            m_currentPoint.X = points(n - 1).X
            m_currentPoint.Y = points(n - 1).Y
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolyLineTo with 16-bit coordinates, four bytes per point.
        ''' </summary>
        Private Sub PlayEmfPolylineTo16(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count) {}
            points(0) = New PDFPoint(m_currentPoint.X, m_currentPoint.Y)
            Dim n As Integer = 1
            For i As Integer = 20 To Data.Length - 1 Step 4
                Dim x As Integer = BinaryData.ReadInt16(Data, i)
                Dim y As Integer = BinaryData.ReadInt16(Data, i + 2)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawLines(dpen, points)
            Else
                m_path.PolyLineTo(points)
            End If
            m_currentPoint.X = points(n - 1).X
            m_currentPoint.Y = points(n - 1).Y
        End Sub

        ''' <summary>
        ''' Layout: bounds, polyline count at 16, a skipped total point count at 20, one 32-bit
        ''' count per polyline from byte 24, then all points. Example: counts 2 and 3 fill bytes 24
        ''' to 31, and the first point starts at byte 32. Each polyline is drawn, or added as its
        ''' own subpath.
        ''' </summary>
        Private Sub PlayEmfPolyPolyline(ByVal Data As Byte())
            Dim index As Integer = 16
            Dim numberOfPoly As Integer = BinaryData.ReadInt32(Data, index)
            index += 8
            Dim points As PDFPoint()() = New PDFPoint(numberOfPoly - 1)() {}
            Dim j As Integer
            For j = 0 To numberOfPoly - 1
                points(j) = New PDFPoint(BinaryData.ReadInt32(Data, index) - 1) {}
                index += 4
            Next
            Dim m As Integer
            Dim slen As Integer
            Dim n As Integer
            Dim x As Integer
            Dim y As Integer
            Dim p As PointF
            For m = 0 To numberOfPoly - 1
                slen = points(m).Length
                For n = 0 To slen - 1
                    x = BinaryData.ReadInt32(Data, index)
                    index += 4
                    y = BinaryData.ReadInt32(Data, index)
                    index += 4
                    p = Me.DPtoLP(CSng(x), CSng(y))
                    points(m)(n) = New PDFPoint(p)
                Next
            Next
            Dim dpen As PDFPen = GetPen()
            For k As Integer = 0 To numberOfPoly - 1
                If m_path Is Nothing Then
                    PDFCanvas.DrawLines(dpen, points(k))
                Else
                    m_path.MoveTo(points(k)(0).X, points(k)(0).Y)
                    m_path.PolyLineTo(points(k))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same layout as PlayEmfPolyPolyline, but the points are 16-bit pairs at four bytes each.
        ''' </summary>
        Private Sub PlayEmfPolyPolyline16(ByVal Data As Byte())
            Dim index As Integer = 16
            Dim numberOfPoly As Integer = BinaryData.ReadInt32(Data, index)
            index += 8
            Dim points As PDFPoint()() = New PDFPoint(numberOfPoly - 1)() {}
            Dim j As Integer
            For j = 0 To numberOfPoly - 1
                points(j) = New PDFPoint(BinaryData.ReadInt32(Data, index) - 1) {}
                index += 4
            Next
            Dim m As Integer
            Dim slen As Integer
            Dim n As Integer
            Dim x As Integer
            Dim y As Integer
            Dim p As PointF
            For m = 0 To numberOfPoly - 1
                slen = points(m).Length
                For n = 0 To slen - 1
                    x = BinaryData.ReadInt16(Data, index)
                    index += 2
                    y = BinaryData.ReadInt16(Data, index)
                    index += 2
                    p = Me.DPtoLP(CSng(x), CSng(y))
                    points(m)(n) = New PDFPoint(p)
                Next
            Next
            Dim dpen As PDFPen = GetPen()
            For k As Integer = 0 To numberOfPoly - 1
                If m_path Is Nothing Then
                    PDFCanvas.DrawLines(dpen, points(k))
                Else
                    m_path.MoveTo(points(k)(0).X, points(k)(0).Y)
                    m_path.PolyLineTo(points(k))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The corners are mapped separately, so width and height are differences of mapped points
        ''' and include the current scale. Outside a path the rectangle is stroked and filled with
        ''' the selected pen and brush; inside a path it is added as a rectangle subpath.
        ''' </summary>
        Private Sub PlayEmfRectangle(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8)
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawRectangle2(dpen, dbrush, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, 0.0F)
                Return
            End If
            m_path.Rectangle(p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
        End Sub

        ''' <summary>
        ''' The corner width and height are mapped as a point, like a coordinate, and passed as the
        ''' rounding size. Inside a path only a plain rectangle is added, without rounded corners.
        ''' </summary>
        Private Sub PlayEmfRoundRect(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8)
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12)
            Dim cornerWidth As Integer = BinaryData.ReadInt32(Data, 16)
            Dim cornerHeight As Integer = BinaryData.ReadInt32(Data, 20)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Dim corner As PointF = Me.DPtoLP(CSng(cornerWidth), CSng(cornerHeight))
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawRoundRectangle(dpen, dbrush, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, corner.X, corner.Y, 0.0F)
                Return
            End If
            m_path.Rectangle(p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
        End Sub

        ''' <summary>
        ''' The point count is read from byte 16 as a 16-bit value, and the points are 32-bit pairs
        ''' from byte 20. The polygon is stroked and filled with the selected pen and brush, or
        ''' added to the path through Polygon.
        ''' </summary>
        Private Sub PlayEmfPolygon(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt16(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 8
                Dim x As Integer = BinaryData.ReadInt32(Data, i)
                Dim y As Integer = BinaryData.ReadInt32(Data, i + 4)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawPolygon(dpen, dbrush, points)
                Return
            End If
            m_path.Polygon(points)
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolygon, but the points are 16-bit pairs at four bytes each.
        ''' </summary>
        Private Sub PlayEmfPolygon16(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt16(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 4
                Dim x As Integer = BinaryData.ReadInt16(Data, i)
                Dim y As Integer = BinaryData.ReadInt16(Data, i + 2)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawPolygon(dpen, dbrush, points)
                Return
            End If
            m_path.Polygon(points)
        End Sub

        ''' <summary>
        ''' Same count layout as PlayEmfPolyPolyline. Outside a path all polygons are drawn as one
        ''' PDFPolyPolygon with the current fill rule, so overlapping parts follow that rule. Inside
        ''' a path each polygon is added separately.
        ''' </summary>
        Private Sub PlayEmfPolyPolygon(ByVal Data As Byte())
            Dim index As Integer = 16
            Dim numberOfPoly As Integer = BinaryData.ReadInt32(Data, index)
            index += 8
            Dim points As PDFPoint()() = New PDFPoint(numberOfPoly - 1)() {}
            For j As Integer = 0 To numberOfPoly - 1
                points(j) = New PDFPoint(BinaryData.ReadInt32(Data, index) - 1) {}
                index += 4
            Next
            For m As Integer = 0 To numberOfPoly - 1
                Dim slen As Integer = points(m).Length
                For n As Integer = 0 To slen - 1
                    Dim x As Integer = BinaryData.ReadInt32(Data, index)
                    index += 4
                    Dim y As Integer = BinaryData.ReadInt32(Data, index)
                    index += 4
                    Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                    points(m)(n) = New PDFPoint(p)
                Next
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                Dim poly As New PDFPolyPolygon(dpen, dbrush, points)
                poly.FillMode = m_polyfill
                PDFCanvas.DrawPolyPolygon(poly)
                Return
            End If
            For k As Integer = 0 To numberOfPoly - 1
                m_path.Polygon(points(k))
            Next
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolyPolygon, but the points are 16-bit pairs at four bytes each.
        ''' </summary>
        Private Sub PlayEmfPolyPolygon16(ByVal Data As Byte())
            Dim index As Integer = 16
            Dim numberOfPoly As Integer = BinaryData.ReadInt32(Data, index)
            index += 8
            Dim points As PDFPoint()() = New PDFPoint(numberOfPoly - 1)() {}
            For j As Integer = 0 To numberOfPoly - 1
                points(j) = New PDFPoint(BinaryData.ReadInt32(Data, index) - 1) {}
                index += 4
            Next
            For m As Integer = 0 To numberOfPoly - 1
                Dim slen As Integer = points(m).Length
                For n As Integer = 0 To slen - 1
                    Dim x As Integer = BinaryData.ReadInt16(Data, index)
                    index += 2
                    Dim y As Integer = BinaryData.ReadInt16(Data, index)
                    index += 2
                    Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                    points(m)(n) = New PDFPoint(p)
                Next
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                Dim poly As New PDFPolyPolygon(dpen, dbrush, points)
                poly.FillMode = m_polyfill
                PDFCanvas.DrawPolyPolygon(poly)
                Return
            End If
            For k As Integer = 0 To numberOfPoly - 1
                m_path.Polygon(points(k))
            Next
        End Sub

        ''' <summary>
        ''' Right and bottom are raised by 1 before mapping, so a box from 0 to 99 spans 100 units.
        ''' The mapped corners, in points, are also passed to Bound.
        ''' </summary>
        Private Sub PlayEmfEllipse(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8) + 1
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12) + 1
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Bound(CInt(Fix(p0.X)), CInt(Fix(p0.Y)))
            Bound(CInt(Fix(p1.X)), CInt(Fix(p1.Y)))
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawEllipse2(dpen, dbrush, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
                Return
            End If
            m_path.Ellipse(p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
        End Sub

        ''' <summary>
        ''' Layout: centre x, centre y and radius as 32-bit integers, then start and sweep angles as
        ''' floats. The square around the centre is built in record units, without DPtoLP. Outside a
        ''' path, a line runs from the current point to the start of the arc, then the arc is drawn
        ''' with negated angles. Inside a path nothing is added, and in neither case is the current
        ''' point moved.
        ''' </summary>
        Private Sub PlayEmfAngleArc(ByVal Data As Byte())
            Dim ms As New MemoryStream(Data)
            Dim mr As New BinaryReader(ms)
            Dim centerX As Integer = mr.ReadInt32()
            Dim centerY As Integer = mr.ReadInt32()
            Dim radius As Integer = mr.ReadInt32()
            Dim startAngle As Single = mr.ReadSingle()
            Dim sweepAngle As Single = mr.ReadSingle()
            mr.Close()
            Dim left As Integer = centerX - radius
            Dim top As Integer = centerY - radius
            Dim arcWidth As Integer = 2 * radius
            Dim arcHeight As Integer = 2 * radius
            Bound(left, top)
            Bound(left + arcWidth, top + arcHeight)
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                ' GetBezierPoints is used here only to find where the arc begins: the first two
                ' values of the first array are that point's x and y.
                Dim curves As ArrayList = PDFArc.GetBezierPoints(CSng(left), CSng(top), CSng(arcWidth), CSng(arcHeight), -startAngle, -sweepAngle)
                If curves.Count > 0 Then
                    Dim first As Single() = CType(curves(0), Single())
                    PDFCanvas.DrawLine(dpen, m_currentPoint.X, m_currentPoint.Y, first(0), first(1))
                End If
                PDFCanvas.DrawArc2(dpen, CSng(left), CSng(top), CSng(arcWidth), -startAngle, -sweepAngle)
            End If
        End Sub

        ''' <summary>
        ''' The box corners, with right and bottom raised by 1, and the start and end radial points
        ''' are all mapped. The angles come from ComputeAngle about the box centre, with the sweep
        ''' wrapped into (0, 360]. Outside a path, a connecting line from the current point to the
        ''' arc start is drawn before the arc. The current point ends at the mapped end radial
        ''' point.
        ''' </summary>
        Private Sub PlayEmfArcTo(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8) + 1
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12) + 1
            Dim xStart As Integer = BinaryData.ReadInt32(Data, 16)
            Dim yStart As Integer = BinaryData.ReadInt32(Data, 20)
            Dim xEnd As Integer = BinaryData.ReadInt32(Data, 24)
            Dim yEnd As Integer = BinaryData.ReadInt32(Data, 28)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Dim ps As PointF = Me.DPtoLP(CSng(xStart), CSng(yStart))
            Dim pe As PointF = Me.DPtoLP(CSng(xEnd), CSng(yEnd))
            Dim xm As Single = (p1.X + p0.X) / 2.0F
            Dim ym As Single = (p1.Y + p0.Y) / 2.0F
            Dim x0 As Single = Me.ComputeAngle(xm, ym, ps.X, ps.Y)
            Dim x1 As Single = Me.ComputeAngle(xm, ym, pe.X, pe.Y)
            x1 -= x0
            If x1 <= 0.0F Then
                x1 += 360.0F
            End If
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim curves As ArrayList = PDFArc.GetBezierPoints(p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, -x0, -x1)
                If curves.Count > 0 Then
                    Dim first As Single() = CType(curves(0), Single())
                    PDFCanvas.DrawLine(dpen, m_currentPoint.X, m_currentPoint.Y, first(0), first(1))
                End If
                PDFCanvas.DrawArc2(dpen, p0.X, p0.Y, p1.X - p0.X, -x0, -x1)
            End If
            m_currentPoint.X = pe.X
            m_currentPoint.Y = pe.Y
        End Sub

        ''' <summary>
        ''' Same angle computation as PlayEmfArcTo, without the connecting line. Bound receives the
        ''' raw record corners. Inside a path nothing is added. The current point still moves to the
        ''' mapped end radial point.
        ''' </summary>
        Private Sub PlayEmfArc(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8) + 1
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12) + 1
            Dim xStart As Integer = BinaryData.ReadInt32(Data, 16)
            Dim yStart As Integer = BinaryData.ReadInt32(Data, 20)
            Dim xEnd As Integer = BinaryData.ReadInt32(Data, 24)
            Dim yEnd As Integer = BinaryData.ReadInt32(Data, 28)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Dim ps As PointF = Me.DPtoLP(CSng(xStart), CSng(yStart))
            Dim pe As PointF = Me.DPtoLP(CSng(xEnd), CSng(yEnd))
            Dim xm As Single = (p1.X + p0.X) / 2.0F
            Dim ym As Single = (p1.Y + p0.Y) / 2.0F
            Dim x0 As Single = Me.ComputeAngle(xm, ym, ps.X, ps.Y)
            Dim x1 As Single = Me.ComputeAngle(xm, ym, pe.X, pe.Y)
            x1 -= x0
            If x1 <= 0.0F Then
                x1 += 360.0F
            End If
            Bound(left, top)
            Bound(right, bottom)
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawArc2(dpen, p0.X, p0.Y, p1.X - p0.X, -x0, -x1)
            End If
            m_currentPoint.X = pe.X
            m_currentPoint.Y = pe.Y
        End Sub

        ''' <summary>
        ''' Same box and angle computation as PlayEmfArc. The start angle and sweep go to DrawPie2
        ''' un-negated, together with the selected pen and brush. Inside a path nothing is added.
        ''' </summary>
        Private Sub PlayEmfPie(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8) + 1
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12) + 1
            Dim xStart As Integer = BinaryData.ReadInt32(Data, 16)
            Dim yStart As Integer = BinaryData.ReadInt32(Data, 20)
            Dim xEnd As Integer = BinaryData.ReadInt32(Data, 24)
            Dim yEnd As Integer = BinaryData.ReadInt32(Data, 28)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Dim ps As PointF = Me.DPtoLP(CSng(xStart), CSng(yStart))
            Dim pe As PointF = Me.DPtoLP(CSng(xEnd), CSng(yEnd))
            Dim xm As Single = (p1.X + p0.X) / 2.0F
            Dim ym As Single = (p1.Y + p0.Y) / 2.0F
            Dim x0 As Single = Me.ComputeAngle(xm, ym, ps.X, ps.Y)
            Dim x1 As Single = Me.ComputeAngle(xm, ym, pe.X, pe.Y)
            x1 -= x0
            If x1 <= 0.0F Then
                x1 += 360.0F
            End If
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawPie2(dpen, dbrush, p0.X, p0.Y, p1.X - p0.X, x0, x1)
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other arc records, right and bottom are not raised by 1 here. The chord is
        ''' drawn through DrawChord with the selected pen; inside a path nothing is added.
        ''' </summary>
        Private Sub PlayEmfChord(ByVal Data As Byte())
            Dim left As Integer = BinaryData.ReadInt32(Data, 0)
            Dim top As Integer = BinaryData.ReadInt32(Data, 4)
            Dim right As Integer = BinaryData.ReadInt32(Data, 8)
            Dim bottom As Integer = BinaryData.ReadInt32(Data, 12)
            Dim xStart As Integer = BinaryData.ReadInt32(Data, 16)
            Dim yStart As Integer = BinaryData.ReadInt32(Data, 20)
            Dim xEnd As Integer = BinaryData.ReadInt32(Data, 24)
            Dim yEnd As Integer = BinaryData.ReadInt32(Data, 28)
            Dim p0 As PointF = Me.DPtoLP(CSng(left), CSng(top))
            Dim p1 As PointF = Me.DPtoLP(CSng(right), CSng(bottom))
            Dim ps As PointF = Me.DPtoLP(CSng(xStart), CSng(yStart))
            Dim pe As PointF = Me.DPtoLP(CSng(xEnd), CSng(yEnd))
            Dim xm As Single = (p1.X + p0.X) / 2.0F
            Dim ym As Single = (p1.Y + p0.Y) / 2.0F
            Dim x0 As Single = Me.ComputeAngle(xm, ym, ps.X, ps.Y)
            Dim x1 As Single = Me.ComputeAngle(xm, ym, pe.X, pe.Y)
            x1 -= x0
            If x1 <= 0.0F Then
                x1 += 360.0F
            End If
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                GetBrush()
                PDFCanvas.DrawChord(dpen, p0.X, p0.Y, p1.X - p0.X, x0, x1)
            End If
        End Sub

        ''' <summary>
        ''' The points are one start point followed by three per curve, so 4, 7 and 10 points give
        ''' 1, 2 and 3 curves. Inside a path the first point starts a subpath, and the whole array,
        ''' start point included, is passed to PolyBezierTo.
        ''' </summary>
        Private Sub PlayEmfPolyBezier(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 8
                Dim x As Integer = BinaryData.ReadInt32(Data, i)
                Dim y As Integer = BinaryData.ReadInt32(Data, i + 4)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawPolyBezier(dpen, points)
                Return
            End If
            m_path.MoveTo(points(0).X, points(0).Y)
            m_path.PolyBezierTo(points)
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolyBezier, but the points are 16-bit pairs at four bytes each.
        ''' </summary>
        Private Sub PlayEmfPolyBezier16(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim n As Integer = 0
            For i As Integer = 20 To Data.Length - 1 Step 4
                Dim x As Integer = BinaryData.ReadInt16(Data, i)
                Dim y As Integer = BinaryData.ReadInt16(Data, i + 2)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawPolyBezier(dpen, points)
                Return
            End If
            m_path.MoveTo(points(0).X, points(0).Y)
            m_path.PolyBezierTo(points)
        End Sub

        ''' <summary>
        ''' The current point is put first as the start of the first curve. For direct drawing, the
        ''' full array goes to DrawPolyBezier. Inside a path, which already ends at the current
        ''' point, only the counted control points are copied out and appended. The last point
        ''' becomes the current point.
        ''' </summary>
        Private Sub PlayEmfPolyBezierTo(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count) {}
            points(0) = New PDFPoint(m_currentPoint.X, m_currentPoint.Y)
            Dim n As Integer = 1
            For i As Integer = 20 To Data.Length - 1 Step 8
                Dim x As Integer = BinaryData.ReadInt32(Data, i)
                Dim y As Integer = BinaryData.ReadInt32(Data, i + 4)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawPolyBezier(dpen, points)
            Else
                Dim controlPoints As PDFPoint() = New PDFPoint(count - 1) {}
                Array.Copy(points, 1, controlPoints, 0, count)
                m_path.PolyBezierTo(controlPoints)
            End If
            m_currentPoint.X = points(n - 1).X
            m_currentPoint.Y = points(n - 1).Y
        End Sub

        ''' <summary>
        ''' Same as PlayEmfPolyBezierTo, but the points are 16-bit pairs at four bytes each.
        ''' </summary>
        Private Sub PlayEmfPolyBezierTo16(ByVal Data As Byte())
            Dim count As Integer = BinaryData.ReadInt32(Data, 16)
            Dim points As PDFPoint() = New PDFPoint(count) {}
            points(0) = New PDFPoint(m_currentPoint.X, m_currentPoint.Y)
            Dim n As Integer = 1
            For i As Integer = 20 To Data.Length - 1 Step 4
                Dim x As Integer = BinaryData.ReadInt16(Data, i)
                Dim y As Integer = BinaryData.ReadInt16(Data, i + 2)
                Dim p As PointF = Me.DPtoLP(CSng(x), CSng(y))
                points(n) = New PDFPoint(p)
                n += 1
            Next
            If m_path Is Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawPolyBezier(dpen, points)
            Else
                Dim controlPoints As PDFPoint() = New PDFPoint(count - 1) {}
                Array.Copy(points, 1, controlPoints, 0, count)
                m_path.PolyBezierTo(controlPoints)
            End If
            m_currentPoint.X = points(n - 1).X
            m_currentPoint.Y = points(n - 1).Y
        End Sub

        ''' <summary>
        ''' Reads from byte 28: reference point, character count, string offset, options, then the
        ''' rectangle. The string offset counts from the record start, including the 8 bytes Data
        ''' lacks, so 8 is subtracted. Characters are Windows-1252, read up to the count or a zero
        ''' byte; an empty string draws nothing. The text uses m_selectedFont and its orientation.
        ''' </summary>
        Private Sub PlayEmfExtTextOutA(ByVal Data As Byte())
            Dim index As Integer = 28
            Dim refX As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim refY As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim reference As PointF = Me.DPtoLP(refX, refY)
            Dim chars As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim offString As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim options As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim left As Single = 0.0F
            Dim top As Single = 0.0F
            Dim right As Single = 0.0F
            Dim bottom As Single = 0.0F
            Dim p0 As PointF = PointF.Empty
            Dim p1 As PointF = PointF.Empty
            If (options And 6) <> 0 Then
                left = BinaryData.ReadInt32(Data, index)
                index += 4
                top = BinaryData.ReadInt32(Data, index)
                index += 4
                right = BinaryData.ReadInt32(Data, index)
                index += 4
                bottom = BinaryData.ReadInt32(Data, index)
                index += 4
                p0 = Me.DPtoLP(left, top)
                p1 = Me.DPtoLP(right, bottom)
            End If
            Dim output As Byte() = New Byte(chars - 1) {}
            index = offString - 8
            Dim count As Integer = 0
            While count < output.Length AndAlso index + count < Data.Length
                output(count) = Data(index + count)
                If output(count) = 0 Then
                    Exit While
                End If
                count += 1
            End While
            If count > 0 Then
                Dim text As String = System.Text.Encoding.GetEncoding("windows-1252").GetString(output, 0, count)
                Dim bounds As PDFRectangle
                ' Clipping and the background box both require all four rectangle edges to be
                ' nonzero. The clip is removed right after the text, so it affects only this
                ' record.
                If (options And 4) <> 0 AndAlso left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                    bounds = New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), p0.Y, p0.X, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                    PDFCanvas.SetClipRegion(bounds)
                End If
                Dim bk As PDFBrush
                If (options And 2) <> 0 OrElse m_bgmode = BgMode.Opaque Then
                    If left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                        bk = New PDFBrush(m_bgcolor)
                        PDFCanvas.DrawRectangle2(bk, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                    End If
                End If
                Dim textBrush As New PDFBrush(m_textcolor)
                PDFCanvas.DrawText(text, m_selectedFont, CType(Nothing, PDFPen), textBrush, reference.X, reference.Y, m_selectedFont.TextOrientation, m_textalign)
                If (options And 4) <> 0 AndAlso left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                    PDFCanvas.ResetClipRegion()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same layout as PlayEmfExtTextOutA, with two bytes per character decoded as UTF-16.
        ''' Copying stops at a zero byte that follows another zero byte, so "A" followed by a zero
        ''' character (41 00 00 00) yields two bytes.
        ''' </summary>
        Private Sub PlayEmfExtTextOutW(ByVal Data As Byte())
            Dim index As Integer = 28
            Dim refX As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim refY As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim reference As PointF = Me.DPtoLP(refX, refY)
            Dim chars As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim offString As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim options As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim left As Single = 0.0F
            Dim top As Single = 0.0F
            Dim right As Single = 0.0F
            Dim bottom As Single = 0.0F
            Dim p0 As PointF = PointF.Empty
            Dim p1 As PointF = PointF.Empty
            If (options And 6) <> 0 Then
                left = BinaryData.ReadInt32(Data, index)
                index += 4
                top = BinaryData.ReadInt32(Data, index)
                index += 4
                right = BinaryData.ReadInt32(Data, index)
                index += 4
                bottom = BinaryData.ReadInt32(Data, index)
                index += 4
                p0 = Me.DPtoLP(left, top)
                p1 = Me.DPtoLP(right, bottom)
            End If
            Dim output As Byte() = New Byte(chars * 2 - 1) {}
            index = offString - 8
            Dim count As Integer = 0
            While count < output.Length AndAlso index + count < Data.Length
                output(count) = Data(index + count)
                If output(count) = 0 AndAlso count > 0 AndAlso output(count - 1) = 0 Then
                    Exit While
                End If
                count += 1
            End While
            If count > 0 Then
                Dim text As String = System.Text.Encoding.Unicode.GetString(output, 0, count)
                Dim bounds As PDFRectangle
                If (options And 4) <> 0 AndAlso left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                    bounds = New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), p0.Y, p0.X, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                    PDFCanvas.SetClipRegion(bounds)
                End If
                Dim bk As PDFBrush
                If (options And 2) <> 0 OrElse m_bgmode = BgMode.Opaque Then
                    If left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                        bk = New PDFBrush(m_bgcolor)
                        PDFCanvas.DrawRectangle2(bk, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                    End If
                End If
                Dim textBk As PDFBrush
                Dim ascent As Single
                ' In opaque mode, a box as wide as the measured string and one font size high is
                ' painted behind the text, shifted by half the gap between size and ascent.
                ' Example: size 10 with ascent 800 per 1000 gives an ascent of 8 and a shift of 1.
                If m_bgmode = BgMode.Opaque Then
                    textBk = New PDFBrush(m_bgcolor)
                    ascent = m_selectedFont.Size * m_selectedFont.Metrics.Ascent / 1000.0F
                    PDFCanvas.DrawRectangle2(textBk, reference.X, reference.Y - (m_selectedFont.Size - ascent) / 2.0F, m_selectedFont.MeasureString(text), m_selectedFont.Size, m_selectedFont.TextOrientation)
                End If
                Dim textBrush As New PDFBrush(m_textcolor)
                PDFCanvas.DrawText(text, m_selectedFont, CType(Nothing, PDFPen), textBrush, reference.X, reference.Y, m_selectedFont.TextOrientation, m_textalign)
                If (options And 4) <> 0 AndAlso left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                    PDFCanvas.ResetClipRegion()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Layout: reference point, character count, options, three skipped 32-bit fields, then the
        ''' rectangle unless option bit 256 is set, then the characters. Characters are one byte
        ''' each (Windows-1252) when bit 512 is set, otherwise two (UTF-16). Without a rectangle the
        ''' clip step is skipped, and the background needs all four edges nonzero.
        ''' </summary>
        Private Sub PlayEmfSmallTextOut(ByVal Data As Byte())
            Dim index As Integer = 0
            Dim refX As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim refY As Single = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim reference As PointF = Me.DPtoLP(refX, refY)
            Dim chars As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            Dim options As Integer = BinaryData.ReadInt32(Data, index)
            index += 4
            BinaryData.ReadInt32(Data, index)
            index += 4
            BinaryData.ReadInt32(Data, index)
            index += 4
            BinaryData.ReadInt32(Data, index)
            index += 4
            Dim left As Single = 0.0F
            Dim top As Single = 0.0F
            Dim right As Single = 0.0F
            Dim bottom As Single = 0.0F
            Dim p0 As PointF = PointF.Empty
            Dim p1 As PointF = PointF.Empty
            If (options And 256) = 0 Then
                left = BinaryData.ReadInt32(Data, index)
                index += 4
                top = BinaryData.ReadInt32(Data, index)
                index += 4
                right = BinaryData.ReadInt32(Data, index)
                index += 4
                bottom = BinaryData.ReadInt32(Data, index)
                index += 4
                p0 = Me.DPtoLP(left, top)
                p1 = Me.DPtoLP(right, bottom)
            End If
            Dim charSize As Integer = 1
            If (options And 512) = 0 Then
                charSize = 2
            End If
            Dim output As Byte() = New Byte(chars * charSize - 1) {}
            ' The character bytes are copied as counted, without stopping at zero bytes, unlike
            ' the other text records.
            Array.Copy(Data, index, output, 0, output.Length)
            Dim text As String = ""
            If (options And 512) = 512 Then
                text = System.Text.Encoding.GetEncoding("windows-1252").GetString(output)
            Else
                text = System.Text.Encoding.Unicode.GetString(output)
            End If
            Dim bounds As PDFRectangle
            If (options And 256) = 0 Then
                bounds = New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), p0.Y, p0.X, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                PDFCanvas.SetClipRegion(bounds)
            End If
            Dim bk As PDFBrush
            If (options And 256) = 0 OrElse m_bgmode = BgMode.Opaque Then
                If left <> 0.0F AndAlso top <> 0.0F AndAlso right <> 0.0F AndAlso bottom <> 0.0F Then
                    bk = New PDFBrush(m_bgcolor)
                    PDFCanvas.DrawRectangle2(bk, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y, m_selectedFont.TextOrientation)
                End If
            End If
            Dim textBrush As New PDFBrush(m_textcolor)
            PDFCanvas.DrawText(text, m_selectedFont, CType(Nothing, PDFPen), textBrush, reference.X, reference.Y, m_selectedFont.TextOrientation, m_textalign)
            If (options And 256) = 0 Then
                PDFCanvas.ResetClipRegion()
            End If
        End Sub

        ''' <summary>
        ''' Starts a new path, replacing any path not yet used. From here on, the shape handlers add
        ''' to m_path instead of drawing.
        ''' </summary>
        Private Sub PlayEmfBeginPath()
            m_path = New PDFPath()
        End Sub

        Private Sub PlayEmfCloseFigure()
            If m_path IsNot Nothing Then
                m_path.CloseSubpath()
            End If
        End Sub

        ''' <summary>
        ''' Does nothing. The path stays in m_path until a stroke, fill or clip record uses it, and
        ''' shapes recorded before that are still added to it.
        ''' </summary>
        Private Sub PlayEmfEndPath()
        End Sub

        ''' <summary>
        ''' Strokes the collected path with the selected pen and leaves path mode, so later shapes
        ''' are drawn directly again.
        ''' </summary>
        Private Sub PlayEmfStrokePath()
            If m_path IsNot Nothing Then
                Dim dpen As PDFPen = GetPen()
                PDFCanvas.DrawPath(dpen, m_path)
                m_path = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Fills the collected path with the selected brush and leaves path mode.
        ''' </summary>
        Private Sub PlayEmfFillPath()
            If m_path IsNot Nothing Then
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawPath(dbrush, m_path)
                m_path = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Strokes and fills the collected path in one call, then leaves path mode.
        ''' </summary>
        Private Sub PlayEmfStrokeAndFillPath()
            If m_path IsNot Nothing Then
                Dim dpen As PDFPen = GetPen()
                Dim dbrush As PDFBrush = GetBrush()
                PDFCanvas.DrawPath(dpen, dbrush, m_path)
                m_path = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Makes the collected path the canvas clip and leaves path mode. A record that comes
        ''' without BeginPath first does nothing here.
        ''' </summary>
        Private Sub PlayEmfSelectClipPath()
            If m_path IsNot Nothing Then
                PDFCanvas.SetClipPath(CType(m_path, PDFGraphic), False)
                m_path = Nothing
            End If
        End Sub

        Private Sub PlayEmfSaveDC()
            PDFCanvas.SaveState()
        End Sub

        Private Sub PlayEmfRestoreDC()
            PDFCanvas.RestoreState()
        End Sub

        ''' <summary>
        ''' An index with the top bit set names a stock object, given by the remaining 31 bits. Any
        ''' other index is looked up in m_objects. A missing entry, or one holding Nothing, changes
        ''' no selection.
        ''' </summary>
        Private Sub PlayEmfSelectObject(ByVal rdata As Byte())
            ' Get the Object Index or Stock Object Value
            Dim ob As Integer = BinaryData.ReadInt32(rdata, 0)
            Dim stock As StockObject
            ' The test widens ob to Long with sign extension, so a negative Integer with its top
            ' bit set matches the mask.
            If (ob And 2147483648L) = 2147483648L Then
                stock = CType(ob And Integer.MaxValue, StockObject)
                Me.SelectStockObject(stock)
                Return
            End If

            Dim pobj As Object = m_objects(ob.ToString(CultureInfo.InvariantCulture))
            If TypeOf pobj Is PDFPen Then
                m_pen = CType(pobj, PDFPen)
            End If
            If TypeOf pobj Is PDFBrush Then
                m_brush = CType(pobj, PDFBrush)
            End If
            If TypeOf pobj Is PDFFont Then
                m_selectedFont = CType(pobj, PDFFont)
            End If
        End Sub

        '
        ' Delete the object at the metafile object index.
        '
        Private Sub PlayEmfDeleteObject(ByVal rdata As Byte())
            ' Get the Object Index or Stock Object Value
            Dim ob As Integer = BinaryData.ReadInt32(rdata, 0)
            ' Stock objects are ignored here. Other deletions keep the key but store Nothing, so a
            ' later selection of that index changes nothing.
            If (ob And 2147483648L) = 2147483648L Then
                Return
            End If
            m_objects(ob.ToString(CultureInfo.InvariantCulture)) = Nothing
        End Sub

        ''' <summary>
        ''' Each of the four window and viewport setters stores its value and rebuilds the world
        ''' transform at once. Coordinates read after the record are then mapped with the new value.
        ''' </summary>
        Private Sub PlayEmfSetWindowOrgEx(ByVal rdata As Byte())
            m_windOrg.X = CSng(BinaryData.ReadInt32(rdata, 0))
            m_windOrg.Y = CSng(BinaryData.ReadInt32(rdata, 4))
            Me.UpdateWorldTransform()
        End Sub

        Private Sub PlayEmfSetViewportOrgEx(ByVal rdata As Byte())
            m_viewOrg.X = CSng(BinaryData.ReadInt32(rdata, 0))
            m_viewOrg.Y = CSng(BinaryData.ReadInt32(rdata, 4))
            Me.UpdateWorldTransform()
        End Sub

        Private Sub PlayEmfSetWindowExtEx(ByVal rdata As Byte())
            m_windExt.Width = CSng(BinaryData.ReadInt32(rdata, 0))
            m_windExt.Height = CSng(BinaryData.ReadInt32(rdata, 4))
            Me.UpdateWorldTransform()
        End Sub

        Private Sub PlayEmfSetViewportExtEx(ByVal rdata As Byte())
            m_viewExt.Width = CSng(BinaryData.ReadInt32(rdata, 0))
            m_viewExt.Height = CSng(BinaryData.ReadInt32(rdata, 4))
            Me.UpdateWorldTransform()
        End Sub

        ''' <summary>
        ''' Scales the window extent by num / denom on each axis, then rebuilds the transform.
        ''' Example: extent 1000 scaled by 1 / 2 becomes 500.
        ''' </summary>
        Private Sub PlayEmfScaleWindowExtEx(ByVal rdata As Byte())
            Dim Xnum As Single = BinaryData.ReadInt32(rdata, 0)
            Dim Xdenom As Single = BinaryData.ReadInt32(rdata, 4)
            Dim Ynum As Single = BinaryData.ReadInt32(rdata, 8)
            Dim Ydenom As Single = BinaryData.ReadInt32(rdata, 12)

            m_windExt.Width = m_windExt.Width * Xnum / Xdenom
            m_windExt.Height = m_windExt.Height * Ynum / Ydenom

            Me.UpdateWorldTransform()
        End Sub

        ''' <summary>
        ''' Scales the viewport extent by num / denom on each axis, then rebuilds the transform.
        ''' </summary>
        Private Sub PlayEmfScaleViewportExtEx(ByVal rdata As Byte())
            Dim xNum As Single = BinaryData.ReadInt32(rdata, 0)
            Dim xDenom As Single = BinaryData.ReadInt32(rdata, 4)
            Dim yNum As Single = BinaryData.ReadInt32(rdata, 8)
            Dim yDenom As Single = BinaryData.ReadInt32(rdata, 12)

            m_viewExt.Width = m_viewExt.Width * xNum / xDenom
            m_viewExt.Height = m_viewExt.Height * yNum / yDenom

            Me.UpdateWorldTransform()
        End Sub

        ''' <summary>
        ''' Reads six floats as an XFORM and the mode from byte 24. If the window/viewport mapping
        ''' is in place, the DC is first reset to the saved transform. The modification is applied
        ''' to that, and the result is saved again. m_worldModified is cleared, so the next
        ''' UpdateWorldTransform saves the current transform again.
        ''' </summary>
        Private Sub PlayEmfModifyWorldTransform(ByVal data As Byte())
            Dim ms As New MemoryStream(data)
            Dim mr As New BinaryReader(ms)

            Dim xForm As New XFORM()
            xForm.eM11 = mr.ReadSingle()
            xForm.eM12 = mr.ReadSingle()
            xForm.eM21 = mr.ReadSingle()
            xForm.eM22 = mr.ReadSingle()
            xForm.eDx = mr.ReadSingle()
            xForm.eDy = mr.ReadSingle()

            mr.Close()
            mr = Nothing
            ms = Nothing

            If m_worldModified Then
                SetWorldTransform(m_hdc, m_savedTransform)
                m_worldModified = False
            End If

            Dim mode As MODIFY_WORLD_TRANSFORM_MODE = CType(BinaryData.ReadInt32(data, 24), MODIFY_WORLD_TRANSFORM_MODE)
            ModifyWorldTransform(m_hdc, xForm, mode)

            GetWorldTransform(m_hdc, m_savedTransform)
        End Sub

        ''' <summary>
        ''' Sets the DC world transform directly and leaves m_worldModified and m_savedTransform
        ''' unchanged. A later window or viewport record therefore replaces this transform with the
        ''' window/viewport mapping.
        ''' </summary>
        Private Sub PlayEmfSetWorldTransform(ByVal data As Byte())
            Dim ms As New MemoryStream(data)
            Dim mr As New BinaryReader(ms)

            Dim xForm As New XFORM()
            xForm.eM11 = mr.ReadSingle()
            xForm.eM12 = mr.ReadSingle()
            xForm.eM21 = mr.ReadSingle()
            xForm.eM22 = mr.ReadSingle()
            xForm.eDx = mr.ReadSingle()
            xForm.eDy = mr.ReadSingle()

            SetWorldTransform(m_hdc, xForm)

            mr.Close()
            mr = Nothing
            ms = Nothing
        End Sub

        ''' <summary>
        ''' From byte 16: destination x and y, four skipped values, bitmap-info offset, a skipped
        ''' value, bits offset, bits size, two skipped values, then destination width and height. In
        ''' the header, width is at +4, height at +8 and bit count at +14. An 8-bit bitmap's
        ''' 256-entry palette follows the 40 header bytes. Without a bitmap, the destination box is
        ''' filled with the selected brush.
        ''' </summary>
        Private Sub PlayEmfStretchDIBits(ByVal Data As Byte())
            Dim dataOffset As Integer = 16
            Dim DestX As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim DestY As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim dest As PointF = Me.DPtoLP(CSng(DestX), CSng(DestY))
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBmi As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim cbBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim DestCX As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            Dim DestCY As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            ' The destination size is mapped with DPtoLP as a point, the same way as a coordinate.
            Dim size As PointF = Me.DPtoLP(CSng(DestCX), CSng(DestCY))

            If offBmi <> 0 AndAlso offBits <> 0 Then
                dataOffset = offBmi - 8
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcWidth As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcHeight As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                Dim BitCount As Integer = BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4

                Dim palette As Byte() = Nothing
                If BitCount = 8 Then
                    palette = New Byte(1023) {}
                    Array.Copy(Data, dataOffset, palette, 0, palette.Length)
                End If

                Dim bmpData As Byte() = New Byte(cbBits - 1) {}
                ' The pixel bits are copied from offBits − 8, and cbBits bytes must be present
                ' there.
                Array.Copy(Data, offBits - 8, bmpData, 0, cbBits)
                ' Decoding returns Nothing for bit counts it does not handle, and the record is
                ' then skipped without drawing.
                bmpData = Me.DecodeBitmap(nSrcWidth, nSrcHeight, BitCount, bmpData, palette)
                If bmpData Is Nothing Then
                    Return
                End If

                PDFCanvas.DrawImageData(bmpData, False, nSrcWidth, nSrcHeight, dest.X, dest.Y, size.X, size.Y, 0.0F, KeepAspectRatio.KeepNone)
                Return
            End If
            PDFCanvas.DrawRectangle2(GetBrush(), dest.X, dest.Y, size.X, size.Y)
        End Sub

        ''' <summary>
        ''' From byte 16: destination x, y, width and height, three 32-bit values, 24 skipped bytes,
        ''' background colour, a skipped value, then offset and size of the bitmap info and of the
        ''' bits. Bitmap handling matches PlayEmfStretchDIBits. Without a bitmap, the box is filled
        ''' with the selected brush.
        ''' </summary>
        Private Sub PlayEmfBitBlt(ByVal Data As Byte())
            Dim dataOffset As Integer = 16
            Dim DestX As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim DestY As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim dest As PointF = Me.DPtoLP(CSng(DestX), CSng(DestY))
            Dim DestCX As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            Dim DestCY As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            Dim size As PointF = Me.DPtoLP(CSng(DestCX), CSng(DestCY))
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            dataOffset += 24
            Dim bkColor As New PDFColor(Data(dataOffset), Data(dataOffset + 1), Data(dataOffset + 2))
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBmi As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim cbBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4

            If offBmi <> 0 AndAlso offBits <> 0 Then
                dataOffset = offBmi - 8
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcWidth As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcHeight As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                Dim BitCount As Integer = BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4

                Dim palette As Byte() = Nothing
                If BitCount = 8 Then
                    palette = New Byte(1023) {}
                    Array.Copy(Data, dataOffset, palette, 0, palette.Length)
                End If

                Dim bmpData As Byte() = New Byte(cbBits - 1) {}
                Array.Copy(Data, offBits - 8, bmpData, 0, cbBits)
                bmpData = Me.DecodeBitmap(nSrcWidth, nSrcHeight, BitCount, bmpData, palette)
                If bmpData Is Nothing Then
                    Return
                End If

                PDFCanvas.DrawImageData(bmpData, False, nSrcWidth, nSrcHeight, dest.X, dest.Y, size.X, size.Y, 0.0F, KeepAspectRatio.KeepNone)
                Return
            End If
            PDFCanvas.DrawRectangle2(GetBrush(), dest.X, dest.Y, size.X, size.Y)
        End Sub

        ''' <summary>
        ''' Same layout as PlayEmfBitBlt plus two trailing 32-bit values, which are skipped; the
        ''' bitmap is decoded and drawn the same way.
        ''' </summary>
        Private Sub PlayEmfStretchBlt(ByVal Data As Byte())
            Dim dataOffset As Integer = 16
            Dim DestX As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim DestY As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim dest As PointF = Me.DPtoLP(CSng(DestX), CSng(DestY))
            Dim DestCX As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            Dim DestCY As Integer = System.Math.Abs(BinaryData.ReadInt32(Data, dataOffset))
            dataOffset += 4
            Dim size As PointF = Me.DPtoLP(CSng(DestCX), CSng(DestCY))
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            dataOffset += 24
            Dim bkColor As New PDFColor(Data(dataOffset), Data(dataOffset + 1), Data(dataOffset + 2))
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBmi As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim offBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            Dim cbBits As Integer = BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4
            BinaryData.ReadInt32(Data, dataOffset)
            dataOffset += 4

            If offBmi <> 0 AndAlso offBits <> 0 Then
                dataOffset = offBmi - 8
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcWidth As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                Dim nSrcHeight As Integer = BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                Dim BitCount As Integer = BinaryData.ReadInt16(Data, dataOffset)
                dataOffset += 2
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4
                BinaryData.ReadInt32(Data, dataOffset)
                dataOffset += 4

                Dim palette As Byte() = Nothing
                If BitCount = 8 Then
                    palette = New Byte(1023) {}
                    Array.Copy(Data, dataOffset, palette, 0, palette.Length)
                End If

                Dim bmpData As Byte() = New Byte(cbBits - 1) {}
                Array.Copy(Data, offBits - 8, bmpData, 0, cbBits)
                bmpData = Me.DecodeBitmap(nSrcWidth, nSrcHeight, BitCount, bmpData, palette)
                If bmpData Is Nothing Then
                    Return
                End If

                PDFCanvas.DrawImageData(bmpData, False, nSrcWidth, nSrcHeight, dest.X, dest.Y, size.X, size.Y, 0.0F, KeepAspectRatio.KeepNone)
                Return
            End If
            PDFCanvas.DrawRectangle2(GetBrush(), dest.X, dest.Y, size.X, size.Y)
        End Sub

        ''' <summary>
        ''' Turns a bottom-up DIB into top-down packed RGB, three bytes per pixel and cx × cy × 3
        ''' bytes in all. Source rows are padded to multiples of 4 bytes. The handled bit counts are
        ''' 32, 24, 16, 8 and 1; any other returns Nothing.
        ''' </summary>
        Private Function DecodeBitmap(ByVal cx As Integer, ByVal cy As Integer, ByVal bc As Integer, ByVal bmp As Byte(), ByVal palette As Byte()) As Byte()
            Dim ret As Byte() = Nothing
            Dim rpos As Integer = 0
            Dim pos As Integer = 0

            ' 32
            If (bc = 32) Then
                ret = New Byte(cx * cy * 3 - 1) {}

                ' Source rows are read from last to first, so the output starts with the top row.
                ' Each pixel's first three bytes are blue, green, red and are swapped to red,
                ' green, blue, and the fourth byte is dropped. 32-bit rows need no padding.
                For y As Integer = cy - 1 To 0 Step -1
                    For x As Integer = 0 To cx - 1
                        rpos = y * (cx * 4) + x * 4
                        Array.Copy(bmp, rpos, ret, pos, 3)
                        Dim b As Byte = ret(pos)
                        ret(pos) = ret(pos + 2)
                        ret(pos + 2) = b
                        pos += 3
                    Next
                Next
            End If

            ' 24
            If (bc = 24) Then
                ' Example: cx = 5 gives 15 bytes per row, padded to 16.
                Dim rstride As Integer = cx * 3
                If (rstride Mod 4) <> 0 Then
                    rstride += 4 - (rstride Mod 4)
                End If

                ret = New Byte(cx * cy * 3 - 1) {}

                For y As Integer = cy - 1 To 0 Step -1
                    For x As Integer = 0 To cx - 1
                        rpos = y * rstride + x * 3
                        Array.Copy(bmp, rpos, ret, pos, 3)
                        Dim b As Byte = ret(pos)
                        ret(pos) = ret(pos + 2)
                        ret(pos + 2) = b
                        pos += 3
                    Next
                Next
            End If

            ' 16
            If (bc = 16) Then
                Dim rstride As Integer = cx * 2
                If (rstride Mod 4) <> 0 Then
                    rstride += 4 - (rstride Mod 4)
                End If

                ret = New Byte(cx * cy * 3 - 1) {}

                For y As Integer = cy - 1 To 0 Step -1
                    For x As Integer = 0 To cx - 1
                        rpos = y * rstride + x * 2
                        Dim clr As Integer = BinaryData.ReadInt16(bmp, rpos)
                        ' Shifts of 10, 5 and 0 take the three 5-bit fields, high to low, into
                        ' red, green and blue. Each field is scaled by 255 / 32 and truncated, so
                        ' 31 gives 247 and full intensity never reaches 255.
                        For shift As Integer = 10 To 0 Step -5
                            Dim c As Byte = CByte((clr >> shift) And 31)
                            ret(pos) = CByte(Fix(c / 32.0F * 255.0F))
                            pos += 1
                        Next
                    Next
                Next
            End If

            ' 8
            If (bc = 8) Then
                Dim rstride As Integer = cx
                If (rstride Mod 4) <> 0 Then
                    rstride += 4 - (rstride Mod 4)
                End If

                ret = New Byte(cx * cy * 3 - 1) {}
                Dim rgb As Byte() = New Byte(2) {}

                For y As Integer = cy - 1 To 0 Step -1
                    For x As Integer = 0 To cx - 1
                        ' The pixel byte indexes the palette, whose four-byte entries hold blue,
                        ' green, red and a spare byte; they are reordered to red, green, blue.
                        Dim idx As Integer = bmp(y * rstride + x)

                        rgb(0) = palette(4 * idx + 2)
                        rgb(1) = palette(4 * idx + 1)
                        rgb(2) = palette(4 * idx)

                        Array.Copy(rgb, 0, ret, pos, 3)
                        pos += 3
                    Next
                Next
            End If

            ' 1
            If (bc = 1) Then
                ' Row size is cx / 8 rounded up, then padded to a multiple of 4. Example: cx = 10
                ' gives 2 bytes, padded to 4.
                Dim rstride As Integer = cx \ 8
                If (cx Mod 8) <> 0 Then
                    rstride += 1
                End If
                If (rstride Mod 4) <> 0 Then
                    rstride += 4 - (rstride Mod 4)
                End If

                ret = New Byte(cx * cy * 3 - 1) {}

                For y As Integer = cy - 1 To 0 Step -1
                    Dim x1 As Integer = cx
                    For x As Integer = 0 To rstride - 1
                        rpos = y * rstride + x
                        Dim buf As Byte = bmp(rpos)

                        For b As Integer = 7 To 0 Step -1
                            ' Once cx pixels have been written, the rest of the row is padding;
                            ' setting x to rstride ends the byte loop for that row.
                            If x1 = 0 Then
                                x = rstride
                                Exit For
                            End If

                            Dim clr As Byte = CByte((buf >> b) And 1)

                            ' A 0 bit becomes black and a 1 bit white; the bitmap's own two
                            ' palette colours are not read.
                            ret(pos) = If(clr = 0, CByte(0), CByte(255))
                            pos += 1
                            ret(pos) = If(clr = 0, CByte(0), CByte(255))
                            pos += 1
                            ret(pos) = If(clr = 0, CByte(0), CByte(255))
                            pos += 1
                            x1 -= 1
                        Next
                    Next
                Next
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Maps the record's alignment code to TextAlign by exact value. Codes 8 and 24 both give
        ''' BottomLeft, 14 and 30 give BottomCenter, and 10 and 26 give BottomRight; 0, 6 and 2 give
        ''' the top alignments. Any other value leaves m_textalign as it was.
        ''' </summary>
        Private Sub SetTextAlign(ByVal code As Integer)
            If code = 0 Then
                m_textalign = TextAlign.TopLeft
            End If
            If code = 8 Then
                m_textalign = TextAlign.BottomLeft
            End If
            If code = 24 Then
                m_textalign = TextAlign.BottomLeft
            End If
            If code = 6 Then
                m_textalign = TextAlign.TopCenter
            End If
            If code = 14 Then
                m_textalign = TextAlign.BottomCenter
            End If
            If code = 30 Then
                m_textalign = TextAlign.BottomCenter
            End If
            If code = 2 Then
                m_textalign = TextAlign.TopRight
            End If
            If code = 10 Then
                m_textalign = TextAlign.BottomRight
            End If
            If code = 26 Then
                m_textalign = TextAlign.BottomRight
            End If
        End Sub

#End Region ' EMF Records

#Region "EMF+ Records"

        ''' <summary>
        ''' EMF+ coordinates are then scaled by 72 / 72, so they are taken as points unchanged.
        ''' Without a header record they stay at 96 dpi and are scaled by 0.75.
        ''' </summary>
        Private Sub PlayPlusHeader(ByVal flags As Integer, ByVal Data As Byte())
            m_horres = 72.0F
            m_vertres = 72.0F
        End Sub

        ''' <summary>
        ''' The low byte of flags is the object id, and bits 8 to 11 are the object type. The entry
        ''' is cleared first, so an unsupported type, or a parse that stores nothing, leaves Nothing
        ''' there. Types 256 to 2048, in steps of 256, go to brush, pen, path, region, image, font,
        ''' string format and image attributes.
        ''' </summary>
        Private Sub PlayPlusObject(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = Nothing
            Dim objectType As Integer = flags And 3840
            If objectType = 256 Then
                Me.PlayPlusBrush(objectId, Data)
            End If
            If objectType = 512 Then
                Me.PlayPlusPen(objectId, Data)
            End If
            If objectType = 768 Then
                Me.PlayPlusPath(objectId, Data, 0)
            End If
            If objectType = 1024 Then
                Me.PlayPlusRegion(objectId, Data)
            End If
            If objectType = 1280 Then
                Me.PlayPlusImage(objectId, Data)
            End If
            If objectType = 1536 Then
                Me.PlayPlusFont(objectId, Data)
            End If
            If objectType = 1792 Then
                Me.PlayPlusStringFormat(objectId, Data)
            End If
            If objectType = 2048 Then
                Me.PlayPlusImageAttributes(objectId, Data)
            End If
        End Sub

        ''' <summary>
        ''' A skipped 32-bit value comes first, then the brush type at byte 4. Type 0 is solid, with
        ''' blue, green, red and alpha at bytes 8 to 11; alpha 0 stores nothing, and any other alpha
        ''' is drawn opaque. Type 1 is a hatch: style at 8, foreground at 12, background at 16.
        ''' Hatch styles other than the five mapped ones become Cross. Other types store nothing.
        ''' </summary>
        Private Sub PlayPlusBrush(ByVal objectId As Integer, ByVal Data As Byte())
            Dim brushType As Integer = BitConverter.ToInt32(Data, 4)
            If brushType = 0 Then
                Dim blue As Byte = Data(8)
                Dim green As Byte = Data(9)
                Dim red As Byte = Data(10)
                Dim alpha As Byte = Data(11)
                If alpha <> 0 Then
                    Dim solid As New PDFBrush(New PDFColor(red, green, blue))
                    m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = solid
                End If
            End If
            If brushType = 1 Then
                Dim style As System.Drawing.Drawing2D.HatchStyle = CType(BitConverter.ToInt32(Data, 8), System.Drawing.Drawing2D.HatchStyle)
                Dim foreColor As New PDFColor(Data(14), Data(13), Data(12))
                Dim backColor As New PDFColor(Data(18), Data(17), Data(16))
                Dim hatch As HatchType = HatchType.Cross
                If style = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal Then
                    hatch = HatchType.BackwardDiagonal
                End If
                If style = System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal Then
                    hatch = HatchType.ForwardDiagonal
                End If
                If style = System.Drawing.Drawing2D.HatchStyle.DiagonalCross Then
                    hatch = HatchType.DiagonalCross
                End If
                If style = System.Drawing.Drawing2D.HatchStyle.Horizontal Then
                    hatch = HatchType.Horizontal
                End If
                If style = System.Drawing.Drawing2D.HatchStyle.Vertical Then
                    hatch = HatchType.Vertical
                End If
                Dim hb As New PDFHatchBrush(hatch)
                hb.HatchColor = foreColor
                hb.Color = backColor
                m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = hb
            End If
        End Sub

        Private Sub PlayPlusPen(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim penFlags As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            ' Pen flags are at byte 8 and the width at byte 16. The width is scaled by 72 /
            ' m_horres, so a width of 1 at 72 dpi stays 1 point.
            Dim penWidth As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            ' Each optional field that a flag bit marks as present is skipped by its size, in flag
            ' order. Only the dash style (bit 32) and the dash pattern (bit 256) are read. These
            ' steps must stay in this order, since each one moves index past its field.
            If (penFlags And 1) = 1 Then
                index += 24
            End If
            If (penFlags And 2) = 2 Then
                index += 4
            End If
            If (penFlags And 4) = 4 Then
                index += 4
            End If
            If (penFlags And 8) = 8 Then
                index += 4
            End If
            If (penFlags And 16) = 16 Then
                index += 4
            End If
            ' GDI+ dash styles map by name onto the canvas's own. A dash pattern, if present,
            ' replaces the style with Custom and is handed to the pen.
            Dim dash As DashStyle = DashStyle.Solid
            Dim gdiDash As System.Drawing.Drawing2D.DashStyle
            If (penFlags And 32) = 32 Then
                gdiDash = CType(BitConverter.ToInt32(Data, index), System.Drawing.Drawing2D.DashStyle)
                index += 4
                If gdiDash = System.Drawing.Drawing2D.DashStyle.Custom Then
                    dash = DashStyle.Custom
                End If
                If gdiDash = System.Drawing.Drawing2D.DashStyle.Dash Then
                    dash = DashStyle.Dash
                End If
                If gdiDash = System.Drawing.Drawing2D.DashStyle.DashDot Then
                    dash = DashStyle.DashDot
                End If
                If gdiDash = System.Drawing.Drawing2D.DashStyle.DashDotDot Then
                    dash = DashStyle.DashDotDot
                End If
                If gdiDash = System.Drawing.Drawing2D.DashStyle.Dot Then
                    dash = DashStyle.Dot
                End If
                If gdiDash = System.Drawing.Drawing2D.DashStyle.Solid Then
                    dash = DashStyle.Solid
                End If
            End If
            If (penFlags And 64) = 64 Then
                index += 4
            End If
            If (penFlags And 128) = 128 Then
                index += 4
            End If
            Dim pattern As Single() = Nothing
            Dim patternLength As Integer
            Dim i As Integer
            If (penFlags And 256) = 256 Then
                patternLength = BitConverter.ToInt32(Data, index)
                pattern = New Single(patternLength - 1) {}
                index += 4
                For i = 0 To patternLength - 1
                    pattern(i) = BitConverter.ToSingle(Data, index)
                    index += 4
                Next
                dash = DashStyle.Custom
            End If
            If (penFlags And 512) = 512 Then
                index += 4
            End If
            Dim compoundCount As Integer
            If (penFlags And 1024) = 1024 Then
                compoundCount = BitConverter.ToInt32(Data, index)
                index += 4
                index += compoundCount * 4
            End If
            Dim startCapSize As Integer
            If (penFlags And 2048) = 2048 Then
                startCapSize = BitConverter.ToInt32(Data, index)
                index += 4
                index += startCapSize
            End If
            Dim endCapSize As Integer
            If (penFlags And 4096) = 4096 Then
                endCapSize = BitConverter.ToInt32(Data, index)
                index += 4
                index += endCapSize
            End If
            ' After the optional fields, a 32-bit value is skipped and the brush type is read.
            ' Only a solid brush with nonzero alpha produces a pen; anything else leaves the id
            ' empty.
            index += 4
            Dim brushType As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            If brushType = 0 Then
                Dim blue As Byte = Data(index)
                Dim green As Byte = Data(index + 1)
                Dim red As Byte = Data(index + 2)
                Dim alpha As Byte = Data(index + 3)
                If alpha <> 0 Then
                    Dim pen As New PDFPen(New PDFColor(red, green, blue), penWidth)
                    pen.DashStyle = dash
                    pen.DashPattern = pattern
                    m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = pen
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parses a path from index: a skipped value, point count, flags, the points, then one type
        ''' byte per point. Path flag bit 16384 clear means float points; set means 16-bit integers.
        ''' Types 0, 1 and 3 mean move, line and Bezier point; adding 128 to 1 or 3 also closes the
        ''' subpath. Example: types 0, 3, 3, 3, 1 give MoveTo, one curve, then LineTo.
        ''' </summary>
        Private Sub PlayPlusPath(ByVal objectId As Integer, ByVal Data As Byte(), ByVal index As Integer)
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim count As Integer = BitConverter.ToInt32(Data, index)
            Dim points As PDFPoint() = New PDFPoint(count - 1) {}
            Dim types As Byte() = New Byte(count - 1) {}
            index += 4
            Dim pathFlags As Integer = BitConverter.ToInt32(Data, index)
            Dim floatPoints As Boolean = (pathFlags And 16384) = 0
            index += 4
            Dim i As Integer
            For i = 0 To count - 1
                points(i) = New PDFPoint()
                If floatPoints Then
                    points(i).X = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    points(i).Y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    points(i).X = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    points(i).Y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
            Next
            Dim j As Integer
            For j = 0 To count - 1
                types(j) = Data(index)
                index += 1
            Next
            ' Bezier points are collected and sent as one PolyBezierTo at the next non-Bezier
            ' point, at a closing point, or at the end.
            Dim bezier As New ArrayList()
            Dim path As New PDFPath()
            For k As Integer = 0 To count - 1
                If types(k) = 3 OrElse types(k) = 131 Then
                    bezier.Add(points(k))
                    If types(k) = 131 Then
                        path.PolyBezierTo(DirectCast(bezier.ToArray(GetType(PDFPoint)), PDFPoint()))
                        bezier.Clear()
                        path.CloseSubpath()
                    End If
                Else
                    If bezier.Count > 0 Then
                        path.PolyBezierTo(DirectCast(bezier.ToArray(GetType(PDFPoint)), PDFPoint()))
                        bezier.Clear()
                    End If
                    If types(k) = 0 Then
                        path.MoveTo(points(k).X, points(k).Y)
                    End If
                    If types(k) = 1 Then
                        path.LineTo(points(k).X, points(k).Y)
                    End If
                    If types(k) = 129 Then
                        path.LineTo(points(k).X, points(k).Y)
                        path.CloseSubpath()
                    End If
                End If
            Next
            If bezier.Count > 0 Then
                path.PolyBezierTo(DirectCast(bezier.ToArray(GetType(PDFPoint)), PDFPoint()))
                bezier.Clear()
            End If
            m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = path
        End Sub

        ''' <summary>
        ''' Reads a skipped value and a count, then half that many 32-bit values, then a node type.
        ''' Node type 268435456 stores a rectangle built from four floats. Type 268435457 skips one
        ''' value and parses a path from there. Type 268435459 stores Nothing. Other node types
        ''' leave the id cleared.
        ''' </summary>
        Private Sub PlayPlusRegion(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim count As Integer = BitConverter.ToInt32(Data, index) \ 2
            Dim nodes As Integer() = New Integer(count - 1) {}
            index += 4
            Dim i As Integer
            For i = 0 To count - 1
                nodes(i) = BitConverter.ToInt32(Data, index)
                index += 4
            Next
            Dim nodeType As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            If nodeType = 268435456 Then
                Dim x As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                Dim y As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                Dim w As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                Dim h As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                Dim rect As New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), y, x, w, h, 0.0F)
                m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = rect
            End If
            If nodeType = 268435457 Then
                BitConverter.ToInt32(Data, index)
                index += 4
                Me.PlayPlusPath(objectId, Data, index)
            End If
            If nodeType = 268435459 Then
                m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = Nothing
            End If
        End Sub

        ''' <summary>
        ''' After a skipped value, type 1 is a bitmap given by width, height, stride, pixel format
        ''' and a skipped value. Format 0 means the rest of the data is an encoded image; any other
        ''' format means raw pixels. Type 2 is a metafile given by its size and bytes. Either image
        ''' is wrapped in a PDFImage under the id.
        ''' </summary>
        Private Sub PlayPlusImage(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim imageType As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            If imageType = 1 Then
                Dim bmpWidth As Integer = BitConverter.ToInt32(Data, index)
                index += 4
                Dim bmpHeight As Integer = BitConverter.ToInt32(Data, index)
                index += 4
                Dim stride As Integer = BitConverter.ToInt32(Data, index)
                index += 4
                Dim format As Integer = BitConverter.ToInt32(Data, index)
                index += 4
                BitConverter.ToInt32(Data, index)
                index += 4
                Dim bitmap As System.Drawing.Bitmap = Nothing
                Dim ms As MemoryStream
                Dim pf As PixelFormat
                Dim scan0 As IntPtr
                If format = 0 Then
                    ms = New MemoryStream()
                    ms.Write(Data, index, Data.Length - index)
                    bitmap = CType(System.Drawing.Image.FromStream(ms), System.Drawing.Bitmap)
                Else
                    pf = CType(format, PixelFormat)
                    Dim available As Long = CLng(Data.Length) - index
                    Dim rowBytes As Long = (CLng(bmpWidth) * System.Drawing.Image.GetPixelFormatSize(pf) + 7) \ 8
                    ' Raw pixels are used only if all sizes are positive, a row fits in the
                    ' stride, and all rows fit in the bytes present. Example: width 10 at 24 bits
                    ' needs (240 + 7) \ 8 = 30 bytes per row, so stride 32 passes and 28 fails. A
                    ' rejected bitmap leaves the id empty.
                    If bmpWidth <= 0 OrElse bmpHeight <= 0 OrElse stride <= 0 OrElse stride < rowBytes OrElse CLng(stride) * bmpHeight > available Then
                        Return
                    End If
                    ' The Bitmap constructor that takes scan0 reads pixels from the caller's
                    ' memory. The data is therefore copied to unmanaged memory and then cloned
                    ' into a bitmap that owns its pixels, before Finally frees that memory.
                    scan0 = Marshal.AllocHGlobal(Data.Length - index)
                    Try
                        Marshal.Copy(Data, index, scan0, Data.Length - index)
                        Dim raw As New System.Drawing.Bitmap(bmpWidth, bmpHeight, stride, pf, scan0)
                        bitmap = New System.Drawing.Bitmap(raw)
                        raw.Dispose()
                    Finally
                        Marshal.FreeHGlobal(scan0)
                    End Try
                End If
                Dim img As New PDFImage(bitmap)
                m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = img
            End If
            If imageType = 2 Then
                BitConverter.ToInt32(Data, index)
                index += 4
                Dim size As Integer = BitConverter.ToInt32(Data, index)
                index += 4
                Dim ms As New MemoryStream(Data, index, size)
                Dim picture As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                Dim img As New PDFImage(picture)
                m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = img
            End If
        End Sub

        ''' <summary>
        ''' Only the leading value is read and no object is stored, so this id stays empty.
        ''' </summary>
        Private Sub PlayPlusImageAttributes(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
        End Sub

        ''' <summary>
        ''' Layout: skipped value, em size, unit, style flags, skipped value, name length in
        ''' characters, then the UTF-16 family name. Sizes in points are multiplied by 96 / 72, so
        ''' 12 becomes 16. The first font for a family and style is built from a
        ''' System.Drawing.Font; later ones are resized copies of it.
        ''' </summary>
        Private Sub PlayPlusFont(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim emSize As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim unit As System.Drawing.GraphicsUnit = CType(BitConverter.ToInt32(Data, index), System.Drawing.GraphicsUnit)
            If unit = System.Drawing.GraphicsUnit.Point Then
                emSize = emSize * 96.0F / 72.0F
            End If
            index += 4
            Dim style As System.Drawing.FontStyle = CType(BitConverter.ToInt32(Data, index), System.Drawing.FontStyle)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim length As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            Dim family As String = System.Text.Encoding.Unicode.GetString(Data, index, length * 2)
            Dim ttf As GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont = Nothing
            Dim styleKey As String = ""
            If (style And System.Drawing.FontStyle.Bold) = System.Drawing.FontStyle.Bold Then
                styleKey &= "Bold"
            End If
            If (style And System.Drawing.FontStyle.Italic) = System.Drawing.FontStyle.Italic Then
                styleKey &= "Italic"
            End If
            If (style And System.Drawing.FontStyle.Underline) = System.Drawing.FontStyle.Underline Then
                styleKey &= "Underline"
            End If
            If m_plusFonts(family & styleKey) Is Nothing Then
                Dim netfont As New System.Drawing.Font(family, emSize, style, unit)
                ttf = New GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont(netfont, True, m_useUnicode)
                m_plusFonts(family & styleKey) = ttf
            Else
                Dim cached As GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont = TryCast(m_plusFonts(family & styleKey), GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont)
                ttf = New GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont(cached, emSize)
            End If
            m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = ttf
        End Sub

        ''' <summary>
        ''' Reads the format flags, skips the language, then reads the horizontal and vertical
        ''' alignment into a StringFormat. PlayPlusDrawString later reads only the two alignments.
        ''' </summary>
        Private Sub PlayPlusStringFormat(ByVal objectId As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim formatFlags As System.Drawing.StringFormatFlags = CType(BitConverter.ToInt32(Data, index), System.Drawing.StringFormatFlags)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim alignment As System.Drawing.StringAlignment = CType(BitConverter.ToInt32(Data, index), System.Drawing.StringAlignment)
            index += 4
            Dim lineAlignment As System.Drawing.StringAlignment = CType(BitConverter.ToInt32(Data, index), System.Drawing.StringAlignment)
            index += 4
            Dim sf As New System.Drawing.StringFormat()
            sf.FormatFlags = formatFlags
            sf.Alignment = alignment
            sf.LineAlignment = lineAlignment
            m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)) = sf
        End Sub

        ''' <summary>
        ''' Looks up the path or region named by the low flag byte. An empty id resets the clip. A
        ''' PDFGraphic, such as a path or rectangle, becomes the clip, and any error the canvas
        ''' raises while setting it is ignored. Objects of other types are not used.
        ''' </summary>
        Private Sub PlayPlusSetClip(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim clip As Object = m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture))
            If clip Is Nothing Then
                PDFCanvas.ResetClipRegion()
                Return
            End If
            Dim graphic As PDFGraphic = TryCast(clip, PDFGraphic)
            If graphic IsNot Nothing Then
                Try
                    PDFCanvas.SetClipRegion(graphic)
                Catch
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The rectangle's four floats are scaled like other EMF+ lengths; any error while setting
        ''' the clip is ignored.
        ''' </summary>
        Private Sub PlayPlusSetClipRect(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim x As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim y As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            Dim w As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim h As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            Dim rect As New PDFRectangle(CType(Nothing, PDFPen), CType(Nothing, PDFBrush), y, x, w, h, 0.0F)
            Try
                PDFCanvas.SetClipRegion(rect)
            Catch
            End Try
        End Sub

        Private Sub PlayPlusResetClip(ByVal flags As Integer, ByVal Data As Byte())
            PDFCanvas.ResetClipRegion()
        End Sub

        ''' <summary>
        ''' Six floats form the matrix, and only the translation is scaled to points. dy is negated,
        ''' and the matrix is concatenated onto the canvas transform, so it combines with earlier
        ''' transforms rather than replacing them.
        ''' </summary>
        Private Sub PlayPlusSetWorldTransform(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim m11 As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim m12 As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim m21 As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim m22 As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim dx As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim dy As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            PDFCanvas.ConcatTransform(m11, m12, m21, m22, dx, -dy)
        End Sub

        ''' <summary>
        ''' dx and dy are scaled to points, and dy is negated, as in the other EMF+ transform
        ''' handlers.
        ''' </summary>
        Private Sub PlayPlusTranslateWorldTransform(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim dx As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim dy As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            PDFCanvas.TranslateTransform(dx, -dy)
        End Sub

        ''' <summary>
        ''' Scale factors have no unit and go to the canvas unchanged.
        ''' </summary>
        Private Sub PlayPlusScaleWorldTransform(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim sx As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim sy As Single = BitConverter.ToSingle(Data, index)
            PDFCanvas.ScaleTransform(sx, sy)
        End Sub

        ''' <summary>
        ''' The angle is negated before the canvas is rotated.
        ''' </summary>
        Private Sub PlayPlusRotateWorldTransform(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim angle As Single = BitConverter.ToSingle(Data, index)
            PDFCanvas.RotateTransform(-angle)
        End Sub

        Private Sub PlayPlusResetWorldTransform(ByVal flags As Integer, ByVal Data As Byte())
            PDFCanvas.ResetTransform()
        End Sub

        ''' <summary>
        ''' Saves state, then maps the source rectangle onto the destination: translate by
        ''' destination − source with y negated, then scale by the size ratio. Example: destination
        ''' (10, 10, 200, 100) and source (0, 0, 100, 100) give a translation of (10, −10) and a
        ''' scale of (2, 1). Bytes after the two rectangles are not read.
        ''' </summary>
        Private Sub PlayPlusBeginContainer(ByVal flags As Integer, ByVal Data As Byte())
            Dim index As Integer = 0
            Dim destX As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim destY As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            Dim destW As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim destH As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            Dim srcX As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim srcY As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            Dim srcW As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim srcH As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
            index += 4
            PDFCanvas.SaveState()
            PDFCanvas.TranslateTransform(destX - srcX, -(destY - srcY))
            PDFCanvas.ScaleTransform(destW / srcW, destH / srcH)
        End Sub

        ''' <summary>
        ''' Restores the most recently saved canvas state, whichever record saved it; the record's
        ''' data is not read.
        ''' </summary>
        Private Sub PlayPlusEndContainer(ByVal flags As Integer, ByVal Data As Byte())
            PDFCanvas.RestoreState()
        End Sub

        ''' <summary>
        ''' The point count is at byte 0, followed by points as floats or 16-bit integers depending
        ''' on flag bit 16384. The pen is the object named by the low flag byte, or Nothing if that
        ''' id holds no pen.
        ''' </summary>
        Private Sub PlayPlusDrawLines(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim count As Integer = BitConverter.ToInt32(Data, 0)
            Dim points As PointF() = New PointF(count - 1) {}
            Dim index As Integer = 4
            Dim i As Integer
            For i = 0 To count - 1
                If floatPoints Then
                    points(i).X = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    points(i).Y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    points(i).X = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    points(i).Y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
            Next
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            PDFCanvas.DrawLines(pen, points)
        End Sub

        ''' <summary>
        ''' Start and sweep angles come first, then the rectangle. They are passed to DrawArc2
        ''' un-negated, with the pen named by the low flag byte.
        ''' </summary>
        Private Sub PlayPlusDrawArc(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim index As Integer = 0
            Dim startAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim sweepAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            PDFCanvas.DrawArc2(pen, x, y, w, h, startAngle, sweepAngle)
        End Sub

        ''' <summary>
        ''' Same point layout as PlayPlusDrawLines. The points are drawn as Bezier curves with the
        ''' pen named by the low flag byte.
        ''' </summary>
        Private Sub PlayPlusDrawBeziers(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim index As Integer = 0
            Dim count As Integer = BitConverter.ToInt32(Data, index)
            Dim points As PointF() = New PointF(count - 1) {}
            index += 4
            Dim i As Integer
            For i = 0 To count - 1
                If floatPoints Then
                    points(i).X = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    points(i).Y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    points(i).X = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    points(i).Y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
            Next
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            PDFCanvas.DrawPolyBezier(pen, points)
        End Sub

        ''' <summary>
        ''' The rectangle is read as floats or 16-bit integers, and the ellipse is stroked with the
        ''' pen named by the low flag byte; nothing is filled.
        ''' </summary>
        Private Sub PlayPlusDrawEllipse(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim index As Integer = 0
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            PDFCanvas.DrawEllipse2(pen, x, y, w, h)
        End Sub

        ''' <summary>
        ''' Flag bit 32768 means the first four bytes are a colour in blue, green, red, alpha order;
        ''' otherwise they are the id of a brush object. Alpha 0 gives no brush. The rectangle
        ''' follows at byte 4.
        ''' </summary>
        Private Sub PlayPlusFillEllipse(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(0)
                green = Data(1)
                red = Data(2)
                alpha = Data(3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, 0)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            Dim index As Integer = 4
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            PDFCanvas.DrawEllipse2(brush, x, y, w, h)
        End Sub

        ''' <summary>
        ''' The path id comes from the flags and the pen id from the first four data bytes, the
        ''' reverse of the fill records, which take the brush from the data.
        ''' </summary>
        Private Sub PlayPlusDrawPath(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim penId As Integer = BitConverter.ToInt32(Data, 0)
            Dim pen As PDFPen = TryCast(m_plusObjects(penId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            Dim path As PDFPath = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPath)
            PDFCanvas.DrawPath(pen, path)
        End Sub

        ''' <summary>
        ''' The brush comes from the data, as a colour or an id, and the path from the low flag
        ''' byte; the path is filled without a pen.
        ''' </summary>
        Private Sub PlayPlusFillPath(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(0)
                green = Data(1)
                red = Data(2)
                alpha = Data(3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, 0)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            Dim path As PDFPath = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPath)
            PDFCanvas.DrawPath(brush, path)
        End Sub

        ''' <summary>
        ''' Angles first, then the rectangle. The pie is outlined with the pen named by the low flag
        ''' byte and is not filled.
        ''' </summary>
        Private Sub PlayPlusDrawPie(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim index As Integer = 0
            Dim startAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim sweepAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            PDFCanvas.DrawPie2(pen, CType(Nothing, PDFBrush), x, y, w, h, startAngle, sweepAngle)
        End Sub

        ''' <summary>
        ''' The brush or colour takes the first four bytes, followed by the angles and the
        ''' rectangle. The pie is filled without an outline.
        ''' </summary>
        Private Sub PlayPlusFillPie(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(0)
                green = Data(1)
                red = Data(2)
                alpha = Data(3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, 0)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            Dim index As Integer = 4
            Dim startAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim sweepAngle As Single = BitConverter.ToSingle(Data, index)
            index += 4
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            PDFCanvas.DrawPie2(CType(Nothing, PDFPen), brush, x, y, w, h, startAngle, sweepAngle)
        End Sub

        ''' <summary>
        ''' The brush or colour takes the first four bytes, followed by the point count at byte 4
        ''' and the points. The pen looked up from the low flag byte is passed along, and it is
        ''' Nothing when that id holds no pen.
        ''' </summary>
        Private Sub PlayPlusFillPolygon(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(0)
                green = Data(1)
                red = Data(2)
                alpha = Data(3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, 0)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            Dim objectId As Integer = flags And &HFF
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            Dim index As Integer = 4
            Dim count As Integer = BitConverter.ToInt32(Data, index)
            Dim points As PointF() = New PointF(count - 1) {}
            index += 4
            For i As Integer = 0 To count - 1
                If floatPoints Then
                    points(i).X = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    points(i).Y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    points(i).X = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    points(i).Y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
            Next
            PDFCanvas.DrawPolygon(pen, brush, points)
        End Sub

        ''' <summary>
        ''' The count is at byte 0, followed by that many rectangles. Each one is stroked with the
        ''' pen named by the low flag byte.
        ''' </summary>
        Private Sub PlayPlusDrawRects(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim objectId As Integer = flags And &HFF
            Dim pen As PDFPen = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFPen)
            Dim index As Integer = 0
            Dim count As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            For i As Integer = 0 To count - 1
                Dim x As Single
                Dim y As Single
                Dim w As Single
                Dim h As Single
                If floatPoints Then
                    x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                    w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                    w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
                PDFCanvas.DrawRectangle2(pen, x, y, w, h)
            Next
        End Sub

        ''' <summary>
        ''' The brush or colour takes the first four bytes, followed by the count at byte 4 and the
        ''' rectangles from byte 8. Each rectangle is filled with that brush.
        ''' </summary>
        Private Sub PlayPlusFillRects(ByVal flags As Integer, ByVal Data As Byte())
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(0)
                green = Data(1)
                red = Data(2)
                alpha = Data(3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, 0)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            Dim count As Integer = BitConverter.ToInt32(Data, 4)
            Dim index As Integer = 8
            For i As Integer = 0 To count - 1
                Dim x As Single
                Dim y As Single
                Dim w As Single
                Dim h As Single
                If floatPoints Then
                    x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                    w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                    index += 4
                    h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                    index += 4
                Else
                    x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                    w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                    index += 2
                    h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                    index += 2
                End If
                PDFCanvas.DrawRectangle2(brush, x, y, w, h)
            Next
        End Sub

        ''' <summary>
        ''' Layout: brush or colour, format id (−1 for none), length in characters, layout rectangle
        ''' as four floats, then UTF-16 text. The font is named by the low flag byte. A rectangle of
        ''' zero width and height draws the text at its corner with DrawText; otherwise the text is
        ''' laid out inside the box. The text is always upright.
        ''' </summary>
        Private Sub PlayPlusDrawString(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim index As Integer = 0
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(index)
                green = Data(index + 1)
                red = Data(index + 2)
                alpha = Data(index + 3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, index)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            index += 4
            Dim align As TextAlign = TextAlign.TopLeft
            Dim formatId As Integer = BitConverter.ToInt32(Data, index)
            Dim sf As System.Drawing.StringFormat
            ' The nine combinations of horizontal and vertical StringAlignment map onto the nine
            ' TextAlign values. TopLeft is kept when no format, or no StringFormat object, is
            ' found.
            If formatId <> -1 Then
                sf = TryCast(m_plusObjects(formatId.ToString(CultureInfo.InvariantCulture)), System.Drawing.StringFormat)
                If sf IsNot Nothing Then
                    If sf.Alignment = System.Drawing.StringAlignment.Near AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Near Then
                        align = TextAlign.TopLeft
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Center AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Near Then
                        align = TextAlign.TopCenter
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Far AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Near Then
                        align = TextAlign.TopRight
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Near AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Center Then
                        align = TextAlign.MiddleLeft
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Center AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Center Then
                        align = TextAlign.MiddleCenter
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Far AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Center Then
                        align = TextAlign.MiddleRight
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Near AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Far Then
                        align = TextAlign.BottomLeft
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Center AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Far Then
                        align = TextAlign.BottomCenter
                    End If
                    If sf.Alignment = System.Drawing.StringAlignment.Far AndAlso sf.LineAlignment = System.Drawing.StringAlignment.Far Then
                        align = TextAlign.BottomRight
                    End If
                End If
            End If
            index += 4
            Dim length As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            Dim x As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim y As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim w As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim h As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim text As String = System.Text.Encoding.Unicode.GetString(Data, index, length * 2)
            Dim font As PDFFont = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFFont)
            If w = 0.0F AndAlso h = 0.0F Then
                PDFCanvas.DrawText(text, font, CType(Nothing, PDFPen), brush, x, y, 0.0F, align)
                Return
            End If
            PDFCanvas.DrawTextBox(text, font, CType(Nothing, PDFPen), brush, x, y, w, h, 0.0F, align)
        End Sub

        ''' <summary>
        ''' Layout: brush or colour, two skipped values, glyph count, glyph values read as UTF-16
        ''' characters, then positions. Only the first position is read, and the whole string is
        ''' drawn from it with bottom-left alignment, using the font named by the low flag byte.
        ''' </summary>
        Private Sub PlayPlusDrawDriverString(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim solidColor As Boolean = (flags And 32768) = 32768
            Dim index As Integer = 0
            Dim brush As PDFBrush = Nothing
            Dim blue As Byte
            Dim green As Byte
            Dim red As Byte
            Dim alpha As Byte
            Dim brushId As Integer
            If solidColor Then
                blue = Data(index)
                green = Data(index + 1)
                red = Data(index + 2)
                alpha = Data(index + 3)
                If alpha <> 0 Then
                    brush = New PDFBrush(New PDFColor(red, green, blue))
                End If
            Else
                brushId = BitConverter.ToInt32(Data, index)
                brush = TryCast(m_plusObjects(brushId.ToString(CultureInfo.InvariantCulture)), PDFBrush)
            End If
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim glyphCount As Integer = BitConverter.ToInt32(Data, index)
            index += 4
            Dim text As String = System.Text.Encoding.Unicode.GetString(Data, index, glyphCount * 2)
            index += glyphCount * 2
            Dim x As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim y As Single = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
            index += 4
            Dim font As PDFFont = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFFont)
            PDFCanvas.DrawText(text, font, CType(Nothing, PDFPen), brush, x, y, 0.0F, TextAlign.BottomLeft)
        End Sub

        ''' <summary>
        ''' Skips two 32-bit values and the four floats of the source rectangle, then reads the
        ''' destination rectangle. The stored image is set to JPEG compression before drawing, and
        ''' the setting stays on that object for any later draw of the same id.
        ''' </summary>
        Private Sub PlayPlusDrawImage(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToSingle(Data, index)
            index += 4
            BitConverter.ToSingle(Data, index)
            index += 4
            BitConverter.ToSingle(Data, index)
            index += 4
            BitConverter.ToSingle(Data, index)
            index += 4
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            If floatPoints Then
                x = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                w = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                h = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                w = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                h = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            Dim img As PDFImage = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFImage)
            If img IsNot Nothing Then
                img.Compression = ImageCompression.JPEG
                PDFCanvas.DrawImage(img, x, y, w, h)
            End If
        End Sub

        ''' <summary>
        ''' Skips the same prefix as PlayPlusDrawImage plus a point count, then reads three
        ''' destination points. The image is drawn in the axis-aligned box around them. Example:
        ''' points (0, 0), (100, 0) and (0, 50) give a box at (0, 0) measuring 100 by 50.
        ''' </summary>
        Private Sub PlayPlusDrawImagePoints(ByVal flags As Integer, ByVal Data As Byte())
            Dim objectId As Integer = flags And &HFF
            Dim floatPoints As Boolean = (flags And 16384) = 0
            Dim index As Integer = 0
            BitConverter.ToInt32(Data, index)
            index += 4
            BitConverter.ToInt32(Data, index)
            index += 4
            If floatPoints Then
                BitConverter.ToSingle(Data, index)
                index += 4
                BitConverter.ToSingle(Data, index)
                index += 4
                BitConverter.ToSingle(Data, index)
                index += 4
                BitConverter.ToSingle(Data, index)
                index += 4
            Else
                BitConverter.ToInt16(Data, index)
                index += 2
                BitConverter.ToInt16(Data, index)
                index += 2
                BitConverter.ToInt16(Data, index)
                index += 2
                BitConverter.ToInt16(Data, index)
                index += 2
            End If
            BitConverter.ToInt32(Data, index)
            index += 4
            Dim x1 As Single
            Dim y1 As Single
            Dim x2 As Single
            Dim y2 As Single
            Dim x3 As Single
            Dim y3 As Single
            If floatPoints Then
                x1 = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y1 = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                x2 = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y2 = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
                x3 = BitConverter.ToSingle(Data, index) * 72.0F / m_horres
                index += 4
                y3 = BitConverter.ToSingle(Data, index) * 72.0F / m_vertres
                index += 4
            Else
                x1 = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y1 = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                x2 = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y2 = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
                x3 = BitConverter.ToInt16(Data, index) * 72 / m_horres
                index += 2
                y3 = BitConverter.ToInt16(Data, index) * 72 / m_vertres
                index += 2
            End If
            Dim minX As Single = System.Math.Min(x1, System.Math.Min(x2, x3))
            Dim minY As Single = System.Math.Min(y1, System.Math.Min(y2, y3))
            Dim maxX As Single = System.Math.Max(x1, System.Math.Max(x2, x3))
            Dim maxY As Single = System.Math.Max(y1, System.Math.Max(y2, y3))
            Dim img As PDFImage = TryCast(m_plusObjects(objectId.ToString(CultureInfo.InvariantCulture)), PDFImage)
            If img IsNot Nothing Then
                img.Compression = ImageCompression.JPEG
                PDFCanvas.DrawImage(img, minX, minY, maxX - minX, maxY - minY)
            End If
        End Sub

#End Region ' EMF+ Records

#End Region ' Private Methods

    End Class ' PDFMetafile

End Namespace ' GARSALIX.Components.PDF4NET.Graphics.Shapes
