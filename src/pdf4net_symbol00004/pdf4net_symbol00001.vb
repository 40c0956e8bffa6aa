' Turns font settings into PDF font objects and keeps the metrics read from a font descriptor.
' pdf4net_symbol000021 writes the font dictionary, and for the "Type0" and "CJK" kinds it also
' writes a descendant CIDFontType2 dictionary; for "Type0" it adds a ToUnicode CMap stream
' (pdf4net_symbol00004) built from the descriptor's glyph-to-character table. Two save paths
' exist. One is pdf4net_symbol00003, which numbers objects from a running counter as it writes,
' followed by pdf4net_symbol00004, which writes the matching cross-reference lines. The other is
' AssignObjectID, which reserves numbers, followed by SaveObject, which writes the objects and
' reports each object's byte length to the document.
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET
Imports System.Text
Imports System.IO

Namespace pdf4net_symbol00004

    ''' <summary>
    ''' Font dictionary object. mFontType chooses the dictionary layout, and only "BuiltIn",
    ''' "Type1", "TrueType", "Type0" and "CJK" produce output; any other value writes an empty
    ''' string.
    ''' </summary>
    Friend NotInheritable Class pdf4net_symbol000021
        Inherits PDFObject
        Private mFontType As String
        Private mBaseFont As String
        ''' <summary>
        ''' Byte fields, so /FirstChar and /LastChar are always written as decimals from 0 to 255.
        ''' </summary>
        Private mFirstChar, mLastChar As Byte
        ''' <summary>
        ''' Holds the text of an already formatted PDF array: /Widths for Type1 and TrueType, /W for
        ''' CJK. For Type1 an empty value is replaced in place by "[]" when the font is written, so
        ''' the change stays in the field.
        ''' </summary>
        Private mCharWidth As String
        ''' <summary>
        ''' Written as a name after /Encoding. An empty string leaves the /Encoding entry out for
        ''' BuiltIn, Type1 and TrueType. For CJK it is written even when empty.
        ''' </summary>
        Private mFontEncoding As String
        Private mFontDescriptor As Global.pdf4net_symbol00005.pdf4net_symbol000041
        ''' <summary>
        ''' The ToUnicode CMap object. It is created only while a Type0 font is saved, so it stays
        ''' Nothing until then.
        ''' </summary>
        Private mDescendantObject As Global.pdf4net_symbol00005.pdf4net_symbol00004
        ''' <summary>
        ''' Object number of the CIDFontType2 dictionary. AssignObjectID sets it on the session path
        ''' and pdf4net_symbol00003 sets it on the counter path; both ToString and SaveObject refer
        ''' to it in /DescendantFonts.
        ''' </summary>
        Private mDescendantObjectID As Integer
        ''' <summary>
        ''' Byte offset in the output stream where the descendant dictionary starts.
        ''' pdf4net_symbol00004 later writes it as that object's cross-reference entry.
        ''' </summary>
        Private mDescendantStartOffset As Integer
        ''' <summary>
        ''' Number reserved for the ToUnicode stream by AssignObjectID, right after the descendant
        ''' number. SaveObject gives it to the CMap object and puts it in /ToUnicode.
        ''' </summary>
        Private mToUnicodeObjectID As Integer
        Private parentDocument As PDFDocument
        ''' <summary>
        ''' Resource name written as /Name. Each instance gets its own "Font_" value unless the
        ''' second constructor replaces it.
        ''' </summary>
        Private mFontID As String = "Font_" & _NewCodeID()

        ''' <summary>
        ''' Only stores the arguments. Object numbers and the descendant CMap are set later, by the
        ''' save methods.
        ''' </summary>
        Public Sub New(ByVal fontType As String, ByVal baseFont As String, ByVal firstChar As Byte, ByVal lastChar As Byte, _
                       ByVal charWidths As String, ByVal fontEncoding As String, ByVal fontDescriptor As Global.pdf4net_symbol00005.pdf4net_symbol000041)
            mFontType = fontType
            mBaseFont = baseFont
            mFirstChar = firstChar
            mLastChar = lastChar
            mCharWidth = charWidths
            mFontEncoding = fontEncoding
            mFontDescriptor = fontDescriptor
            mDescendantObject = Nothing
        End Sub

        ''' <summary>
        ''' Same as the first constructor, but replaces the generated resource name with the given
        ''' fontID.
        ''' </summary>
        Public Sub New(ByVal fontType As String, ByVal baseFont As String, ByVal firstChar As Byte, ByVal lastChar As Byte, _
                       ByVal charWidths As String, ByVal fontEncoding As String, ByVal fontDescriptor As Global.pdf4net_symbol00005.pdf4net_symbol000041, ByVal fontID As String)
            Me.New(fontType, baseFont, firstChar, lastChar, charWidths, fontEncoding, fontDescriptor)
            mFontID = fontID
        End Sub

        Friend Property Document() As PDFDocument
            Get
                Return parentDocument
            End Get
            Set(ByVal Value As PDFDocument)
                parentDocument = Value
            End Set
        End Property

        Friend Property FontID() As String
            Get
                Return mFontID
            End Get
            Set(ByVal Value As String)
                mFontID = Value
            End Set
        End Property

        Public Property FontType() As String
            Get
                Return mFontType
            End Get
            Set(ByVal Value As String)
                mFontType = Value
            End Set
        End Property

        Public Property BaseFont() As String
            Get
                Return mBaseFont
            End Get
            Set(ByVal Value As String)
                mBaseFont = Value
            End Set
        End Property

        Public Property FontEncoding() As String
            Get
                Return mFontEncoding
            End Get
            Set(ByVal Value As String)
                mFontEncoding = Value
            End Set
        End Property

        ''' <summary>
        ''' Marks this font and its descriptor and CMap, when they exist, as first-page objects.
        ''' AssignObjectID reads this through IsFirstPageObject in modes 1 and 2.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not mFontDescriptor Is Nothing Then
                mFontDescriptor.AssignObjectToFirstPage(firstPageID)
            End If
            If Not mDescendantObject Is Nothing Then
                mDescendantObject.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Builds the font dictionary text for the counter save path. ObjectID must already be set.
        ''' Type1 and TrueType need a descriptor. Type0 also needs mDescendantObject, which
        ''' pdf4net_symbol00003 creates before calling this method.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder(512)
            ' BuiltIn fonts are written with /Subtype /Type1 and no metrics or descriptor
            ' reference, because only the base font name is given.
            If mFontType = "BuiltIn" Then
                'Builtin fonts have no font descriptor. Must specify names directly
                If mFontEncoding = "" Then
                    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                            "/Type /Font" & ControlChars.Lf & _
                            "/Subtype /{1}" & ControlChars.Lf & _
                            "/BaseFont /{2}" & ControlChars.Lf & _
                            "/Name /{3}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                            "endobj" & ControlChars.Lf, ObjectID, "Type1", mBaseFont, mFontID)
                Else
                    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                        "/Type /Font" & ControlChars.Lf & _
                        "/Subtype /{1}" & ControlChars.Lf & _
                        "/BaseFont /{2}" & ControlChars.Lf & _
                        "/Encoding /{3}" & ControlChars.Lf & _
                        "/Name /{4}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                        "endobj" & ControlChars.Lf, ObjectID, "Type1", mBaseFont, mFontEncoding, mFontID)
                End If
            End If
            ' Type1 and TrueType use the same layout. encodingStr is either empty or a full
            ' "/Encoding /Name" line ending in a line feed, so it goes right in front of
            ' /FontDescriptor without adding a blank line.
            If mFontType = "Type1" Then
                Dim encodingStr As String = ""
                If mFontEncoding <> "" Then
                    encodingStr = "/Encoding /" & mFontEncoding & ControlChars.Lf
                End If
                ' An empty width string would produce "/Widths" with no value, so an empty array
                ' is put in its place. The TrueType branch below has no such fallback.
                If mCharWidth = "" Then
                    mCharWidth = "[]"
                End If
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                            "/Type /Font" & ControlChars.Lf & _
                            "/Subtype /{1}" & ControlChars.Lf & _
                            "/BaseFont /{2}" & ControlChars.Lf & _
                            "/FirstChar {3}" & ControlChars.Lf & _
                            "/LastChar {4}" & ControlChars.Lf & _
                            "/Widths {5}" & ControlChars.Lf & _
                            "{6}/FontDescriptor {7} 0 R" & ControlChars.Lf & _
                            "/Name /{8}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                            "endobj" & ControlChars.Lf, ObjectID, mFontType, mBaseFont, mFirstChar, mLastChar, mCharWidth, encodingStr, mFontDescriptor.ObjectID, mFontID)
            End If
            If mFontType = "TrueType" Then
                Dim encodingStr As String = ""
                If mFontEncoding <> "" Then
                    encodingStr = "/Encoding /" & mFontEncoding & ControlChars.Lf
                End If
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /{1}" & ControlChars.Lf & _
                                "/BaseFont /{2}" & ControlChars.Lf & _
                                "/FirstChar {3}" & ControlChars.Lf & _
                                "/LastChar {4}" & ControlChars.Lf & _
                                "/Widths {5}" & ControlChars.Lf & _
                                "{6}/FontDescriptor {7} 0 R" & ControlChars.Lf & _
                                "/Name /{8}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, ObjectID, mFontType, mBaseFont, mFirstChar, mLastChar, mCharWidth, encodingStr, mFontDescriptor.ObjectID, mFontID)
            End If
            ' Composite font with the Identity-H encoding. /DescendantFonts points to the
            ' CIDFontType2 dictionary, and /ToUnicode uses the number the CMap object holds after
            ' pdf4net_symbol00003 has saved it.
            If mFontType = "Type0" Then
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /{1}" & ControlChars.Lf & _
                                "/BaseFont /{2}" & ControlChars.Lf & _
                                "/Encoding /Identity-H" & ControlChars.Lf & _
                                "/DescendantFonts [{3} 0 R]" & ControlChars.Lf & _
                                "/ToUnicode {4} 0 R" & ControlChars.Lf & _
                                "/Name /{5}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, ObjectID, mFontType, mBaseFont, mDescendantObjectID, mDescendantObject.ObjectID, mFontID)
            End If
            ' CJK is written with /Subtype /Type0 and takes its encoding name from mFontEncoding.
            ' It has no ToUnicode entry.
            If mFontType = "CJK" Then
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /Type0" & ControlChars.Lf & _
                                "/BaseFont /{1}" & ControlChars.Lf & _
                                "/Encoding /{2}" & ControlChars.Lf & _
                                "/DescendantFonts [{3} 0 R]" & ControlChars.Lf & _
                                "/Name /{4}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, objectID, mBaseFont, mFontEncoding, mDescendantObjectID, mFontID)
            End If
            ' Only one branch can match, so the result holds at most one object. An unknown type
            ' gives an empty string.
            Return sb.ToString()
        End Function

        'Implements common Save methods
        Friend Overrides Sub pdf4net_symbol00003(ByVal xrefStream As Stream, ByRef lastObjID As Integer)
            ' Writes the font at most once per target stream. A call with a different stream
            ' resets the flags and writes again, taking fresh numbers from lastObjID.
            If isObjectSaved AndAlso lastSaveObjectStream Is xrefStream Then
                Return
            Else
                lastSaveObjectStream = xrefStream
                isObjectSaved = True
            End If

            ' The descendant gets the current counter value, and the font dictionary gets a later
            ' number at the end. For example, with lastObjID = 20 the descendant is 20, and the
            ' CMap object is saved next with the counter at 21.
            If mFontType = "Type0" Then
                mDescendantObjectID = lastObjID
                lastObjID += 1
                ' CInt throws OverflowException once Position is greater than Integer.MaxValue.
                mDescendantStartOffset = CInt(xrefStream.Position)
                ' Ordering and registry strings are produced by dwd from the document's security
                ' manager and the descendant's object number, so they are inserted as ready-made
                ' PDF values and not wrapped in parentheses here.
                Dim ordering As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(parentDocument.SecurityManager, Me.mDescendantObjectID, 0, System.Text.Encoding.ASCII.GetBytes("Identity"))
                Dim registry As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(parentDocument.SecurityManager, Me.mDescendantObjectID, 0, System.Text.Encoding.ASCII.GetBytes("Adobe"))
                Dim sb As New System.Text.StringBuilder(128)
                ' Placeholders {4} and {5} are ordering and registry; /W takes the widths array
                ' from the descriptor's GetHorizontalWString.
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /CIDFontType2" & ControlChars.Lf & _
                                "/BaseFont /{1}" & ControlChars.Lf & _
                                "/CIDSystemInfo <</Ordering {4}/Registry {5}/Supplement 0>>" & ControlChars.Lf & _
                                "/FontDescriptor {2} 0 R" & ControlChars.Lf & _
                                "/W {3}>>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, mDescendantObjectID, mBaseFont, mFontDescriptor.ObjectID, mFontDescriptor.GetHorizontalWString(), ordering, registry)
                writeStringToStream(xrefStream, sb.ToString())
                ' The CMap is built from the descriptor's glyph-to-character table at the time of
                ' saving, so glyphs added to the descriptor later are not covered.
                Dim gToC As Hashtable = mFontDescriptor.GetGlypsToChars
                mDescendantObject = New Global.pdf4net_symbol00005.pdf4net_symbol00004(gToC)
                mDescendantObject.Document = Me.parentDocument
                ' The CMap object writes itself right after the descendant dictionary and receives
                ' lastObjID by reference, so it takes its numbers from the same counter.
                mDescendantObject.pdf4net_symbol00003(xrefStream, lastObjID)
            End If

            ' CJK writes only the descendant dictionary. /CIDSystemInfo comes from the descriptor,
            ' /W comes from mCharWidth, and /DW 1000 is the default width for glyphs that /W does
            ' not list.
            If mFontType = "CJK" Then
                mDescendantObjectID = lastObjID
                lastObjID += 1
                mDescendantStartOffset = CInt(xrefStream.Position)
                Dim sb As New System.Text.StringBuilder(128)
                sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /CIDFontType2" & ControlChars.Lf & _
                                "/BaseFont /{1}" & ControlChars.Lf & _
                                "/CIDSystemInfo <<{2}>>" & ControlChars.Lf & _
                                "/FontDescriptor {3} 0 R" & ControlChars.Lf & _
                                "/W {4}" & ControlChars.Lf & _
                                "/DW 1000>>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, mDescendantObjectID, mBaseFont, mFontDescriptor.CIDSystemInfo.ToString(), mFontDescriptor.ObjectID, mCharWidth)
                writeStringToStream(xrefStream, sb.ToString())
            End If

            ' The font dictionary takes its number only after the descendant objects, so it gets
            ' the highest number among these objects. The offset is recorded before writing so the
            ' cross-reference entry points at the "obj" line.
            MyBase.objectID = lastObjID
            lastObjID += 1
            MyBase.inStreamOffset = xrefStream.Position
            writeStringToStream(xrefStream, Me.ToString())
        End Sub

        ''' <summary>
        ''' Writes cross-reference lines in the order pdf4net_symbol00003 wrote the objects:
        ''' descendant, then ToUnicode, then the font itself. Each line is 20 bytes, for example
        ''' offset 1234 becomes "0000001234 00000 n " plus a line feed. It runs once per target
        ''' stream, like pdf4net_symbol00003.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal xrefStream As Stream)
            If isXrefSaved AndAlso lastSaveXrefStream Is xrefStream Then
                Return
            Else
                lastSaveXrefStream = xrefStream
                isXrefSaved = True
            End If

            Dim sb As New System.Text.StringBuilder(20)
            ' Type0 adds two lines. The second uses the CMap object's StreamOffset, so this method
            ' must run after pdf4net_symbol00003 has created that object.
            If mFontType = "Type0" Then
                'Add CIDFontType2 font definition
                sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, Me.mDescendantStartOffset)
                'Add ToUnicode definition
                sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, mDescendantObject.StreamOffset)

            End If

            ' CJK has only the descendant dictionary in front of its own entry.
            If mFontType = "CJK" Then
                sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, Me.mDescendantStartOffset)
            End If

            ' The font dictionary's own line comes last, matching its highest object number.
            sb.AppendFormat("{0:0000000000} 00000 n " & ControlChars.Lf, inStreamOffset)

            writeStringToStream(xrefStream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Exposes the descriptor object. Type1, TrueType, Type0 and CJK output all read its
        ''' ObjectID, so it must be set before saving any of them.
        ''' </summary>
        Public Property FontDescriptor() As Global.pdf4net_symbol00005.pdf4net_symbol000041
            Get
                Return mFontDescriptor
            End Get
            Set(ByVal Value As Global.pdf4net_symbol00005.pdf4net_symbol000041)
                Me.mFontDescriptor = Value
            End Set
        End Property


        'Save methods
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' VB gives AndAlso higher precedence than OrElse, so numbering runs in mode 0, in mode
            ' 1 only for first-page objects, or in mode 2 only for other objects, and only if this
            ' session has not already assigned numbers.
            If (assignMode = 0 OrElse assignMode = 1 AndAlso Me.IsFirstPageObject(saveSessionID) OrElse _
            assignMode = 2 AndAlso Not Me.IsFirstPageObject(saveSessionID)) AndAlso _
            assignSessionID <> saveSessionID Then
                ' The descriptor is numbered first. BuiltIn fonts skip it because their dictionary
                ' never refers to it.
                If Not mFontDescriptor Is Nothing AndAlso mFontType <> "BuiltIn" Then mFontDescriptor.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                ' Reserves two numbers in a row for Type0: the descendant and then the ToUnicode
                ' stream. For example, if the counter is 11 after the descriptor, the descendant
                ' gets 11, ToUnicode gets 12, and MyBase.AssignObjectID is called with 13.
                If mFontType = "Type0" Then
                    mDescendantObjectID = CInt(pdfObjectID)
                    pdfObjectID += 1
                    Me.mToUnicodeObjectID = CInt(pdfObjectID)
                    pdfObjectID += 1
                End If
                ' CJK reserves a single number for its descendant dictionary.
                If mFontType = "CJK" Then
                    mDescendantObjectID = CInt(pdfObjectID)
                    pdfObjectID += 1
                End If
            End If
            ' Called even when the condition above is false, so the base class decides for itself
            ' whether this object needs a number.
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

        End Sub

        ''' <summary>
        ''' Session save path. It needs the numbers reserved by AssignObjectID in the same session,
        ''' because it never changes pdfObjectID.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If Not IsSaved(doc.GetSaveSessionID()) Then
                ' The descriptor is saved first. BuiltIn fonts skip it, matching AssignObjectID.
                If Not mFontDescriptor Is Nothing AndAlso mFontType <> "BuiltIn" Then mFontDescriptor.SaveObject(doc, pdfStream)
                MyBase.SaveObject(doc, pdfStream)
                If mFontType = "Type0" Then
                    Dim ordering As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, Me.mDescendantObjectID, 0, System.Text.Encoding.ASCII.GetBytes("Identity"))
                    Dim registry As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, Me.mDescendantObjectID, 0, System.Text.Encoding.ASCII.GetBytes("Adobe"))
                    Dim sb As New System.Text.StringBuilder(128)
                    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                        "/Type /Font" & ControlChars.Lf & _
                                        "/Subtype /CIDFontType2" & ControlChars.Lf & _
                                        "/BaseFont /{1}" & ControlChars.Lf & _
                                        "/CIDSystemInfo <</Ordering {4}/Registry {5}/Supplement 0>>" & ControlChars.Lf & _
                                        "/FontDescriptor {2} 0 R" & ControlChars.Lf & _
                                        "/W {3}>>" & ControlChars.Lf & _
                                        "endobj" & ControlChars.Lf, mDescendantObjectID, mBaseFont, mFontDescriptor.ObjectID, mFontDescriptor.GetHorizontalWString(), ordering, registry)
                    ' The bytes written are measured around the write, and UpdateCrossRefList gets
                    ' the descendant's number with that length.
                    Dim startPos As Long = pdfStream.Position
                    WriteObjectToStream(pdfStream, sb)
                    Dim endPos As Long = pdfStream.Position
                    doc.UpdateCrossRefList(mDescendantObjectID, endPos - startPos)
                    Dim gToC As Hashtable = mFontDescriptor.GetGlypsToChars
                    ' The CMap object is made new each time it is saved. It is marked first-page
                    ' like this font and gets the number reserved in AssignObjectID before it
                    ' writes itself.
                    mDescendantObject = New Global.pdf4net_symbol00005.pdf4net_symbol00004(gToC)
                    mDescendantObject.AssignObjectToFirstPage(firstPageID)
                    mDescendantObject.ObjectID = mToUnicodeObjectID
                    mDescendantObject.SaveObject(doc, pdfStream)

                End If
                If mFontType = "CJK" Then
                    Dim sb As New System.Text.StringBuilder(128)
                    sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                    "/Type /Font" & ControlChars.Lf & _
                                    "/Subtype /CIDFontType2" & ControlChars.Lf & _
                                    "/BaseFont /{1}" & ControlChars.Lf & _
                                    "/CIDSystemInfo <<{2}>>" & ControlChars.Lf & _
                                    "/FontDescriptor {3} 0 R" & ControlChars.Lf & _
                                    "/W {4}" & ControlChars.Lf & _
                                    "/DW 1000>>" & ControlChars.Lf & _
                                    "endobj" & ControlChars.Lf, mDescendantObjectID, mBaseFont, mFontDescriptor.CIDSystemInfo.ToString(), mFontDescriptor.ObjectID, mCharWidth)
                    Dim startPos As Long = pdfStream.Position
                    WriteObjectToStream(pdfStream, sb)
                    Dim endPos As Long = pdfStream.Position
                    doc.UpdateCrossRefList(mDescendantObjectID, endPos - startPos)
                End If
                ' The font dictionary is built the same way as in ToString. The one difference is
                ' that /ToUnicode uses mToUnicodeObjectID, so mDescendantObject does not need its
                ' number yet.
                Dim s As New System.Text.StringBuilder
                If mFontType = "BuiltIn" Then
                    If mFontEncoding = "" Then
                        s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /{1}" & ControlChars.Lf & _
                                "/BaseFont /{2}" & ControlChars.Lf & _
                                "/Name /{3}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, objectID, "Type1", mBaseFont, mFontID)
                    Else
                        s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                            "/Type /Font" & ControlChars.Lf & _
                            "/Subtype /{1}" & ControlChars.Lf & _
                            "/BaseFont /{2}" & ControlChars.Lf & _
                            "/Encoding /{3}" & ControlChars.Lf & _
                            "/Name /{4}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                            "endobj" & ControlChars.Lf, objectID, "Type1", mBaseFont, mFontEncoding, mFontID)
                    End If
                End If
                If mFontType = "Type1" Then
                    Dim encodingStr As String = ""
                    If mFontEncoding <> "" Then
                        encodingStr = "/Encoding /" & mFontEncoding & ControlChars.Lf
                    End If
                    ' The empty-widths fallback changes the field here as well.
                    If mCharWidth = "" Then
                        mCharWidth = "[]"
                    End If
                    s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                "/Type /Font" & ControlChars.Lf & _
                                "/Subtype /{1}" & ControlChars.Lf & _
                                "/BaseFont /{2}" & ControlChars.Lf & _
                                "/FirstChar {3}" & ControlChars.Lf & _
                                "/LastChar {4}" & ControlChars.Lf & _
                                "/Widths {5}" & ControlChars.Lf & _
                                "{6}/FontDescriptor {7} 0 R" & ControlChars.Lf & _
                                "/Name /{8}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                "endobj" & ControlChars.Lf, objectID, mFontType, mBaseFont, mFirstChar, mLastChar, mCharWidth, encodingStr, mFontDescriptor.ObjectID, mFontID)
                End If
                If mFontType = "TrueType" Then
                    Dim encodingStr As String = ""
                    If mFontEncoding <> "" Then
                        encodingStr = "/Encoding /" & mFontEncoding & ControlChars.Lf
                    End If
                    s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                    "/Type /Font" & ControlChars.Lf & _
                                    "/Subtype /{1}" & ControlChars.Lf & _
                                    "/BaseFont /{2}" & ControlChars.Lf & _
                                    "/FirstChar {3}" & ControlChars.Lf & _
                                    "/LastChar {4}" & ControlChars.Lf & _
                                    "/Widths {5}" & ControlChars.Lf & _
                                    "{6}/FontDescriptor {7} 0 R" & ControlChars.Lf & _
                                    "/Name /{8}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                    "endobj" & ControlChars.Lf, ObjectID, mFontType, mBaseFont, mFirstChar, mLastChar, mCharWidth, encodingStr, mFontDescriptor.ObjectID, mFontID)
                End If
                If mFontType = "Type0" Then
                    s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                   "/Type /Font" & ControlChars.Lf & _
                                   "/Subtype /{1}" & ControlChars.Lf & _
                                   "/BaseFont /{2}" & ControlChars.Lf & _
                                   "/Encoding /Identity-H" & ControlChars.Lf & _
                                   "/DescendantFonts [{3} 0 R]" & ControlChars.Lf & _
                                   "/ToUnicode {4} 0 R" & ControlChars.Lf & _
                                   "/Name /{5}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                   "endobj" & ControlChars.Lf, objectID, Me.mFontType, mBaseFont, mDescendantObjectID, mToUnicodeObjectID, mFontID)
                End If
                If mFontType = "CJK" Then
                    s.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
                                    "/Type /Font" & ControlChars.Lf & _
                                    "/Subtype /Type0" & ControlChars.Lf & _
                                    "/BaseFont /{1}" & ControlChars.Lf & _
                                    "/Encoding /{2}" & ControlChars.Lf & _
                                    "/DescendantFonts [{3} 0 R]" & ControlChars.Lf & _
                                    "/Name /{4}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                                    "endobj" & ControlChars.Lf, objectID, mBaseFont, Me.mFontEncoding, mDescendantObjectID, mFontID)
                End If
                ' The whole dictionary is measured as it is written and its length is reported
                ' under this font's own number, after any descendant or CMap objects.
                Dim startOffset As Long = pdfStream.Position
                WriteObjectToStream(pdfStream, s)
                Dim endOffset As Long = pdfStream.Position
                doc.UpdateCrossRefList(objectID, endOffset - startOffset)
            End If
        End Sub


    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts
    'Represents the metrics for a PDF font
    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDFFontMetrics

        ''' <summary>
        ''' Plain snapshot of font metrics. Every value is read-only after construction.
        ''' </summary>
        Private mFontName As String
        Private mAscent, mDescent, mLeading, mCapHeight, mXHeight, mStemV, mStemH, mAverageWidth, mMaxWidth As Single
        ''' <summary>
        ''' Remains Nothing when the bounding-box text cannot be read as four numbers.
        ''' </summary>
        Private mBoundingBox As Shapes.PDFRect
        ''' <summary>
        ''' Copies the metric values exactly as given, with no scaling or checks.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal ascent As Single, ByVal descent As Single, ByVal leading As Single, _
                       ByVal capHeight As Single, ByVal xHeight As Single, ByVal stemV As Single, ByVal stemH As Single, _
                       ByVal avgWidth As Single, ByVal maxWidth As Single, ByVal bBox As String)
            mFontName = name
            mAscent = ascent
            mDescent = descent
            mLeading = leading
            mCapHeight = capHeight
            mXHeight = xHeight
            mStemV = stemV
            mStemH = stemH
            mAverageWidth = avgWidth
            mMaxWidth = maxWidth
            ' Any error while reading the bounding box is swallowed, for example a null string, a
            ' parse failure or fewer than four numbers. The other metrics are still kept.
            Try

                ' The text is converted to ASCII bytes because ParseNumericArray takes bytes. The
                ' first four values become left, bottom, right and top in the order given; any
                ' extra values are ignored.
                Dim coords() As Single = Global.GARSALIX.Components.PDF4NET.Numeric.ParseNumericArray(System.Text.ASCIIEncoding.ASCII.GetBytes(bBox))
                mBoundingBox = New Graphics.Shapes.PDFRect(coords(0), coords(1), coords(2), coords(3))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The metrics a font descriptor gives.
        ''' </summary>
        Friend Sub New(ByVal descriptor As Global.pdf4net_symbol00005.pdf4net_symbol000041)
            ' Reads the metrics from a descriptor, so the values match what that descriptor
            ' reports for /FontBBox and the rest.
            Me.New(descriptor.FontName, descriptor.Ascent, descriptor.Descent, descriptor.Leading, descriptor.CapHeight, descriptor.XHeight, descriptor.StemV, descriptor.StemH, descriptor.AverageWidth, descriptor.MaxWidth, descriptor.FontBBox)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mFontName
            End Get
        End Property

        Public ReadOnly Property Ascent() As Single
            Get
                Return mAscent
            End Get
        End Property

        Public ReadOnly Property Descent() As Single
            Get
                Return mDescent
            End Get
        End Property

        Public ReadOnly Property Leading() As Single
            Get
                Return mLeading
            End Get
        End Property

        Public ReadOnly Property CapHeight() As Single
            Get
                Return mCapHeight
            End Get
        End Property

        Public ReadOnly Property XHeight() As Single
            Get
                Return mXHeight
            End Get
        End Property

        Public ReadOnly Property StemV() As Single
            Get
                Return mStemV
            End Get
        End Property

        Public ReadOnly Property StemH() As Single
            Get
                Return mStemH
            End Get
        End Property

        Public ReadOnly Property AverageWidth() As Single
            Get
                Return mAverageWidth
            End Get
        End Property

        Public ReadOnly Property MaxWidth() As Single
            Get
                Return mMaxWidth
            End Get
        End Property

        Public ReadOnly Property BoundingBox() As Graphics.Shapes.PDFRect
            Get
                Return mBoundingBox
            End Get
        End Property

    End Class

End Namespace
Namespace pdf4net_symbol00005
    ''' <summary>
    ''' ToUnicode CMap stream. Each glyph ID becomes a one-code bfrange entry that points to a
    ''' character code. It also serves as its own IComparer, to sort glyph IDs numerically.
    ''' </summary>
    Friend Class pdf4net_symbol00004
        Inherits PDFObject
        Implements System.Collections.IComparer

        Private parentDocument As PDFDocument
        ''' <summary>
        ''' Maps glyph IDs to character codes. Both keys and values must convert to Integer, because
        ''' the code casts keys to an Integer array and values with CInt.
        ''' </summary>
        Private glyphsToChars As Hashtable

        ''' <summary>
        ''' Keeps the given table as it is, so changes to it before saving show up in the output.
        ''' </summary>
        Friend Sub New(ByVal glyphsToChars As Hashtable)
            Me.glyphsToChars = glyphsToChars
        End Sub

        Friend Property Document() As PDFDocument
            Get
                Return parentDocument
            End Get
            Set(ByVal Value As PDFDocument)
                parentDocument = Value
            End Set
        End Property


        ''' <summary>
        ''' Counter save path. The base call runs first and handles whatever the base class does
        ''' with lastObjID. The CMap text is then encrypted with this object's number and written
        ''' without a /Filter entry.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal xrefStream As Stream, ByRef lastObjID As Integer)
            MyBase.pdf4net_symbol00003(xrefStream, lastObjID)
            Dim istream As New MemoryStream
            ' The Hashtable gives its keys in no set order, so they are copied into an Integer
            ' array and sorted.
            Dim intKeys() As Integer = CType(New ArrayList(glyphsToChars.Keys).ToArray(GetType(Integer)), Integer())
            Array.Sort(intKeys, Me)
            Dim strCodeSpaceRange As String


            If intKeys.Length() > 0 Then
                ' The codespace range runs from the smallest to the largest glyph ID in at least
                ' four uppercase hex digits. For keys 3, 36 and 300 it is <0003><012C>. With no
                ' keys the range body stays empty.
                strCodeSpaceRange = String.Format("<{0}><{1}>" & ControlChars.Lf, intKeys(0).ToString("X04"), intKeys(intKeys.Length - 1).ToString("X04"))
            Else
                strCodeSpaceRange = ""
            End If

            ' Fixed CMap header for the Adobe-Identity-UCS map, with CMapType 2.
            Dim str As New StringBuilder("/CIDInit /ProcSet findresource begin" & ControlChars.Lf & _
                                         "12 dict begin" & ControlChars.Lf & _
                                         "begincmap" & ControlChars.Lf & _
                                         "/CIDSystemInfo << /Registry (Adobe)/Ordering (UCS)/Supplement 0>> def" & ControlChars.Lf & _
                                         "/CMapName /Adobe-Identity-UCS def" & ControlChars.Lf & _
                                         "/CMapType 2 def" & ControlChars.Lf & _
                                         "1 begincodespacerange" & ControlChars.Lf & _
                                         strCodeSpaceRange & _
                                         "endcodespacerange" & ControlChars.Lf)
            ' idx counts the entries left in the current bfrange block. Blocks hold at most 100
            ' entries, the most a single beginbfrange section may list. With 250 keys, the blocks
            ' open at i = 0, 100 and 200 with sizes 100, 100 and 50, and each new block first
            ' closes the previous one.
            Dim idx As Integer = 0
            For i As Integer = 0 To intKeys.Length - 1
                If idx = 0 Then
                    If i <> 0 Then
                        str.Append("endbfrange" & ControlChars.Lf)
                    End If
                    idx = Math.Min(100, intKeys.Length - i)
                    str.Append(idx).Append(" beginbfrange" & ControlChars.Lf)
                End If
                idx -= 1
                ' Start and end codes are the same glyph, so each line maps exactly one glyph. For
                ' example, glyph 36 mapped to 65 gives <0024><0024><0041>.
                str.AppendFormat("<{0:X04}><{0:X04}><{1:X04}>" & ControlChars.Lf, intKeys(i), CInt(glyphsToChars(intKeys(i))))
            Next
            ' Closes the last open bfrange block, then ends the CMap and defines it as a resource.
            str.Append("endbfrange" & ControlChars.Lf & _
                       "endcmap" & ControlChars.Lf & _
                       "CMapName currentdict /CMap defineresource pop" & ControlChars.Lf & _
                       "end end" & ControlChars.Lf)

            writeStringToStream(istream, str.ToString)
            ' /Length is set from the encrypted buffer, because those are the bytes placed between
            ' "stream" and "endstream".
            Dim outBuf() As Byte = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(parentDocument.SecurityManager, CInt(Me.ObjectID), 0, istream.ToArray)
            writeStringToStream(xrefStream, ObjectID.ToString(Globalization.CultureInfo.InvariantCulture) & " 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
        "/Length " & outBuf.Length.ToString(Globalization.CultureInfo.InvariantCulture) & ControlChars.Lf & _
        ">>" & ControlChars.Lf & "stream" & ControlChars.Lf)
            xrefStream.Write(outBuf, 0, outBuf.Length)
            writeStringToStream(xrefStream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            istream.Close()
            istream = Nothing

        End Sub

        ''' <summary>
        ''' Numeric order for sorting glyph IDs. Each object is converted with CInt, so any value
        ''' that cannot convert throws an error.
        ''' </summary>
        Public Function Compare(ByVal o1 As Object, ByVal o2 As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim i As Integer = CInt(o1)
            Dim j As Integer = CInt(o2)
            If i < j Then
                Return -1
            ElseIf i = j Then
                Return 0
            Else
                Return 1
            End If
        End Function

        'Save methods
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Session save path. The CMap text is built the same way as in pdf4net_symbol00003;
            ' only the output step is different.
            Dim intKeys() As Integer = CType(New ArrayList(glyphsToChars.Keys).ToArray(GetType(Integer)), Integer())
            Array.Sort(intKeys, Me)
            Dim istream As New MemoryStream
            Dim strCodeSpaceRange As String


            If intKeys.Length() > 0 Then
                strCodeSpaceRange = String.Format("<{0}><{1}>" & ControlChars.Lf, intKeys(0).ToString("X04"), intKeys(intKeys.Length - 1).ToString("X04"))
            Else
                strCodeSpaceRange = ""
            End If

            Dim str As New StringBuilder("/CIDInit /ProcSet findresource begin" & ControlChars.Lf & _
                                         "12 dict begin" & ControlChars.Lf & _
                                         "begincmap" & ControlChars.Lf & _
                                         "/CIDSystemInfo << /Registry (Adobe)/Ordering (UCS)/Supplement 0>> def" & ControlChars.Lf & _
                                         "/CMapName /Adobe-Identity-UCS def" & ControlChars.Lf & _
                                         "/CMapType 2 def" & ControlChars.Lf & _
                                         "1 begincodespacerange" & ControlChars.Lf & _
                                         strCodeSpaceRange & _
                                         "endcodespacerange" & ControlChars.Lf)
            Dim idx As Integer = 0
            For i As Integer = 0 To intKeys.Length - 1
                If idx = 0 Then
                    If i <> 0 Then
                        str.Append("endbfrange" & ControlChars.Lf)
                    End If
                    idx = Math.Min(100, intKeys.Length - i)
                    str.Append(idx).Append(" beginbfrange" & ControlChars.Lf)
                End If
                idx -= 1
                str.AppendFormat("<{0:X04}><{0:X04}><{1:X04}>" & ControlChars.Lf, intKeys(i), CInt(glyphsToChars(intKeys(i))))
            Next
            str.Append("endbfrange" & ControlChars.Lf & _
                       "endcmap" & ControlChars.Lf & _
                       "CMapName currentdict /CMap defineresource pop" & ControlChars.Lf & _
                       "end end" & ControlChars.Lf)


            ' Output goes through WriteObjectToStream and the EncryptBytes overload that takes the
            ' bytes first.
            WriteObjectToStream(istream, str)
            Dim outBuf() As Byte = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(istream.ToArray, doc.SecurityManager, CInt(objectID))
            ' The header declares /Filter /FlateDecode, so readers will Flate-decode the bytes in
            ' outBuf. /Length counts only those bytes.
            Dim sheader As String = objectID & " 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf & _
            "/Filter /FlateDecode" & ControlChars.Lf & _
            "/Length " & outBuf.Length & ControlChars.Lf & _
            ">>" & ControlChars.Lf & "stream" & ControlChars.Lf
            ' The whole object is measured from "obj" to "endobj", and the document gets this
            ' object's number with that byte count.
            Dim startPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sheader)
            pdfStream.Write(outBuf, 0, outBuf.Length)
            WriteObjectToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            Dim endPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endPos - startPos)

        End Sub


    End Class

End Namespace
