' Builds the PDF font descriptor dictionary for one font and writes it, together with its font
' file stream, to an output stream. There are two save paths. CreateUnderlyingPDF numbers objects
' as it writes: the descriptor takes currentObjectID and the font file takes the next ID.
' SaveObject relies on IDs reserved earlier by AssignObjectID and writes the font file before the
' descriptor. The font file is either an imported object set through FontFile2, which writes
' itself, or bytes built here from the TrueTypeFont data and the characters collected by
' AddCharactersToSubset. SaveXRef then writes the descriptor's cross-reference entry and, when a
' font file exists, a second entry for it.
Option Strict Off
Imports System.Text
Imports System.IO
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace GARSALIX.Components.PDF4NET.PDFFile

Friend NotInheritable Class PDFFontDescriptor
    Inherits PDFObject

    Private fontName As String
    Private flags As Integer
    Private m_fontBBox As String
    Private italicAngle As Single
    Private m_ascent As Single
    Private m_descent As Single
    Private m_leading As Single
    Private m_capHeight As Single
    Private m_xHeight As Single
    Private m_stemV As Single
    Private m_stemH As Single
    Private m_avgWidth As Single
    Private m_maxWidth As Single
    Private missingWidth As Single
    Private m_fontFileType As Integer 'embedded font file: 0 = none, 1 = FontFile, 2 = FontFile2, 3 = FontFile3
    ''' <summary>
    ''' Imported font file object. When it is set, every write, xref and ID step goes through it
    ''' instead of building font bytes here.
    ''' </summary>
    Private fontFileObject As PDFImportedObject
    ''' <summary>
    ''' Object number of a font file built here. CreateUnderlyingFontFile(stream, ...) takes it from
    ''' currentObjectID; on the SaveObject path AssignObjectID must have reserved it beforehand.
    ''' </summary>
    Private fontFileObjectID As Integer
    ''' <summary>
    ''' Byte offset where a built font file object starts. It is set only on the CreateUnderlyingPDF
    ''' path and is read by SaveXRef.
    ''' </summary>
    Private fontFileOffset As Integer
    Private m_fontFileStream As MemoryStream
    ''' <summary>
    ''' Length values for the font file dictionary. Index 0 becomes /Length1; for type 1, indexes 1
    ''' and 2 become /Length2 and /Length3.
    ''' </summary>
    Private lengthsDecoded As Integer()
    Private codePage As String = ""
    Private panose As String = ""
    Private m_fontWeight As Single
    Private m_cjkSuplemental As CIDSystemInfo
    Private ownerDocument As PDFDocument
    Private ttfInfo As TrueTypeFont
    ''' <summary>
    ''' Characters to keep in the subset. Keys are UTF-16 code units from AscW, and values are 1 or
    ''' 2 depending on the flag passed to AddCharactersToSubset.
    ''' </summary>
    Private subsetOrder As New Hashtable
    Private m_subsetName As String
    ''' <summary>
    ''' Subset name computed from subsetOrder during a save. It stays Nothing until then, or for
    ''' good when no TrueTypeFont is attached.
    ''' </summary>
    Private subsetFontName As String

    ''' <summary>
    ''' A metric passed as -1 is left out of the written dictionary. The font file type starts at 0,
    ''' so no font file is written until FontFileType is set.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal flags As Integer, ByVal bBox As String, ByVal italicAngle As Single, ByVal ascent As Single, ByVal descent As Single, ByVal leading As Single, ByVal capHeight As Single, ByVal xHeight As Single, ByVal stemV As Single, ByVal stemH As Single, ByVal avgWidth As Single, ByVal maxWidth As Single, ByVal missingWidth As Single)
        Me.fontName = name
        Me.flags = flags
        Me.m_fontBBox = bBox
        Me.italicAngle = italicAngle
        Me.m_ascent = ascent
        Me.m_descent = descent
        Me.m_leading = leading
        Me.m_capHeight = capHeight
        Me.m_xHeight = xHeight
        Me.m_stemV = stemV
        Me.m_stemH = stemH
        Me.m_avgWidth = avgWidth
        Me.m_maxWidth = maxWidth
        Me.missingWidth = missingWidth
        Me.m_fontFileType = 0
        Me.m_subsetName = ""
        Me.ownerDocument = Nothing
    End Sub

    ''' <summary>
    ''' Adds CID style data, which makes both writers emit a /Style &lt;&lt; ... &gt;&gt; entry
    ''' built from its Style string.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal flags As Integer, ByVal bBox As String, ByVal italicAngle As Single, ByVal ascent As Single, ByVal descent As Single, ByVal leading As Single, ByVal capHeight As Single, ByVal xHeight As Single, ByVal stemV As Single, ByVal stemH As Single, ByVal avgWidth As Single, ByVal maxWidth As Single, ByVal missingWidth As Single, ByVal cjkSuplemental As CIDSystemInfo)
        Me.New(name, flags, bBox, italicAngle, ascent, descent, leading, capHeight, xHeight, stemV, stemH, avgWidth, maxWidth, missingWidth)
        Me.m_cjkSuplemental = cjkSuplemental
    End Sub

    ''' <summary>
    ''' ToString and CreateUnderlyingFontFile(stream, ...) read SecurityManager from this document.
    ''' It must be set before those run when FontFamily is non-empty or a font file is built.
    ''' </summary>
    Friend Property Owner As PDFDocument
        Get
            Return ownerDocument
        End Get
        Set(ByVal Value As PDFDocument)
            ownerDocument = Value
        End Set
    End Property

    Friend Property TrueTypeFontInformation As TrueTypeFont
        Get
            Return ttfInfo
        End Get
        Set(ByVal Value As TrueTypeFont)
            ttfInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name computed during the last save, not the SubsetName property.
    ''' </summary>
    Friend ReadOnly Property GetSubsetName As String
        Get
            Return subsetFontName
        End Get
    End Property

    Friend ReadOnly Property SubsetCharacters As Hashtable
        Get
            Return subsetOrder
        End Get
    End Property

    Friend Property SubsetName As String
        Get
            Return m_subsetName
        End Get
        Set(ByVal Value As String)
            m_subsetName = Value
        End Set
    End Property

    Public Property FontBBox As String
        Get
            Return m_fontBBox
        End Get
        Set(ByVal Value As String)
            m_fontBBox = Value
        End Set
    End Property
    Public Property Ascent As Single
        Get
            Return m_ascent
        End Get
        Set(ByVal Value As Single)
            m_ascent = Value
        End Set
    End Property
    Public Property Descent As Single
        Get
            Return m_descent
        End Get
        Set(ByVal Value As Single)
            m_descent = Value
        End Set
    End Property
    Public ReadOnly Property Leading As Single
        Get
            Return m_leading
        End Get
    End Property

    Public Property Name As String
        Get
            Return fontName
        End Get
        Set(ByVal Value As String)
            fontName = Value
        End Set
    End Property

    Public Property FontFileType As Integer
        Get
            Return m_fontFileType
        End Get
        Set(ByVal Value As Integer)
            m_fontFileType = Value
        End Set
    End Property

    Public ReadOnly Property AvgWidth As Single
        Get
            Return m_avgWidth
        End Get
    End Property
    Public ReadOnly Property MaxWidth As Single
        Get
            Return m_maxWidth
        End Get
    End Property

    Public ReadOnly Property CapHeight As Single
        Get
            Return m_capHeight
        End Get
    End Property
    Public ReadOnly Property XHeight As Single
        Get
            Return m_xHeight
        End Get
    End Property
    Public ReadOnly Property StemV As Single
        Get
            Return m_stemV
        End Get
    End Property
    Public ReadOnly Property StemH As Single
        Get
            Return m_stemH
        End Get
    End Property

    ''' <summary>
    ''' Backed by codePage. A non-empty value is written as /FontFamily after being turned into
    ''' ASCII bytes and passed through the security handler for this object.
    ''' </summary>
    Public Property FontFamily As String
        Get
            Return codePage
        End Get
        Set(ByVal Value As String)
            codePage = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by panose and written verbatim as /FontStretch when it is non-empty.
    ''' </summary>
    Public Property FontStretch As String
        Get
            Return panose
        End Get
        Set(ByVal Value As String)
            panose = Value
        End Set
    End Property

    ''' <summary>
    ''' Written only when it is greater than 0. Zero or a negative value leaves /FontWeight out.
    ''' </summary>
    Public Property FontWeight As Single
        Get
            Return m_fontWeight
        End Get
        Set(ByVal Value As Single)
            m_fontWeight = Value
        End Set
    End Property

    ''' <summary>
    ''' For type 1 fonts this stream must be supplied before saving, because only types 2 and 3
    ''' build their bytes here. After CreateUnderlyingFontFile(stream, ...) writes it, the stream is
    ''' closed and the property returns Nothing.
    ''' </summary>
    Public Property FontFileStream As MemoryStream
        Get
            Return m_fontFileStream
        End Get
        Set(ByVal Value As MemoryStream)
            m_fontFileStream = Value
        End Set
    End Property

    ''' <summary>
    ''' Must hold at least one value, and three for type 1, because the font file dictionary indexes
    ''' 0, 1 and 2.
    ''' </summary>
    Public Property FontFileLengths As Integer()
        Get
            Return lengthsDecoded
        End Get
        Set(ByVal Value As Integer())
            lengthsDecoded = Value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing string is ignored and an empty string adds nothing. A repeated character
    ''' overwrites its entry, so the flag from the latest call wins. For example, adding "ab" with
    ''' False and then "b" with True leaves 'a'→1 and 'b'→2.
    ''' </summary>
    Friend Sub AddCharactersToSubset(ByVal characters As String, characters_nonexistentChar As Boolean)
        If characters IsNot Nothing Then
            If subsetOrder Is Nothing Then subsetOrder = New Hashtable
            For i As Integer = 0 To characters.Length - 1
                subsetOrder(AscW(characters(i))) = If(characters_nonexistentChar, 2, 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Requires TrueTypeFontInformation to be set. It passes the collected characters to the
    ''' TrueTypeFont, which builds the glyph index map.
    ''' </summary>
    Friend Function GetSubsetOrder() As Hashtable
        Return ttfInfo.CreateGlyphIndexMap(subsetOrder)
    End Function

    Public Property CJKSuplemental As CIDSystemInfo
        Get
            Return m_cjkSuplemental
        End Get
        Set(ByVal Value As CIDSystemInfo)
            m_cjkSuplemental = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this object makes the descriptor reference it and delegate font file writing to it,
    ''' instead of embedding bytes built here.
    ''' </summary>
    Friend Property FontFile2 As PDFImportedObject
        Get
            Return fontFileObject
        End Get
        Set(ByVal Value As PDFImportedObject)
            fontFileObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Renders the descriptor for the CreateUnderlyingPDF path. When no imported object ID is
    ''' available, the font file reference is predicted as objectID + 1, matching the ID
    ''' CreateUnderlyingFontFile takes next. For example, a descriptor numbered 12 refers to
    ''' "/FontFile2 13 0 R".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim newLine As String = ""
        Dim fontFile As String = ""

        ' Type 0 leaves fontFile empty, so no font file key is written.
        Select Case m_fontFileType
            Case 1
                fontFile = "/FontFile " & (objectID + 1).ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
            Case 2
                If fontFileObject IsNot Nothing AndAlso fontFileObject.objectID > 0 Then
                    fontFile = "/FontFile2 " & fontFileObject.objectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                Else
                    fontFile = "/FontFile2 " & (objectID + 1).ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                End If

            Case 3
                If fontFileObject IsNot Nothing AndAlso fontFileObject.objectID > 0 Then
                    fontFile = "/FontFile3 " & fontFileObject.objectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                Else
                    fontFile = "/FontFile3 " & (objectID + 1).ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                End If
        End Select
        ' The /Style entry is appended after the font file reference, just before the closing >>.
        If m_cjkSuplemental IsNot Nothing Then
            newLine = "/Style << " & m_cjkSuplemental.Style & " >>" & vbLf
        End If
        Dim sb As New StringBuilder(128)

        ' The invariant culture keeps the decimal separator a period. "0.####" prints at most four
        ' decimals without trailing zeros, so -212.5 prints as -212.5 and 700 prints as 700.
        sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /FontDescriptor" & vbLf & "/FontName /{1}" & vbLf & "/Flags {2}" & vbLf & "/FontBBox {3}" & vbLf & "/Ascent {4:0.####}" & vbLf & "/Descent {5:0.####}" & vbLf, objectID, fontName, flags, m_fontBBox, m_ascent, m_descent)
        ' -1 is the "not set" marker for each optional metric below. Any other value, including 0,
        ' is written.
        If italicAngle <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/ItalicAngle {0:0.####}" & vbLf, italicAngle)
        End If

        If m_leading <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Leading {0:0.####}" & vbLf, m_leading)
        End If

        If m_capHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/CapHeight {0:0.####}" & vbLf, m_capHeight)
        End If
        If m_xHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/XHeight {0:0.####}" & vbLf, m_xHeight)
        End If
        If m_stemV <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemV {0:0.####}" & vbLf, m_stemV)
        End If
        If m_stemH <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemH {0:0.####}" & vbLf, m_stemH)
        End If
        If m_avgWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/AvgWidth {0:0.####}" & vbLf, m_avgWidth)
        End If
        If m_maxWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MaxWidth {0:0.####}" & vbLf, m_maxWidth)
        End If
        If missingWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MissingWidth {0:0.####}" & vbLf, missingWidth)
        End If

        If codePage <> "" Then
            ' The string is encrypted with this descriptor's own object number and generation 0,
            ' so objectID must already be final when this runs.
            Dim enc As String = PDFSecurityHandler.EncryptPDFString(ownerDocument.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(codePage))
            sb.AppendFormat("/FontFamily {0}" & vbLf, enc)
        End If

        If panose <> "" Then
            sb.AppendFormat("/FontStretch {0}" & vbLf, panose)
        End If

        If m_fontWeight > 0 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/FontWeight {0:0.####}" & vbLf, m_fontWeight)
        End If

        ' Optional font file and style entries close the dictionary. An empty string adds nothing.
        sb.AppendFormat("{0}{1}>>" & vbLf & "endobj" & vbLf, fontFile, newLine)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Writes the descriptor and then its font file, numbering them from currentObjectID, which
    ''' comes back advanced past both.
    ''' </summary>
    Friend Sub CreateUnderlyingPDF(ByVal stream As Stream, ByRef currentObjectID As Integer)
        ' A second call for the same stream does nothing. A different stream writes the object
        ' again with new numbers.
        If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return
        lastSaveObjectStream = stream
        isObjectSaved = True
        ' The descriptor takes the current number and the font file (if any) takes the next one,
        ' which is what ToString's objectID + 1 reference relies on. For example, currentObjectID
        ' 12 gives descriptor 12, font file 13, and returns 14.
        MyBase.objectID = currentObjectID
        currentObjectID += 1
        ' This position is recorded before writing because SaveXRef emits it as the descriptor's
        ' offset.
        MyBase.StreamPosition = stream.Position
        writeStringToStream(stream, ToString)
        If m_fontFileType > 0 Then CreateUnderlyingFontFile(stream, currentObjectID)
        If ttfInfo IsNot Nothing Then
            ' The subset name is derived after the font file is written, from the same character
            ' set.
            subsetFontName = ttfInfo.GetSubsetFontName(subsetOrder)
        End If
    End Sub

    ''' <summary>
    ''' Used by CreateUnderlyingPDF. It numbers the font file itself from currentObjectID and
    ''' records its offset for SaveXRef.
    ''' </summary>
    Friend Sub CreateUnderlyingFontFile(ByVal stream As Stream, ByRef currentObjectID As Integer)
        'create the font file object
        If fontFileObject Is Nothing Then
            fontFileObjectID = currentObjectID
            currentObjectID += 1
            Me.fontFileOffset = CInt(stream.Position)
            Dim sb As New StringBuilder(256)

            Dim bIsType1 As Boolean
            ' Only types 2 and 3 build font bytes here. Type 3 sets the flag passed to KeepString,
            ' and for type 1 the bytes and lengths come from FontFileStream and FontFileLengths.
            If m_fontFileType >= 2 Then
                bIsType1 = m_fontFileType = 3
                Dim overrideGIDMap As Hashtable = Nothing
                ' A glyph map is built from the subset characters only when the font is TrueType.
                ' Otherwise KeepString receives Nothing.
                If ttfInfo.FontIsTrueType Then overrideGIDMap = ttfInfo.CreateGlyphIndexMap(subsetOrder)
                ' m_subsetName is passed only when CompactTypeFont.FontName is Nothing and
                ' m_subsetName is non-empty. In every other case FontName itself is passed, even
                ' when it is Nothing.
                If ttfInfo.CompactTypeFont.FontName Is Nothing Then
                    If PDFSecurityHandler.IsNullOrEmpty(m_subsetName) Then
                        m_fontFileStream = CompactTypeFont.KeepString(ttfInfo.CompactTypeFont.FontName, overrideGIDMap, bIsType1, lengthsDecoded)
                    Else
                        m_fontFileStream = CompactTypeFont.KeepString(m_subsetName, overrideGIDMap, bIsType1, lengthsDecoded)
                    End If
                Else
                    m_fontFileStream = CompactTypeFont.KeepString(ttfInfo.CompactTypeFont.FontName, overrideGIDMap, bIsType1, lengthsDecoded)
                End If
            End If

            Dim content As Byte() = m_fontFileStream.ToArray()

            ' Content is encrypted with the font file's own object number, so /Length below is the
            ' encrypted size, not the size of the original bytes.
            content = PDFSecurityHandler.EncryptPDFContent(ownerDocument.SecurityManager, fontFileObjectID, 0, content)

            ' /Length1 comes from lengthsDecoded(0). /Filter /FlateDecode is declared for all
            ' three types, so the bytes must already be compressed.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Length {1}" & vbLf & "/Filter /FlateDecode" & vbLf & "/Length1 {2}" & vbLf, fontFileObjectID, content.Length, lengthsDecoded(0))
            ' Type 1 adds /Length2 and /Length3 from indexes 1 and 2.
            If m_fontFileType = 1 Then
                sb.AppendFormat("/Length2 {0}" & vbLf & "/Length3 {1}", lengthsDecoded(1), lengthsDecoded(2))
            End If
            If m_fontFileType = 3 Then
                sb.Append("/Subtype /Type1C" & vbLf)
            End If
            sb.Append(">>" & vbLf & "stream" & vbLf)
            writeStringToStream(stream, sb.ToString)
            stream.Write(content, 0, content.Length)
            writeStringToStream(stream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            ' The built stream is released after its bytes are written.
            m_fontFileStream.Close()
            m_fontFileStream = Nothing
        Else 'if font is imported, write font file here
            ' The imported object needs this document as its owner only while it writes, so the
            ' owner is cleared right after.
            fontFileObject.Owner = ownerDocument
            fontFileObject.CreateUnderlyingPDF(stream, currentObjectID)
            fontFileObject.Owner = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Writes 20-byte xref entries: first the descriptor, then its font file if there is one. This
    ''' matches the consecutive numbers CreateUnderlyingPDF assigns. A repeat call for the same xref
    ''' stream does nothing.
    ''' </summary>
    Protected Friend Overrides Sub SaveXRef(ByVal xrefStream As Stream)
        If isXrefSaved AndAlso lastSaveXrefStream Is xrefStream Then Return
        lastSaveXrefStream = xrefStream
        isXrefSaved = True
        Dim sb As New StringBuilder(20)

        ' Ten zero-padded offset digits, generation 00000 and "n". For example, offset 1234 gives
        ' "0000001234 00000 n " followed by a line feed.
        sb.AppendFormat("{0:0000000000} 00000 n " & vbLf, MyBase.StreamPosition)
        ' An imported font file's entry is written here and marked as saved for this xref stream,
        ' so its own SaveXRef call will return early instead of adding a duplicate.
        If fontFileObject IsNot Nothing Then
            sb.AppendFormat("{0:0000000000} 00000 n " & vbLf, fontFileObject.StreamPosition)
            fontFileObject.isXrefSaved = True
            fontFileObject.lastSaveXrefStream = xrefStream
        ElseIf m_fontFileType > 0 Then
            sb.AppendFormat("{0:0000000000} 00000 n " & vbLf, fontFileOffset)

        End If
        writeStringToStream(xrefStream, sb.ToString)

    End Sub

    ''' <summary>
    ''' Only an imported font file is a separate object that needs the first-page flag. A built font
    ''' file has none of its own.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        If m_fontFileType > 0 AndAlso fontFileObject IsNot Nothing Then fontFileObject.AssignObjectToFirstPage(firstPageID)
        MyBase.AssignObjectToFirstPage(firstPageID)
    End Sub

    ''' <summary>
    ''' Reserves the number of a built font file before the base assigns the descriptor's number, so
    ''' the font file gets the lower one. For example, pdfObjectID 20 gives font file 20, and the
    ''' base call then proceeds from 21.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

        If m_fontFileType > 0 Then
            If fontFileObject Is Nothing Then
                ' Mode 0 always assigns. Mode 1 assigns only for a first-page object and mode 2
                ' only for one that is not, using this descriptor's first-page status.
                Dim canAssign As Boolean = (assignMode = 0 OrElse (assignMode = 1 AndAlso IsFirstPageObject(saveSessionID)) OrElse (assignMode = 2 AndAlso Not IsFirstPageObject(saveSessionID)))
                ' assignSessionID is compared before the base call runs, so a number is reserved
                ' only when it differs from the current session.
                If canAssign AndAlso assignSessionID <> saveSessionID Then

                    fontFileObjectID = CInt(pdfObjectID)
                    pdfObjectID += 1
                End If
            Else
                fontFileObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        End If
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    ''' <summary>
    ''' Writes the font file first, then the descriptor, and records each object's byte length in
    ''' the document. Font file numbers must already come from AssignObjectID.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        ' Returns early if this object was already written in the current save session.
        If IsSaved(doc.CurrentSaveSessionID) Then Return
        If m_fontFileType > 0 Then CreateUnderlyingFontFile(doc, pdfStream)
        If ttfInfo IsNot Nothing Then
            subsetFontName = ttfInfo.GetSubsetFontName(subsetOrder)
        End If
        ' The base step runs after the font file is written and before the descriptor text is
        ' built.
        MyBase.SaveObject(doc, pdfStream)
        Dim newLine As String = ""
        Dim fontFile As String = ""

        ' Unlike ToString, this uses the number reserved in AssignObjectID, or the imported
        ' object's number, instead of predicting objectID + 1.
        Select Case m_fontFileType
            Case 1
                If fontFileObject IsNot Nothing Then
                    fontFile = "/FontFile " & fontFileObject.objectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                Else
                    fontFile = "/FontFile " & fontFileObjectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                End If
            Case 2
                If fontFileObject IsNot Nothing Then
                    fontFile = "/FontFile2 " & fontFileObject.objectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                Else
                    fontFile = "/FontFile2 " & fontFileObjectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                End If

            Case 3
                If fontFileObject IsNot Nothing Then
                    fontFile = "/FontFile3 " & fontFileObject.objectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                Else
                    fontFile = "/FontFile3 " & fontFileObjectID.ToString(CultureInfo.InvariantCulture) & " 0 R" & vbLf
                End If
        End Select
        If m_cjkSuplemental IsNot Nothing Then
            newLine = "/Style << " & m_cjkSuplemental.Style & " >>" & vbLf
        End If
        Dim sb As New StringBuilder(128)
        sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /FontDescriptor" & vbLf & "/FontName /{1}" & vbLf & "/Flags {2}" & vbLf & "/FontBBox {3}" & vbLf & "/Ascent {4:0.####}" & vbLf & "/Descent {5:0.####}" & vbLf, objectID, fontName, flags, m_fontBBox, m_ascent, m_descent)
        If italicAngle <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/ItalicAngle {0:0.####}" & vbLf, italicAngle)
        End If
        If m_leading <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/Leading {0:0.####}" & vbLf, m_leading)
        End If
        If m_capHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/CapHeight {0:0.####}" & vbLf, m_capHeight)
        End If
        If m_xHeight <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/XHeight {0:0.####}" & vbLf, m_xHeight)
        End If
        If m_stemV <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemV {0:0.####}" & vbLf, m_stemV)
        End If
        If m_stemH <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/StemH {0:0.####}" & vbLf, m_stemH)
        End If
        If m_avgWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/AvgWidth {0:0.####}" & vbLf, m_avgWidth)
        End If
        If m_maxWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MaxWidth {0:0.####}" & vbLf, m_maxWidth)
        End If
        If missingWidth <> -1 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/MissingWidth {0:0.####}" & vbLf, missingWidth)
        End If

        ' The string is encrypted with the saving document's security manager, not Owner's.
        If codePage <> "" Then
            Dim enc As String = PDFSecurityHandler.EncryptPDFString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(codePage))
            sb.AppendFormat("/FontFamily {0}" & vbLf, enc)
        End If

        If panose <> "" Then
            sb.AppendFormat("/FontStretch {0}" & vbLf, panose)
        End If

        If m_fontWeight > 0 Then
            sb.AppendFormat(CultureInfo.InvariantCulture, "/FontWeight {0:0.####}" & vbLf, m_fontWeight)
        End If

        sb.AppendFormat("{0}{1}>>" & vbLf & "endobj" & vbLf, fontFile, newLine)

        ' The span between these positions is the descriptor's total written length, which is
        ' reported to the document under its object number.
        Dim startPos As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        Dim endPos As Long = pdfStream.Position
        doc.AddToPDFObjectsLength(objectID, endPos - startPos)
    End Sub

    ''' <summary>
    ''' SaveObject's version: it uses fontFileObjectID from AssignObjectID, takes the security
    ''' manager from doc, and reports the written length instead of recording an xref offset. The
    ''' built stream is not closed here.
    ''' </summary>
    Private Sub CreateUnderlyingFontFile(ByVal doc As PDFDocument, ByVal stream As Stream)
        If fontFileObject Is Nothing Then
            Dim sb As New StringBuilder(256)

            Dim bIsType1 As Boolean
            ' Same selection as the other overload. Types 2 and 3 build the bytes through
            ' KeepString, and type 1 must have FontFileStream and FontFileLengths set.
            If m_fontFileType >= 2 Then
                bIsType1 = m_fontFileType = 3
                Dim overrideGIDMap As Hashtable = Nothing
                If ttfInfo.FontIsTrueType Then overrideGIDMap = ttfInfo.CreateGlyphIndexMap(subsetOrder)
                If ttfInfo.CompactTypeFont.FontName Is Nothing Then
                    If PDFSecurityHandler.IsNullOrEmpty(m_subsetName) Then
                        m_fontFileStream = CompactTypeFont.KeepString(ttfInfo.CompactTypeFont.FontName, overrideGIDMap, bIsType1, lengthsDecoded)
                    Else
                        m_fontFileStream = CompactTypeFont.KeepString(m_subsetName, overrideGIDMap, bIsType1, lengthsDecoded)
                    End If
                Else
                    m_fontFileStream = CompactTypeFont.KeepString(ttfInfo.CompactTypeFont.FontName, overrideGIDMap, bIsType1, lengthsDecoded)
                End If

            End If

            Dim content As Byte() = m_fontFileStream.ToArray()

            content = PDFSecurityHandler.EncryptPDFContent(doc.SecurityManager, fontFileObjectID, 0, content)

            ' /Length is the encrypted size. For type 1, /Length2 and /Length3 follow, and type 3
            ' adds /Subtype /Type1C.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Length {1}" & vbLf & "/Filter /FlateDecode" & vbLf & "/Length1 {2}" & vbLf, fontFileObjectID, content.Length, lengthsDecoded(0))
            If m_fontFileType = 1 Then
                sb.AppendFormat("/Length2 {0}" & vbLf & "/Length3 {1}", lengthsDecoded(1), lengthsDecoded(2))
            End If
            If m_fontFileType = 3 Then
                sb.Append("/Subtype /Type1C" & vbLf)
            End If
            sb.Append(">>" & vbLf & "stream" & vbLf)
            ' The measured length covers the header, the content bytes and the endstream/endobj
            ' trailer.
            Dim startPos As Long = stream.Position
            WriteObjectToStream(stream, sb)
            stream.Write(content, 0, content.Length)
            WriteObjectToStream(stream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            Dim endPos As Long = stream.Position
            doc.AddToPDFObjectsLength(CLng(fontFileObjectID), endPos - startPos)

        Else 'if font is imported, write font file here
            ' An imported font file writes itself through its own SaveObject using the same
            ' document and stream.
            fontFileObject.SaveObject(doc, stream)

        End If
    End Sub
End Class
End Namespace
