' Implements a list-box choice field. The constructor creates one widget with one appearance, and
' the Appearance property reads whichever kid activeAnnotationIndex selects. GetFieldFlags and
' GetCustomKeys supply the flag bits and the /V, /DV, /I and /Opt entries of the saved field.
' PrepareAppearances draws the visible rows and the selection highlight into each widget's
' appearance. The two Import overloads take the value, and for FDF also the flags, from exchanged
' form data.
Imports System
Imports System.Text
Imports System.IO

Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace GARSALIX.Components.PDF4NET.Forms
	''' <summary>
	''' 	Represent a list box field.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFListBoxField
		Inherits PDFListField
		Protected m_sort As Boolean

		Protected m_commitOnSelChange As Boolean
		Private m_firstItemIndex As Integer

		Public Sub New(ByVal name As String)
			MyBase.New(name)
			m_sort = False
			m_commitOnSelChange = False
			' Points the Appearance property at the widget added just below, the only kid a new
			' field has.
			activeAnnotationIndex = 0
			fieldType = "/Ch"

			Dim widget As PDFWidgetAnnotation = New PDFWidgetAnnotation(Me)
			kids.Add(widget)

			Dim appearance As PDFFieldAppearance = New PDFFieldAppearance(widget)
			widget.Appearances.Add(appearance)
		End Sub

		''' <summary>
		''' 	Gets the appearance of the control.
		''' </summary>
		Public ReadOnly Property Appearance() As PDFFieldAppearance
			Get
				Dim activeAnnot As PDFWidgetAnnotation = CType(kids(activeAnnotationIndex), PDFWidgetAnnotation)
				Return activeAnnot.Appearance
			End Get
		End Property


		''' <summary>
		''' 	this flag specifies whether the field options should be sorted alphabetically
		''' </summary>
		Public Property Sort() As Boolean
			Get
				Return m_sort
			End Get
			Set(ByVal value As Boolean)
				m_sort = value
			End Set
		End Property


		''' <summary>
		''' 	Specifies whether any change in selection should be immediately committed.
		''' </summary>
		Public Property CommitOnSelChange() As Boolean
			Get
				Return m_commitOnSelChange
			End Get
			Set(ByVal value As Boolean)
				m_commitOnSelChange = value
			End Set
		End Property

		''' <summary>
		''' The constructor adds a fresh widget, so Kids is cleared to leave the clone without
		''' widgets. The caller supplies them.
		''' </summary>
		Friend Overrides Function Clone() As PDFField
			Dim listBox As PDFListBoxField = New PDFListBoxField(name)
			listBox.Kids.Clear()
			listBox.Align = align
			listBox.MappingName = mappingName
			listBox.CommitOnSelChange = m_commitOnSelChange
			listBox.NoExport = noExport
			listBox.ReadOnly = [readOnly]
			listBox.Required = required
			listBox.Tooltip = tooltip
			listBox.Sort = m_sort
			listBox.Actions.Calculate = Actions.Calculate
			listBox.Actions.Validate = Actions.Validate
			listBox.Actions.Format = Actions.Format
			listBox.Actions.KeyPress = Actions.KeyPress

			Return listBox
		End Function

		''' <summary>
		''' 	Get field flags property.
		''' </summary>
		''' <returns>Field flags</returns>
		Protected Overrides Function GetFieldFlags() As Long
			' Bits are summed, and each is added at most once, so the sum equals a bitwise OR. For
			' example, read-only plus sort gives 1 + 524288 = 524289.
			Dim flags As Long = 0

			If [readOnly] Then
				flags += 1
			End If

			If required Then
				flags += 1 << 1
			End If

			If noExport Then
				flags += 1 << 2
			End If

			If m_sort Then
				flags += 1 << 19
			End If

			If m_commitOnSelChange Then
				flags += 1 << 26
			End If

			Return flags
		End Function

		''' <summary>
		''' Returns an empty string when nothing is selected and there are no items. The value goes
		''' into both /V and /DV, and each /Opt entry is a [value text] pair. Every string is
		''' encrypted with this field's object ID.
		''' </summary>
		Protected Overrides Function GetCustomKeys() As String
			Dim tmpBuilder As StringBuilder = New StringBuilder


			Dim bytValue, bytText As Byte()

			bytValue = Nothing
			bytText = Nothing

			If SelectedIndex <> -1 Then
				bytValue = PdfCore.PdfUtils.EncodeText(SelectedItem.Value)
				tmpBuilder.AppendFormat("/V {0}" & vbLf & "/DV {0}" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CType(objectID, Integer), 0, bytValue))
				tmpBuilder.AppendFormat("/I [{0}]" & vbLf, SelectedIndex)
			End If

			If items.Count > 0 Then
				tmpBuilder.Append("/Opt [")
				For i As Integer = 0 To (items.Count) - 1
					bytValue = PdfCore.PdfUtils.EncodeText(items(i).Value)
					bytText = PdfCore.PdfUtils.EncodeText(items(i).Name)

					tmpBuilder.AppendFormat("[{0}{1}]" & vbLf, PdfUtils.EncryptString(document.SecurityManager, CType(objectID, Integer), 0, bytValue), PdfUtils.EncryptString(document.SecurityManager, CType(objectID, Integer), 0, bytText))
				Next
				tmpBuilder.Append("]" & vbLf)
			End If

			Return tmpBuilder.ToString()
		End Function

		''' <summary>
		''' With no items nothing is drawn, and the widgets keep their previous appearance streams.
		''' </summary>
		Friend Overrides Sub PrepareAppearances(ByVal editMode As Boolean)
			If items.Count = 0 Then
				Return
			End If

			SetSubsetCharRanges()

			For iKidPage As Integer = 0 To kids.Count - 1
				If TypeOf kids(iKidPage) Is PDFWidgetAnnotation Then
					Dim appearance As PDFFieldAppearance = DirectCast(DirectCast(kids(iKidPage), PDFWidgetAnnotation).Appearance, PDFFieldAppearance)
					document = appearance.Page.Document
					appearance.FormXObject.Width = appearance.Width
					appearance.FormXObject.Height = appearance.Height

					Dim absolutePageIndex As Integer = 0
					' Only pages of type PDFImportedPage pass a nonzero value, their
					' RotationDegree. Every other page uses 0.
					If TypeOf appearance.Page Is PDFImportedPage Then
						absolutePageIndex = TryCast(appearance.Page, PDFImportedPage).RotationDegree
					End If

					Dim canvasSize As SizeF = AdjustAppearanceCoordinateSystem(appearance, absolutePageIndex)

					Dim borderLeft As Single = 0
					Dim borderTop As Single = 0
					Dim borderRight As Single = 0
					Dim borderBottom As Single = 0

					DrawFieldBackground(appearance, canvasSize, borderLeft, borderRight, borderTop, borderBottom)

					' The scroll window is reset for each widget, so each one is laid out
					' independently.
					m_firstItemIndex = 0
					Dim lastItemIndex As Integer = items.Count - 1
					FitAutoFontSize(appearance, Nothing, canvasSize.Width, canvasSize.Height, True)
					' Row height comes from the font bounding box scaled by the size. For example,
					' size 10 with a box 1100 units tall gives 11. If that comes out smaller than
					' the font size, size + 1 is used instead.
					Dim itemHeight As Single = appearance.Font.Size * (appearance.Font.Metrics.BoundingBox.URY - appearance.Font.Metrics.BoundingBox.LLY) / 1000
					If (itemHeight < appearance.Font.Size) Then
						itemHeight = appearance.Font.Size + 1
					End If
					Dim lineCount As Integer = CInt(Math.Truncate(canvasSize.Height / itemHeight))

					' When not all items fit, the window ends at the selection if the selection
					' lies past the first page of rows. For example, height 100 and itemHeight 12
					' give 8 lines. With 20 items and selectedIndex 10, items 3 to 10 are shown.
					' With selectedIndex 5, items 0 to 7 are shown.
					If (lineCount < items.Count) Then
						If (selectedIndex <> -1) AndAlso (selectedIndex >= lineCount) Then
							lastItemIndex = selectedIndex
							m_firstItemIndex = lastItemIndex - lineCount + 1
						Else
							lastItemIndex = lineCount - 1
						End If
					End If

					Dim text As StringBuilder = New StringBuilder
					For iItem As Integer = m_firstItemIndex To lastItemIndex
						If iItem <> m_firstItemIndex Then
							text.Append(vbLf)
						End If
						text.Append(items(iItem).Name)
					Next

					' The highlight is painted before the text, so the item names are drawn over
					' it. Its top uses the same 1.1 row spacing as the text rows. In the example
					' above it sits at borderTop + 7 * 12 * 1.1 = borderTop + 92.4.
					If selectedIndex <> -1 Then
						Dim top As Single = borderTop + (selectedIndex - m_firstItemIndex) * itemHeight * 1.1F
						Dim color As System.Drawing.Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Highlight)
						Dim brush As PDFBrush = New PDFBrush(New PDFColor(color))
						appearance.Canvas.DrawRectangle2(brush, borderLeft, top, canvasSize.Width - borderLeft - borderRight, itemHeight)
					End If

					Dim brushText As PDFBrush = Nothing
					Dim textAlign As Shapes.TextAlign = Shapes.TextAlign.TopLeft
					Dim defaultAppearance As String = GetContentAppearanceString(appearance, CreateDefaultAppearanceString(appearance, brushText, textAlign))
					Dim lineText As String = text.ToString

					Dim font As PDFFont = appearance.Font
					' When the item text needs Unicode, a CJK font is chosen by character set. For
					' Western text, a TrueType font is copied as a new
					' font and cached on the page canvas.
					If (PdfCore.PdfUtils.IsUnicode(lineText)) Then
						' The charset is judged on all visible rows joined together, so one font
						' is used for every row.
						Select Case Util.PDFUtil.GetFontLanguage(lineText)
							Case Util.PDFFontCharset.Chinese
								font = New CJKFont(CJKFontFace.SinoTypeSongLight, font.Size)
							Case Util.PDFFontCharset.Japanese
								font = New CJKFont(CJKFontFace.KozMinProVIRegular, font.Size)
							Case Util.PDFFontCharset.Korean
								font = New CJKFont(CJKFontFace.HanyangSystemsShinMyeongJoMedium, font.Size)
							Case Util.PDFFontCharset.Western
								Dim trueTypeFont As GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont = TryCast(font, GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont)

								If Not trueTypeFont Is Nothing Then
									font = New GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueTypeFont(trueTypeFont, trueTypeFont.Size)
									' The copied TrueType font is registered with this canvas
									' before the DrawText calls below use it.
									appearance.Canvas.CacheFont(font)
								End If
						End Select

					End If

					' Each visible item is drawn in its own row, the rows spaced as the highlight
					' above: row k runs from borderTop + k * itemHeight * 1.1 down by itemHeight.
					For iItem As Integer = m_firstItemIndex To lastItemIndex
						Dim rowBottom As Single = borderTop + (iItem - m_firstItemIndex) * itemHeight * 1.1F + itemHeight
						BeginFieldText(appearance.Canvas, rowBottom)
						appearance.Canvas.DrawText(items(iItem).Name, font, brushText, textAlign, canvasSize.Width, itemHeight, 0, borderLeft, borderRight, 0, 0, appearance.Rotation, 0, defaultAppearance, False)
						EndFieldText(appearance.Canvas, rowBottom)
					Next
					' Reassigns the document taken from the appearance's page at the top of this
					' loop.
					appearance.FormXObject.Document = document
				End If
			Next
		End Sub


		Friend Overrides Sub Import(ByVal fdfField As FDFField)
			' The earlier ReadOnly state is restored before the base import runs. This way the
			' base import and the flag handling below decide the final state.
			Dim state As Boolean = Me.ReadOnly
			Me.ReadOnly = False
			SelectedValue = fdfField.Value
			Me.ReadOnly = state

			MyBase.Import(fdfField)

			' Long.MaxValue marks an absent flags entry. A full flags value replaces both settings
			' outright. Otherwise the set mask is applied first and the clear mask second, so a
			' bit present in both ends up cleared. The masks are the same bits that GetFieldFlags
			' writes, 1 << 19 and 1 << 26.
			If fdfField.FieldFlags <> Long.MaxValue Then
				m_sort = (fdfField.FieldFlags And 524288) = 524288
				m_commitOnSelChange = (fdfField.FieldFlags And 67108864) = 67108864
			Else
				If fdfField.SetFieldFlags <> Long.MaxValue Then
					m_sort = m_sort OrElse (fdfField.SetFieldFlags And 524288) = 524288
					m_commitOnSelChange = m_commitOnSelChange OrElse (fdfField.SetFieldFlags And 67108864) = 67108864
				End If

				If fdfField.ClearFieldFlags <> Long.MaxValue Then
					m_sort = m_sort AndAlso Not ((fdfField.ClearFieldFlags And 524288) = 524288)
					m_commitOnSelChange = m_commitOnSelChange AndAlso Not ((fdfField.ClearFieldFlags And 67108864) = 67108864)
				End If
			End If

			' Only the widget behind Appearance, the one at activeAnnotationIndex, receives the
			' FDF widget data.
			Appearance.WidgetAnnotation.Import(fdfField)
		End Sub

		''' <summary>
		''' XFDF import changes only the selected value. Flags and widget data are left as they
		''' were.
		''' </summary>
		Friend Overrides Sub Import(ByVal xfdfField As XFDFField)
			Dim state As Boolean = Me.ReadOnly
			Me.ReadOnly = False
			SelectedValue = xfdfField.Value
			Me.ReadOnly = state
		End Sub

	End Class

End Namespace
