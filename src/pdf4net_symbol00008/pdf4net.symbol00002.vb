' Builds and writes a PDF font dictionary (/Type /Font). Most entries are held as raw PDF text,
' and the rest link to other objects: an encoding, a font descriptor, resources, a ToUnicode
' stream, CIDSystemInfo, a CIDToGIDMap stream, a descendant font, and per-glyph CharProcs streams.
' Each save-phase method visits these links and forwards the same call. PrepareToSave,
' CountObjects, AssignObjectToFirstPage and AssignObjectID recurse into the children. Save and
' SaveObject write every child before this dictionary, whose text then refers to them as "objectID
' 0 R". Integer fields use -1, and string fields use an empty string, to mean "omit this key". The
' /Subtype text decides which encoding entries appear.
Imports System.Text

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00008
Class pdf4net_symbol00009
	Inherits PDFImportedObject

	''' <summary>
	''' Fixed once, at construction, as "Font_" followed by PDFObject.GetUniqueString();
	''' ResourceName exposes it read-only.
	''' </summary>
	Private _resourceName As String = "Font_" & GARSALIX.Components.PDF4NET.PDFObject.GetUniqueString()
	
	''' <summary>
	''' -1 is the unset marker for both FirstChar and LastChar; the writers leave out /FirstChar or
	''' /LastChar while its value is -1.
	''' </summary>
	Dim _firstChar As Integer = -1
	Dim _lastChar As Integer = -1
	''' <summary>
	''' Raw PDF array text written after /Widths; an empty string leaves the key out.
	''' </summary>
	Dim _widths As String = ""
	Dim _cidsystemInfoLink As String = ""
	''' <summary>
	''' Linked objects like this one are written as separate objects first and referenced by
	''' objectID; Nothing skips both the write and the reference.
	''' </summary>
	Dim _fontDescriptorLink As Global.pdf4net_symbol000051.pdf4net_symbol000011
	Dim _resourcesLink As Global.pdf4net_symbol00004.pdf4net_symbol000041
	Dim _encodingLink As Global.pdf4net_symbol00006.pdf4net_symbol000011
	''' <summary>
	''' Raw text written after /Encoding, but only when the subtype is not "/Type0".
	''' </summary>
	Dim _encoding As String = ""
	''' <summary>
	''' -1 means no /DW entry. Any other value, including 0, is written as a plain integer.
	''' </summary>
	Dim _DW As Integer = -1
	''' <summary>
	''' The strings for /W, /W2, /DW2 and /CIDToGIDMap are written only when they are neither
	''' Nothing nor empty.
	''' </summary>
	Dim _W As String = ""
	Dim _W2 As String = ""
	Dim _DW2 As String = ""
	Dim _CIDToGIDMap As String = ""
	''' <summary>
	''' Formatted verbatim after /Subtype, so it must carry its leading slash (for example
	''' "/TrueType"); the writers compare it exactly against "/Type0".
	''' </summary>
	Dim _subType As String = "" 'TrueType, Type1, Type3
	Dim _toUnicodeLink As pdf4net_symbol000061
	''' <summary>
	''' Written after /BaseFont verbatim when non-empty, so it must carry its leading slash.
	''' </summary>
	Dim _font As String = ""

	
	''' <summary>
	''' A CIDToGIDMap stream can be set alongside the CIDToGIDMap text; each one that is set gets
	''' its own /CIDToGIDMap line.
	''' </summary>
	Dim _CIDToGIDMapStream As pdf4net_symbol000061
	Dim _CIDSystemInfo As Global.pdf4net_symbol000021.pdf4net_symbol00009
	''' <summary>
	''' Saved whenever it is set, but referenced as /Encoding only when the subtype is "/Type0".
	''' </summary>
	Dim _encodingStream As Global.pdf4net_symbol000021.pdf4net_symbol00001
	''' <summary>
	''' Another font of this same class, written as the single element of /DescendantFonts. It
	''' passes through every save phase by the same recursion.
	''' </summary>
	Dim _descendantFont As pdf4net_symbol00009
	
	
	''' <summary>
	''' Every element must convert to Global.pdf4net_symbol00005.pdf4net_symbol00003. Its name
	''' becomes the /CharProcs key, and its content stream is saved and referenced by objectID.
	''' </summary>
	Dim _charProcStreams As ArrayList
    Public Property CharProcStreams As ArrayList
        Get
            Return Me._charProcStreams
        End Get
        Set(value As ArrayList)
            Me._charProcStreams = value
        End Set
    End Property

	''' <summary>
	''' Text written after /Encoding only for the "/Type0" subtype, in place of EncodingName.
	''' </summary>
	Dim _cmapFile As String = ""
    Public Property CMapFile As String
        Get
            Return Me._cmapFile
        End Get
        Set(value As String)
            Me._cmapFile = value
        End Set
    End Property

    Public Sub New()


    End Sub

    Friend ReadOnly Property ResourceName As String
        Get
            Return Me._resourceName
        End Get
    End Property

	
    ''' <summary>
    ''' For subtypes other than "/Type0", this is referenced as "/Encoding n 0 R"; it is always
    ''' saved before the font when set.
    ''' </summary>
    Public Property DifferencesEncodingLink As Global.pdf4net_symbol00006.pdf4net_symbol000011
        Get
            Return Me._encodingLink
        End Get
        Set(value As Global.pdf4net_symbol00006.pdf4net_symbol000011)
            Me._encodingLink = value
        End Set

    End Property

    Public Property EncodingName As String
        Get
            Return Me._encoding
        End Get
        Set(value As String)
            Me._encoding = value
        End Set

    End Property
	' Charater code of first character in Charwidth array. 
    Public Property FirstChar As Integer
        Set(value As Integer)
            Me._firstChar = value
        End Set
        Get
            Return Me._firstChar
        End Get
    End Property

	' Charater code of Last character in Charwidth array. 
    Public Property LastChar As Integer
        Set(value As Integer)
            Me._lastChar = value
        End Set
        Get
            Return Me._lastChar
        End Get
    End Property


	' Character Width array
    Public Property CharacterWidths As String
        Set(value As String)
            Me._widths = value
        End Set
        Get
            Return Me._widths
        End Get
    End Property

    Public Property CIDSystemInfoLink As String
        Get
            Return Me._cidsystemInfoLink
        End Get
        Set(value As String)
            Me._cidsystemInfoLink = value
        End Set
    End Property

    Public Property SubType As String
        Get
            Return Me._subType
        End Get
        Set(value As String)
            Me._subType = value
        End Set
    End Property


	' Font Name
    Public Property FontName As String
        Get
            Return Me._font
        End Get
        Set(value As String)
            Me._font = value
        End Set
    End Property
	
	
    Public Property DifferencesEncodingStream As Global.pdf4net_symbol000021.pdf4net_symbol00001
        Get
            Return Me._encodingStream
        End Get
        Set(value As Global.pdf4net_symbol000021.pdf4net_symbol00001)
            Me._encodingStream = value
        End Set

    End Property
	

    Public Property FontDescriptor As Global.pdf4net_symbol000051.pdf4net_symbol000011
        Get
            Return Me._fontDescriptorLink
        End Get
        Set(value As Global.pdf4net_symbol000051.pdf4net_symbol000011)
            Me._fontDescriptorLink = value
        End Set
    End Property

    Public Property ResourcesDictionary As Global.pdf4net_symbol00004.pdf4net_symbol000041
        Get
            Return Me._resourcesLink
        End Get
        Set(value As Global.pdf4net_symbol00004.pdf4net_symbol000041)
            Me._resourcesLink = value
        End Set
    End Property

    Public Property ToUnicodeCMap As pdf4net_symbol000061
        Get
            Return Me._toUnicodeLink
        End Get
        Set(value As pdf4net_symbol000061)
            Me._toUnicodeLink = value
        End Set
    End Property
	
	
    Public Property CIDSystemInfo As Global.pdf4net_symbol000021.pdf4net_symbol00009
        Get
            Return Me._CIDSystemInfo
        End Get
        Set(value As Global.pdf4net_symbol000021.pdf4net_symbol00009)
            Me._CIDSystemInfo = value
        End Set
    End Property
	
    Public Property DefaultWidth As Integer
        Get
            Return Me._DW
        End Get
        Set(value As Integer)
            Me._DW = value
        End Set
    End Property
	''' <summary>
	''' Raw text written after /W.
	''' </summary>
	Public Property CharacterWidthsCID As String
        Get
            Return Me._W
        End Get
        Set(value As String)
            Me._W = value
        End Set
    End Property
	
	'the default vertical metrics for all CIDs
    Public Property DefaultMetrics As String
        Get
            Return Me._DW2
        End Get
        Set(value As String)
            Me._DW2 = value
        End Set
    End Property
	
	'vertical metrics
    Public Property CharacterMetrics As String
        Get
            Return Me._W2
        End Get
        Set(value As String)
            Me._W2 = value
        End Set
    End Property
	
    Public Property CIDToGIDMapStream As pdf4net_symbol000061
        Get
            Return Me._CIDToGIDMapStream
        End Get
        Set(value As pdf4net_symbol000061)
            Me._CIDToGIDMapStream = value
        End Set
    End Property
    ''' <summary>
    ''' Raw text form of /CIDToGIDMap; compare CIDToGIDMapStream, which is written as an indirect
    ''' reference.
    ''' </summary>
    Public Property CIDToGIDMap As String
        Get
            Return Me._CIDToGIDMap
        End Get
        Set(ByVal value As String)
            Me._CIDToGIDMap = value
        End Set
    End Property
	
    Public Property DescendantFont As pdf4net_symbol00009
        Get
            Return Me._descendantFont
        End Get
        Set(ByVal value As pdf4net_symbol00009)
            Me._descendantFont = value
        End Set
    End Property

	 'font bounding box
    Dim _fontBBox As String = ""
    Public Property FontBBox As String
        Get
            Return Me._fontBBox
        End Get
        Set(ByVal value As String)
            Me._fontBBox = value
        End Set
    End Property


    Dim _fontMatrix As String = ""
    Public Property FontMatrix As String
        Get
            Return Me._fontMatrix
        End Get
        Set(ByVal value As String)
            Me._fontMatrix = value
        End Set
    End Property

	
	''' <summary>
	''' Saves each linked object before this dictionary, in this order: encoding link, descriptor,
	''' resources, encoding stream, ToUnicode, CIDSystemInfo, CIDToGIDMap stream, descendant font,
	''' then CharProcs streams. After that come the base save and the font's own text.
	''' </summary>
	Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef filelength As Integer)



        ' Skips the work when this font was already written to this same stream; a different
        ' stream writes it again.
        If (isObjectSaved) Then
            If (Me.lastSaveObjectStream Is pdfStream) Then
                Return
            End If
        End If


        If (_encodingLink IsNot Nothing) Then
            ' The child receives this font's document for the duration of its Save and is set back
            ' to Nothing right after it; each linked object below follows the same pattern.
            _encodingLink.document = document
            _encodingLink.Save(pdfStream, filelength)
            _encodingLink.document = Nothing
        End If

		If (_fontDescriptorLink IsNot Nothing) Then
			_fontDescriptorLink.document = document
            _fontDescriptorLink.Save(pdfStream, filelength)
            _fontDescriptorLink.document = Nothing
		End If

        If (_resourcesLink IsNot Nothing) Then
            _resourcesLink.document = document
            _resourcesLink.Save(pdfStream, filelength)
            _resourcesLink.document = Nothing
        End If


		If (_encodingStream IsNot Nothing) Then
			_encodingStream.document = document
            _encodingStream.Save(pdfStream, filelength)
            _encodingStream.document = Nothing


        End If

        If (_toUnicodeLink IsNot Nothing) Then
            _toUnicodeLink.document = document
            _toUnicodeLink.Save(pdfStream, filelength)
            _toUnicodeLink.document = Nothing
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            _CIDSystemInfo.document = document
            _CIDSystemInfo.Save(pdfStream, filelength)
            _CIDSystemInfo.document = Nothing
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            _CIDToGIDMapStream.document = document
            _CIDToGIDMapStream.Save(pdfStream, filelength)
            _CIDToGIDMapStream.document = Nothing
        End If

        If (_descendantFont IsNot Nothing) Then
            _descendantFont.document = document
            _descendantFont.Save(pdfStream, filelength)
            _descendantFont.document = Nothing
        End If

		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				' The element is converted implicitly; an element of another type fails here
				' before anything for it is written.
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content
                stream.document = document
                stream.Save(pdfStream, filelength)
                stream.document = Nothing
				
				inc = inc +1
			End While
		End If
		MyBase.Save(pdfStream, filelength)
		Dim builder As New StringBuilder()
        ' objectID 12 with _subType "/TrueType" gives "12 0 obj", "<<", "/Type /Font", "/Subtype
        ' /TrueType", each ending in LF.
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Font" & vbLf & "/Subtype {1}" & vbLf, objectID, _subType)
		If( not(_font = "")) Then
			builder.AppendFormat("/BaseFont {0}" & vbLf, _font)
		End If

        If (_firstChar <> -1) Then
            builder.AppendFormat("/FirstChar {0}" & vbLf, _firstChar)
        End If

		If (_lastChar <> -1) Then
            builder.AppendFormat("/LastChar {0}" & vbLf, _lastChar)
        End If

        If Not (_widths = "") Then
            builder.AppendFormat("/Widths {0}" & vbLf, _widths)
        End If	

        If (_fontDescriptorLink IsNot Nothing) Then
            builder.AppendFormat("/FontDescriptor {0} 0 R" & vbLf, _fontDescriptorLink.objectID)
        End If

        If (_resourcesLink IsNot Nothing) Then
            builder.AppendFormat("/Resources {0} 0 R" & vbLf, _resourcesLink.objectID)
        End If
		
		
		' Any subtype except exactly "/Type0" (including an empty one) takes this branch, which
		' writes the EncodingName text and the encoding link. "/Type0" instead writes the CMap
		' name and the encoding stream.
		If( not (_subType = "/Type0" ) )Then
			If( not (_encoding = "" )) Then
				builder.AppendFormat("/Encoding {0}" & vbLf , _encoding )
			End If
			
			If( Not _encodingLink Is Nothing ) Then
				builder.AppendFormat("/Encoding {0} 0 R" & vbLf , _encodingLink.objectID )
			end if
		Else
			If( not (_cmapFile = "" )) Then
				builder.AppendFormat("/Encoding {0}" & vbLf , _cmapFile )
			End If
			
			If( Not _encodingStream Is Nothing ) Then
				builder.AppendFormat("/Encoding {0} 0 R" & vbLf , _encodingStream.objectID )
			end if
		End If
		
		
        If (_toUnicodeLink IsNot Nothing) Then
            builder.AppendFormat("/ToUnicode {0} 0 R" & vbLf, _toUnicodeLink.objectID)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            builder.AppendFormat("/CIDSystemInfo {0} 0 R" & vbLf, _CIDSystemInfo.objectID)
        End If

        If (_DW <> -1) Then
            builder.AppendFormat("/DW {0}" & vbLf, _DW)
        End If

        If ((_W IsNot Nothing) AndAlso (_W <> "")) Then
            builder.AppendFormat("/W {0}" & vbLf, _W)
        End If

        If ((_W2 IsNot Nothing) AndAlso (_W2 <> "")) Then
            builder.AppendFormat("/W2 {0}" & vbLf, _W2)
        End If

        If ((_DW2 IsNot Nothing) AndAlso (_DW2 <> "")) Then
            builder.AppendFormat("/DW2 {0}" & vbLf, _DW2)
        End If

        If ((_CIDToGIDMap IsNot Nothing) AndAlso (_CIDToGIDMap <> "")) Then
            builder.AppendFormat("/CIDToGIDMap {0}" & vbLf, _CIDToGIDMap)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            builder.AppendFormat("/CIDToGIDMap {0} 0 R" & vbLf, _CIDToGIDMapStream.objectID)
        End If

        If (_descendantFont IsNot Nothing) Then
            ' Always written as a one-element array, for example "/DescendantFonts [15 0 R]" for
            ' objectID 15.
            builder.AppendFormat("/DescendantFonts [{0} 0 R]" & vbLf, _descendantFont.objectID)
        End If

        If Not (_fontBBox = "") Then
            builder.AppendFormat("/FontBBox {0}" & vbLf, _fontBBox)
        End If

        If Not (_fontMatrix = "") Then
            builder.AppendFormat("/FontMatrix {0}" & vbLf, _fontMatrix)
        End If
		' Written only when the list has at least one item. Each entry is "name objectID 0 R", so
		' a name "/a" with content objectID 20 gives "/a 20 0 R".
		if not (_charProcStreams is nothing) AndAlso _charProcStreams.count >0 Then
			builder.Append("/CharProcs <<" & vbLf )
			dim inc as integer = 0
			While( inc < _charProcStreams.count )
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				builder.AppendFormat( "{0} {1} 0 R" & vbLf , streamprop.name , streamprop.content.objectID)
				inc =  inc + 1
			End While
			builder.Append(">>" & vbLf )
		End If
		
		' Closes the font dictionary opened in the header; the nested /CharProcs dictionary is
		' already closed above.
		builder.Append(">>" & vbLf & "endobj" & vbLf)

		Me.writeStringToStream(pdfStream, builder.ToString)


    End Sub
	
    ''' <summary>
    ''' Forwards PrepareToSave to every linked object and CharProcs stream, then calls the base
    ''' method last.
    ''' </summary>
    Friend Overrides Sub PrepareToSave(ByVal pdfStream As IO.Stream)
		If( not (_encodingLink Is nothing)) Then
			_encodingLink.PrepareToSave(pdfStream)
		End If

		If( not (_fontDescriptorLink Is nothing)) Then
			_fontDescriptorLink.PrepareToSave(pdfStream)
		End If
		
		If( not (_encodingStream Is nothing)) Then
			_encodingStream.PrepareToSave(pdfStream)
        End If

        If (_resourcesLink IsNot Nothing) Then
            _resourcesLink.PrepareToSave(pdfStream)
        End If

        If (_toUnicodeLink IsNot Nothing) Then
            _toUnicodeLink.PrepareToSave(pdfStream)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            _CIDSystemInfo.PrepareToSave(pdfStream)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            _CIDToGIDMapStream.PrepareToSave(pdfStream)
        End If

        If (_descendantFont IsNot Nothing) Then
            _descendantFont.PrepareToSave(pdfStream)
        End If

		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content

				' Each CharProcs element's content receives the call directly, with no check for
				' Nothing.
				stream.PrepareToSave(pdfStream)
				inc = inc +1
			End While
		End If
        MyBase.PrepareToSave(pdfStream)

    End Sub

    ''' <summary>
    ''' Counts linked objects, not this font itself. Each link not yet counted in this session adds
    ''' 1 plus whatever its own CountObjects returns. Example: a descriptor returning 0 and a
    ''' ToUnicode stream returning 0 give 2.
    ''' </summary>
    Friend Overrides Function CountObjects(ByVal saveSessionID As Guid) As Integer
        MyBase.CountObjects(saveSessionID)
        Dim objCount As Integer = 0
        ' The IsCounted check stops an object shared with another font from being tallied twice in
        ' one session.
        If ((_encodingLink IsNot Nothing) AndAlso (Not _encodingLink.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _encodingLink.CountObjects(saveSessionID)
        End If

        If ((_fontDescriptorLink IsNot Nothing) AndAlso (Not _fontDescriptorLink.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _fontDescriptorLink.CountObjects(saveSessionID)
        End If

		If( not(_encodingStream Is nothing ) AndAlso (not _encodingStream.IsCounted(saveSessionID)))Then
			objCount = objCount + 1
			objCount = objCount + _encodingStream.CountObjects(saveSessionID)
		End If

        If ((_resourcesLink IsNot Nothing) AndAlso (Not _resourcesLink.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _resourcesLink.CountObjects(saveSessionID)
        End If

        If ((_toUnicodeLink IsNot Nothing) AndAlso (Not _toUnicodeLink.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _toUnicodeLink.CountObjects(saveSessionID)
        End If

        If ((_CIDSystemInfo IsNot Nothing) AndAlso (Not _CIDSystemInfo.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _CIDSystemInfo.CountObjects(saveSessionID)
        End If

        If ((_CIDToGIDMapStream IsNot Nothing) AndAlso (Not _CIDToGIDMapStream.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _CIDToGIDMapStream.CountObjects(saveSessionID)
        End If

        If ((_descendantFont IsNot Nothing) AndAlso (Not _descendantFont.IsCounted(saveSessionID))) Then
            objCount = objCount + 1
            objCount = objCount + _descendantFont.CountObjects(saveSessionID)
        End If

		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content
				' CharProcs entries whose content is Nothing add nothing to the count.
				If( not(stream is nothing ) AndAlso (not stream.IsCounted(saveSessionID)) )Then
					objCount = objCount + 1
					objCount = objCount + stream.CountObjects(saveSessionID)
				end if
				inc =  inc + 1
			End While
		end if
		' The counted flag is set only after all children have been tallied.
		isObjectCounted = True
        Return objCount
    End Function


    ''' <summary>
    ''' Calls the base method first, then passes the same firstPageID to every linked object and
    ''' CharProcs stream.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If (_encodingLink IsNot Nothing) Then
            _encodingLink.AssignObjectToFirstPage(firstPageID)
        End If
        If (_fontDescriptorLink IsNot Nothing) Then
            _fontDescriptorLink.AssignObjectToFirstPage(firstPageID)
        End If
		If( not(_encodingStream Is nothing)) Then
			_encodingStream.AssignObjectToFirstPage(firstPageID)
        End If

        If (_resourcesLink IsNot Nothing) Then
            _resourcesLink.AssignObjectToFirstPage(firstPageID)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            _CIDSystemInfo.AssignObjectToFirstPage(firstPageID)
        End If

        If (_toUnicodeLink IsNot Nothing) Then
            _toUnicodeLink.AssignObjectToFirstPage(firstPageID)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            _CIDToGIDMapStream.AssignObjectToFirstPage(firstPageID)
        End If

        If (_descendantFont IsNot Nothing) Then
            _descendantFont.AssignObjectToFirstPage(firstPageID)
        End If

		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content
				
				stream.AssignObjectToFirstPage(firstPageID)
				inc = inc +1
			End While
		End If
    End Sub

    ''' <summary>
    ''' pdfObjectID is passed ByRef through each child in turn, so every call sees the value the
    ''' previous call left. Changing the order here changes which objectIDs the children and this
    ''' font receive. The base call runs after all children.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
		If( not(_encodingLink Is Nothing)) Then
			_encodingLink.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
		If( not(_fontDescriptorLink Is Nothing)) Then
			_fontDescriptorLink.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
		If( not(_encodingStream Is nothing)) Then
				_encodingStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
        If (_resourcesLink IsNot Nothing) Then
            _resourcesLink.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

        End If

        If (_toUnicodeLink IsNot Nothing) Then
            _toUnicodeLink.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            _CIDSystemInfo.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            _CIDToGIDMapStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If (_descendantFont IsNot Nothing) Then
            _descendantFont.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content
				
				stream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				inc = inc +1
			End While
		End If
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

    End Sub

    ''' <summary>
    ''' Same child-first order as Save, but guarded by the document's save session rather than the
    ''' last stream. Afterwards, the written length is reported to doc.UpdateObjectLength.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
        If (IsSaved(doc.SaveSessionID)) Then
            Return
        End If


		If( not (_encodingLink is Nothing ))Then
			_encodingLink.SaveObject(doc, pdfStream)
		End If

		If( not (_fontDescriptorLink is Nothing ))Then
			_fontDescriptorLink.SaveObject(doc, pdfStream)
		End If

		If( not(_encodingStream Is nothing ) )Then
			_encodingStream.SaveObject(doc, pdfStream)

        End If


        If (_resourcesLink IsNot Nothing) Then
            _resourcesLink.SaveObject(doc, pdfStream)
        End If

        If (_toUnicodeLink IsNot Nothing) Then
            _toUnicodeLink.SaveObject(doc, pdfStream)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            _CIDSystemInfo.SaveObject(doc, pdfStream)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            _CIDToGIDMapStream.SaveObject(doc, pdfStream)
        End If

        If (_descendantFont IsNot Nothing) Then
            _descendantFont.SaveObject(doc, pdfStream)
        End If

		If( not(_charProcStreams is nothing))Then
			dim inc as integer = 0
			while (inc < _charProcStreams.count)
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				dim stream As pdf4net_symbol000061 = streamprop.content

				' Each CharProcs content stream is saved before this font, so its objectID is in
				' place when the /CharProcs entry is built below.
				stream.SaveObject(doc, pdfStream)
				inc = inc +1
			End While
		End If
		
		' The base SaveObject runs after all children and before this font's dictionary text is
		' built.
		MyBase.SaveObject(doc, pdfStream)
		Dim builder As New StringBuilder()
       
		
		builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Font" & vbLf & "/Subtype {1}" & vbLf, objectID, _subType)
		If( not (_font = "")) Then
			builder.AppendFormat("/BaseFont {0}" & vbLf, _font)
		End If

        If (_firstChar <> -1) Then
            builder.AppendFormat("/FirstChar {0}" & vbLf, _firstChar)
        End If
		
		If (_lastChar <> -1) Then
            builder.AppendFormat("/LastChar {0}" & vbLf, _lastChar)
        End If
		
        If Not (_widths = "") Then
            builder.AppendFormat("/Widths {0}" & vbLf, _widths)
        End If
		
        If (_fontDescriptorLink IsNot Nothing) Then
            builder.AppendFormat("/FontDescriptor {0} 0 R" & vbLf, _fontDescriptorLink.objectID)
        End If

        If (_resourcesLink IsNot Nothing) Then
            builder.AppendFormat("/Resources {0} 0 R" & vbLf, _resourcesLink.objectID)
        End If
		
		' This is the same encoding choice as in Save: only an exact "/Type0" subtype writes the
		' CMap name and the encoding stream reference.
		If( not (_subType = "/Type0" ) )Then
			If( not (_encoding = "" )) Then
				builder.AppendFormat("/Encoding {0}" & vbLf , _encoding )
			End If
			
			If( Not _encodingLink Is Nothing ) Then
				builder.AppendFormat("/Encoding {0} 0 R" & vbLf , _encodingLink.objectID )
			end if
		Else
			If( not (_cmapFile = "" )) Then
				builder.AppendFormat("/Encoding {0}" & vbLf , _cmapFile )
			End If
			
			If( Not _encodingStream Is Nothing ) Then
				builder.AppendFormat("/Encoding {0} 0 R" & vbLf , _encodingStream.objectID )
			end if
		End If
		
        If (_toUnicodeLink IsNot Nothing) Then
            builder.AppendFormat("/ToUnicode {0} 0 R" & vbLf, _toUnicodeLink.objectID)
        End If

        If (_CIDSystemInfo IsNot Nothing) Then
            builder.AppendFormat("/CIDSystemInfo {0} 0 R" & vbLf, _CIDSystemInfo.objectID)
        End If

        If (_DW <> -1) Then
            builder.AppendFormat("/DW {0}" & vbLf, _DW)
        End If

        If ((_W IsNot Nothing) AndAlso (_W <> "")) Then
            builder.AppendFormat("/W {0}" & vbLf, _W)
        End If

        If ((_W2 IsNot Nothing) AndAlso (_W2 <> "")) Then
            builder.AppendFormat("/W2 {0}" & vbLf, _W2)
        End If

        If ((_DW2 IsNot Nothing) AndAlso (_DW2 <> "")) Then
            builder.AppendFormat("/DW2 {0}" & vbLf, _DW2)
        End If

        If ((_CIDToGIDMap IsNot Nothing) AndAlso (_CIDToGIDMap <> "")) Then
            builder.AppendFormat("/CIDToGIDMap {0}" & vbLf, _CIDToGIDMap)
        End If

        If (_CIDToGIDMapStream IsNot Nothing) Then
            builder.AppendFormat("/CIDToGIDMap {0} 0 R" & vbLf, _CIDToGIDMapStream.objectID)
        End If

        If (_descendantFont IsNot Nothing) Then
            builder.AppendFormat("/DescendantFonts [{0} 0 R]" & vbLf, _descendantFont.objectID)
        End If

        If Not (_fontBBox = "") Then
            builder.AppendFormat("/FontBBox {0}" & vbLf, _fontBBox)
        End If

        If Not (_fontMatrix = "") Then
            builder.AppendFormat("/FontMatrix {0}" & vbLf, _fontMatrix)
        End If
		if not (_charProcStreams is nothing) AndAlso _charProcStreams.count >0 Then
			builder.Append("/CharProcs <<" & vbLf )
			dim inc as integer = 0
			While( inc < _charProcStreams.count )
				dim streamprop as Global.pdf4net_symbol00005.pdf4net_symbol00003 = (_charProcStreams(inc))
				builder.AppendFormat( "{0} {1} 0 R" & vbLf , streamprop.name , streamprop.content.objectID)
				inc =  inc + 1
			End While
			builder.Append(">>" & vbLf )
		End If
		
		builder.Append(">>" & vbLf & "endobj" & vbLf)
		
        ' The positions before and after bracket this font's text. For example, 2048 and 2300 give
        ' a recorded length of 252 for objectID.
        Dim offset As Long = pdfStream.Position
		Me.WriteObjectToStream(pdfStream, builder)
		dim last As long = pdfStream.position
        doc.UpdateObjectLength(objectID, last - offset)

    End Sub


End Class
End Namespace
