Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports System.IO

Namespace pdf4net_symbol00004

	''' <summary>
	''' Holds the dictionary entries of an image imported from another PDF, as text or as child
	''' objects, and writes them back as one XObject stream. Children are written as separate
	''' objects and referenced by number. An empty string or -1 marks an entry that was absent in
	''' the source, and absent entries are left out of the output.
	''' </summary>
	Friend Class PDFImportedImage
		Inherits PDFImportedObject

#Region "Internal members"

		' the content of the stream object
		Private strm_ContentField As Byte() = Nothing

		''' <summary>
		''' Raw stream bytes as read. Encryption happens only while writing, and its result goes to
		''' a local variable, so this field is not reassigned. Nothing gives an empty stream with
		''' /Length 0.
		''' </summary>
		Public Property Content() As Byte()
			Get
				Return strm_ContentField
			End Get
			Set(ByVal Value As Byte())
				strm_ContentField = Value
			End Set
		End Property

		' -1 if the Width item is not present in the dictionary
		Private dict_WidthField As Integer = -1
		Public Property Width() As Integer
			Get
				Return dict_WidthField
			End Get
			Set(ByVal Value As Integer)
				dict_WidthField = Value
			End Set
		End Property

		' -1 if the Height item is not present in the dictionary
		Private dict_HeightField As Integer = -1
		Public Property Height() As Integer
			Get
				Return dict_HeightField
			End Get
			Set(ByVal Value As Integer)
				dict_HeightField = Value
			End Set
		End Property

		' nothing if colorspace is not present in the dictionary
		Private obj_ColorSpaceInfoField As Global.pdf4net_symbol000031.pdf4net_symbol00010

		Public Property ColorSpaceInfo() As Global.pdf4net_symbol000031.pdf4net_symbol00010
			Get
				Return obj_ColorSpaceInfoField
			End Get
			Set(ByVal Value As Global.pdf4net_symbol000031.pdf4net_symbol00010)
				obj_ColorSpaceInfoField = Value
			End Set
		End Property

		''' <summary>
		''' Not written by either writer or by ToCryptoImage.
		''' </summary>
		Private strm_NameField As String = ""

		Public Property ImageName() As String
			Get
				Return strm_NameField
			End Get
			Set(ByVal Value As String)
				strm_NameField = Value
			End Set
		End Property

		' the Subtype entry of the dictionary; empty if not present
		Private strm_SubtypeField As String = ""

		Public Property SubType() As String
			Get
				Return strm_SubtypeField
			End Get
			Set(ByVal Value As String)
				strm_SubtypeField = Value
			End Set
		End Property

		' number of bits used to represent each (color) component
		' -1 if the Bits per component is not present in the dictionary
		Private dict_BitsPerComponentField As Integer = -1
		Public Property BitsPerComponent() As Integer
			Get
				Return dict_BitsPerComponentField
			End Get
			Set(ByVal Value As Integer)
				dict_BitsPerComponentField = Value
			End Set
		End Property

		' a string containing the image decode entry, if present on the dictionary object
		' if no Decode is present, the string is empty
		Private arr_DecodeField As String = ""
		Public Property Decode() As String
			Get
				Return arr_DecodeField
			End Get
			Set(ByVal Value As String)
				arr_DecodeField = Value
			End Set
		End Property

		' a collection of PDFCompoundStream objects that composes the DecodeParms
		' entry of the dictionary. Filters and DecodeParms entries are related by
		' position (filter / filter params for each filter in the pipeline)
		Private arr_FilterField As ArrayList
		Public Property Filter() As ArrayList
			Get
				Return arr_FilterField
			End Get
			Set(ByVal Value As ArrayList)
				arr_FilterField = Value
			End Set
		End Property

		' 'true' if the image data will be interpolated, 'false' if not
		' If the Interpolate element is not present, the string is empty
		Private dict_InterpolateField As String = ""

		Public Property Interpolate() As String
			Get
				Return dict_InterpolateField
			End Get
			Set(ByVal Value As String)
				dict_InterpolateField = Value
			End Set
		End Property

		' the full Filter entry of the dictionary for this object. This entry can have the following formats:
		' a) /Filter [/ASCIIHexDecode /DCTDecode] - the filter pipeline is applied in the
		' order that appears in the array (first ASCII Hex Decode and next DCT Decode).
		' b) /Filter /DCTDecode - one filter is provided (no pipeline of filters)
		' if no Filter is present, the string is empty
		Private dict_FilterField As String = ""

		Public Property FilterText() As String
			Get
				Return dict_FilterField
			End Get
			Set(ByVal Value As String)
				dict_FilterField = Value
			End Set
		End Property

		' *********** To get the string which represent the value contained in the dictionary ************
		' For example if a BBox array is present in the XObject: /BBox [ 0 0 72 72] then BBox Element
		' returns the string: 0 0 72 72. This also applies for the Matrix element
		' ***********************************************************************************************

		' a string containing the BBox array referred to the specific image.
		' if the bounding box is not present on the dictionary, the property is set to an empty string
		Private arr_BBoxField As String = ""

		Public Property BBox() As String
			Get
				Return arr_BBoxField
			End Get
			Set(ByVal Value As String)
				arr_BBoxField = Value
			End Set
		End Property

		' a string containing the Matrix array for this image.
		' if the matrix is not present on the dictionary, the property is set to an empty string
		Private arr_MatrixField As String = ""

		Public Property Matrix() As String
			Get
				Return arr_MatrixField
			End Get
			Set(ByVal Value As String)
				arr_MatrixField = Value
			End Set
		End Property

		' 'true' if the image will be treated as a stencil mask (imagemask), 'false' if not
		' If the 'ImageMask' element is not present, the string is empty
		Private strm_ImageMaskField As String = ""

		Public Property ImageMask() As String
			Get
				Return strm_ImageMaskField
			End Get
			Set(ByVal Value As String)
				strm_ImageMaskField = Value
			End Set
		End Property

		''' <summary>
		''' Takes part in every ID, count, first-page and save pass of this image. It is written as
		''' /SMask N 0 R, and ToCryptoImage converts it recursively.
		''' </summary>
		Private bmp_SMaskField As PDFImportedImage

		Public Property SMask() As PDFImportedImage
			Get
				Return bmp_SMaskField
			End Get
			Set(ByVal Value As PDFImportedImage)
				bmp_SMaskField = Value
			End Set
		End Property

		Private bmp_MaskField As PDFImportedImage

		Public Property Mask() As PDFImportedImage
			Get
				Return bmp_MaskField
			End Get
			Set(ByVal Value As PDFImportedImage)
				bmp_MaskField = Value
			End Set
		End Property

		''' <summary>
		''' Inserted as-is after /Mask by both writers, and parsed into numbers with efy in
		''' ToCryptoImage.
		''' </summary>
		Private arr_Mask_ColorIntervals As String = ""

		Public Property ColorIntervals() As String
			Get
				Return arr_Mask_ColorIntervals
			End Get
			Set(ByVal Value As String)
				arr_Mask_ColorIntervals = Value
			End Set
		End Property

		Private dict_ResourcesField As pdf4net_symbol000041

		Public Property Resources() As pdf4net_symbol000041
			Get
				Return dict_ResourcesField
			End Get
			Set(ByVal Value As pdf4net_symbol000041)
				dict_ResourcesField = Value
			End Set
		End Property

		Private obj_GroupField As pdf4net_symbol00003.pdf4net_symbol000041

		Public Property Group() As pdf4net_symbol00003.pdf4net_symbol000041
			Get
				Return obj_GroupField
			End Get
			Set(ByVal Value As pdf4net_symbol00003.pdf4net_symbol000041)
				obj_GroupField = Value
			End Set
		End Property

		''' <summary>
		''' Parses the BBox text on every call. Math.Abs makes the result independent of corner
		''' order: "0 0 72 50" and "72 0 0 50" both give 72. efy must return at least four values or
		''' the index raises IndexOutOfRangeException.
		''' </summary>
		Public ReadOnly Property BBoxWidth() As Single
			Get
				Dim ret As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_BBoxField))
				Return Math.Abs(ret(2) - ret(0))
			End Get
		End Property

		''' <summary>
		''' Same rule on indices 1 and 3, so "0 0 72 50" gives 50.
		''' </summary>
		Public ReadOnly Property BBoxHeight() As Single
			Get
				Dim ret As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_BBoxField))
				Return Math.Abs(ret(3) - ret(1))
			End Get
		End Property

#End Region

#Region "internal methods"

		''' <summary>
		''' Children take numbers from the shared ByRef counter before MyBase, in this order: a
		''' non-device colour space, filter parameter objects, SMask, Mask, Resources, Group. Nothing
		''' entries in the filter list are skipped, but an entry of another type makes DirectCast
		''' throw InvalidCastException.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00001(ByRef pdfObjectID As Integer)
			' assign id for children objects
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case (obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
					Case Else
						DirectCast(obj_ColorSpaceInfoField, PDFImportedObject).pdf4net_symbol00001(pdfObjectID)
				End Select
			End If

			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				Dim i As Integer
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.pdf4net_symbol00001(pdfObjectID)
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.pdf4net_symbol00001(pdfObjectID)
			End If

			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.pdf4net_symbol00001(pdfObjectID)
			End If

			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.pdf4net_symbol00001(pdfObjectID)
			End If

			If obj_GroupField IsNot Nothing Then
				obj_GroupField.pdf4net_symbol00001(pdfObjectID)
			End If

			MyBase.pdf4net_symbol00001(pdfObjectID)
		End Sub

		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef byteOffset As Integer)
			' The guard compares stream identity, so the same object written to a different stream
			' is written again.
			If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
				Return
			End If

			' Device colour spaces are written inline by name below and need no object of their
			' own. Any other colour space is written first as a separate object.
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case (obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
					Case Else
						' PDFColor space object is a special object. it can be directly referred from another
						' object (this one) and not through a reference
						obj_ColorSpaceInfoField.pdf4net_symbol00006(document)
						obj_ColorSpaceInfoField.pdf4net_symbol00003(pdfStream, byteOffset)
						' *** detach the document from the child object again
						DirectCast(obj_ColorSpaceInfoField, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
				End Select
			End If

			Dim i As Integer

			' Filters are, at the same time, collections of PDFFilter and can contains
			' a group of PDFCompoundStream objects. We need to take each Filter and handle
			' the different PDFCompoundStream objects contained in it
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.pdf4net_symbol00006(document)
						obj.pdf4net_symbol00003(pdfStream, byteOffset)
						' *** See note above
						DirectCast(obj, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.pdf4net_symbol00006(document)
				bmp_SMaskField.pdf4net_symbol00003(pdfStream, byteOffset)
				' *** See note above
				DirectCast(bmp_SMaskField, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
			End If

			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.pdf4net_symbol00006(document)
				bmp_MaskField.pdf4net_symbol00003(pdfStream, byteOffset)
				' *** See note above
				DirectCast(bmp_MaskField, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
			End If

			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.pdf4net_symbol00006(document)
				' Resources go through pdf4net_symbol00002 rather than pdf4net_symbol00003, unlike
				' the other children.
				dict_ResourcesField.pdf4net_symbol00002(pdfStream, byteOffset)
				' *** See note above
				DirectCast(dict_ResourcesField, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
			End If

			If obj_GroupField IsNot Nothing Then
				obj_GroupField.pdf4net_symbol00006(document)
				obj_GroupField.pdf4net_symbol00003(pdfStream, byteOffset)
				' *** See note above
				DirectCast(obj_GroupField, PDFImportedObject).pdf4net_symbol00006(CType(Nothing, PDFDocument))
			End If

			' All children are written before this object's header, so each lands earlier in the
			' stream than the image that references it.
			MyBase.pdf4net_symbol00003(pdfStream, byteOffset)

			' ************ encrypt content ************
			Dim encryptedStringContent As Byte() = strm_ContentField
			If encryptedStringContent IsNot Nothing Then
				' The object number and generation 0 passed here match the "{0} 0 obj" header
				' below. CInt throws OverflowException if objectID lies outside the Integer range.
				encryptedStringContent = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(document.SecurityManager, _
																		CInt(objectID), 0, _
																		encryptedStringContent)
			End If

			Dim sbTextData As New System.Text.StringBuilder()
			sbTextData.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & _
									"/Type /XObject" & vbLf, objectID)

			If strm_SubtypeField <> "" Then
				sbTextData.AppendFormat("/Subtype {0}" & vbLf, strm_SubtypeField)
			End If

			' In files where the /Width item is not present, the property is set to an
			' invalid number (-1) and we don't have to add the line to the dictionary
			If dict_WidthField <> -1 Then
				sbTextData.AppendFormat("/Width {0}" & vbLf, dict_WidthField)
			End If
			' In files where the /Height item is not present, the property is set to an
			' invalid number (-1) and we don't have to add the line to the dictionary
			If dict_HeightField <> -1 Then
				sbTextData.AppendFormat("/Height {0}" & vbLf, dict_HeightField)
			End If
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case (obj_ColorSpaceInfoField.pdf4net_symbol00001())
					' The name comparison is exact and case-sensitive. "/DeviceRGB" gives
					' "/ColorSpace /DeviceRGB"; any other name gives a reference such as
					' "/ColorSpace 15 0 R" to the colour space object.
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
						' PDFColor space object is a special object. it can be directly refered from another
						' object (this one) and not through a reference
						sbTextData.AppendFormat("/ColorSpace {0}" & vbLf, obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case Else
						sbTextData.AppendFormat("/ColorSpace {0} 0 R" & vbLf, _
													 DirectCast(obj_ColorSpaceInfoField, PDFBaseObject).pdf4net_symbol00001())
				End Select

			End If

			' If the BitsPerComponent was not present in the original dictionary, the value is -1
			If dict_BitsPerComponentField <> -1 Then
				sbTextData.AppendFormat("/BitsPerComponent {0}" & vbLf, dict_BitsPerComponentField)
			End If

			If arr_DecodeField <> "" Then
				sbTextData.AppendFormat("/Decode {0}" & vbLf, arr_DecodeField)
			End If

			' The number of decode parameters matches the number of compound stream objects
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				' An array Filter gets an array DecodeParms with one slot per list entry and
				' "null" for Nothing, keeping filters and parameters paired by position. Example:
				' Filter "[/ASCIIHexDecode /DCTDecode]" with list {object 12, Nothing} gives
				' "/DecodeParms [12 0 R null ]".
				If (dict_FilterField.TrimStart().StartsWith("[")) Then
					sbTextData.Append("/DecodeParms [")
					For i = 0 To arr_FilterField.Count - 1
						Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
						If obj IsNot Nothing Then
							sbTextData.AppendFormat("{0} 0 R ", DirectCast(obj, PDFBaseObject).pdf4net_symbol00001())
						Else
							sbTextData.Append("null ")
						End If
					Next i
					sbTextData.Append("]" & vbLf)
				Else
					' A single filter uses only list entry 0, and later entries are ignored. If
					' entry 0 is Nothing, no DecodeParms is written.
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(0), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						sbTextData.AppendFormat("/DecodeParms {0} 0 R" & vbLf, DirectCast(obj, PDFBaseObject).pdf4net_symbol00001())
					End If
				End If
			End If

			If dict_InterpolateField <> "" Then
				sbTextData.AppendFormat("/Interpolate {0}" & vbLf, dict_InterpolateField)
			End If

			If dict_FilterField <> "" Then
				sbTextData.AppendFormat("/Filter {0}" & vbLf, dict_FilterField)
			End If

			If arr_BBoxField <> "" Then
				sbTextData.AppendFormat("/BBox {0}" & vbLf, arr_BBoxField)
			End If

			If arr_MatrixField <> "" Then
				sbTextData.AppendFormat("/Matrix {0}" & vbLf, arr_MatrixField)
			End If

			If strm_ImageMaskField <> "" Then
				sbTextData.AppendFormat("/ImageMask {0}" & vbLf, strm_ImageMaskField)
			End If

			If bmp_SMaskField IsNot Nothing Then
				sbTextData.AppendFormat("/SMask {0} 0 R" & vbLf, DirectCast(bmp_SMaskField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If bmp_MaskField IsNot Nothing Then
				sbTextData.AppendFormat("/Mask {0} 0 R" & vbLf, DirectCast(bmp_MaskField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If arr_Mask_ColorIntervals <> "" Then
				sbTextData.AppendFormat("/Mask {0}" & vbLf, arr_Mask_ColorIntervals)
			End If

			If dict_ResourcesField IsNot Nothing Then
				sbTextData.AppendFormat("/Resources {0} 0 R" & vbLf, DirectCast(dict_ResourcesField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If obj_GroupField IsNot Nothing Then
				sbTextData.AppendFormat("/Group {0} 0 R" & vbLf, DirectCast(obj_GroupField, PDFBaseObject).pdf4net_symbol00001())
			End If

			' Length is the encrypted byte count, which is why encryption runs before the header
			' is built. Nothing content gives 0.
			sbTextData.AppendFormat("/Length {0}" & vbLf, (If(encryptedStringContent IsNot Nothing, encryptedStringContent.Length, 0)))

			sbTextData.Append(">>" & vbLf & "stream" & vbLf)
			writeStringToStream(pdfStream, sbTextData.ToString())

			If encryptedStringContent IsNot Nothing Then
				pdfStream.Write(encryptedStringContent, 0, encryptedStringContent.Length)
			End If

			' The newline before endstream is not part of the counted Length.
			writeStringToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
		End Sub

		''' <summary>
		''' Passes the stream to each child in the same order as the writer, then to MyBase. Device
		''' colour spaces are skipped because they have no object.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case (obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
					Case Else
						obj_ColorSpaceInfoField.pdf4net_symbol00004(pdfStream)
				End Select
			End If

			Dim i As Integer

			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.pdf4net_symbol00004(pdfStream)
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.pdf4net_symbol00004(pdfStream)
			End If

			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.pdf4net_symbol00004(pdfStream)
			End If

			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.pdf4net_symbol00002(pdfStream)
			End If

			If obj_GroupField IsNot Nothing Then
				obj_GroupField.pdf4net_symbol00004(pdfStream)
			End If
			MyBase.pdf4net_symbol00004(pdfStream)
		End Sub

		''' <summary>
		''' For each child for which dua(saveGUID) is False, adds 1 for the child plus the child's
		''' own result. Example: an SMask returning 0 and a Group returning 2 give 1+0 + 1+2 = 4.
		''' Children for which dua is True add nothing.
		''' </summary>
		Friend Overrides Function pdf4net_symbol00005(ByVal saveGUID As Guid) As Integer
			MyBase.pdf4net_symbol00005(saveGUID)

			Dim refcount As Integer = 0

			If obj_ColorSpaceInfoField IsNot Nothing AndAlso obj_ColorSpaceInfoField.pdf4net_symbol00001() <> "/DeviceGray" AndAlso obj_ColorSpaceInfoField.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso obj_ColorSpaceInfoField.pdf4net_symbol00001() <> "/DeviceCMYK" Then
				If obj_ColorSpaceInfoField.dua(saveGUID) = False Then
					refcount += 1
					refcount += obj_ColorSpaceInfoField.pdf4net_symbol00005(saveGUID)
				End If
			End If

			Dim i As Integer

			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						If obj.dua(saveGUID) = False Then
							refcount += 1
							refcount += obj.pdf4net_symbol00005(saveGUID)
						End If
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing AndAlso bmp_SMaskField.dua(saveGUID) = False Then
				refcount += 1
				refcount += bmp_SMaskField.pdf4net_symbol00005(saveGUID)
			End If
			If bmp_MaskField IsNot Nothing AndAlso bmp_MaskField.dua(saveGUID) = False Then
				refcount += 1
				refcount += bmp_MaskField.pdf4net_symbol00005(saveGUID)
			End If
			If dict_ResourcesField IsNot Nothing AndAlso dict_ResourcesField.dua(saveGUID) = False Then
				refcount += 1
				refcount += dict_ResourcesField.pdf4net_symbol00005(saveGUID)
			End If
			If obj_GroupField IsNot Nothing AndAlso obj_GroupField.dua(saveGUID) = False Then
				refcount += 1
				refcount += obj_GroupField.pdf4net_symbol00005(saveGUID)
			End If

			isObjectCounted = True
			Return refcount
		End Function

		''' <summary>
		''' MyBase runs first here, unlike the other passes, where it runs last.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

			MyBase.AssignObjectToFirstPage(firstPageID)

			' *** continue with object color space and associated array PDF object,
			' *** if any
			If obj_ColorSpaceInfoField IsNot Nothing Then
				obj_ColorSpaceInfoField.AssignObjectToFirstPage(firstPageID)
			End If

			Dim i As Integer

			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					' TryCast skips entries of another type here, whereas the other passes throw
					' InvalidCastException on them.
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = TryCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.AssignObjectToFirstPage(firstPageID)
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.AssignObjectToFirstPage(firstPageID)
			End If

			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.AssignObjectToFirstPage(firstPageID)
			End If

			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.AssignObjectToFirstPage(firstPageID)
			End If

			If obj_GroupField IsNot Nothing Then
				obj_GroupField.AssignObjectToFirstPage(firstPageID)
			End If
		End Sub

		''' <summary>
		''' Children are numbered before MyBase, so with an increasing counter they receive lower
		''' numbers than this image.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case obj_ColorSpaceInfoField.pdf4net_symbol00001()
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
					Case Else
						obj_ColorSpaceInfoField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
				End Select
			End If
			Dim i As Integer
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If obj_GroupField IsNot Nothing Then
				obj_GroupField.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			' Returns before any child is visited when IsSaved is true for this document's value,
			' so repeated calls write nothing more.
			If (IsSaved(doc.pdf4net_symbol00001())) Then
				Return
			End If
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case obj_ColorSpaceInfoField.pdf4net_symbol00001()
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
					Case Else
						obj_ColorSpaceInfoField.SaveObject(doc, pdfStream)
				End Select
			End If

			Dim i As Integer
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				For i = 0 To arr_FilterField.Count - 1
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						obj.SaveObject(doc, pdfStream)
					End If
				Next i
			End If

			If bmp_SMaskField IsNot Nothing Then
				bmp_SMaskField.SaveObject(doc, pdfStream)
			End If

			If bmp_MaskField IsNot Nothing Then
				bmp_MaskField.SaveObject(doc, pdfStream)
			End If

			If dict_ResourcesField IsNot Nothing Then
				dict_ResourcesField.SaveObject(doc, pdfStream)
			End If

			If obj_GroupField IsNot Nothing Then
				obj_GroupField.SaveObject(doc, pdfStream)
			End If
			' Children are saved before this object's header, so they appear earlier in the
			' stream.
			MyBase.SaveObject(doc, pdfStream)

			' *** encrypt content ***
			Dim encryptedStringContent As Byte() = strm_ContentField
			If encryptedStringContent IsNot Nothing Then
				' Same encryption as the stream writer, but it uses the SecurityManager of doc,
				' the document passed in, rather than the attached document.
				encryptedStringContent = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(doc.SecurityManager, _
																	CInt(objectID), 0, _
																	encryptedStringContent)
			End If

			Dim sbTextData As New System.Text.StringBuilder()

			sbTextData.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & _
									 "/Type /XObject" & vbLf, objectID)

			If strm_SubtypeField <> "" Then
				sbTextData.AppendFormat("/Subtype {0}" & vbLf, strm_SubtypeField)
			End If
			' In files where the /Width item is not present, the property is set to an
			' invalid number (-1) and we don't have to add the line to the dictionary
			If dict_WidthField <> -1 Then
				sbTextData.AppendFormat("/Width {0}" & vbLf, dict_WidthField)
			End If
			' In files where the /Height item is not present, the property is set to an
			' invalid number (-1) and we don't have to add the line to the dictionary
			If dict_HeightField <> -1 Then
				sbTextData.AppendFormat("/Height {0}" & vbLf, dict_HeightField)
			End If
			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case obj_ColorSpaceInfoField.pdf4net_symbol00001()
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
						' PDFColor space object is a special object. it can be directly refered from another
						' object (this one) and not through a reference
						sbTextData.AppendFormat("/ColorSpace {0}" & vbLf, obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case Else
						sbTextData.AppendFormat("/ColorSpace {0} 0 R" & vbLf, DirectCast(obj_ColorSpaceInfoField, PDFBaseObject).pdf4net_symbol00001())
				End Select
			End If

			' If the BitsPerComponent was not present in the original dictionary, the value is -1
			If dict_BitsPerComponentField <> -1 Then
				sbTextData.AppendFormat("/BitsPerComponent {0}" & vbLf, dict_BitsPerComponentField)
			End If
			If arr_DecodeField <> "" Then
				sbTextData.AppendFormat("/Decode {0}" & vbLf, arr_DecodeField)
			End If

			' The number of decode parameters matches the number of compound stream objects
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				If (dict_FilterField.TrimStart().StartsWith("[")) Then
					sbTextData.Append("/DecodeParms [")
					For i = 0 To arr_FilterField.Count - 1
						Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
						If obj IsNot Nothing Then
							sbTextData.AppendFormat("{0} 0 R ", DirectCast(obj, PDFBaseObject).pdf4net_symbol00001())
						Else
							sbTextData.Append("null ")
						End If
					Next i
					sbTextData.Append("]" & vbLf)
				Else
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(0), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						sbTextData.AppendFormat("/DecodeParms {0} 0 R" & vbLf, DirectCast(obj, PDFBaseObject).pdf4net_symbol00001())
					End If
				End If
			End If

			If dict_InterpolateField <> "" Then
				sbTextData.AppendFormat("/Interpolate {0}" & vbLf, dict_InterpolateField)
			End If

			If dict_FilterField <> "" Then
				sbTextData.AppendFormat("/Filter {0}" & vbLf, dict_FilterField)
			End If

			If arr_BBoxField <> "" Then
				sbTextData.AppendFormat("/BBox {0}" & vbLf, arr_BBoxField)
			End If

			If arr_MatrixField <> "" Then
				sbTextData.AppendFormat("/Matrix {0}" & vbLf, arr_MatrixField)
			End If

			If strm_ImageMaskField <> "" Then
				sbTextData.AppendFormat("/ImageMask {0}" & vbLf, strm_ImageMaskField)
			End If

			If bmp_SMaskField IsNot Nothing Then
				sbTextData.AppendFormat("/SMask {0} 0 R" & vbLf, DirectCast(bmp_SMaskField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If bmp_MaskField IsNot Nothing Then
				sbTextData.AppendFormat("/Mask {0} 0 R" & vbLf, DirectCast(bmp_MaskField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If arr_Mask_ColorIntervals <> "" Then
				sbTextData.AppendFormat("/Mask {0}" & vbLf, arr_Mask_ColorIntervals)
			End If

			If dict_ResourcesField IsNot Nothing Then
				sbTextData.AppendFormat("/Resources {0} 0 R" & vbLf, DirectCast(dict_ResourcesField, PDFBaseObject).pdf4net_symbol00001())
			End If

			If obj_GroupField IsNot Nothing Then
				sbTextData.AppendFormat("/Group {0} 0 R" & vbLf, DirectCast(obj_GroupField, PDFBaseObject).pdf4net_symbol00001())
			End If

			sbTextData.AppendFormat("/Length {0}" & vbLf, (If(encryptedStringContent IsNot Nothing, encryptedStringContent.Length, 0)))

			sbTextData.Append(">>" & vbLf & "stream" & vbLf)

			' The span from here to the final Position covers header, data and trailer. Example:
			' 5000 before and 6218 after records 1218 bytes for objectID.
			Dim oldCryptoStreamOffset As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, sbTextData)

			If encryptedStringContent IsNot Nothing Then
				pdfStream.Write(encryptedStringContent, 0, encryptedStringContent.Length)
			End If

			WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

			Dim newCryptoStreamOffset As Long = pdfStream.Position
			' Called only after endobj is written, so the whole object is measured.
			doc.pdf4net_symbol00001(objectID, newCryptoStreamOffset - oldCryptoStreamOffset)

		End Sub

		''' <summary>
		''' Builds a pdf4net_symbol000051.pdf4net_symbol00008 from the same entries the writers use.
		''' Text arrays are parsed into numbers with efy, and SMask and Mask are converted
		''' recursively into nested images rather than references.
		''' </summary>
		Friend Function ToCryptoImage() As Global.pdf4net_symbol000051.pdf4net_symbol00008

			Dim imgPDFX As New Global.pdf4net_symbol000051.pdf4net_symbol00008()
			imgPDFX.pdf4net_symbol00004(strm_ContentField)
			If strm_SubtypeField <> "" Then
				imgPDFX.pdf4net_symbol00004().ebv("/Subtype", strm_SubtypeField)
			End If

			If dict_WidthField <> -1 Then
				imgPDFX.pdf4net_symbol00004().ebt("/Width", dict_WidthField)
			End If

			If dict_HeightField <> -1 Then
				imgPDFX.pdf4net_symbol00004().ebt("/Height", dict_HeightField)
			End If

			If obj_ColorSpaceInfoField IsNot Nothing Then
				Select Case (obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case "/DeviceGray", "/DeviceRGB", "/DeviceCMYK"
						imgPDFX.pdf4net_symbol00004().ebv("/ColorSpace", obj_ColorSpaceInfoField.pdf4net_symbol00001())
					Case Else
						' Non-device colour spaces are stored as the object returned by ecf(), not
						' as a name.
						imgPDFX.pdf4net_symbol00004().aof()("/ColorSpace") = obj_ColorSpaceInfoField.ecf()
				End Select
			End If

			If dict_BitsPerComponentField <> -1 Then
				imgPDFX.pdf4net_symbol00004().ebt("/BitsPerComponent", dict_BitsPerComponentField)
			End If

			' *********************** Manage IMAGE DECODE ***********************************
			If arr_DecodeField <> "" Then
				Dim decodeRes As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_DecodeField))
				imgPDFX.pdf4net_symbol00004().aof("/Decode", decodeRes)
			End If

			' ********************************************************************************************************
			If dict_FilterField <> "" Then
				If (dict_FilterField.TrimStart().StartsWith("[")) Then
					Dim filterArray As New Global.pdf4net_symbol000051.pdf4net_symbol00005()
					' Each item from efx is cast to Byte() and becomes one name via ASCII. An item
					' of another type makes DirectCast throw InvalidCastException.
					Dim filterList As ArrayList = Global.pdf4net_symbol000011.pdf4net_symbol00002.efx(System.Text.Encoding.ASCII.GetBytes(dict_FilterField))
					Dim k As Integer
					For k = 0 To filterList.Count - 1
						filterArray.pdf4net_symbol00002().Add(New Global.pdf4net_symbol000041.pdf4net_symbol000061(System.Text.Encoding.ASCII.GetString(DirectCast(filterList(k), Byte()))))
					Next

					imgPDFX.pdf4net_symbol00004().aof()("/Filter") = filterArray
				Else
					imgPDFX.pdf4net_symbol00004().ebv("/Filter", dict_FilterField)
				End If
			End If

			' *********************** Manage DECODE PARMS ***********************************
			If arr_FilterField IsNot Nothing AndAlso arr_FilterField.Count > 0 Then
				If dict_FilterField.TrimStart().StartsWith("[") Then
					Dim filterArray As New Global.pdf4net_symbol000051.pdf4net_symbol00005()
					Dim i As Integer
					For i = 0 To arr_FilterField.Count - 1
						Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(i), Global.pdf4net_symbol000041.pdf4net_symbol000011)
						If obj IsNot Nothing Then
							filterArray.pdf4net_symbol00002().Add(obj.ego())
						Else
							' Nothing slots are filled with a new pdf4net_symbol000021, so
							' DecodeParms keeps one element per filter position.
							filterArray.pdf4net_symbol00002().Add(New Global.pdf4net_symbol00007.pdf4net_symbol000021())
						End If
					Next i
					imgPDFX.pdf4net_symbol00004().aof()("/DecodeParms") = filterArray
				Else
					Dim obj As Global.pdf4net_symbol000041.pdf4net_symbol000011 = DirectCast(arr_FilterField(0), Global.pdf4net_symbol000041.pdf4net_symbol000011)
					If obj IsNot Nothing Then
						imgPDFX.pdf4net_symbol00004().aof()("/DecodeParms") = obj.ego()
					End If
				End If
			End If
			' ********************************************************************************************************

			If dict_InterpolateField <> "" Then
				' Only the exact text "true" gives True under binary comparison; "True" or any
				' other value gives False.
				imgPDFX.pdf4net_symbol00004().ebx("/Interpolate", (dict_InterpolateField = "true"))
			End If

			If arr_BBoxField <> "" Then
				Dim bboxResult As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_BBoxField))
				imgPDFX.pdf4net_symbol00004().aof("/BBox", bboxResult)
			End If

			If Me.arr_MatrixField <> "" Then
				Dim matrixResult As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_MatrixField))
				imgPDFX.pdf4net_symbol00004().aof("/Matrix", matrixResult)
			End If

			If Me.strm_ImageMaskField <> "" Then
				' Same exact "true" test as Interpolate.
				imgPDFX.pdf4net_symbol00004().ebx("/ImageMask", (strm_ImageMaskField = "true"))
			End If

			If bmp_SMaskField IsNot Nothing Then
				imgPDFX.pdf4net_symbol00004().aof()("/SMask") = bmp_SMaskField.ToCryptoImage()
			End If

			' MASK is another image (a stencil mask or a dynamic one)
			If bmp_MaskField IsNot Nothing Then
				imgPDFX.pdf4net_symbol00004().aof()("/Mask") = bmp_MaskField.ToCryptoImage()
			End If

			' MASK is an options array to mask some color bytes when rendering
			If arr_Mask_ColorIntervals <> "" Then
				Dim maskResult As Single() = Global.pdf4net_symbol000011.pdf4net_symbol00002.efy(System.Text.Encoding.ASCII.GetBytes(arr_Mask_ColorIntervals))
				imgPDFX.pdf4net_symbol00004().aof("/Mask", maskResult)
			End If

			Return imgPDFX
		End Function

#End Region

	End Class

End Namespace
