Imports System.Globalization
Imports System.Text
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser

Namespace GARSALIX.Components.PDF4NET.PDFFile

	''' <summary>
	''' A dictionary copied from a source file, read through properties named after its keys.
	''' Unchanged, it is written as the copy it is. The views below are made from an entry of
	''' another one, whether the entry holds the dictionary or refers to it.
	''' </summary>
	Friend Class PDFImportedDictionaryType
		Inherits PDFImportedStream

		''' <summary>
		''' The text of a string entry, "" when the key is absent or holds no string.
		''' </summary>
		Friend Function GetText(ByVal key As String) As String
			Dim value As Byte() = GetEntry(key)
			If value Is Nothing OrElse value.Length = 0 OrElse (value(0) <> AscW("("c) AndAlso value(0) <> AscW("<"c)) Then Return ""
			Return PdfCore.PdfUtils.DecodeText(PdfCore.PdfUtils.DecodeStringToken(value))
		End Function

		''' <summary>
		''' The data of a stream with its filters undone; Nothing for a dictionary.
		''' </summary>
		Friend Function DecodeBytes() As Byte()
			If Contents Is Nothing OrElse SourceFile Is Nothing Then Return Contents
			Return SourceFile.DecodeStream(Contents, Dictionary)
		End Function

		Friend Function GetNumber(ByVal key As String, ByVal absent As Single) As Single
			Dim result As Single
			If Single.TryParse(GetName(key), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return result
			Return absent
		End Function

		''' <summary>
		''' The source object number an entry refers to ("12 0 R" gives 12), or -1.
		''' </summary>
		Friend Function GetReference(ByVal key As String) As Integer
			Dim entries As pdf4net_symbol000041.pdf4net_symbol00005 = Me.Dictionary
			If entries Is Nothing OrElse entries(key) Is Nothing OrElse Not PDFParser.IsIndirectReference(entries(key)) Then Return -1
			Dim number As Integer, generation As Integer
			PDFParser.ParseReference(entries(key), number, generation)
			Return number
		End Function

		''' <summary>
		''' The value an entry holds or refers to, copied as an object of kind; Nothing when absent.
		''' </summary>
		Friend Function GetView(ByVal key As String, ByVal kind As Type) As PDFImportedStream
			If SourceFile Is Nothing Then Return Nothing
			Dim number As Integer = GetReference(key)
			If number <> -1 Then Return SourceFile.ImportObject(number, kind)
			Dim value As Byte() = GetEntry(key)
			If value Is Nothing Then Return Nothing
			Return LoadView(value, kind)
		End Function

		''' <summary>
		''' The elements of an array entry, each copied as an object of kind.
		''' </summary>
		Friend Function GetViews(ByVal key As String, ByVal kind As Type) As ArrayList
			Dim result As New ArrayList()
			Dim value As Byte() = GetEntry(key)
			If SourceFile Is Nothing OrElse value Is Nothing OrElse PDFParser.GetTokenType(value) <> Global.pdf4net_symbol00006.PdfTokenType.Array Then Return result
			For Each element As Byte() In PDFParser.ParseArray(value)
				If PDFParser.IsIndirectReference(element) Then
					Dim number As Integer, generation As Integer
					PDFParser.ParseReference(element, number, generation)
					result.Add(SourceFile.ImportObject(number, kind))
				Else
					result.Add(LoadView(element, kind))
				End If
			Next
			Return result
		End Function

		Private Function LoadView(ByVal value As Byte(), ByVal kind As Type) As PDFImportedStream
			Dim view As PDFImportedStream = CType(Activator.CreateInstance(kind, True), PDFImportedStream)
			view.Load(SourceFile, -1, value, Nothing)
			Return view
		End Function

		''' <summary>
		''' A view that stands for the object an entry refers to, by its number only (a page is
		''' not copied with the objects that refer to it).
		''' </summary>
		Friend Function GetReferenceView(ByVal key As String) As PDFImportedDictionaryType
			Dim number As Integer = GetReference(key)
			If number = -1 Then Return Nothing
			Dim view As New PDFImportedDictionaryType()
			view.SourceObjectNumber = number
			Return view
		End Function
	End Class

	''' <summary>
	''' An annotation copied from a source file (/Type /Annot), read through the keys the
	''' annotation classes import. An annotation that is not converted is written as copied.
	''' </summary>
	Friend Class PDFImportedAnnotation
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property Subtype() As String
			Get
				Return GetName("/Subtype")
			End Get
		End Property

		''' <summary>
		''' The annotation flags (/F), -1 when absent.
		''' </summary>
		Friend ReadOnly Property Flag() As Integer
			Get
				Return CInt(GetNumber("/F", -1))
			End Get
		End Property

		''' <summary>
		''' The rectangle as written, "[llx lly urx ury]".
		''' </summary>
		Friend ReadOnly Property Rect() As String
			Get
				Return GetName("/Rect")
			End Get
		End Property

		''' <summary>
		''' The media box of the page the annotation is on (/P), in points; empty when the page is
		''' not imported.
		''' </summary>
		Friend ReadOnly Property Bounds() As RectangleF
			Get
				If SourceFile Is Nothing OrElse GetReference("/P") = -1 Then Return RectangleF.Empty
				Dim page As PDFImportedPage = SourceFile.GetImportedPage(GetReference("/P"))
				If page Is Nothing OrElse page.Mediabox Is Nothing Then Return RectangleF.Empty
				Return RectangleF.FromLTRB(page.Mediabox.LLX, page.Mediabox.LLY, page.Mediabox.URX, page.Mediabox.URY)
			End Get
		End Property

		Friend ReadOnly Property T() As String
			Get
				Return GetText("/T")
			End Get
		End Property

		Friend Shadows ReadOnly Property Contents() As String
			Get
				Return GetText("/Contents")
			End Get
		End Property

		Friend ReadOnly Property Subj() As String
			Get
				Return GetText("/Subj")
			End Get
		End Property

		Friend ReadOnly Property NM() As String
			Get
				Return GetText("/NM")
			End Get
		End Property

		''' <summary>
		''' The date of the last change as written (D:YYYYMMDDHHmmSS...).
		''' </summary>
		Friend ReadOnly Property M() As String
			Get
				Return GetText("/M")
			End Get
		End Property

		''' <summary>
		''' The opacity (/CA) from 0 to 1, -1 when absent.
		''' </summary>
		Friend ReadOnly Property CA() As Single
			Get
				Return GetNumber("/CA", -1.0F)
			End Get
		End Property

		''' <summary>
		''' "true", "false" or "".
		''' </summary>
		Friend ReadOnly Property Open() As String
			Get
				Return GetName("/Open")
			End Get
		End Property

		''' <summary>
		''' The color array as written, such as "[1 0 0]"; "" when absent.
		''' </summary>
		Friend ReadOnly Property C() As String
			Get
				Return GetName("/C")
			End Get
		End Property

		''' <summary>
		''' The border style dictionary (/BS); Nothing when absent.
		''' </summary>
		Friend ReadOnly Property Border() As PDFBorderStyleDictionary
			Get
				Dim style As PDFImportedDictionaryType = CType(GetView("/BS", GetType(PDFImportedDictionaryType)), PDFImportedDictionaryType)
				If style Is Nothing Then Return Nothing
				Dim result As New PDFBorderStyleDictionary()
				result.Width = style.GetNumber("/W", 1.0F)
				result.Style = style.GetName("/S")
				result.DashPattern = style.GetName("/D")
				Return result
			End Get
		End Property

		''' <summary>
		''' The border array (/Border) as written, "[h v width dash]"; "" when absent.
		''' </summary>
		Friend ReadOnly Property BS() As String
			Get
				Return GetName("/Border")
			End Get
		End Property

		''' <summary>
		''' The icon name, such as "/Note".
		''' </summary>
		Friend ReadOnly Property Name() As String
			Get
				Return GetName("/Name")
			End Get
		End Property

		Friend ReadOnly Property H() As String
			Get
				Return GetName("/H")
			End Get
		End Property

		Friend ReadOnly Property DA() As String
			Get
				Return GetText("/DA")
			End Get
		End Property

		Friend ReadOnly Property QuadPoints() As String
			Get
				Return GetName("/QuadPoints")
			End Get
		End Property

		''' <summary>
		''' The reply type name (/RT), "/R" or "/Group".
		''' </summary>
		Friend ReadOnly Property RT() As String
			Get
				Return GetName("/RT")
			End Get
		End Property

		''' <summary>
		''' The source object number of the annotation this one replies to (/IRT), -1 for none.
		''' </summary>
		Friend ReadOnly Property IRT() As Integer
			Get
				Return GetReference("/IRT")
			End Get
		End Property

		Friend ReadOnly Property Popup() As PDFImportedAnnotation
			Get
				Return CType(GetView("/Popup", GetType(PDFImportedAnnotation)), PDFImportedAnnotation)
			End Get
		End Property

		''' <summary>
		''' The page the annotation is on (/P), by its number in the source file.
		''' </summary>
		Friend ReadOnly Property P() As PDFImportedDictionaryType
			Get
				Return GetReferenceView("/P")
			End Get
		End Property

		''' <summary>
		''' The /P entry as written, "12 0 R".
		''' </summary>
		Friend ReadOnly Property PageReference() As String
			Get
				Return GetName("/P")
			End Get
		End Property

		''' <summary>
		''' The action the annotation starts (/A).
		''' </summary>
		Friend ReadOnly Property A() As PDFRestoredAction
			Get
				Return CType(GetView("/A", GetType(PDFRestoredAction)), PDFRestoredAction)
			End Get
		End Property

		''' <summary>
		''' The destination of a link (/Dest), an array or a name.
		''' </summary>
		Friend ReadOnly Property Dest() As PDFRestoredDestination
			Get
				Return CType(GetView("/Dest", GetType(PDFRestoredDestination)), PDFRestoredDestination)
			End Get
		End Property

		''' <summary>
		''' The URI of a link that carries it outside an action.
		''' </summary>
		Friend ReadOnly Property URI() As String
			Get
				Return GetText("/URI")
			End Get
		End Property

		''' <summary>
		''' The appearance dictionary (/AP), whose N is the normal appearance.
		''' </summary>
		Friend ReadOnly Property APNormal() As PDFImportedAppearance
			Get
				Return CType(GetView("/AP", GetType(PDFImportedAppearance)), PDFImportedAppearance)
			End Get
		End Property

		''' <summary>
		''' The callout line (/CL) of a free text annotation: its start, knee and end point. With
		''' four numbers the line has no knee, and CK is the start point.
		''' </summary>
		Friend ReadOnly Property CP() As PointF
			Get
				Return CalloutPoint(0)
			End Get
		End Property

		Friend ReadOnly Property CK() As PointF
			Get
				Return CalloutPoint(If(CalloutNumbers().Length >= 6, 1, 0))
			End Get
		End Property

		Friend ReadOnly Property CL() As PointF
			Get
				Return CalloutPoint(CalloutNumbers().Length \ 2 - 1)
			End Get
		End Property

		Private Function CalloutNumbers() As Single()
			Dim result As New List(Of Single)
			Dim value As Byte() = GetEntry("/CL")
			If value IsNot Nothing AndAlso PDFParser.GetTokenType(value) = Global.pdf4net_symbol00006.PdfTokenType.Array Then
				For Each element As Byte() In PDFParser.ParseArray(value)
					Dim number As Single
					If Single.TryParse(Encoding.ASCII.GetString(element), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then result.Add(number)
				Next
			End If
			Return result.ToArray()
		End Function

		Private Function CalloutPoint(ByVal index As Integer) As PointF
			Dim numbers As Single() = CalloutNumbers()
			If index < 0 OrElse 2 * index + 1 >= numbers.Length Then Return PointF.Empty
			Return New PointF(numbers(2 * index), numbers(2 * index + 1))
		End Function

		''' <summary>
		''' The file specification of a file attachment (/FS).
		''' </summary>
		Friend ReadOnly Property FS() As PDFImportedFileSpec
			Get
				Return CType(GetView("/FS", GetType(PDFImportedFileSpec)), PDFImportedFileSpec)
			End Get
		End Property
	End Class

	''' <summary>
	''' An action dictionary, copied from a source file or made for a link's destination (S and D
	''' set). PDFAction wraps it into an action of its subtype.
	''' </summary>
	Friend Class PDFRestoredAction
		Inherits PDFImportedDictionaryType

		Private m_subtype As String
		Private m_destination As PDFRestoredDestination

		''' <summary>
		''' The subtype (/S), such as "/GoTo"; for a rendition action, the action read as the movie
		''' it plays.
		''' </summary>
		Friend Property S() As Object
			Get
				If Subtype = "/Rendition" Then Return CType(GetView("/R", GetType(PDFImportedMovieAction)), PDFImportedMovieAction)
				Return Subtype
			End Get
			Set(ByVal value As Object)
				m_subtype = CStr(value)
			End Set
		End Property

		Friend ReadOnly Property Subtype() As String
			Get
				If m_subtype IsNot Nothing Then Return m_subtype
				Return GetName("/S")
			End Get
		End Property

		''' <summary>
		''' The destination (/D).
		''' </summary>
		Friend Property DestArray() As PDFRestoredDestination
			Get
				If m_destination IsNot Nothing Then Return m_destination
				Return CType(GetView("/D", GetType(PDFRestoredDestination)), PDFRestoredDestination)
			End Get
			Set(ByVal value As PDFRestoredDestination)
				m_destination = value
			End Set
		End Property

		Friend ReadOnly Property URI() As String
			Get
				Return GetText("/URI")
			End Get
		End Property

		''' <summary>
		''' The actions that follow this one (/Next), one or an array.
		''' </summary>
		Friend ReadOnly Property [Next]() As ArrayList
			Get
				If GetName("/Next").StartsWith("[") Then Return GetViews("/Next", GetType(PDFRestoredAction))
				Dim result As New ArrayList()
				Dim nextAction As PDFImportedStream = GetView("/Next", GetType(PDFRestoredAction))
				If nextAction IsNot Nothing Then result.Add(nextAction)
				Return result
			End Get
		End Property

		''' <summary>
		''' The file specification of a launch, remote go-to or submit action, when it is a
		''' dictionary; FS when it is a plain string.
		''' </summary>
		Friend ReadOnly Property file() As PDFImportedFileSpec
			Get
				If GetName("/F").StartsWith("(") OrElse GetName("/F").StartsWith("<") AndAlso Not GetName("/F").StartsWith("<<") Then Return Nothing
				Return CType(GetView("/F", GetType(PDFImportedFileSpec)), PDFImportedFileSpec)
			End Get
		End Property

		Friend ReadOnly Property FS() As String
			Get
				Return GetText("/F")
			End Get
		End Property

		''' <summary>
		''' The script of a JavaScript action when it is a string; Stream when it is a stream.
		''' </summary>
		Friend ReadOnly Property JS() As String
			Get
				Return GetText("/JS")
			End Get
		End Property

		Friend ReadOnly Property Stream() As PDFImportedEmbeddedFileStream
			Get
				If GetReference("/JS") = -1 Then Return Nothing
				Return CType(GetView("/JS", GetType(PDFImportedEmbeddedFileStream)), PDFImportedEmbeddedFileStream)
			End Get
		End Property

		''' <summary>
		''' The flags of a submit form action (/Flags), -1 when absent.
		''' </summary>
		Friend ReadOnly Property SubmitFlags() As Integer
			Get
				Return CInt(GetNumber("/Flags", -1))
			End Get
		End Property

		Friend ReadOnly Property ResetFlags() As Integer
			Get
				Return CInt(GetNumber("/Flags", -1))
			End Get
		End Property

		''' <summary>
		''' The names of the fields a reset form action resets (/Fields); references to fields
		''' give their /T.
		''' </summary>
		Friend ReadOnly Property ResetFormFields() As ArrayList
			Get
				Dim result As New ArrayList()
				Dim value As Byte() = GetEntry("/Fields")
				If value Is Nothing OrElse PDFParser.GetTokenType(value) <> Global.pdf4net_symbol00006.PdfTokenType.Array Then Return result
				For Each element As Byte() In PDFParser.ParseArray(value)
					If SourceFile IsNot Nothing Then element = SourceFile.ResolveValue(element)
					If element IsNot Nothing AndAlso element.Length > 0 AndAlso (element(0) = AscW("("c) OrElse element(0) = AscW("<"c) AndAlso (element.Length < 2 OrElse element(1) <> AscW("<"c))) Then
						result.Add(PdfCore.PdfUtils.DecodeText(PdfCore.PdfUtils.DecodeStringToken(element)))
					ElseIf element IsNot Nothing AndAlso PDFParser.GetTokenType(element) = Global.pdf4net_symbol00006.PdfTokenType.Dictionary Then
						Dim field As pdf4net_symbol000041.pdf4net_symbol00005 = PDFParser.ParseDictionary(element, Nothing)
						If field("/T") IsNot Nothing Then result.Add(PdfCore.PdfUtils.DecodeText(PdfCore.PdfUtils.DecodeStringToken(field("/T"))))
					End If
				Next
				Return result
			End Get
		End Property

		''' <summary>
		''' The field a hide action shows or hides (/T) when named by a string.
		''' </summary>
		Friend ReadOnly Property FieldNameString() As String
			Get
				Return GetText("/T")
			End Get
		End Property

		''' <summary>
		''' The /H entry of a hide action: "true", "false" or "".
		''' </summary>
		Friend ReadOnly Property Flag() As String
			Get
				Return GetName("/H")
			End Get
		End Property

		''' <summary>
		''' The name of a named action (/N), such as "/NextPage".
		''' </summary>
		Friend ReadOnly Property NameData() As String
			Get
				Return GetName("/N")
			End Get
		End Property
	End Class

	''' <summary>
	''' A destination: an array [page /XYZ left top zoom] and the other fit forms, or a dictionary
	''' with /D holding one.
	''' </summary>
	Friend Class PDFRestoredDestination
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The element at index of the destination array, as written; "" when absent.
		''' </summary>
		Private Function Element(ByVal index As Integer) As String
			Dim value As Byte() = GetElement(index)
			If value Is Nothing AndAlso Dictionary IsNot Nothing Then
				Dim inner As PDFRestoredDestination = CType(GetView("/D", GetType(PDFRestoredDestination)), PDFRestoredDestination)
				If inner IsNot Nothing Then Return inner.Element(index)
			End If
			If value Is Nothing Then Return ""
			Return Encoding.ASCII.GetString(value).Trim()
		End Function

		''' <summary>
		''' The fit form: /XYZ, /Fit, /FitH, /FitV, /FitR, /FitB, /FitBH or /FitBV.
		''' </summary>
		Friend ReadOnly Property MagnificationMode() As GARSALIX.Components.PDF4NET.Actions.MagnificationMode
			Get
				Dim name As String = Element(1).TrimStart("/"c)
				Try
					Return CType([Enum].Parse(GetType(GARSALIX.Components.PDF4NET.Actions.MagnificationMode), name, True), GARSALIX.Components.PDF4NET.Actions.MagnificationMode)
				Catch
					Return GARSALIX.Components.PDF4NET.Actions.MagnificationMode.XYZ
				End Try
			End Get
		End Property

		''' <summary>
		''' The numbers of the destination by their place in each fit form; "" when the form has
		''' none there.
		''' </summary>
		Friend ReadOnly Property LeftArray() As String
			Get
				Select Case Element(1)
					Case "/XYZ", "/FitV", "/FitBV", "/FitR"
						Return Element(2)
				End Select
				Return ""
			End Get
		End Property

		Friend ReadOnly Property TopArray() As String
			Get
				Select Case Element(1)
					Case "/XYZ"
						Return Element(3)
					Case "/FitH", "/FitBH"
						Return Element(2)
					Case "/FitR"
						Return Element(5)
				End Select
				Return ""
			End Get
		End Property

		Friend ReadOnly Property BottomArray() As String
			Get
				If Element(1) = "/FitR" Then Return Element(3)
				Return ""
			End Get
		End Property

		Friend ReadOnly Property RightArray() As String
			Get
				If Element(1) = "/FitR" Then Return Element(4)
				Return ""
			End Get
		End Property

		Friend ReadOnly Property ZoomArray() As String
			Get
				If Element(1) = "/XYZ" Then Return Element(4)
				Return ""
			End Get
		End Property

		''' <summary>
		''' The page number of a remote destination (an integer first element), -1 otherwise.
		''' </summary>
		Friend ReadOnly Property PageNumber() As Integer
			Get
				Dim number As Integer
				If Integer.TryParse(Element(0), NumberStyles.Integer, CultureInfo.InvariantCulture, number) Then Return number
				Return -1
			End Get
		End Property

		''' <summary>
		''' The media rendition (/MR) a dictionary destination names.
		''' </summary>
		Friend ReadOnly Property MR() As PDFImportedRenditionDictionary
			Get
				Return CType(GetView("/MR", GetType(PDFImportedRenditionDictionary)), PDFImportedRenditionDictionary)
			End Get
		End Property
	End Class

	''' <summary>
	''' The rendition a rendition action plays (/R), read as a movie: its clip file, type, play
	''' settings.
	''' </summary>
	Friend Class PDFImportedMovieAction
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The rendition's kind (/S): /MR for a media rendition.
		''' </summary>
		Friend ReadOnly Property RenditionType() As String
			Get
				Return GetName("/S")
			End Get
		End Property

		Friend ReadOnly Property Rendition() As PDFImportedRenditionDictionary
			Get
				Return CType(GetView("/C", GetType(PDFImportedRenditionDictionary)), PDFImportedRenditionDictionary)
			End Get
		End Property

		''' <summary>
		''' The name of the clip's file (/C /D /F).
		''' </summary>
		Friend ReadOnly Property F() As String
			Get
				If Rendition Is Nothing OrElse Rendition.C Is Nothing Then Return ""
				Return Rendition.C.EncodedFilePath
			End Get
		End Property

		Friend ReadOnly Property PlayParameters() As PDFImportedPlayParameters
			Get
				Return CType(GetView("/P", GetType(PDFImportedPlayParameters)), PDFImportedPlayParameters)
			End Get
		End Property
	End Class

	''' <summary>
	''' A media clip (/Type /MediaClip): content type, data and must-honor criteria.
	''' </summary>
	Friend Class PDFImportedRenditionDictionary
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The content type (/CT), such as "video/mpeg".
		''' </summary>
		Friend ReadOnly Property CT() As String
			Get
				Return GetText("/CT")
			End Get
		End Property

		''' <summary>
		''' The clip itself: its data (/D) read as a file specification.
		''' </summary>
		Friend ReadOnly Property C() As PDFImportedMediaData
			Get
				Return CType(GetView("/D", GetType(PDFImportedMediaData)), PDFImportedMediaData)
			End Get
		End Property

		Friend ReadOnly Property MH() As PDFImportedCriteria
			Get
				Return CType(GetView("/MH", GetType(PDFImportedCriteria)), PDFImportedCriteria)
			End Get
		End Property
	End Class

	''' <summary>
	''' The data of a media clip: a file specification with its embedded files (D), or a stream
	''' (DecodeBytes).
	''' </summary>
	Friend Class PDFImportedMediaData
		Inherits PDFImportedFileSpec

		Friend ReadOnly Property D() As PDFImportedEmbeddedFiles
			Get
				Return EF
			End Get
		End Property
	End Class

	Friend Class PDFImportedCriteria
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The entries of the /C array.
		''' </summary>
		Friend ReadOnly Property C() As ArrayList
			Get
				Return GetViews("/C", GetType(PDFRestoredTitle))
			End Get
		End Property
	End Class

	''' <summary>
	''' A title shown with a media object: its text and the font it is drawn with.
	''' </summary>
	Friend Class PDFRestoredTitle
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property Font() As PDFFontObject
			Get
				Return CType(GetView("/Font", GetType(PDFFontObject)), PDFFontObject)
			End Get
		End Property
	End Class

	''' <summary>
	''' Media play parameters (/Type /MediaPlayParams); Settings are the best-effort ones (/BE),
	''' else the must-honor ones (/MH).
	''' </summary>
	Friend Class PDFImportedPlayParameters
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property Settings() As PDFImportedPlaySettings
			Get
				Dim result As PDFImportedStream = GetView("/BE", GetType(PDFImportedPlaySettings))
				If result Is Nothing Then result = GetView("/MH", GetType(PDFImportedPlaySettings))
				Return CType(result, PDFImportedPlaySettings)
			End Get
		End Property
	End Class

	Friend Class PDFImportedPlaySettings
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' Whether the player shows its controls (/C): "true", "false" or "".
		''' </summary>
		Friend ReadOnly Property ShowControls() As String
			Get
				Return GetName("/C")
			End Get
		End Property

		Friend ReadOnly Property Duration() As PDFImportedMediaDuration
			Get
				Return CType(GetView("/D", GetType(PDFImportedMediaDuration)), PDFImportedMediaDuration)
			End Get
		End Property
	End Class

	''' <summary>
	''' A media duration (/Type /MediaDuration): /S /I intrinsic, /F infinite or /T with a
	''' timespan.
	''' </summary>
	Friend Class PDFImportedMediaDuration
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property Subtype() As String
			Get
				Return GetName("/S")
			End Get
		End Property

		Friend ReadOnly Property Time() As PDFImportedTimespan
			Get
				Return CType(GetView("/T", GetType(PDFImportedTimespan)), PDFImportedTimespan)
			End Get
		End Property
	End Class

	Friend Class PDFImportedTimespan
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The number of seconds (/V).
		''' </summary>
		Friend ReadOnly Property Value() As Single
			Get
				Return GetNumber("/V", 0)
			End Get
		End Property
	End Class

	''' <summary>
	''' A file specification (/Type /Filespec): its name and embedded files.
	''' </summary>
	Friend Class PDFImportedFileSpec
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' The file name: /UF, else /F.
		''' </summary>
		Friend ReadOnly Property EncodedFilePath() As String
			Get
				If GetText("/UF") <> "" Then Return GetText("/UF")
				Return GetText("/F")
			End Get
		End Property

		Friend ReadOnly Property EF() As PDFImportedEmbeddedFiles
			Get
				Return CType(GetView("/EF", GetType(PDFImportedEmbeddedFiles)), PDFImportedEmbeddedFiles)
			End Get
		End Property
	End Class

	''' <summary>
	''' The embedded files dictionary (/EF) of a file specification.
	''' </summary>
	Friend Class PDFImportedEmbeddedFiles
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property F() As PDFImportedEmbeddedFileStream
			Get
				Return CType(GetView("/F", GetType(PDFImportedEmbeddedFileStream)), PDFImportedEmbeddedFileStream)
			End Get
		End Property
	End Class

	''' <summary>
	''' A stream copied from a source file, read decoded: an embedded file or a script.
	''' </summary>
	Friend Class PDFImportedEmbeddedFileStream
		Inherits PDFImportedDictionaryType

		''' <summary>
		''' Where the file's bytes start in DecodeBytes: always 0, the data is the file.
		''' </summary>
		Friend ReadOnly Property DecodedStreamStart() As Integer
			Get
				Return 0
			End Get
		End Property

		''' <summary>
		''' The stream's filter is undone in StreamData already.
		''' </summary>
		Friend Shadows ReadOnly Property Filter() As String
			Get
				Return ""
			End Get
		End Property

		Private Function Param(ByVal key As String) As String
			Dim params As PDFImportedDictionaryType = CType(GetView("/Params", GetType(PDFImportedDictionaryType)), PDFImportedDictionaryType)
			If params Is Nothing Then Return ""
			Return params.GetText(key)
		End Function

		Friend ReadOnly Property CreationDate() As String
			Get
				Return Param("/CreationDate")
			End Get
		End Property

		Friend ReadOnly Property ModificationDate() As String
			Get
				Return Param("/ModDate")
			End Get
		End Property
	End Class

	''' <summary>
	''' An appearance dictionary (/AP); N is its normal appearance stream.
	''' </summary>
	Friend Class PDFImportedAppearance
		Inherits PDFImportedDictionaryType

		Friend ReadOnly Property N() As PDFImportedAppearanceStream
			Get
				Return CType(GetView("/N", GetType(PDFImportedAppearanceStream)), PDFImportedAppearanceStream)
			End Get
		End Property
	End Class

	''' <summary>
	''' An appearance stream (a form XObject) copied from a source file.
	''' </summary>
	Friend Class PDFImportedAppearanceStream
		Inherits PDFImportedDictionaryType
	End Class

End Namespace
