' Keeps the seven kinds of resources of an imported PDF resource dictionary (images, fonts,
' ExtGStates, patterns, shadings, color spaces and properties) as lists of entries, and runs every
' save-time pass over them. Each pass walks the non-Nothing lists, unwraps every entry to its
' imported object and forwards the call, so the children are handled as part of the dictionary.
' SaveResources and SaveObject write the referenced objects first and then emit the same
' dictionary text, with one name-to-reference line per entry. FindResource looks up an entry by
' kind and name, and the UpdateImage overloads use it, or a list index, to rewrite an image
' object's color-space settings from a PDFImage. The lists are held by reference, so a caller's
' later edits to an assigned list show up in every following pass.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace pdf4net_symbol00004

	''' <summary>
	''' Holds one resource dictionary and forwards counting, ID assignment, first-page assignment,
	''' processing and saving to the objects it refers to. Every element of every list must be a
	''' pdf4net_symbol00005.pdf4net_symbol00003 entry; the loops below DirectCast without checking,
	''' so any other element raises InvalidCastException in the first pass that reaches it.
	''' </summary>
	Friend Class ImportedResources
		Inherits PDFImportedObject


#Region " Images "

		''' <summary>
		''' Image (XObject) resources.
		''' </summary>
		Private _images As ArrayList = Nothing

		''' <summary>
		''' Gets or sets the image (XObject) resources.
		''' </summary>
		Public Property Images As ArrayList
			Get
				Return Me._images
			End Get
			Set
				' The list reference is stored as given, not copied, so the caller and this
				' dictionary share it. Nothing leaves the /XObject key out of the written
				' dictionary. An empty list still writes an empty /XObject subdictionary.
				Me._images = value
			End Set
		End Property

#End Region


#Region " Fonts "

		''' <summary>
		''' Font resources.
		''' </summary>
		Private _fonts As ArrayList

		''' <summary>
		''' Gets or sets the font resources.
		''' </summary>
		Public Property Fonts As ArrayList
			Get
				Return Me._fonts
			End Get
			Set
				' As with the images, the list is shared rather than copied. Each entry must
				' unwrap to Global.pdf4net_symbol00008.pdf4net_symbol00009, because the counting
				' and saving loops cast to that type.
				Me._fonts = value
			End Set
		End Property

#End Region

		''' <summary>
		''' ProcSet entry of the resource dictionary.
		''' </summary>
		Private _procSet As String = ""

		''' <summary>
		''' Gets or sets the ProcSet entry of the resource dictionary.
		''' </summary>
		Public Property ProcSet As String
			Get
				Return Me._procSet
			End Get
			Set
				' An empty string means no /ProcSet key is written. Any other value is inserted
				' verbatim after the key, so "[/PDF /Text]" produces the line "/ProcSet [/PDF
				' /Text]".
				Me._procSet = value
			End Set
		End Property

		''' <summary>
		''' Contains the list of ExtGState resources.
		''' </summary>
		Private _extGStates As ArrayList

		''' <summary>
		''' Entries must unwrap to pdf4net_symbol000031 for the typed loops. In the written
		''' dictionary this list's /ExtGState key comes last, although the other passes visit it
		''' third.
		''' </summary>
		Public Property ExtGStates As ArrayList
			Get
				Return Me._extGStates
			End Get
			Set
				Me._extGStates = value
			End Set
		End Property

		''' <summary>
		''' Contains the list of pattern resources.
		''' </summary>
		Private _patterns As ArrayList

		''' <summary>
		''' Entries must unwrap to Global.pdf4net_symbol000011.pdf4net_symbol00006, the type the
		''' traversal and save loops cast to.
		''' </summary>
		Public Property Patterns As ArrayList
			Get
				Return Me._patterns
			End Get
			Set
				Me._patterns = value
			End Set
		End Property

		''' <summary>
		''' Contains the list of shading resources.
		''' </summary>
		Private _shadings As ArrayList

		''' <summary>
		''' Entries must unwrap to Global.pdf4net_symbol00009.pdf4net_symbol00010, the type the
		''' traversal and save loops cast to.
		''' </summary>
		Public Property Shadings As ArrayList
			Get
				Return Me._shadings
			End Get
			Set
				Me._shadings = value
			End Set
		End Property

		''' <summary>
		''' Contains the list of color space resources.
		''' </summary>
		Private _colorSpaces As ArrayList

		''' <summary>
		''' Entries must unwrap to Global.pdf4net_symbol000031.pdf4net_symbol00010, the type the
		''' traversal and save loops cast to.
		''' </summary>
		Public Property ColorSpaces As ArrayList
			Get
				Return Me._colorSpaces
			End Get
			Set
				Me._colorSpaces = value
			End Set
		End Property


		''' <summary>
		''' Contains the list of property resources.
		''' </summary>
		Private _properties As ArrayList

		''' <summary>
		''' This is the only list whose entries need nothing more specific than PDFImportedObject.
		''' Its loops never cast past that type.
		''' </summary>
		Public Property Properties As ArrayList
			Get
				Return Me._properties
			End Get
			Set
				Me._properties = value
			End Set
		End Property


		''' <summary>
		''' Visits every resource object in a fixed order (images, fonts, ExtGStates, patterns,
		''' shadings, color spaces, properties) and passes the same counter by reference to each
		''' one. A value changed by one child is therefore what the next child receives. The
		''' dictionary's own base handling runs last.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00001(ByRef counter As Integer)
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					' The entry is unwrapped first and then cast to the image type. An entry
					' holding a different object type throws here rather than being skipped.
					Dim image As pdf4net_symbol00007 = DirectCast(DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol00007)
					image.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					Dim font As Global.pdf4net_symbol00008.pdf4net_symbol00009 = DirectCast(DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol00009)
					font.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					Dim gstate As pdf4net_symbol000031 = DirectCast(DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol000031)
					gstate.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					Dim pattern As Global.pdf4net_symbol000011.pdf4net_symbol00006 = DirectCast(DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000011.pdf4net_symbol00006)
					pattern.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					Dim shading As Global.pdf4net_symbol00009.pdf4net_symbol00010 = DirectCast(DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00009.pdf4net_symbol00010)
					shading.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					Dim cspace As Global.pdf4net_symbol000031.pdf4net_symbol00010 = DirectCast(DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000031.pdf4net_symbol00010)
					cspace.pdf4net_symbol00001(counter)
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					Dim propInfo As PDFImportedObject = DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					propInfo.pdf4net_symbol00001(counter)
				Next
			End If

			' The base call comes after all children, so any change the base makes to the counter
			' lands after the children's changes.
			MyBase.pdf4net_symbol00001(counter)
		End Sub

		''' <summary>
		''' Forwards the stream-and-counter call to every resource object in the same fixed order.
		''' It does not call the base class itself; SaveResources adds that call after this one.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal stream As IO.Stream, ByRef counter As Integer)
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					Dim image As pdf4net_symbol00007 = DirectCast(DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol00007)
					' The document member is attached to the child just for the duration of its
					' call and is set back to Nothing straight after. Each child therefore sees
					' the document only while it is being handled here.
					image.pdf4net_symbol00006(document)
					image.pdf4net_symbol00003(stream, counter)
					' Detaching after the call keeps the child from holding the document once the
					' pass moves on. The same attach, call, detach sequence repeats for every list
					' below.
					image.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					Dim font As Global.pdf4net_symbol00008.pdf4net_symbol00009 = DirectCast(DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol00009)
					font.pdf4net_symbol00006(document)
					font.pdf4net_symbol00003(stream, counter)
					font.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					Dim gstate As pdf4net_symbol000031 = DirectCast(DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol000031)
					gstate.pdf4net_symbol00006(document)
					gstate.pdf4net_symbol00003(stream, counter)
					gstate.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					Dim pattern As Global.pdf4net_symbol000011.pdf4net_symbol00006 = DirectCast(DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000011.pdf4net_symbol00006)
					pattern.pdf4net_symbol00006(document)
					pattern.pdf4net_symbol00003(stream, counter)
					pattern.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					Dim shading As Global.pdf4net_symbol00009.pdf4net_symbol00010 = DirectCast(DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00009.pdf4net_symbol00010)
					shading.pdf4net_symbol00006(document)
					shading.pdf4net_symbol00003(stream, counter)
					shading.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					Dim cspace As Global.pdf4net_symbol000031.pdf4net_symbol00010 = DirectCast(DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000031.pdf4net_symbol00010)
					cspace.pdf4net_symbol00006(document)
					cspace.pdf4net_symbol00003(stream, counter)
					cspace.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					Dim propInfo As PDFImportedObject = DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					propInfo.pdf4net_symbol00006(document)
					propInfo.pdf4net_symbol00003(stream, counter)
					propInfo.pdf4net_symbol00006(CType(Nothing, PDFDocument))
				Next
			End If
		End Sub

		''' <summary>
		''' Writes the children through the override above, then the base part, then this
		''' dictionary's own "obj" text to the stream. The children's output therefore precedes the
		''' dictionary that refers to them.
		''' </summary>
		Friend Sub SaveResources(ByVal stream As IO.Stream, ByRef counter As Integer)
			' No need of saving these contents again if they are already saved.
			If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is stream Then Exit Sub
			' The order matters here: the children go first through this class's override, and the
			' inherited handling runs only afterwards.
			Me.pdf4net_symbol00003(stream, counter)
			MyBase.pdf4net_symbol00003(stream, counter)

			' Saving their content
			Dim resDict As New System.Text.StringBuilder
			' The header uses the object's own ID with generation 0. An objectID of 7 yields "7 0
			' obj", a newline and "<<".
			resDict.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10), objectID)
			If Me._procSet <> "" Then
				resDict.AppendFormat("/ProcSet {0}" & ChrW(10), Me._procSet)
			End If

			' Add XObject resources to the resource dictionary 
			If Me._images IsNot Nothing Then
				' A non-Nothing but empty list still writes "/XObject <<" followed by ">>", an
				' empty subdictionary. Only a Nothing list omits the key.
				resDict.Append("/XObject <<" & ChrW(10))
				For i As Integer = 0 To Me._images.Count - 1
					' Each line pairs the entry's formatted value with the imported object's value
					' and a fixed generation 0. If they format as /Im1 and 12, the line reads
					' "/Im1 12 0 R".
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			'	Add font resoures to the resource directory
			If Me._fonts IsNot Nothing Then
				resDict.Append("/Font <<" & ChrW(10))
				For i As Integer = 0 To Me._fonts.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' Add Pattern resoures to the resource directory
			If Me._patterns IsNot Nothing Then
				resDict.Append("/Pattern <<" & ChrW(10))
				For i As Integer = 0 To Me._patterns.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' Add Shading resoures to the resource directory
			If Me._shadings IsNot Nothing Then
				resDict.Append("/Shading <<" & ChrW(10))
				For i As Integer = 0 To Me._shadings.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' Add ColorSpace resoures to the resource directory
			If Me._colorSpaces IsNot Nothing Then
				resDict.Append("/ColorSpace <<" & ChrW(10))
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' Add Property resoures to the resource directory
			If Me._properties IsNot Nothing Then
				resDict.Append("/Properties <<" & ChrW(10))
				For i As Integer = 0 To Me._properties.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' Add ExtGState resoures to the resource directory
			If Me._extGStates IsNot Nothing Then
				' ExtGState is written last in the dictionary, unlike the traversal order.
				' SaveObject builds identical text, so a key change here has to be repeated there.
				resDict.Append("/ExtGState <<" & ChrW(10))
				For i As Integer = 0 To Me._extGStates.Count - 1
					resDict.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				resDict.Append(">>" & ChrW(10))
			End If

			' End of dictionary
			resDict.Append(">>" & ChrW(10) & "endobj" & ChrW(10))

			' The whole dictionary is assembled in memory and written in one call, after all
			' children have already been written above.
			writeStringToStream(stream, resDict.ToString())
		End Sub


		''' <summary>
		''' Forwards the stream-only pass to every resource object. Each one is handled just as a
		''' PDFImportedObject, so no type-specific cast can fail here. The base class is left to
		''' ProcessResources.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00004(ByVal stream As IO.Stream)
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					Dim image As PDFImportedObject = DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					image.pdf4net_symbol00004(stream)
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					Dim font As PDFImportedObject = DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					font.pdf4net_symbol00004(stream)
				Next
			End If


			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					Dim gstate As PDFImportedObject = DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					gstate.pdf4net_symbol00004(stream)
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					Dim pattern As PDFImportedObject = DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					pattern.pdf4net_symbol00004(stream)
				Next
			End If

			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					Dim shading As PDFImportedObject = DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					shading.pdf4net_symbol00004(stream)
				Next
			End If

			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					Dim cspace As PDFImportedObject = DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					cspace.pdf4net_symbol00004(stream)
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					Dim propInfo As PDFImportedObject = DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					propInfo.pdf4net_symbol00004(stream)
				Next

			End If
		End Sub

		''' <summary>
		''' Runs the children's pass first and then the inherited one, mirroring the ordering of
		''' SaveResources.
		''' </summary>
		Friend Sub ProcessResources(ByVal stream As IO.Stream)
			Me.pdf4net_symbol00004(stream)
			MyBase.pdf4net_symbol00004(stream)
		End Sub


		''' <summary>
		''' Returns how many objects below this dictionary still need counting in this session. It
		''' adds 1 for each entry whose object reports False from dua(sessionID), plus that object's
		''' own nested count. Objects reporting True add nothing, and neither do their children.
		''' Example: an image reporting True, plus a font reporting False with a nested count of 2,
		''' gives 0 + 1 + 2 = 3. The dictionary itself is not included.
		''' </summary>
		Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As Guid) As Integer
			Dim count As Integer = 0
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					' The same sessionID is passed down, so an object reached through several
					' lists or dictionaries is only counted while dua still reports False for it.
					If DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						' The recursion reaches nested resources, such as objects that a pattern
						' or font refers to, through their own override of this method.
						count += DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If


			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					If DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					If DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					If DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If

			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					If DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If


			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					If DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					If DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().dua(sessionID) = False Then
						count += 1
						count += DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().pdf4net_symbol00005(sessionID)
					End If
				Next
			End If

			' The flag is set whatever the total, including 0 for a dictionary whose lists are all
			' Nothing or empty.
			Me.isObjectCounted = True
			Return count
		End Function

		''' <summary>
		''' Searches only the list that matches resourceType, because every block checks both the
		''' list and the type. It compares each entry's value with resourceName and returns the
		''' first match. With duplicate names the earlier entry wins.
		''' </summary>
		Friend Function FindResource(ByVal resourceType As Global.pdf4net_symbol00006.pdf4net_symbol000061, ByVal resourceName As String) As pdf4net_symbol00005.pdf4net_symbol00003
			' A Nothing list and a non-matching type both skip straight to the next block. At most
			' one block can search, so the result comes from a single list.
			If Me._images IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.Image Then
				For i As Integer = 0 To Me._images.Count - 1
					' The name must match exactly as stored. UpdateImage adds the leading "/"
					' before calling, so an image stored as "/Im1" is found by the ID "Im1".
					If DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If


			If Me._fonts IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.Font Then
				For i As Integer = 0 To Me._fonts.Count - 1
					If DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If

			If Me._extGStates IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.ExtGState Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					If DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If

			If Me._patterns IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.Pattern Then
				For i As Integer = 0 To Me._patterns.Count - 1
					If DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If

			If Me._shadings IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.Shading Then
				For i As Integer = 0 To Me._shadings.Count - 1
					If DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If

			If Me._colorSpaces IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.ColorSpace Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					If DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next

			End If

			If Me._properties IsNot Nothing AndAlso resourceType = Global.pdf4net_symbol00006.pdf4net_symbol000061.Property Then
				For i As Integer = 0 To Me._properties.Count - 1
					If DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001() = resourceName Then
						Return DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003)
					End If
				Next
			End If

			' Reached when the kind's list is Nothing, empty or has no matching name. UpdateImage
			' turns this Nothing into an exception.
			Return Nothing
		End Function

		''' <summary>
		''' Assigns object to the first page.
		''' </summary>
		''' <param name="firstPageID">First page objectID</param>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			' Unlike ID assignment, the base call runs first here, and only then are the resource
			' objects visited.
			MyBase.AssignObjectToFirstPage(firstPageID)

			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If
			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If
			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectToFirstPage(firstPageID)
				Next
			End If

		End Sub

		''' <summary>
		''' Passes one pdfObjectID by reference through every resource object in the fixed list
		''' order. Whatever value one object leaves is what the next starts from, so changing the
		''' list order changes which IDs the objects receive.
		''' </summary>
		Friend Sub AssignResourceObjectIDs(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					' saveSessionID and assignMode are forwarded unchanged. Per the base
					' documentation, the session ID lets an object shared between dictionaries
					' detect that it has already been given an ID.
					DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001().AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				Next
			End If
		End Sub

		''' <summary>
		'''   In subclass, assigns object ID to this object and its sub objects.
		''' </summary>
		''' <param name = "saveSessionID">
		'''   ID of the current save session. It is used to check whether the object has been already assigned ID before executing this method.
		''' </param>
		''' <param name = "pdfObjectID">Current offset in the PDF file, which is a next object's ID.</param>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			' The children run before MyBase.AssignObjectID. The dictionary therefore receives its
			' ID from the pdfObjectID value that remains after all its resources have taken
			' theirs.
			Me.AssignResourceObjectIDs(saveSessionID, pdfObjectID, assignMode)
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		''' <summary>
		''' Calls SaveObject on every resource object in the fixed list order, handing each the same
		''' document and stream. Each child decides for itself whether it was already saved.
		''' </summary>
		Friend Sub SaveResourceObjects(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
			If Me._images IsNot Nothing Then
				For i As Integer = 0 To Me._images.Count - 1
					Dim image As pdf4net_symbol00007 = DirectCast(DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol00007)
					' The entry has to hold the image type for this cast to succeed. SaveObject is
					' then dispatched on that object.
					image.SaveObject(doc, pdfStream)
				Next
			End If

			If Me._fonts IsNot Nothing Then
				For i As Integer = 0 To Me._fonts.Count - 1
					Dim font As Global.pdf4net_symbol00008.pdf4net_symbol00009 = DirectCast(DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol00009)
					font.SaveObject(doc, pdfStream)

				Next
			End If

			If Me._extGStates IsNot Nothing Then
				For i As Integer = 0 To Me._extGStates.Count - 1
					Dim gstate As pdf4net_symbol000031 = DirectCast(DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), pdf4net_symbol000031)
					gstate.SaveObject(doc, pdfStream)
				Next
			End If

			If Me._patterns IsNot Nothing Then
				For i As Integer = 0 To Me._patterns.Count - 1
					Dim pattern As Global.pdf4net_symbol000011.pdf4net_symbol00006 = DirectCast(DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000011.pdf4net_symbol00006)
					pattern.SaveObject(doc, pdfStream)
				Next
			End If

			If Me._shadings IsNot Nothing Then
				For i As Integer = 0 To Me._shadings.Count - 1
					Dim shading As Global.pdf4net_symbol00009.pdf4net_symbol00010 = DirectCast(DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00009.pdf4net_symbol00010)
					shading.SaveObject(doc, pdfStream)
				Next
			End If

			If Me._colorSpaces IsNot Nothing Then
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					Dim cspace As Global.pdf4net_symbol000031.pdf4net_symbol00010 = DirectCast(DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol000031.pdf4net_symbol00010)
					cspace.SaveObject(doc, pdfStream)
				Next
			End If

			If Me._properties IsNot Nothing Then
				For i As Integer = 0 To Me._properties.Count - 1
					Dim propInfo As PDFImportedObject = DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001()
					propInfo.SaveObject(doc, pdfStream)
				Next
			End If
		End Sub

		''' <summary>
		'''  Saves object to the specified stream.
		'''   </summary>
		''' <param name = "pdfStream">Document stream, to which object is saved.</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
			' No need of saving these contents again if they are already saved.
			If Me.IsSaved(doc.pdf4net_symbol00001()) = True Then Exit Sub

			' Saving their content
			Me.SaveResourceObjects(doc, pdfStream)

			' The base save runs after all resources are written and before this dictionary's own
			' text is built.
			MyBase.SaveObject(doc, pdfStream)
			Dim res As New System.Text.StringBuilder
			' This text is built exactly as in SaveResources, in the same key order. The two
			' copies must be changed together or the two save paths will write different
			' dictionaries.
			res.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10), objectID)
			If Me._procSet <> "" Then
				res.AppendFormat("/ProcSet {0}" & ChrW(10), Me._procSet)
			End If

			' Add XObject resources to the resource dictionary 
			If Me._images IsNot Nothing Then
				res.Append("/XObject <<" & ChrW(10))
				For i As Integer = 0 To Me._images.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._images(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If

			'	Add font resoures to the resource directory
			If Me._fonts IsNot Nothing Then
				res.Append("/Font <<" & ChrW(10))
				For i As Integer = 0 To Me._fonts.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._fonts(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If

			' Add Pattern resoures to the resource directory
			If Me._patterns IsNot Nothing Then
				res.Append("/Pattern <<" & ChrW(10))
				For i As Integer = 0 To Me._patterns.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._patterns(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If


			' Add Shading resoures to the resource directory
			If Me._shadings IsNot Nothing Then
				res.Append("/Shading <<" & ChrW(10))
				For i As Integer = 0 To Me._shadings.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._shadings(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If

			' Add ColorSpace resoures to the resource directory
			If Me._colorSpaces IsNot Nothing Then
				res.Append("/ColorSpace <<" & ChrW(10))
				For i As Integer = 0 To Me._colorSpaces.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._colorSpaces(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If

			' Add Property resoures to the resource directory
			If Me._properties IsNot Nothing Then
				res.Append("/Properties <<" & ChrW(10))
				For i As Integer = 0 To Me._properties.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._properties(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If


			' Add ExtGState resoures to the resource directory
			If Me._extGStates IsNot Nothing Then
				res.Append("/ExtGState <<" & ChrW(10))
				For i As Integer = 0 To Me._extGStates.Count - 1
					res.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(DirectCast(Me._extGStates(i), pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFBaseObject).pdf4net_symbol00001())
				Next
				res.Append(">>" & ChrW(10))
			End If


			' End of dictionary
			res.Append(">>" & ChrW(10) & "endobj" & ChrW(10))

			' Save to the stream
			Dim offset As Long = pdfStream.Position
			' The stream position is read before and after the write. Their difference is the
			' number of bytes this object took.
			WriteObjectToStream(pdfStream, res)
			' Example: a position of 1000 before and 1120 after passes 120 to the document,
			' together with this object's ID.
			Dim newOffset As Long = pdfStream.Position
			' Update document object offset table
			doc.pdf4net_symbol00001(objectID, newOffset - offset)
		End Sub

		''' <summary>
		''' Updates an image resource of this resource dictionary from the specified image.
		''' </summary>
		''' <param name="imageID">Resource ID of the image object.</param>
		''' <param name="image">Image whose parameters are used.</param>
		''' <param name="cs">Target color space.</param>
		Friend Sub UpdateImage(ByVal imageID As String, ByVal image As PDFImage, ByVal cs As ColorSpace)

			' A leading "/" is added, so callers pass the bare name: "Im1" is searched as "/Im1"
			' in the image list only.
			Dim imageObject As pdf4net_symbol00005.pdf4net_symbol00003 = Me.FindResource(Global.pdf4net_symbol00006.pdf4net_symbol000061.Image, "/" & imageID)
			' A missing name raises ArgumentOutOfRangeException and leaves nothing changed, so the
			' private overload never receives a Nothing entry from this path.
			If imageObject Is Nothing Then Throw New ArgumentOutOfRangeException("imageID", imageID, "Image can not be found in resources dictionary.")
			Me.UpdateImage(TryCast(imageObject.pdf4net_symbol00001(), pdf4net_symbol00007), image, cs)
		End Sub

		''' <summary>
		''' Updates an image resource of this resource dictionary from the specified image.
		''' </summary>
		''' <param name="imageIndex">Index of the image in the collection.</param>
		''' <param name="image">Image whose parameters are used.</param>
		''' <param name="cs">Target color space.</param>
		Friend Sub UpdateImage(ByVal imageIndex As Integer, ByVal image As PDFImage, ByVal cs As ColorSpace)
			Dim imageObject As pdf4net_symbol00005.pdf4net_symbol00003 = Nothing
			' Valid indexes run from 0 to Count - 1. With 3 images, 0, 1 and 2 are accepted, while
			' 3 or -1 throw below, as does any index when the list is Nothing.
			If Me._images IsNot Nothing AndAlso imageIndex >= 0 AndAlso imageIndex < Me._images.Count Then
				imageObject = TryCast(Me._images(imageIndex), pdf4net_symbol00005.pdf4net_symbol00003)
			End If
			' An index in range whose element is not a pdf4net_symbol00005.pdf4net_symbol00003
			' also ends here, because TryCast leaves imageObject as Nothing.
			If imageObject Is Nothing Then Throw New ArgumentOutOfRangeException("imageIndex", imageIndex, "Image index is out of range.")

			Me.UpdateImage(TryCast(imageObject.pdf4net_symbol00001(), pdf4net_symbol00007), image, cs)

		End Sub

		''' <summary>
		''' Rewrites the color-space fields of an existing image object in place, using values
		''' derived from the PDFImage for the requested ColorSpace. Both public overloads end here
		''' after locating the object.
		''' </summary>
		Private Sub UpdateImage(ByVal imageXObject As pdf4net_symbol00007, ByVal image As PDFImage, ByVal cs As ColorSpace)

			' The image's parameters are read first, and cspaceInfo is derived from them for the
			' target color space. Every value set below comes from cspaceInfo.
			Dim imageParams As Global.pdf4net_symbol00008.pdf4net_symbol00007 = image.dzh()

			Dim cspaceInfo As Global.pdf4net_symbol00002.pdf4net_symbol000031 = imageParams.pdf4net_symbol00001(cs)

			imageXObject.pdf4net_symbol00002(cspaceInfo.pdf4net_symbol00001())

			imageXObject.pdf4net_symbol00006(cspaceInfo.pdf4net_symbol00002())
			imageXObject.pdf4net_symbol00009(cspaceInfo.pdf4net_symbol00001())
			imageXObject.bof(cspaceInfo.pdf4net_symbol00003())

			' The value is formatted with InvariantCulture and lower-cased, so the stored text
			' does not depend on the current thread's culture.
			imageXObject.pdf4net_symbol00008(cspaceInfo.pdf4net_symbol00001().ToString(System.Globalization.CultureInfo.InvariantCulture).ToLower())

			' A fresh Global.pdf4net_symbol000031.pdf4net_symbol00010 object replaces whatever was
			' held before, and the next line fills it from cspaceInfo.pdf4net_symbol00004().
			imageXObject.pdf4net_symbol00002(New Global.pdf4net_symbol000031.pdf4net_symbol00010())
			imageXObject.pdf4net_symbol00002().pdf4net_symbol00001(cspaceInfo.pdf4net_symbol00004())

			imageXObject.bof(cspaceInfo.pdf4net_symbol00002())

			' The parameter list is rebuilt only when cspaceInfo.pdf4net_symbol00005() is
			' non-empty. Otherwise the image keeps its existing list.
			If cspaceInfo.pdf4net_symbol00005().Length > 0 Then
				' The flag comes from the character 9 positions after the start of "BlackIs1": 8
				' for the key itself and 1 for the separator. In "/BlackIs1 true" that character
				' is 't', giving True; in "/BlackIs1 false" it is 'f', giving False.
				Dim blackIsOne As Boolean = cspaceInfo.pdf4net_symbol00005().Chars(cspaceInfo.pdf4net_symbol00005().IndexOf("BlackIs1") + 9) = "t"c
				' A new ArrayList is created each time, so parameters from an earlier update are
				' not carried over. It ends up with a single parameter object.
				imageXObject.pdf4net_symbol00002(New ArrayList())
				Dim csparameters As New Global.pdf4net_symbol000041.pdf4net_symbol000011()
				csparameters.pdf4net_symbol00008(cspaceInfo.pdf4net_symbol00001())
				csparameters.bmz(cspaceInfo.pdf4net_symbol00002())
				' The parameter object gets -1 here, alongside values copied from cspaceInfo and
				' the "true" or "false" text taken from the flag above.
				csparameters.pdf4net_symbol00010(-1)
				csparameters.pdf4net_symbol00008(If(blackIsOne, "true", "false"))
				imageXObject.pdf4net_symbol00002().Add(csparameters)
			End If

			' This repeats the first call with the same cspaceInfo value, after all the other
			' setters above have run.
			imageXObject.pdf4net_symbol00002(cspaceInfo.pdf4net_symbol00001())
		End Sub

	End Class

End Namespace
