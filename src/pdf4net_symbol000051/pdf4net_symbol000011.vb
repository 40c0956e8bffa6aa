' Serializes an imported /Type /FontDescriptor object, writing each metric and name entry only
' when its field differs from an unset sentinel. The descriptor links up to three child objects:
' an embedded font file, a style object and a CIDSet. pdf4net_symbol00003 writes to a given
' stream, and SaveObject writes once per save session and reports the byte length to the
' PDFDocument; both write the children first and then build the same dictionary entries. The other
' overrides carry counting, first-page assignment and object-ID assignment down to the same three
' children. CharSet and FontFamily pass through the security manager before being written, while
' the other strings go in verbatim.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.Text
Imports System.Globalization

Namespace pdf4net_symbol000051
''' <summary>
''' Property setters store values unchanged; all decisions about what is written happen in the two
''' write methods.
''' </summary>
Friend Class pdf4net_symbol000011
    Inherits PDFImportedObject

    ''' <summary>
    ''' Child objects, each optional: Nothing leaves out its reference entry and skips that child in
    ''' every recursive override.
    ''' </summary>
    Private _fontFile As Global.pdf4net_symbol00005.pdf4net_symbol00002
    Private _fontStyle As Global.pdf4net_symbol00007.pdf4net_symbol00001
    ''' <summary>
    ''' Numeric fields use -1 as not set, so a real value of exactly -1 cannot be written. Descent
    ''' uses -9999 instead, so a descent of -1 is still written.
    ''' </summary>
    Private _flags As Integer = -1
    ''' <summary>
    ''' Empty strings mean the entry is left out; Nothing counts as empty under VB string
    ''' comparison.
    ''' </summary>
    Private _fontName As String = ""
    ''' <summary>
    ''' SubType is compared with /Type1, including the leading slash, when choosing the font file
    ''' key, so a value of Type1 without the slash selects /FontFile2.
    ''' </summary>
    Private _subType As String = ""
    ''' <summary>
    ''' FontBBox goes out verbatim, so it must already be a PDF array: [0 -210 1000 728] is written
    ''' as /FontBBox [0 -210 1000 728].
    ''' </summary>
    Private _fontBBox As String = ""
    Private _charSet As String = ""
    Private _italicAngle As Single = -1
    Private _ascent As Single = -1
    Private _descent As Single = -9999.0F
    Private _leading As Single = -1
    Private _capHeight As Single = -1
    Private _xHeight As Single = -1
    Private _stemV As Single = -1
    Private _stemH As Single = -1
    Private _avgWidth As Single = -1
    Private _maxWidth As Single = -1
    Private _missingWidth As Single = -1
    Private _lang As String = ""
    Private _fontFamily As String = ""
    Private _fontStretch As String = ""
    ''' <summary>
    ''' FontWeight has no initializer and starts at 0; it is written only when greater than 0, so
    ''' zero and negative weights never appear.
    ''' </summary>
    Private _fontWeight As Single
    Private _cidSet As Global.pdf4net_symbol00008.pdf4net_symbol000061

    ''' <summary>
    ''' A bit field of various options that may be set in the PDF.
    ''' Individual bits are numbered from low order to high, with bit 1 being the low-order bit.
    ''' </summary>
    Public Property IntFlags() As Integer
        Get
            Return _flags
        End Get
        Set(ByVal Value As Integer)
            _flags = Value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return _fontName
        End Get
        Set(ByVal Value As String)
            _fontName = Value
        End Set
    End Property

    'Font sub type 
    'Type0 , Type1 , TrueType
    Public Property SubType() As String
        Get
            Return _subType
        End Get
        Set(ByVal Value As String)
            _subType = Value
        End Set
    End Property

    ''' <summary>
    ''' Smallest rectangle defined by the font glyph bounding box (BBox)
    ''' </summary>
    Public Property FontBBox() As String
        Get
            Return _fontBBox
        End Get
        Set(ByVal Value As String)
            _fontBBox = Value
        End Set
    End Property

    Public Property CharSet() As String
        Get
            Return _charSet
        End Get
        Set(ByVal Value As String)
            _charSet = Value
        End Set
    End Property

    Public Property ItalicAngle() As Single
        Get
            Return _italicAngle
        End Get
        Set(ByVal Value As Single)
            _italicAngle = Value
        End Set
    End Property

    'Vertical Length - Max distance from baseline to heighest ascender
    Public Property Ascent() As Single
        Get
            Return _ascent
        End Get
        Set(ByVal Value As Single)
            _ascent = Value
        End Set
    End Property

    'Vertical length - max distance from bottom of the deepest glyph to base
    Public Property Descent() As Single
        Get
            Return _descent
        End Get
        Set(ByVal Value As Single)
            _descent = Value
        End Set
    End Property

    'Span or distance between two consecutive lines of texts . Consec base line
    Public Property Leading() As Single
        Get
            Return _leading
        End Get
        Set(ByVal Value As Single)
            _leading = Value
        End Set
    End Property

    'Vertical length for cap letter in Latin (How high are caps in this font)
    Public Property CapHeight() As Single
        Get
            Return _capHeight
        End Get
        Set(ByVal Value As Single)
            _capHeight = Value
        End Set
    End Property


    'Vertical length- x-height of a glyph latin x?Height of the letter x 
    Public Property XHeight() As Single
        Get
            Return _xHeight
        End Get
        Set(ByVal Value As Single)
            _xHeight = Value
        End Set
    End Property


    'Thickness measured horizontally of the main stem of the vertical step over the glyph.
    'Think of it as the vertical thickness of the bars in Latin chars 'H' and 'J'.
    Public Property StemV() As Single
        Get
            Return _stemV
        End Get
        Set(ByVal Value As Single)
            _stemV = Value
        End Set
    End Property

    'Thickness measured vertical of the main stem of the horizontal step over the glyph.
    ' Think of it as the horizontal 
    'thickness of the bar in the Latin char 'H' and for thiness of the base of the 'J'.
    Public Property StemH() As Single
        Get
            Return _stemH
        End Get
        Set(ByVal Value As Single)
            _stemH = Value
        End Set
    End Property

    'Average glyph width
    Public Property AvgWidth() As Single
        Get
            Return _avgWidth
        End Get
        Set(ByVal Value As Single)
            _avgWidth = Value
        End Set
    End Property

    'Maximum width of a glyph
    Public Property MaxWidth() As Single
        Get
            Return _maxWidth
        End Get
        Set(ByVal Value As Single)
            _maxWidth = Value
        End Set
    End Property

    'Default width that would be used for glyphs that are not define in the PDF W-width entry 
    Public Property MissingWidth() As Single
        Get
            Return _missingWidth
        End Get
        Set(ByVal Value As Single)
            _missingWidth = Value
        End Set
    End Property

    Public Property FontFile() As Global.pdf4net_symbol00005.pdf4net_symbol00002
        Get
            Return _fontFile
        End Get
        Set(ByVal Value As Global.pdf4net_symbol00005.pdf4net_symbol00002)
            _fontFile = Value
        End Set
    End Property

    Public Property FontStyle() As Global.pdf4net_symbol00007.pdf4net_symbol00001
        Get
            Return _fontStyle
        End Get
        Set(ByVal Value As Global.pdf4net_symbol00007.pdf4net_symbol00001)
            _fontStyle = Value
        End Set
    End Property

    Public Property Lang() As String
        Get
            Return _lang
        End Get
        Set(ByVal Value As String)
            _lang = Value
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return _fontFamily
        End Get
        Set(ByVal Value As String)
            _fontFamily = Value
        End Set
    End Property

    Public Property FontStretch() As String
        Get
            Return _fontStretch
        End Get
        Set(ByVal Value As String)
            _fontStretch = Value
        End Set
    End Property

    Public Property FontWeight() As Single
        Get
            Return _fontWeight
        End Get
        Set(ByVal Value As Single)
            _fontWeight = Value
        End Set
    End Property

    ''' <summary>
    ''' CIDSet has the same type as UseCMap in the CMap object and is written as an indirect /CIDSet
    ''' reference.
    ''' </summary>
    Public Property CIDSet() As Global.pdf4net_symbol00008.pdf4net_symbol000061
        Get
            Return _cidSet
        End Get
        Set(ByVal Value As Global.pdf4net_symbol00008.pdf4net_symbol000061)
            _cidSet = Value
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As IO.Stream, _
        ByRef counter As Integer)
        ' Returns at once only when this object is already marked saved and the last save went to
        ' this same stream.
        If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Exit Sub

        ' Each child is attached to this object's document just for its write and detached with
        ' Nothing afterwards. The children go out before this dictionary, and the ByRef counter
        ' runs through all of them and then MyBase.
        If Not Me._fontFile Is Nothing Then
            Me._fontFile.pdf4net_symbol00006(Me.document)
            Me._fontFile.pdf4net_symbol00003(pdfStream, counter)
            Me._fontFile.pdf4net_symbol00006(Nothing)
        End If

        If Not Me._fontStyle Is Nothing Then
            Me._fontStyle.pdf4net_symbol00006(Me.document)
            Me._fontStyle.pdf4net_symbol00003(pdfStream, counter)
            Me._fontStyle.pdf4net_symbol00006(Nothing)
        End If

        If _cidSet Is Nothing = False Then
            _cidSet.pdf4net_symbol00006(document)
            _cidSet.pdf4net_symbol00003(pdfStream, counter)
            _cidSet.pdf4net_symbol00006(Nothing)
        End If

        MyBase.pdf4net_symbol00003(pdfStream, counter)

        Dim sb As New StringBuilder()
        ' Example: objectID 7, FontName /Arial, Flags 32 and Ascent 905 produce 7 0 obj, <<, /Type
        ' /FontDescriptor, /FontName /Arial, /Flags 32, /Ascent 905.000, then >> and endobj.
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                        "/Type /FontDescriptor" & ControlChars.Lf, Me.objectID)

        ' FontName is inserted verbatim after /FontName, so the value must carry its own leading
        ' slash to form a PDF name, as in /Arial.
        If Me._fontName <> "" Then
            sb.AppendFormat("/FontName {0}" & ControlChars.Lf, Me._fontName)
        End If

        ' Flags is written as a plain integer and only when not -1; no bit is checked or altered
        ' here.
        If Me._flags <> -1 Then
            sb.AppendFormat("/Flags {0}" & ControlChars.Lf, Me._flags)
        End If

        If Me._fontBBox <> "" Then
            sb.AppendFormat("/FontBBox {0}" & ControlChars.Lf, Me._fontBBox)
        End If

        ' Metrics use the format 0.000 under the invariant culture: -12.5 becomes -12.500 and
        ' 0.1234 becomes 0.123, always with a period as separator.
        If Me._italicAngle <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/ItalicAngle {0:0.000}" & ControlChars.Lf, Me._italicAngle)
        End If

        ' Ascent 0 is written as /Ascent 0.000; only -1 is skipped.
        If Me._ascent <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Ascent {0:0.000}" & ControlChars.Lf, Me._ascent)
        End If

        ' Descent is compared with -9999 rather than -1, so -1 here is an ordinary value and
        ' prints as -1.000.
        If Me._descent <> -9999.0F Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Descent {0:0.000}" & ControlChars.Lf, Me._descent)
        End If

        If Me._leading <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Leading {0:0.000}" & ControlChars.Lf, Me._leading)
        End If


        If Me._capHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/CapHeight {0:0.000}" & ControlChars.Lf, Me._capHeight)
        End If

        If Me._xHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/XHeight {0:0.000}" & ControlChars.Lf, Me._xHeight)
        End If

        If Me._stemV <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemV {0:0.000}" & ControlChars.Lf, Me._stemV)
        End If

        If Me._stemH <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemH {0:0.000}" & ControlChars.Lf, Me._stemH)
        End If

        If Me._avgWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/AvgWidth {0:0.000}" & ControlChars.Lf, Me._avgWidth)
        End If

        If Me._maxWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MaxWidth {0:0.000}" & ControlChars.Lf, Me._maxWidth)
        End If

        If Me._missingWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MissingWidth {0:0.000}" & ControlChars.Lf, Me._missingWidth)
        End If

        ' The font file key is chosen in order. A non-empty bap() gives /FontFile3; otherwise a
        ' SubType equal to /Type1 gives /FontFile; anything else, including an empty SubType,
        ' gives /FontFile2. Example: empty bap() with SubType /TrueType gives /FontFile2.
        If Not Me._fontFile Is Nothing Then
            If Me._fontFile.bap() <> "" Then
                sb.AppendFormat("/FontFile3 {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            ElseIf Me._subType = "/Type1" Then
                sb.AppendFormat("/FontFile {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            Else
                sb.AppendFormat("/FontFile2 {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            End If

        End If

        ' CharSet text is converted to ASCII bytes, where any non-ASCII character becomes a
        ' question mark. It is passed with the object ID and 0 to dwd along with the document's
        ' security manager. The string dwd returns is written as it is, so any delimiters in the
        ' output come from dwd.
        If Me._charSet <> "" Then
            Dim cset As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, _
                Me.objectID, 0, System.Text.Encoding.ASCII.GetBytes(Me._charSet))
            sb.AppendFormat("/CharSet {0}" & ControlChars.Lf, cset)
        End If


        ' FontFamily goes through the same dwd conversion as CharSet, while FontStretch below is
        ' written verbatim.
        If Me._fontFamily <> "" Then
            Dim ffamily As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, _
                Me.objectID, 0, System.Text.Encoding.ASCII.GetBytes(Me._fontFamily))
            sb.AppendFormat("/FontFamily {0}" & ControlChars.Lf, ffamily)
        End If

        If Me._fontStretch <> "" Then
            sb.AppendFormat("/FontStretch {0}" & ControlChars.Lf, Me._fontStretch)
        End If

        If Me._fontWeight > 0 Then
            ' FontWeight uses 0.####, so whole numbers print without decimals: 400 gives
            ' /FontWeight 400 and 350.25 gives /FontWeight 350.25.
            sb.AppendFormat(CultureInfo.InvariantCulture, "/FontWeight {0:0.####}" & ControlChars.Lf, Me._fontWeight)
        End If

        ' Child references use each child's pdf4net_symbol00001 value, read after the children
        ' were written above.
        If Not Me._fontStyle Is Nothing Then
            sb.AppendFormat("/Style {0} 0 R" & ControlChars.Lf, Me._fontStyle.pdf4net_symbol00001())
        End If

        ' Lang is written exactly as given, with no delimiters added.
        If Me._lang <> "" Then
            sb.AppendFormat("/Lang {0}" & ControlChars.Lf, Me._lang)
        End If

        If _cidSet Is Nothing = False Then
            sb.AppendFormat("/CIDSet {0} 0 R" & ControlChars.Lf, _cidSet.pdf4net_symbol00001())
        End If

        ' Only >> and endobj close the dictionary; this object has no stream part.
        sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        ' The whole dictionary is written in one call, after all children.
        Me.writeStringToStream(pdfStream, sb.ToString)

    End Sub

    ''' <summary>
    ''' Exits early only when isXrefSaved is set and lastSaveXrefStream is this stream; otherwise
    ''' every present child is visited before MyBase.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As IO.Stream)
        If isXrefSaved AndAlso lastSaveXrefStream Is pdfStream Then Exit Sub

        If Not Me._fontFile Is Nothing Then
            Me._fontFile.pdf4net_symbol00004(pdfStream)
        End If

        If Not Me._fontStyle Is Nothing Then
            Me._fontStyle.pdf4net_symbol00004(pdfStream)
        End If

        If _cidSet Is Nothing = False Then
            _cidSet.pdf4net_symbol00004(pdfStream)
        End If

        MyBase.pdf4net_symbol00004(pdfStream)

    End Sub

    ''' <summary>
    ''' Each child whose dua(foGuid) is False contributes 1 plus its own recursive result, and a
    ''' child for which dua holds adds nothing. Example: font file not yet dua with result 1, style
    ''' already dua, and CIDSet not yet dua with result 0 give (1 + 1) + 0 + (1 + 0) = 3.
    ''' isObjectCounted is set after the sum.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal foGuid As Guid) As Integer
        MyBase.pdf4net_symbol00005(foGuid)

        Dim count As Integer = 0

        If Not Me._fontFile Is Nothing AndAlso Me._fontFile.dua(foGuid) = False Then
            count += 1
            count += Me._fontFile.pdf4net_symbol00005(foGuid)
        End If

        If Not Me._fontStyle Is Nothing AndAlso Me._fontStyle.dua(foGuid) = False Then
            count += 1
            count += Me._fontStyle.pdf4net_symbol00005(foGuid)
        End If

        If Me._cidSet IsNot Nothing AndAlso _cidSet.dua(foGuid) = False Then
            count += 1
            count += _cidSet.pdf4net_symbol00005(foGuid)
        End If
        Me.isObjectCounted = True
        Return count
    End Function

    ''' <summary>
    ''' MyBase goes first, and then each present child receives the same page ID.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If Me._fontFile Is Nothing = False Then
            Me._fontFile.AssignObjectToFirstPage(firstPageID)
        End If

        If Me._fontStyle Is Nothing = False Then
            Me._fontStyle.AssignObjectToFirstPage(firstPageID)
        End If

        If _cidSet IsNot Nothing Then
            _cidSet.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    ''' <summary>
    ''' pdfObjectID is ByRef: it flows through font file, style and CIDSet in that order and then
    ''' into MyBase, so reordering these calls changes which value each object sees.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, _
                          ByRef pdfObjectID As Long, _
                          ByVal assignMode As Integer)
        If Me._fontFile Is Nothing = False Then
            Me._fontFile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If Me._fontStyle Is Nothing = False Then
            Me._fontStyle.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If _cidSet IsNot Nothing Then
            _cidSet.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' Returns at once when IsSaved holds for the session ID from doc.pdf4net_symbol00001();
        ' children are saved before MyBase and before this dictionary.
        If IsSaved(doc.pdf4net_symbol00001()) Then Exit Sub

        If Not Me._fontFile Is Nothing Then
            Me._fontFile.SaveObject(doc, pdfStream)
        End If

        If Not Me._fontStyle Is Nothing Then
            Me._fontStyle.SaveObject(doc, pdfStream)
        End If

        If _cidSet IsNot Nothing Then
            _cidSet.SaveObject(doc, pdfStream)
        End If

        MyBase.SaveObject(doc, pdfStream)

        ' The dictionary built here matches the one in pdf4net_symbol00003, except that the
        ' CharSet and FontFamily conversion uses doc.SecurityManager rather than that of
        ' Me.document.
        Dim sb As New StringBuilder()
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                        "/Type /FontDescriptor" & ControlChars.Lf, Me.objectID)

        If Me._fontName <> "" Then
            sb.AppendFormat("/FontName {0}" & ControlChars.Lf, Me._fontName)
        End If

        If Me._flags <> -1 Then
            sb.AppendFormat("/Flags {0}" & ControlChars.Lf, Me._flags)
        End If

        If Me._fontBBox <> "" Then
            sb.AppendFormat("/FontBBox {0}" & ControlChars.Lf, Me._fontBBox)
        End If

        If Me._italicAngle <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/ItalicAngle {0:0.000}" & ControlChars.Lf, Me._italicAngle)
        End If

        If Me._ascent <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Ascent {0:0.000}" & ControlChars.Lf, Me._ascent)
        End If

        If Me._descent <> -9999.0F Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Descent {0:0.000}" & ControlChars.Lf, Me._descent)
        End If

        If Me._leading <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Leading {0:0.000}" & ControlChars.Lf, Me._leading)
        End If


        If Me._capHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/CapHeight {0:0.000}" & ControlChars.Lf, Me._capHeight)
        End If

        If Me._xHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/XHeight {0:0.000}" & ControlChars.Lf, Me._xHeight)
        End If

        If Me._stemV <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemV {0:0.000}" & ControlChars.Lf, Me._stemV)
        End If

        If Me._stemH <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemH {0:0.000}" & ControlChars.Lf, Me._stemH)
        End If

        If Me._avgWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/AvgWidth {0:0.000}" & ControlChars.Lf, Me._avgWidth)
        End If

        If Me._maxWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MaxWidth {0:0.000}" & ControlChars.Lf, Me._maxWidth)
        End If

        If Me._missingWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MissingWidth {0:0.000}" & ControlChars.Lf, Me._missingWidth)
        End If

        If Not Me._fontFile Is Nothing Then
            If Me._fontFile.bap() <> "" Then
                sb.AppendFormat("/FontFile3 {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            ElseIf Me._subType = "/Type1" Then
                sb.AppendFormat("/FontFile {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            Else
                sb.AppendFormat("/FontFile2 {0} 0 R" & ControlChars.Lf, Me._fontFile.pdf4net_symbol00001())
            End If

        End If

        If Me._charSet <> "" Then
            Dim cset As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, _
                Me.objectID, 0, System.Text.Encoding.ASCII.GetBytes(Me._charSet))
            sb.AppendFormat("/CharSet {0}" & ControlChars.Lf, cset)
        End If


        If Me._fontFamily <> "" Then
            Dim ffamily As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, _
                Me.objectID, 0, System.Text.Encoding.ASCII.GetBytes(Me._fontFamily))
            sb.AppendFormat("/FontFamily {0}" & ControlChars.Lf, ffamily)
        End If

        If Me._fontStretch <> "" Then
            sb.AppendFormat("/FontStretch {0}" & ControlChars.Lf, Me._fontStretch)
        End If

        If Me._fontWeight > 0 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/FontWeight {0:0.####}" & ControlChars.Lf, Me._fontWeight)
        End If

        If Not Me._fontStyle Is Nothing Then
            sb.AppendFormat("/Style {0} 0 R" & ControlChars.Lf, Me._fontStyle.pdf4net_symbol00001())
        End If

        If Me._lang <> "" Then
            sb.AppendFormat("/Lang {0}" & ControlChars.Lf, Me._lang)
        End If

        If _cidSet Is Nothing = False Then
            sb.AppendFormat("/CIDSet {0} 0 R" & ControlChars.Lf, _cidSet.pdf4net_symbol00001())
        End If

        sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

        ' startPos is taken after the text is built and endPos after the write. The length passed
        ' to doc.pdf4net_symbol00001 with objectID is therefore the number of bytes
        ' WriteObjectToStream put on the stream; pdfStream must support Position.
        Dim startPos As Long = pdfStream.Position

        WriteObjectToStream(pdfStream, sb)
        Dim endPos As Long = pdfStream.Position
        doc.pdf4net_symbol00001(objectID, endPos - startPos)
    End Sub ' SaveObject
End Class ' pdf4net_symbol000011
End Namespace
