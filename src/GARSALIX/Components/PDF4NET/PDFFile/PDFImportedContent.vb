' Pulls an imported page's content and resources into a form that can be placed and written again.
' The content is held as a list of content streams. The placement box is held as a position and
' size plus a clip rectangle, which FixClipBox derives from the crop box, media box and rotation.
' The resources are written through the two overridden output methods. A single layer can be cut
' out of the first content stream by scanning for its marked-content group, which gives a new
' PDFImportedContent that shares the same resources. FixColorSpace registers separation color
' spaces in ResourceManager so callers can look them up by resource name.
#Region "Imports"

Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFTypes
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.Resources
Imports GARSALIX.Components.PDF4NET.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Shadings
Imports GARSALIX.Components.PDF4NET.Graphics.Patterns
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports System.Text
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser

#End Region


Namespace GARSALIX.Components.PDF4NET.PDFFile
	<System.Runtime.InteropServices.ComVisible(True)> Public Class PDFImportedContent
		Inherits PDFImportedObject
		''' <summary>
		''' Each entry is cast to PDFStreamEx by the readers below. ExtractLayer gives the new
		''' instance a list holding exactly one stream.
		''' </summary>
		Private _ContentStreams As ArrayList
		Private _ImportedPageResources As PDFPageResources
		Private _MediaBox As PDFRect
		Private _CropBox As PDFRect
		Private _Rotate As Integer
		Private _X As Single
		Private _Y As Single
		''' <summary>
		''' Defaults of 612 by 792 stay in effect until FixClipBox or the Friend setters replace
		''' them. The clip size starts equal to them.
		''' </summary>
		Private _Width As Single = 612
		Private _Height As Single = 792
		''' <summary>
		''' The clip values are offsets and sizes relative to the crop box, as FixClipBox computes
		''' them. The X, Y, Width and Height setters also overwrite them.
		''' </summary>
		Private _ClipTop As Single
		Private _ClipLeft As Single
		Private _ClipWidth As Single = 612
		Private _ClipHeight As Single = 792
		Private _ResourceManager As Resources.PDFResourceManager = New Resources.PDFResourceManager()
		Private _SeparationInfo As PDFSeparationInfo

		Friend Sub New()
			MyBase.New()
		End Sub

		Friend Property ContentStreams() As ArrayList
			Get
				Return _ContentStreams
			End Get
			Set(ByVal Value As ArrayList)
				_ContentStreams = Value
			End Set
		End Property

		Friend Property Resources() As PDFPageResources
			Get
				Return _ImportedPageResources
			End Get
			Set(ByVal Value As PDFPageResources)
				_ImportedPageResources = Value
			End Set
		End Property

		Friend Property MediaBox() As PDFRect
			Get
				Return _MediaBox
			End Get
			Set(ByVal Value As PDFRect)
				_MediaBox = Value
			End Set
		End Property

		Friend Property CropBox() As PDFRect
			Get
				Return _CropBox
			End Get
			Set(ByVal Value As PDFRect)
				_CropBox = Value
			End Set
		End Property

		Public Property Rotate() As Integer
			Get
				Return _Rotate
			End Get
			Friend Set(ByVal Value As Integer)
				_Rotate = Value
			End Set
		End Property

		''' <summary>
		''' Setting X also resets ClipLeft, so any explicit clip value must be assigned after the
		''' position or it is lost.
		''' </summary>
		Public Property X() As Single
			Get
				Return _X
			End Get
			Friend Set(ByVal value As Single)
				_X = value
				_ClipLeft = value
			End Set
		End Property

		Public Property Y() As Single
			Get
				Return _Y
			End Get
			Friend Set(ByVal value As Single)
				_Y = value
				_ClipTop = value
			End Set
		End Property

		Public Property Width() As Single
			Get
				Return _Width
			End Get
			Friend Set(ByVal value As Single)
				_Width = value
				_ClipWidth = value
			End Set
		End Property

		Public Property Height() As Single
			Get
				Return _Height
			End Get
			Friend Set(ByVal value As Single)
				_Height = value
				_ClipHeight = value
			End Set
		End Property

		Public Property ClipTop() As Single
			Get
				Return _ClipTop
			End Get
			Set(ByVal Value As Single)
				_ClipTop = Value
			End Set
		End Property

		Public Property ClipLeft() As Single
			Get
				Return _ClipLeft
			End Get
			Set(ByVal Value As Single)
				_ClipLeft = Value
			End Set
		End Property

		Public Property ClipWidth() As Single
			Get
				Return _ClipWidth
			End Get
			Set(ByVal Value As Single)
				_ClipWidth = Value
			End Set
		End Property

		Public Property ClipHeight() As Single
			Get
				Return _ClipHeight
			End Get
			Set(ByVal Value As Single)
				_ClipHeight = Value
			End Set
		End Property

		''' <summary>
		''' FixColorSpace fills this manager with separation color spaces found in the imported
		''' resources.
		''' </summary>
		Public ReadOnly Property ResourceManager() As Resources.PDFResourceManager
			Get
				Return _ResourceManager
			End Get
		End Property

		Public Property SeparationInfo() As PDFSeparationInfo
			Get
				Return _SeparationInfo
			End Get
			Friend Set(ByVal Value As PDFSeparationInfo)
				_SeparationInfo = Value
			End Set
		End Property

		Public ReadOnly Property ContentStream() As Byte()
			Get
				Return GetUnFilteredContentStream()
			End Get
		End Property

		''' <summary>
		''' Concatenates every stream in ContentStreams in list order. Filtered streams go through
		''' DecodeData and unfiltered ones are copied as stored. ContentStreams must be set first,
		''' because a Nothing list fails on Count.
		''' </summary>
		Private Function GetUnFilteredContentStream() As Byte()
			Dim contentStreamArr As Byte()
			Dim outStream As System.IO.MemoryStream
			contentStreamArr = Nothing
			outStream = New System.IO.MemoryStream()
			For i As Integer = 0 To _ContentStreams.Count - 1
				Dim stream As PDFStreamEx
				Dim bytes As Byte()
				stream = CType(_ContentStreams(i), PDFStreamEx)
				' An empty Filter string marks raw bytes, which are copied unchanged.
				If stream.Filter.Length = 0 Then
					bytes = stream.Contents
				Else
					bytes = PDFObjectsFunctions.DecodeData(stream.Contents, stream.Filter)
				End If
				outStream.Write(bytes, 0, bytes.Length)
			Next
			contentStreamArr = outStream.ToArray
			outStream.Close()
			outStream = Nothing
			Return contentStreamArr
		End Function

		''' <summary>
		''' The resources get the document only for the duration of the write and are detached
		''' afterwards.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As System.IO.Stream, ByRef offset As Integer)
			If _ImportedPageResources Is Nothing = False Then
				_ImportedPageResources.SetDocument(document)
				_ImportedPageResources.PreparePDF(outStream, offset)
				_ImportedPageResources.SetDocument(Nothing)
			End If
		End Sub

		''' <summary>
		''' Writes only the resources. When no resources were imported, nothing is written.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00004(ByVal outStream As System.IO.Stream)
			If _ImportedPageResources Is Nothing = False Then
				_ImportedPageResources.WritePDF(outStream)
			End If
		End Sub

		''' <summary>
		''' Sizes the content from the crop box and places the media box inside it as the clip. For
		''' Rotate 0, a crop box of 0 0 612 792 and a media box of -10 -10 622 802 give Width 612,
		''' Height 792, ClipWidth 632, ClipHeight 812, ClipLeft -10 and ClipTop 792-802 = -10.
		''' </summary>
		Friend Sub FixClipBox()
			Dim llxc, llyc, urxc, uryc As Single
			Dim llxm, llym, urxm, uryc2 As Single

			' Each box is normalized so the lower corner holds the smaller coordinates. A box
			' stored as 612 792 0 0 gives the same result as 0 0 612 792.
			llxc = If(_CropBox.LLX < _CropBox.URX, _CropBox.LLX, _CropBox.URX)
			llyc = If(_CropBox.LLY < _CropBox.URY, _CropBox.LLY, _CropBox.URY)
			urxc = If(_CropBox.LLX < _CropBox.URX, _CropBox.URX, _CropBox.LLX)
			uryc = If(_CropBox.LLY < _CropBox.URY, _CropBox.URY, _CropBox.LLY)

			llxm = If(_MediaBox.LLX < _MediaBox.URX, _MediaBox.LLX, _MediaBox.URX)
			llym = If(_MediaBox.LLY < _MediaBox.URY, _MediaBox.LLY, _MediaBox.URY)
			urxm = If(_MediaBox.LLX < _MediaBox.URX, _MediaBox.URX, _MediaBox.LLX)
			uryc2 = If(_MediaBox.LLY < _MediaBox.URY, _MediaBox.URY, _MediaBox.LLY)

			' Rotate values not listed here, such as 45, leave every size and clip value
			' unchanged.
			Select Case _Rotate
				Case 0
					_Width = urxc - llxc
					_Height = uryc - llyc
					_ClipWidth = urxm - llxm
					_ClipHeight = uryc2 - llym
					_ClipLeft = llxm - llxc
					_ClipTop = uryc - uryc2
				' For quarter turns, width and height come from the vertical and horizontal
				' extents respectively, so they are swapped.
				Case 90, -270
					_Width = uryc - llyc
					_Height = urxc - llxc
					_ClipWidth = uryc2 - llym
					_ClipHeight = urxm - llxm
					_ClipLeft = llym - llyc
					_ClipTop = llxm - llxc
				Case 180, -180
					_Width = urxc - llxc
					_Height = uryc - llyc
					_ClipWidth = urxm - llxm
					_ClipHeight = uryc2 - llym
					_ClipLeft = urxc - urxm
					_ClipTop = llym - llyc
				Case 270, -90
					_Width = uryc - llyc
					_Height = urxc - llxc
					_ClipWidth = uryc2 - llym
					_ClipHeight = urxm - llxm
					_ClipLeft = uryc - uryc2
					_ClipTop = urxc - urxm
			End Select
		End Sub

		''' <summary>
		''' For each color space reference that resolves to an imported "/Separation" space with a
		''' second element, a PDFImportedSeparationColorSpace is registered under the reference's
		''' name. Other references are skipped.
		''' </summary>
		Friend Sub FixColorSpace()
			If _ImportedPageResources Is Nothing Then
				Return
			End If
			If _ImportedPageResources.ColorSpacesReferences IsNot Nothing AndAlso _ImportedPageResources.ColorSpacesReferences.Count > 0 Then
				For i As Integer = 0 To _ImportedPageResources.ColorSpacesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim imported As PDFImportedColorSpace
					Dim obj As Byte()
					Dim separationColorSpace As PDFImportedSeparationColorSpace
					nameObject = CType(_ImportedPageResources.ColorSpacesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					imported = TryCast(nameObject.ReferedObject, PDFImportedColorSpace)
					obj = If(imported Is Nothing, Nothing, imported.GetElement(1))
					If imported IsNot Nothing AndAlso imported.Family = "/Separation" AndAlso obj IsNot Nothing Then
						' The element bytes are read as ASCII, trimmed, and their first character
						' dropped. For example " /Spot1 " becomes "Spot1". An empty or
						' whitespace-only element would fail in Substring.
						separationColorSpace = New PDFImportedSeparationColorSpace(System.Text.Encoding.ASCII.GetString(obj).Trim().Substring(1), nameObject.ReferenceName, Nothing)
						separationColorSpace.ImportedObject = imported
						Me._ResourceManager.ColorSpaces.AddColorSpace(separationColorSpace)
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Builds one "name number 0 R" line per resource of the requested category, in reference
		''' order. For example, "/F1" with object number 12 gives "/F1 12 0 R" plus a line feed.
		''' Each test compares type exactly, so only one block contributes, and an unknown type
		''' returns an empty string. The generation written is 0 in every line.
		''' </summary>
		Friend Function GetStringList(ByVal type As String) As String
			Dim stringBuilder As StringBuilder
			stringBuilder = New StringBuilder()
			If type = "/Font" AndAlso _ImportedPageResources.FontsReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.FontsReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim obj As PDFImportedObject
					nameObject = CType(_ImportedPageResources.FontsReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					obj = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, obj.ObjectNumber)
				Next
			End If

			If type = "/XObject" AndAlso _ImportedPageResources.XObjectsReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.XObjectsReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim stream As PDFImportedObject
					nameObject = CType(_ImportedPageResources.XObjectsReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					stream = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, stream.ObjectNumber)
				Next
			End If

			If type = "/ExtGState" AndAlso _ImportedPageResources.GraphicsStatesReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.GraphicsStatesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim extGState As PDFImportedObject
					nameObject = CType(_ImportedPageResources.GraphicsStatesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					extGState = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, extGState.ObjectNumber)
				Next
			End If

			If type = "/ColorSpace" AndAlso _ImportedPageResources.ColorSpacesReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.ColorSpacesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim obj As PDFImportedObject
					nameObject = CType(_ImportedPageResources.ColorSpacesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					obj = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, obj.ObjectNumber)
				Next
			End If

			If type = "/Pattern" AndAlso _ImportedPageResources.PatternsReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.PatternsReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim stream As PDFImportedObject
					nameObject = CType(_ImportedPageResources.PatternsReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					stream = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, stream.ObjectNumber)
				Next
			End If

			If type = "/Shading" AndAlso _ImportedPageResources.ShadingsReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.ShadingsReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim obj As PDFImportedObject
					nameObject = CType(_ImportedPageResources.ShadingsReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					obj = nameObject.ReferedObject
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, obj.ObjectNumber)
				Next
			End If

			If type = "/Properties" AndAlso _ImportedPageResources.PropertiesReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.PropertiesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim obj As PDFImportedObject
					nameObject = CType(_ImportedPageResources.PropertiesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					obj = CType(nameObject.ReferedObject, PDFImportedObject)
					stringBuilder.AppendFormat("{0} {1} 0 R" & vbLf, nameObject.ReferenceName, obj.ObjectNumber)
				Next
			End If
			Return stringBuilder.ToString()
		End Function


		' <summary>
		' Gets the names of all layers (OCGs) referenced by this content.
		' </summary>
		' <returns>
		' Returns the names of all layers in this content, or null if no layers are present.
		' </returns>
		Public Function GetLayerNames() As String()

			' Only references whose target is a PDFImportedLayer contribute, in reference order.
			' An empty result is returned as Nothing rather than an empty array.
			Dim resultList As ArrayList
			resultList = New ArrayList()

			If _ImportedPageResources.PropertiesReferences IsNot Nothing Then
				For i As Integer = 0 To _ImportedPageResources.PropertiesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim layer As PDFImportedLayer
					nameObject = CType(_ImportedPageResources.PropertiesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					layer = TryCast(nameObject.ReferedObject, PDFImportedLayer)
					If layer IsNot Nothing Then
						resultList.Add(layer.Name)
					End If
				Next
			End If

			If resultList.Count = 0 Then
				Return Nothing
			End If
			Return CType(resultList.ToArray(GetType(String)), String())
		End Function

		' <summary>
		' Extracts layer by id of its OCG.
		' </summary>
		' <param name="layerName">Name of OCG that extracts. Obtained by calling GetLayerNames.</param>
		' <returns>Returns PDFImportedContent for specified layer. Returns null if there is no layer with specified name.</returns>
		Public Function ExtractLayer(ByVal layerName As String) As PDFImportedContent
			' Looks up the layer by name to find its resource key. It then builds a new content
			' object with the same geometry and resources, whose single stream holds only that
			' layer's group.
			Dim layerRef As PDFImportedContent = Nothing

			If _ImportedPageResources.PropertiesReferences IsNot Nothing Then
				Dim key As String = ""

				' The first reference whose layer name matches wins, and later duplicates are
				' ignored.
				For i As Integer = 0 To _ImportedPageResources.PropertiesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim layer As PDFImportedLayer
					nameObject = CType(_ImportedPageResources.PropertiesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					layer = TryCast(nameObject.ReferedObject, PDFImportedLayer)

					If layer IsNot Nothing AndAlso layer.Name = layerName Then
						key = nameObject.ReferenceName
						Exit For
					End If
				Next

				' An empty key means no layer matched, so Nothing is returned.
				If key.Length > 0 Then
					layerRef = New PDFImportedContent()
					layerRef.Rotate = Rotate
					' X, Y, Width and Height are assigned before the clip values, because their
					' setters overwrite the clip. The explicit clip copies that follow then win.
					layerRef.X = _X
					layerRef.Y = _Y
					layerRef.Width = _Width
					layerRef.Height = _Height
					layerRef.ClipLeft = _ClipLeft
					layerRef.ClipTop = _ClipTop
					layerRef.ClipWidth = _ClipWidth
					layerRef.ClipHeight = _ClipHeight
					layerRef.Resources = _ImportedPageResources
					layerRef.ContentStreams = ExtractDrawingInstruction(System.Text.ASCIIEncoding.ASCII.GetBytes(key), _ContentStreams)
				End If
			End If
			Return layerRef
		End Function


		''' <summary>
		''' Copies bytes up to the first marked-content group tagged with the group key, plus that
		''' group's body, and then stops copying. A background fill is inserted where the group
		''' starts. When no group matches, the result holds one space byte.
		''' </summary>
		Private Overloads Function ExtractDrawingInstruction(ByVal group As Byte(), ByVal contents As ArrayList) As ArrayList
			Dim stream As PDFStreamEx
			Dim buff As Byte()
			' Only the first entry of contents is decoded. The DecodeData call is made even when
			' Filter is empty.
			stream = CType(contents(0), PDFStreamEx)
			buff = PDFObjectsFunctions.DecodeData(stream.Contents, stream.Filter)
			Dim i As Integer
			Dim groupSeen As Integer
			Dim firstPass As Boolean
			' q starts at 1, and bytes outside a group are copied only while it is positive. It
			' drops to 0 when the matched group's nesting count returns to zero, so everything
			' after the group is dropped.
			Dim q As Integer
			Dim memStream As System.IO.MemoryStream

			i = 0
			groupSeen = 0
			memStream = New System.IO.MemoryStream()
			firstPass = True
			q = 1
			While i < buff.Length
				Dim emc As Boolean
				Dim lenToIterate As Integer
				Dim ret As Boolean
				Dim l As Integer
				Dim ocMarker As Byte()
				Dim bytes As Byte()

				' Recognizes the marker that is written back as "/OC " when it does not lead into
				' the wanted group. Whitespace after it is skipped so the key can be compared.
				If i + 2 < buff.Length AndAlso buff(i) = 47 AndAlso buff(i + 1) = 79 AndAlso buff(i + 2) = 67 Then
					i += 3
					While i < buff.Length AndAlso PDFParser.IsWhitespace(buff(i))
						i += 1
					End While
					emc = False
					' While a group is already open, a nested marker's name is skipped without
					' comparison. A following BDC only deepens the nesting.
					If groupSeen > 0 Then
						While i < buff.Length AndAlso Not PDFParser.IsWhitespace(buff(i))
							i += 1
						End While
						emc = True
					ElseIf i < buff.Length AndAlso buff(i) = group(0) Then
						' The comparison is capped at the bytes remaining, so a key near the end
						' of the buffer is compared only in part.
						lenToIterate = (If(buff.Length - i < group.Length, buff.Length - i, group.Length))
						emc = True
						For l = 0 To lenToIterate - 1
							If buff(i + l) <> group(l) Then
								emc = False
							End If
						Next
						' The matched key must end at whitespace or a delimiter. This lets key
						' "/MC1" skip "/MC10".
						If emc AndAlso i + lenToIterate < buff.Length AndAlso Not (PDFParser.IsWhitespace(buff(i + lenToIterate)) OrElse PDFParser.IsDelimiter(buff(i + lenToIterate))) Then
							emc = False
						End If
						If emc Then
							i += lenToIterate
						End If
					End If

					If emc Then
						While i < buff.Length AndAlso PDFParser.IsWhitespace(buff(i))
							i += 1
						End While
						If i + 2 < buff.Length AndAlso buff(i) = 66 AndAlso buff(i + 1) = 68 AndAlso buff(i + 2) = 67 Then
							i += 3
							groupSeen += 1
						End If
					End If
					' The marker and its trailing whitespace were already consumed. Outside a
					' match they are restored as "/OC " followed by the name, which is copied byte
					' by byte.
					If q > 0 AndAlso Not emc Then
						ocMarker = System.Text.ASCIIEncoding.ASCII.GetBytes("/OC ")
						memStream.Write(ocMarker, 0, ocMarker.Length)
					End If
				End If

				' A nested BMC or BDC inside a matched group raises the nesting count so its own
				' EMC does not close the group.
				If groupSeen > 0 AndAlso i + 2 < buff.Length AndAlso buff(i) = 66 AndAlso (buff(i + 1) = 77 OrElse buff(i + 1) = 68) AndAlso buff(i + 2) = 67 Then
					groupSeen += 1
				End If

				' When an EMC brings the count back to zero, q drops and no later byte is written,
				' including this EMC.
				If groupSeen > 0 AndAlso i + 2 < buff.Length AndAlso buff(i) = 69 AndAlso buff(i + 1) = 77 AndAlso buff(i + 2) = 67 Then
					groupSeen -= 1
					If groupSeen = 0 Then
						q -= 1
					End If
				End If

				If groupSeen > 0 AndAlso i < buff.Length Then
					ret = True
					' On the first byte inside a group, leading whitespace and Q bytes are copied.
					' A group that closes at once is consumed together with trailing whitespace
					' and Q bytes, and i is stepped back so the loop increment does not skip a
					' byte.
					If firstPass Then
						While PDFParser.IsWhitespace(buff(i)) OrElse buff(i) = 81
							memStream.WriteByte(buff(i))
							i += 1
						End While
						If buff(i) = 69 AndAlso buff(i + 1) = 77 AndAlso buff(i + 2) = 67 Then
							groupSeen -= 1
							If groupSeen = 0 Then
								q -= 1
							End If
							i += 3
							While i < buff.Length AndAlso (PDFParser.IsWhitespace(buff(i)) OrElse buff(i) = 81)
								memStream.WriteByte(buff(i))
								i += 1
							End While
							If i < buff.Length Then
								i -= 1
							End If
							ret = False
						End If
						firstPass = False
						' The background drawn ahead of the layer fills a 6000 by 6000 square from
						' (-3000,-3000) with fill color 1 1 1, and is wrapped in its own q/Q pair.
						bytes = Encoding.ASCII.GetBytes("q 1 1 1 rg -3000 -3000 6000 6000 re f Q" & vbLf)
						memStream.Write(bytes, 0, bytes.Length)
					End If
					If ret Then
						memStream.WriteByte(buff(i))
					End If
				ElseIf q > 0 AndAlso i < buff.Length Then
					memStream.WriteByte(buff(i))
				End If

				i += 1
			End While

			Dim ContentsFromPage As Byte() = Nothing

			' firstPass is still True only if no group was entered. In that case the stream gets a
			' single space instead of balanced content.
			If Not firstPass Then
				ContentsFromPage = FixImportedBuffer(memStream.ToArray())
			Else
				ContentsFromPage = New Byte(0) {}
				ContentsFromPage(0) = 32
			End If

			Dim resultStream As PDFStreamEx

			resultStream = New PDFStreamEx()
			' The filter is set to "/FlateDecode", so GetUnFilteredContentStream passes these
			' contents through DecodeData when read back.
			resultStream.Contents = Util.PDFUtil.EncryptBytes(ContentsFromPage, CType(Nothing, PDFSecurityManager), 0)
			resultStream.Filter = "/FlateDecode"

			Dim res As ArrayList
			res = New ArrayList()
			res.Add(resultStream)

			Return res
		End Function

		''' <summary>
		''' Counts opener and closer bytes outside strings and returns a buffer in which the
		''' unmatched ones are paired. An opener plus a space is prepended for each closer with no
		''' open opener, and a space plus a closer is appended for each opener left open.
		''' </summary>
		Private Function FixImportedBuffer(ByVal buffer As Byte()) As Byte()
			Dim toBalance As Integer
			Dim toAdd As Integer
			Dim inString As Boolean
			Dim leftBrace As Boolean
			Dim hasLeftBrace As Boolean
			Dim i As Integer
			Dim hadLeftBrace As Boolean
			Dim hadRightBrace As Boolean

			toBalance = 0
			leftBrace = False
			toAdd = 0
			inString = False
			hasLeftBrace = False

			For i = 0 To buffer.Length - 1
				' hasLeftBrace marks a section that starts at a two-byte token at a token boundary
				' outside a string. It ends at the matching two-byte end token. Inside it, a
				' string-open byte does not start a string.
				If buffer(i) = 66 AndAlso Not hasLeftBrace Then
					hadLeftBrace = False
					hadRightBrace = False
					If i = 0 OrElse (i > 0 AndAlso PDFParser.IsWhitespace(buffer(i - 1))) Then
						hadLeftBrace = True
					End If
					If i + 2 < buffer.Length AndAlso buffer(i + 1) = 73 Then
						If PDFParser.IsWhitespace(buffer(i + 2)) OrElse PDFParser.IsDelimiter(buffer(i + 2)) Then
							hadRightBrace = True
						End If
					End If

					hasLeftBrace = hadLeftBrace AndAlso hadRightBrace AndAlso Not inString
				End If

				If buffer(i) = 69 AndAlso hasLeftBrace Then
					Dim hasLeftE As Boolean
					Dim hasRightLetter As Boolean
					hasLeftE = False
					hasRightLetter = False
					If i = 0 OrElse (i > 0 AndAlso PDFParser.IsWhitespace(buffer(i - 1))) Then
						hasLeftE = True
					End If
					If i + 2 < buffer.Length AndAlso buffer(i + 1) = 73 AndAlso (PDFParser.IsWhitespace(buffer(i + 2)) OrElse PDFParser.IsDelimiter(buffer(i + 2))) Then
						hasRightLetter = True
					End If

					If hasLeftE = True AndAlso hasRightLetter = True Then
						If hasLeftBrace AndAlso Not inString Then
							hasLeftBrace = False
						End If
					End If
				End If

				' A string-open byte starts a string unless the byte just before it is an escape
				' byte.
				If buffer(i) = 40 Then
					inString = True
					If i - 1 >= 0 AndAlso buffer(i - 1) = 92 Then
						inString = False
					End If
					If inString Then
						If hasLeftBrace Then
							inString = False
						End If
					End If
				End If
				' A string-close byte ends the string only when an even number of escape bytes
				' precede it. Two escapes give c = 2, so it closes, while one escape gives c = 1,
				' so it does not.
				If buffer(i) = 41 Then
					Dim c As Integer
					c = i - 1
					While c >= 0 AndAlso buffer(c) = 92
						c -= 1
					End While
					c = i - c - 1
					If c Mod 2 = 0 Then
						inString = False
					End If
				End If

				If buffer(i) = 113 AndAlso Not inString Then
					toBalance += 1
					leftBrace = True
				End If

				' A closer with nothing open, either before any opener or after the count went
				' negative, adds to toAdd instead of lowering toBalance.
				If buffer(i) = 81 AndAlso Not inString Then
					If leftBrace Then
						toBalance -= 1
						If toBalance < 0 Then
							toAdd += 1
							toBalance = 0
							leftBrace = False
						End If
					Else
						toAdd += 1
					End If
				End If
			Next

			' A balanced buffer is returned as the same array, without copying.
			If toAdd = 0 AndAlso toBalance = 0 Then
				Return buffer
			End If

			Dim resultBuffer As Byte()
			' Each added opener or closer takes two bytes. With toAdd 1 and toBalance 1, a 10-byte
			' buffer becomes 14 bytes: 2 prepended, 10 copied and 2 appended.
			resultBuffer = New Byte(toAdd * 2 + buffer.Length + toBalance * 2 - 1) {}
			For i = 0 To toAdd - 1
				resultBuffer(2 * i) = 113
				resultBuffer(2 * i + 1) = 32
			Next
			Array.Copy(buffer, 0, resultBuffer, toAdd * 2, buffer.Length)

			For i = 0 To toBalance - 1
				resultBuffer(toAdd * 2 + buffer.Length + 2 * i) = 32
				resultBuffer(toAdd * 2 + buffer.Length + 2 * i + 1) = 81
			Next

			Return resultBuffer
		End Function

	End Class
End Namespace
