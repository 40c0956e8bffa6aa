' Defines the abstract base for page annotations, holding the geometry, border, colour, opacity,
' action, appearance and metadata that every annotation type shares, and builds concrete
' annotations from parsed imported annotation dictionaries. FromImported picks a per-type Import
' function by subtype string, then applies the flags and the page-relative rectangle to whatever
' that function built. Imported vertical coordinates are flipped against a page or bounds height,
' so the stored geometry is measured from the top. On save, AssignObjectToFirstPage and
' AssignObjectID pass the call on to the owned border, action and appearance objects. The two
' overrides at the end send the page writer into savePDFObjectToStream and saveOffsetsToFile,
' which subclasses override to write their extra objects.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Actions
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports PDFInternal
Imports PDFFileSpecs
Imports PDFMediaActions
Imports PDFSupport
Imports PDFAppearances
Imports PDFRenditions
Imports PDFContentStreams
Imports PDFParser
Imports PDFArrays
Imports PDFAppearanceDictionary = GARSALIX.Components.PDF4NET.PDFFile.PDFImportedAppearance
Imports PDFUnparsedContent = pdf4net_symbol00003.RawContentStreamObject
Imports ArrayParser = pdf4net_symbol000011.PDFSyntacticParser
Imports PDFImportedFont = GARSALIX.Components.PDF4NET.PDFFile.PDFFontObject

Namespace GARSALIX.Components.PDF4NET.Annotations
	''' <summary>
	''' The base class for annotations loaded from PDF documents or created by Annotations API class.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public MustInherit Class PDFAnnotation
		Inherits PDFObject
		''' <summary>
		''' Stays -1 from the constructor until an Import function copies the source object number,
		''' so -1 marks an annotation that was not read from a document.
		''' </summary>
		Protected srcObjectID As Integer
		Protected Friend page As PDFPage

		Protected annotationBorder As PDFAnnotationBorder

		Protected _flags As AnnotationFlags

		Protected _left As Single
		Protected _top As Single
		Protected _width As Single
		Protected _height As Single
		Protected action As PDFAction

		Protected _borderColor As PDFColor

		''' <summary>
		''' Owned appearance content; it takes part in first-page assignment and object numbering
		''' together with apDictionary and action.
		''' </summary>
		Friend unparsedN As PDFUnparsedContent

		Friend apDictionary As PDFAppearanceDictionary

		Protected rotate As Integer

		Protected _id As String = ""
		Protected _lastModified As DateTime = DateTime.Now

		Protected _caption As String = ""

		Protected _contents As String = ""

		''' <summary>
		''' Percentage scale from 0 to 100, not the 0 to 1 range of the imported value; the Import
		''' functions multiply by 100 when they copy it.
		''' </summary>
		Protected _opacity As Single = 100.0F

		Friend Sub New()
			srcObjectID = -1
		End Sub

		Friend Property SourceObjectID() As Integer
			Get
				Return srcObjectID
			End Get
			Set(ByVal value As Integer)
				srcObjectID = value
			End Set
		End Property

		Friend Property ParentPage() As PDFPage
			Get
				Return page
			End Get
			Set(ByVal value As PDFPage)
				page = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the border of the annotation.
		''' </summary>
		Public Property Border() As PDFAnnotationBorder
			Get
				Return annotationBorder
			End Get
			Set(ByVal value As PDFAnnotationBorder)
				If annotationBorder IsNot value Then
					annotationBorder = value
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the identifier of the annotation.
		''' </summary>
		Public Property [ID]() As String
			Get
				Return _id
			End Get
			Set(ByVal value As String)
				_id = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets date of the last modification of the annotation.
		''' </summary>
		Public Property LastModified() As DateTime
			Get
				Return _lastModified
			End Get
			Set(ByVal value As DateTime)
				If value <> _lastModified Then
					_lastModified = value
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the caption of the annotation.
		''' </summary>
		Public Property Caption() As String
			Get
				Return _caption
			End Get
			Set(ByVal value As String)
				' Only a real change stamps the current time, so setting the same caption twice
				' keeps the earlier LastModified.
				If value <> _caption Then
					_caption = value
					_lastModified = DateTime.Now
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the text that will be displayed for this annotation. For example annotation of text type will display this text.
		''' </summary>
		Public Property Contents() As String
			Get
				Return _contents
			End Get
			Set(ByVal value As String)
				' Same rule as Caption: only a changed value moves LastModified to now, and an
				' Import function that sets LastModified afterwards overwrites that stamp.
				If value <> _contents Then
					_contents = value
					_lastModified = DateTime.Now
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the bit flags specifying various characteristics.
		''' </summary>
		Public Property Flags() As AnnotationFlags
			Get
				Return _flags
			End Get
			Set(ByVal value As AnnotationFlags)
				_flags = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the X coordinate of left top corner of the annotation.
		''' </summary>
		Public Property Left() As Single
			Get
				Return _left
			End Get
			Set(ByVal value As Single)
				_left = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the Y coordinate of left top corner of the annotation.
		''' </summary>
		Public Property Top() As Single
			Get
				Return _top
			End Get
			Set(ByVal value As Single)
				_top = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the width of the annotation.
		''' </summary>
		Public Property Width() As Single
			Get
				Return _width
			End Get
			Set(ByVal value As Single)
				_width = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the height of the annotation.
		''' </summary>
		Public Property Height() As Single
			Get
				Return _height
			End Get
			Set(ByVal value As Single)
				_height = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the position of left top corner of the annotation.
		''' </summary>
		Public Property Position() As PDFPoint
			Get
				' Built fresh from _left and _top on every read, so changing the returned point
				' does not move the annotation; assign a whole new position instead.
				Return New PDFPoint(_left, _top)
			End Get
			Set(ByVal value As PDFPoint)
				_left = value.X
				_top = value.Y
			End Set
		End Property

		''' <summary>
		''' Gets or sets the size of the annotation.
		''' </summary>
		Public Property Size() As SizeF
			Get
				' SizeF is a value type, so this returns a copy; editing it has no effect unless
				' it is assigned back.
				Return New SizeF(_width, _height)
			End Get
			Set(ByVal value As SizeF)
				_width = value.Width
				_height = value.Height
			End Set
		End Property

		''' <summary>
		''' Gets or sets the rectangle of the annotation.
		''' </summary>
		Public Property Rectangle() As RectangleF
			Get
				' Uses the same four fields as Position and Size, so setting any one of the three
				' changes what the other two report.
				Return New RectangleF(_left, _top, _width, _height)
			End Get
			Set(ByVal value As RectangleF)
				_left = value.Left
				_top = value.Top
				_width = value.Width
				_height = value.Height
			End Set
		End Property

		''' <summary>
		''' Gets or sets the border color of the annotation.
		''' </summary>
		Public Property BorderColor() As PDFColor
			Get
				Return _borderColor
			End Get
			Set(ByVal value As PDFColor)
				_borderColor = value
			End Set
		End Property

		Friend Property UnparsedNormalAppearance() As PDFUnparsedContent
			Get
				Return unparsedN
			End Get
			Set(ByVal value As PDFUnparsedContent)
				unparsedN = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the opacity level of the annotation.
		''' </summary>
		Public Property Opacity() As Single
			Get
				Return _opacity
			End Get
			Set(ByVal value As Single)
				_opacity = value

				' Clamps after storing, so 150 ends up as 100 and -5 ends up as 0; values in
				' between are kept unchanged.
				If _opacity < 0.0F Then
					_opacity = 0.0F
				End If
				If _opacity > 100.0F Then
					_opacity = 100.0F
				End If
			End Set
		End Property

		Friend Property AppearanceDictionary() As PDFAppearanceDictionary
			Get
				Return apDictionary
			End Get
			Set(ByVal value As PDFAppearanceDictionary)
				apDictionary = value
			End Set
		End Property

		Friend Property Rotation() As Integer
			Get
				Return rotate
			End Get
			Set(ByVal value As Integer)
				' Maps -1 to 0 and keeps every other value unchecked, so 90 stays 90 and 45 stays
				' 45.
				rotate = If(value = -1, 0, value)
			End Set
		End Property

		''' <summary>
		''' Does nothing in the base; annotation types that keep a bounding box override it.
		''' </summary>
		Friend Overridable Sub ResetBBox()

		End Sub

		Friend Overrides Sub ReadFormatedContent(ByRef r As Integer)
			MyBase.ReadFormatedContent(r)
		End Sub

		Friend Overrides Sub WriteFormatedContent(ByVal stream As Global.System.IO.Stream, ByRef r As Integer)
			MyBase.WriteFormatedContent(stream, r)
		End Sub

		Friend Shared Function FromImported(ByVal importedAnnotation As PDFImportedAnnotation, ByVal dstPage As PDFPage) As PDFAnnotation
			Dim result As PDFAnnotation = Nothing

			' The checks are separate Ifs rather than an ElseIf chain, but the subtype strings are
			' all different, so at most one importer runs; any other subtype leaves result as
			' Nothing.
			If importedAnnotation.Subtype = "/Screen" Then
				result = ImportMediaAnnotation(importedAnnotation)
			End If
			If importedAnnotation.Subtype = "/Link" Then
				result = ImportLink(importedAnnotation)
			End If
			If importedAnnotation.Subtype = "/Text" Then
				result = ImportText(importedAnnotation)
			End If
			If importedAnnotation.Subtype = "/FreeText" Then
				result = ImportFreeText(importedAnnotation)
			End If
			If importedAnnotation.Subtype = "/FileAttachment" Then
				result = ImportFileAttachment(importedAnnotation)
			End If

			' All four text-markup subtypes share one importer, which takes dstPage because it
			' flips quad points against the page height.
			If importedAnnotation.Subtype = "/Highlight" OrElse importedAnnotation.Subtype = "/Underline" OrElse importedAnnotation.Subtype = "/Squiggly" OrElse importedAnnotation.Subtype = "/StrikeOut" Then
				result = ImportMarkup(importedAnnotation, dstPage)
			End If

			If result IsNot Nothing Then
				' A Flag of -1 keeps the flags the new annotation already has; any other number is
				' cast straight to AnnotationFlags.
				If importedAnnotation.Flag <> -1 Then
					result.Flags = CType(importedAnnotation.Flag, AnnotationFlags)
				End If

				' The rectangle is applied after the subtype importer runs, so it replaces any
				' geometry that importer set.
				Dim rect As RectangleF = ImportUtils.ImportRect(importedAnnotation.Rect, dstPage)

				result.Rectangle = rect
			End If

			Return result
		End Function

		Friend Shared Function ImportMediaAnnotation(ByVal importedAnnotation As PDFImportedAnnotation) As PDFMovieAnnotation
			Dim movieAnnotation As New PDFMovieAnnotation()

			' Movie settings are read only when A is present; without it the annotation keeps its
			' defaults, and only the title font below can still be applied.
			If importedAnnotation.A IsNot Nothing Then
				Dim importedDictionary As PDFImportedDictionaryType = TryCast(movieAnnotation.Dictionary, PDFImportedDictionaryType)
				importedDictionary.SourceObjectNumber = importedAnnotation.A.SourceObjectNumber

				If importedAnnotation.A.S IsNot Nothing Then
					Dim movieActionDict As PDFImportedMovieAction = importedAnnotation.A.S

					movieAnnotation.MovieFile = movieActionDict.F
					' Rendition data is read only when RenditionType is exactly "/MR" and a
					' rendition object exists.
					If movieActionDict.RenditionType = "/MR" AndAlso movieActionDict.Rendition IsNot Nothing Then
						Dim renditionDict As PDFImportedRenditionDictionary = movieActionDict.Rendition

						movieAnnotation.MovieType = PDFMovieAnnotation.GetMovieTypeEnum(renditionDict.CT)

						If renditionDict.C IsNot Nothing Then
							movieAnnotation.MovieData = renditionDict.C.DecodeBytes()
						End If

						' When C.D.F is present, its extracted bytes, starting at
						' DecodedStreamStart, replace the MovieData decoded from C on the line
						' above.
						If renditionDict.C IsNot Nothing AndAlso renditionDict.C.D IsNot Nothing AndAlso renditionDict.C.D.F IsNot Nothing Then
							movieAnnotation.MovieData = ImportUtils.ExtractBytes(renditionDict.C.D.F.DecodeBytes(), renditionDict.C.D.F.DecodedStreamStart)
						End If
					End If
					If movieActionDict.PlayParameters IsNot Nothing AndAlso movieActionDict.PlayParameters.Settings IsNot Nothing AndAlso movieActionDict.PlayParameters.Settings.ShowControls = "true" Then
						movieAnnotation.ShowPlayerControls = True
					End If
					' Any Duration entry turns player controls on, whatever ShowControls says;
					' "/F" gives a duration of 0, and "/T" with a Time gives that time's value.
					If movieActionDict.PlayParameters IsNot Nothing AndAlso movieActionDict.PlayParameters.Settings IsNot Nothing AndAlso movieActionDict.PlayParameters.Settings.Duration IsNot Nothing Then
						If movieActionDict.PlayParameters.Settings.Duration.Subtype = "/F" Then
							movieAnnotation.Duration = 0.0F
						End If
						If movieActionDict.PlayParameters.Settings.Duration.Subtype = "/T" AndAlso movieActionDict.PlayParameters.Settings.Duration.Time IsNot Nothing Then
							movieAnnotation.Duration = movieActionDict.PlayParameters.Settings.Duration.Time.Value
						End If
						movieAnnotation.ShowPlayerControls = True
					End If
				End If
			End If

			' Each level of the chain is checked for Nothing; only the first element of C is used,
			' and it must be a PDFRestoredTitle or the cast throws.
			If importedAnnotation.Dest IsNot Nothing AndAlso importedAnnotation.Dest.MR IsNot Nothing AndAlso importedAnnotation.Dest.MR.MH IsNot Nothing AndAlso importedAnnotation.Dest.MR.MH.C IsNot Nothing AndAlso importedAnnotation.Dest.MR.MH.C.Count > 0 Then
				Dim importedTitle As PDFRestoredTitle = CType(importedAnnotation.Dest.MR.MH.C(0), PDFRestoredTitle)

				movieAnnotation.SetAppearanceTitle(CType(importedTitle.Font, PDFImportedFont))
			End If

			Return movieAnnotation
		End Function

		Friend Shared Function ImportText(ByVal importedAnnotation As PDFImportedAnnotation) As PDFTextAnnotation
			Dim textAnnotation As New PDFTextAnnotation()

			textAnnotation.Author = importedAnnotation.T
			textAnnotation.Contents = importedAnnotation.Contents
			textAnnotation.Subject = importedAnnotation.Subj
			' A CA of -1 leaves Opacity at its default of 100; otherwise 0.25 becomes 25.
			If importedAnnotation.CA <> -1.0F Then
				textAnnotation.Opacity = importedAnnotation.CA * 100.0F
			End If
			' Open is True only for the exact string "true", so "True" or an empty value gives
			' False.
			textAnnotation.Open = importedAnnotation.Open = "true"
			If importedAnnotation.C <> "" Then
				textAnnotation.BorderColor = PDFColor.CreateColorFromComponents(importedAnnotation.C)
			End If
			textAnnotation.Border = PDFAnnotationBorder.Import(importedAnnotation.Border)
			If importedAnnotation.Name <> "" Then
				Try
					' Substring(1) drops the leading slash of the name before the enum lookup, and
					' Enum.Parse is case-sensitive here; a name with no matching member is kept
					' unchanged in PDFName instead.
					textAnnotation.Icon = CType(System.Enum.Parse(GetType(TextAnnotationIcon), importedAnnotation.Name.Substring(1)), TextAnnotationIcon)
				Catch
					textAnnotation.PDFName = importedAnnotation.Name
				End Try
			End If
			textAnnotation.ID = importedAnnotation.NM
			' Set after Contents, so the parsed date replaces the current-time stamp that the
			' Contents setter just wrote.
			textAnnotation.LastModified = PdfCore.PdfUtils.ParsePdfDate(importedAnnotation.M)

			If importedAnnotation.Popup IsNot Nothing Then
				Dim x As Single = 0
				Dim y As Single = 0
				Dim x1 As Single = 0
				Dim y1 As Single = 0
				' The four parsed values are read as x, y, x1, y1 and flipped against
				' Bounds.Height: Rect values 100 200 300 400 with a height of 800 give
				' RectangleF(100, 400, 200, 200).
				ArrayParser.ParseRectangle(System.Text.Encoding.ASCII.GetBytes(importedAnnotation.Popup.Rect), x, y, x1, y1)
				textAnnotation.PopupRectangle = New RectangleF(x, importedAnnotation.Bounds.Height - y1, x1 - x, y1 - y)
				' The popup's own flag is read only when the annotation is closed, so either one
				' being "true" opens it.
				If Not textAnnotation.Open Then
					textAnnotation.Open = importedAnnotation.Popup.Open = "true"
				End If
			End If
			textAnnotation.ReplyTypeValue = importedAnnotation.RT
			textAnnotation.ReplyToSourceObjectID = importedAnnotation.IRT

			textAnnotation.SourceObjectID = importedAnnotation.SourceObjectNumber
			' Without P, the source page ID and page reference stay unset, even though
			' SourceObjectID is still copied.
			If importedAnnotation.P IsNot Nothing Then
				textAnnotation.SrcPageObjectID = importedAnnotation.P.SourceObjectNumber
				textAnnotation.SourcePageReference = importedAnnotation.PageReference
			End If

			Return textAnnotation
		End Function

		Friend Shared Function ImportFreeText(ByVal importedAnnotation As PDFImportedAnnotation) As PDFFreeTextAnnotation
			Dim freeTextAnnotation As New PDFFreeTextAnnotation()

			freeTextAnnotation.Caption = importedAnnotation.T
			freeTextAnnotation.Contents = importedAnnotation.Contents
			freeTextAnnotation.SubjectText = importedAnnotation.Subj
			If importedAnnotation.CA <> -1.0F Then
				freeTextAnnotation.Opacity = importedAnnotation.CA * 100.0F
			End If
			' C sets the fill colour here, not the border colour as in the other importers; the
			' border colour comes from the DA string instead.
			If importedAnnotation.C.Length > 0 Then
				freeTextAnnotation.FillColor = PDFColor.CreateColorFromComponents(importedAnnotation.C)
			End If
			If importedAnnotation.DA.Length > 0 Then
				Try
					' A DA string that ParseDAColor cannot read is ignored, leaving BorderColor at
					' its default.
					freeTextAnnotation.BorderColor = ImportUtils.ParseDAColor(importedAnnotation.DA)
				Catch
				End Try
			End If

			freeTextAnnotation.Border = PDFAnnotationBorder.Import(importedAnnotation.Border)

			If importedAnnotation.APNormal IsNot Nothing AndAlso importedAnnotation.APNormal.N IsNot Nothing Then
				' The form draws the source appearance between q and Q, so the canvas state around it
				' is as it was.
				freeTextAnnotation.FormXObject = New PDFFormXObject(ImportUtils.ImportContent(importedAnnotation.APNormal.N))
			End If

			freeTextAnnotation.DefaultAppearance = importedAnnotation.DA
			' Text colour and font are always black Helvetica 9, whatever DA contains; DA is only
			' stored as DefaultAppearance.
			freeTextAnnotation.TextColor = New PDFColor(CByte(0), CByte(0), CByte(0))
			freeTextAnnotation.Font = New PDFFont(FontFace.Helvetica, 9.0F)

			freeTextAnnotation.CalloutPoint1 = importedAnnotation.CP
			freeTextAnnotation.CalloutKnee = importedAnnotation.CK
			freeTextAnnotation.CalloutPoint2 = importedAnnotation.CL
			' SubjectText was already set unconditionally, but Subject is set only when Subj is
			' not empty.
			If importedAnnotation.Subj.Length > 0 Then
				freeTextAnnotation.Subject = importedAnnotation.Subj
			End If
			' With no date string, LastModified keeps the time stamped by the Caption and Contents
			' setters above.
			If importedAnnotation.M.Length > 0 Then
				freeTextAnnotation.LastModified = PdfCore.PdfUtils.ParsePdfDate(importedAnnotation.M)
			End If

			Return freeTextAnnotation
		End Function

		Friend Shared Function ImportFileAttachment(ByVal importedAnnotation As PDFImportedAnnotation) As PDFFileAttachmentAnnotation
			Dim fileAttachmentAnnotation As New PDFFileAttachmentAnnotation()

			fileAttachmentAnnotation.Caption = importedAnnotation.T
			fileAttachmentAnnotation.Contents = importedAnnotation.Contents
			If importedAnnotation.CA <> -1.0F Then
				fileAttachmentAnnotation.Opacity = importedAnnotation.CA * 100.0F
			End If
			If importedAnnotation.C <> "" Then
				fileAttachmentAnnotation.BorderColor = PDFColor.CreateColorFromComponents(importedAnnotation.C)
			End If
			fileAttachmentAnnotation.Border = PDFAnnotationBorder.Import(importedAnnotation.Border)

			If importedAnnotation.Name <> "" Then
				Try
					fileAttachmentAnnotation.Icon = CType([Enum].Parse(GetType(FileAttachmentAnnotationIcon), importedAnnotation.Name.Substring(1)), FileAttachmentAnnotationIcon)
				Catch
					' Unlike text annotations, an unknown icon name is not kept but replaced by
					' None.
					fileAttachmentAnnotation.Icon = FileAttachmentAnnotationIcon.None
				End Try
			End If

			fileAttachmentAnnotation.ID = importedAnnotation.NM
			fileAttachmentAnnotation.LastModified = PdfCore.PdfUtils.ParsePdfDate(importedAnnotation.M)

			Dim importedFile As PDFImportedFileSpec = importedAnnotation.FS
			If importedFile IsNot Nothing Then
				fileAttachmentAnnotation.File = importedFile.EncodedFilePath
				fileAttachmentAnnotation.FileData = ImportUtils.ExtractBytes(importedFile.EF.F.DecodeBytes(), importedFile.EF.F.DecodedStreamStart)
				Dim createdDate As DateTime = PdfCore.PdfUtils.ParsePdfDate(importedFile.EF.F.CreationDate)
				' A MinValue result is treated as having no date, so CreationDate keeps its
				' default.
				If createdDate <> DateTime.MinValue Then
					fileAttachmentAnnotation.CreationDate = createdDate
				End If
				createdDate = PdfCore.PdfUtils.ParsePdfDate(importedFile.EF.F.ModificationDate)
				' A readable modification date on the embedded file overrides the annotation date
				' that was set from M above.
				If createdDate <> DateTime.MinValue Then
					fileAttachmentAnnotation.LastModified = createdDate
				End If
			End If

			Return fileAttachmentAnnotation
		End Function

		Friend Shared Function ImportLink(ByVal importedAnnotation As PDFImportedAnnotation) As PDFLinkAnnotation
			Dim linkAnnotation As New PDFLinkAnnotation()

			linkAnnotation.Caption = importedAnnotation.T
			linkAnnotation.Contents = importedAnnotation.Contents

			If importedAnnotation.CA <> -1.0F Then
				linkAnnotation.Opacity = importedAnnotation.CA * 100.0F
			End If

			If importedAnnotation.C <> "" Then
				linkAnnotation.BorderColor = PDFColor.CreateColorFromComponents(importedAnnotation.C)
			End If
			linkAnnotation.Border = PDFAnnotationBorder.Import(importedAnnotation.Border)

			' BS is parsed only when Border import gave Nothing; the entry at index 2 is the
			' width, read with the invariant culture so "1.5" parses the same in every locale.
			If importedAnnotation.BS <> "" AndAlso linkAnnotation.Border Is Nothing Then
				Dim borderStyleValues As ArrayList = ArrayParser.ParseArray(System.Text.Encoding.ASCII.GetBytes(importedAnnotation.BS))
				If borderStyleValues.Count > 2 Then
					linkAnnotation.Border = New PDFAnnotationBorder()
					linkAnnotation.Border.Width = [Single].Parse(System.Text.Encoding.ASCII.GetString(CType(borderStyleValues(2), Byte())), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
					' Three entries give a solid border and four or more give a dashed one; two or
					' fewer leave Border unset and clear BorderColor.
					If borderStyleValues.Count > 3 Then
						linkAnnotation.Border.BorderStyle = BorderStyle.Dashed
					Else
						linkAnnotation.Border.BorderStyle = BorderStyle.Solid
					End If
				Else
					linkAnnotation.BorderColor = Nothing
				End If
			End If
			' Any H value other than these four leaves HighlightMode at its default.
			If importedAnnotation.H <> "" Then
				If importedAnnotation.H = "/I" Then
					linkAnnotation.HighlightMode = LinkHighlightMode.Invert
				End If
				If importedAnnotation.H = "/N" Then
					linkAnnotation.HighlightMode = LinkHighlightMode.None
				End If
				If importedAnnotation.H = "/O" Then
					linkAnnotation.HighlightMode = LinkHighlightMode.Outline
				End If
				If importedAnnotation.H = "/P" Then
					linkAnnotation.HighlightMode = LinkHighlightMode.Push
				End If
			End If
			linkAnnotation.ID = importedAnnotation.NM
			linkAnnotation.LastModified = PdfCore.PdfUtils.ParsePdfDate(importedAnnotation.M)

			' A takes priority over Dest, and Dest over a top-level URI; a URI inside A is copied
			' in addition to the wrapped action.
			If importedAnnotation.A IsNot Nothing Then
				linkAnnotation.Action = PDFAction.wrapPDFActionFromDictionary(importedAnnotation.A)
				If importedAnnotation.A.URI <> "" Then
					linkAnnotation.URI = importedAnnotation.A.URI
				End If
			ElseIf importedAnnotation.Dest IsNot Nothing Then
				' A destination with no action is wrapped in a built "/GoTo" action dictionary, so
				' links are always exposed through Action.
				Dim gotoActionDict As New PDFRestoredAction()
				gotoActionDict.DestArray = importedAnnotation.Dest
				gotoActionDict.S = "/GoTo"

				linkAnnotation.Action = PDFAction.wrapPDFActionFromDictionary(gotoActionDict)
			ElseIf importedAnnotation.URI <> "" Then
				linkAnnotation.URI = importedAnnotation.URI
			End If

			Return linkAnnotation
		End Function

		Friend Shared Function ImportMarkup(ByVal importedAnnotation As PDFImportedAnnotation, ByVal page As PDFPage) As PDFMarkupAnnotation
			Dim markupAnnotation As New PDFMarkupAnnotation()

			markupAnnotation.Author = importedAnnotation.T
			markupAnnotation.Contents = importedAnnotation.Contents
			markupAnnotation.Subject = importedAnnotation.Subj

			If importedAnnotation.CA <> -1.0F Then
				markupAnnotation.Opacity = importedAnnotation.CA * 100.0F
			End If
			If importedAnnotation.C <> "" Then
				markupAnnotation.BorderColor = PDFColor.CreateColorFromComponents(importedAnnotation.C)
			End If

			' Every second entry starting at index 1 is flipped against the page height, so with a
			' height of 792 a value of 700 becomes 92; entries at even indices are kept as read.
			markupAnnotation.QuadPoints = ArrayParser.ParseFloatArray(System.Text.Encoding.ASCII.GetBytes(importedAnnotation.QuadPoints))

			If markupAnnotation.QuadPoints IsNot Nothing Then
				For i As Integer = 1 To markupAnnotation.QuadPoints.Length - 1 Step 2
					markupAnnotation.QuadPoints(i) = page.Height - markupAnnotation.QuadPoints(i)
				Next
			End If

			markupAnnotation.Border = PDFAnnotationBorder.Import(importedAnnotation.Border)

			' The subtype minus its slash must name a MarkupStyle member, and nothing here catches
			' a failed parse; FromImported sends only the four markup subtypes this way.
			markupAnnotation.MarkupStyle = CType([Enum].Parse(GetType(MarkupStyle), importedAnnotation.Subtype.Substring(1)), MarkupStyle)
			markupAnnotation.ID = importedAnnotation.NM

			markupAnnotation.LastModified = PdfCore.PdfUtils.ParsePdfDate(importedAnnotation.M)

			' Popup geometry is flipped the same way as in ImportText, but the popup's open state
			' is not read for markup annotations.
			If importedAnnotation.Popup IsNot Nothing Then
				Dim popupX As Single = 0
				Dim popupY As Single = 0
				Dim popupX1 As Single = 0
				Dim popupY1 As Single = 0
				ArrayParser.ParseRectangle(System.Text.Encoding.ASCII.GetBytes(importedAnnotation.Popup.Rect), popupX, popupY, popupX1, popupY1)
				markupAnnotation.PopupRectangle = New RectangleF(popupX, importedAnnotation.Bounds.Height - popupY1, popupX1 - popupX, popupY1 - popupY)
			End If

			markupAnnotation.SourceObjectID = importedAnnotation.SourceObjectNumber
			If importedAnnotation.P IsNot Nothing Then
				markupAnnotation.SrcPageObjectID = importedAnnotation.P.SourceObjectNumber
				markupAnnotation.SourcePageReference = importedAnnotation.PageReference
			End If

			Return markupAnnotation
		End Function

		''' <summary>
		''' The base call runs first, then each owned object that is not Nothing gets the same
		''' first-page ID.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)

			If annotationBorder IsNot Nothing Then
				annotationBorder.AssignObjectToFirstPage(firstPageID)
			End If
			If action IsNot Nothing Then
				action.AssignObjectToFirstPage(firstPageID)
			End If
			If unparsedN IsNot Nothing Then
				unparsedN.AssignObjectToFirstPage(firstPageID)
			End If
			If apDictionary IsNot Nothing Then
				apDictionary.AssignObjectToFirstPage(firstPageID)
			End If
		End Sub

		''' <summary>
		''' Appearance, raw content and action draw numbers from the shared pdfObjectID counter
		''' before the base numbers the annotation itself, so their numbers come before it.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			If apDictionary IsNot Nothing Then
				apDictionary.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If unparsedN IsNot Nothing Then
				unparsedN.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If
			If action IsNot Nothing Then
				action.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			End If

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub
#Region "Writing by running object number"

		''' <summary>
		''' Gives the annotation its page; a popup or action saved with it refers to the same page.
		''' </summary>
		Friend Sub AssignPage(ByVal page As PDFPage)
			Me.page = page
		End Sub

		''' <summary>
		''' Takes the next object number from objectCount and records where the object starts.
		''' Each annotation overrides it to write its popup or action before this call and its
		''' dictionary after it.
		''' </summary>
		Friend Overridable Sub savePDFObjectToStream(ByVal fileStream As Global.System.IO.Stream, ByRef objectCount As Integer)
			' The object count comes in ByRef so the next annotation takes up where this one
			' stopped.
			MyBase._SaveObjectInStream(fileStream, objectCount)
		End Sub

		''' <summary>
		''' Writes the cross-reference entries of the annotation, in the order savePDFObjectToStream
		''' wrote the objects.
		''' </summary>
		Friend Overridable Sub saveOffsetsToFile(ByVal fileStream As Global.System.IO.Stream)
			' Entries must follow the order in which the objects were written, so overrides have
			' to mirror their savePDFObjectToStream order.
			MyBase._SaveXReference(fileStream)
		End Sub

		''' <summary>
		''' Adds the objects that savePDFObjectToStream writes to count: one for the annotation.
		''' </summary>
		Friend Overridable Sub IncrementObjectCount(ByRef count As Integer)
			count += 1
		End Sub

		''' <summary>
		''' The page collection's writer saves each annotation through this name.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As Global.System.IO.Stream, ByRef objectNumber As Integer)
			' Goes through the Overridable method so a subclass's savePDFObjectToStream also
			' writes its own extra objects.
			savePDFObjectToStream(outStream, objectNumber)
		End Sub

		''' <summary>
		''' Dispatches to the Overridable saveOffsetsToFile so the subclass writes entries matching
		''' the objects it saved.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00004(ByVal outStream As Global.System.IO.Stream)
			saveOffsetsToFile(outStream)
		End Sub

#End Region
	End Class
End Namespace
