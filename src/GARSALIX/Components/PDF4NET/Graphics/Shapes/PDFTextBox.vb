Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports PdfTextUtilities
Imports PdfTextLayout

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
	''' <summary>
	''' Represents a text box shape.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> Public Class PDFTextBox
		Inherits PDFText
		''' <summary>
		''' The text format options.
		''' </summary>
		Protected formatOptions As PDFTextFormatOptions

		''' <summary>
		''' Initializes a new instance of <see cref="PDFTextBox"/> class.
		''' </summary>
		''' <param name="text">The text to be formatted and written.</param>
		''' <param name="font">Font to be used for the text.</param>
		''' <param name="pen">Pen to be used to print the text.</param>
		''' <param name="brush">Brush to be used to print the text.</param>
		''' <param name="left">Left coordinate of the text.</param>
		''' <param name="top">Top coordinate of the text.</param>
		''' <param name="width">Specifies width of the text box.</param>
		''' <param name="height">Specifies height of the text box.</param>
		''' <param name="textFormatOptions">Specifies format options used to format the text.</param>
		Public Sub New(text As String, font As PDFFont, pen As PDFPen, brush As PDFBrush, left As Single, top As Single, width As Single, height As Single, textFormatOptions As PDFTextFormatOptions)
			MyBase.New(text, font, pen, brush, left, top, 0, TextAlign.TopLeft)
			Me.Width = width
			Me.Height = height
			' A Nothing argument is replaced with defaults, so the properties that read
			' formatOptions work right after construction.
			Me.formatOptions = If(textFormatOptions Is Nothing, New PDFTextFormatOptions(), textFormatOptions)
		End Sub

		''' <summary>
		''' Initializes a new instance of <see cref="PDFTextBox"/> class.
		''' </summary>
		Public Sub New()
			Me.formatOptions = New PDFTextFormatOptions()
		End Sub

		Public Sub New(text As String, font As PDFFont, pen As PDFPen, brush As PDFBrush, left As Single, top As Single, width As Single, height As Single, orientation As Single, align As TextAlign, clip As Boolean, lineSpacing As Single)
			MyBase.New(text, font, pen, brush, left, top, orientation, align)
			Me.Width = width
			Me.Height = height
			' formatOptions must exist before the property sets below, since ClipText,
			' LineSpacing, Orientation and Align all write into it.
			Me.formatOptions = New PDFTextFormatOptions()
			Me.ClipText = clip
			Me.LineSpacing = lineSpacing
			Me.Orientation = orientation
			Me.Align = align
		End Sub

		''' <summary>
		''' Gets or sets the left coordinate of the text box.
		''' </summary>
		Public Property Left() As Single
			Get
				Return pointsList(0).X
			End Get
			Set(value As Single)
				If ownerCanvas IsNot Nothing Then
					' Direction 1 requires Left <= Right and direction -1 the reverse. Without a
					' canvas the plain comparison applies.
					If ownerCanvas.CurrentXAxisDirection = 1 AndAlso value > pointsList(1).X Then
						Throw New ArgumentException("Left can not be greater than Right when using LeftToRight direction for X axis.", "Left")
					End If
					If ownerCanvas.CurrentXAxisDirection = -1 AndAlso value < pointsList(1).X Then
						Throw New ArgumentException("Left can not be less than Right when using RightToLeft direction for X axis.", "Left")
					End If
				Else
					If value > Me.Right Then
						Throw New ArgumentException("Left can not be greater than Right.", "Left")
					End If
				End If
				pointsList(0).X = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the top coordinate of the text box.
		''' </summary>
		Public Property Top() As Single
			Get
				Return pointsList(0).Y
			End Get
			Set(value As Single)
				If ownerCanvas IsNot Nothing Then
					' Direction -1 requires Top <= Bottom and direction 1 the reverse.
					If ownerCanvas.CurrentYAxisDirection = -1 AndAlso value > pointsList(1).Y Then
						Throw New ArgumentException("Top can not be greater than Bottom when using TopToBottom direction for Y axis.", "Top")
					End If
					If ownerCanvas.CurrentYAxisDirection = 1 AndAlso value < pointsList(1).Y Then
						Throw New ArgumentException("Top can not be less than Bottom when using BottomToTop direction for Y axis.", "Top")
					End If
				Else
					If value > Me.Bottom Then
						Throw New ArgumentException("Top can not be greater than Bottom.", "Top")
					End If
				End If
				pointsList(0).Y = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the right coordinate of the text box.
		''' </summary>
		Public Property Right() As Single
			Get
				Return pointsList(1).X
			End Get
			Set(value As Single)
				If ownerCanvas IsNot Nothing Then
					If ownerCanvas.CurrentXAxisDirection = 1 AndAlso value < pointsList(0).X Then
						Throw New ArgumentException("Right can not be less than Left when using LeftToRight direction for X axis.", "Right")
					End If
					If ownerCanvas.CurrentXAxisDirection = -1 AndAlso value > pointsList(0).X Then
						Throw New ArgumentException("Right can not be greater than Left when using RightToLeft direction for X axis.", "Right")
					End If
				Else
					If value < Me.Left Then
						Throw New ArgumentException("Right can not be less than Left.", "Right")
					End If
				End If
				pointsList(1).X = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the bottom coordinate of the text box.
		''' </summary>
		Public Property Bottom() As Single
			Get
				Return pointsList(1).Y
			End Get
			Set(value As Single)
				If ownerCanvas IsNot Nothing Then
					If ownerCanvas.CurrentYAxisDirection = -1 AndAlso value < pointsList(0).Y Then
						Throw New ArgumentException("Bottom can not be less than Top when using TopToBottom direction for Y axis.", "Bottom")
					End If
					If ownerCanvas.CurrentYAxisDirection = 1 AndAlso value > pointsList(0).Y Then
						Throw New ArgumentException("Bottom can not be greater than Top when using BottomToTop direction for Y axis.", "Bottom")
					End If
				Else
					If value < Me.Top Then
						Throw New ArgumentException("Bottom can not be less than Top.", "Bottom")
					End If
				End If
				pointsList(1).Y = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the horizontal size of the text box.
		''' </summary>
		Public Property Width() As Single
			Get
				If ownerCanvas IsNot Nothing Then
					' Multiplying by the axis direction keeps the width positive on a reversed
					' axis. With direction -1, Left 100 and Right 40 give 60.
					Return ownerCanvas.CurrentXAxisDirection * (Me.Right - Me.Left)
				End If
				Return Me.Right - Me.Left
			End Get
			Set(value As Single)
				' Zero is accepted, and only negative sizes throw.
				If value < 0 Then
					Throw New ArgumentException("Width can not be less than 0.", "Width")
				End If
				If ownerCanvas IsNot Nothing Then
					Me.Right = Me.Left + ownerCanvas.CurrentXAxisDirection * value
				Else
					Me.Right = Me.Left + value
				End If
			End Set
		End Property
		''' <summary>
		''' Gets or sets the vertical size of the text box.
		''' </summary>
		Public Property Height() As Single
			Get
				If ownerCanvas IsNot Nothing Then
					' With YAxisDirectionValue 1, Top 700 and Bottom 600 give a height of 100.
					Return -ownerCanvas.CurrentYAxisDirection * (Me.Bottom - Me.Top)
				End If
				Return Me.Bottom - Me.Top
			End Get
			Set(value As Single)
				If value < 0 Then
					Throw New ArgumentException("Height can not be less than 0.", "Height")
				End If
				If ownerCanvas IsNot Nothing Then
					' With YAxisDirectionValue 1, Top 700 and a height of 100 put Bottom at 600.
					Me.Bottom = Me.Top - ownerCanvas.CurrentYAxisDirection * value
				Else
					Me.Bottom = Me.Top + value
				End If
			End Set
		End Property
		''' <summary>
		''' Gets height required for complete text out. If the property value less than <see cref='Height'/> then
		''' the text are completely drawn, otherwise some of the trailing lines will be omitted.
		''' </summary>
		Public ReadOnly Property RequiredHeight() As Single
			Get
				' The spacing is subtracted once because none follows the last line. Example: 3
				' lines of 12 with spacing 2 give 3 * 14 - 2 = 40.
				Dim lineHeight As Single = LineSpacing + FontExtensions.GetLineHeight(Font)
				Dim nTotalLines As Integer = 0
				' The text is reformatted on every read.
				FormatText(nTotalLines)
				Return nTotalLines * lineHeight - LineSpacing
			End Get
		End Property
		''' <summary>
		''' Gets width of the last displayed line.
		''' </summary>
		Public ReadOnly Property LastLineWidth() As Single
			Get
				Dim totalLinesCount As Integer = 0
				Dim linesInfoList As ArrayList = FormatText(totalLinesCount)

				If textAlign = TextAlign.TopJustified OrElse textAlign = TextAlign.MiddleJustified OrElse textAlign = TextAlign.BottomJustified Then
					' In those cases text occupies all available width.
					If Me.Text.EndsWith(vbCr) Then
						Dim lastJustifiedLine As LineInfo = CType(linesInfoList(linesInfoList.Count - 1), LineInfo)
						Return _font.MeasureString(lastJustifiedLine.Text)
					End If
					Return Width
				End If

				Dim lastLine As LineInfo = CType(linesInfoList(linesInfoList.Count - 1), LineInfo)

				Return _font.MeasureString(lastLine.Text)
			End Get
		End Property
		''' <summary>
		''' Gets or sets whether the text should be clipped to the text box rectangle.
		''' </summary>
		Public Property ClipText() As Boolean
			Get
				Return formatOptions.ClipText <> Shapes.ClipText.ClipNone
			End Get
			Set(value As Boolean)
				If value Then
					formatOptions.ClipText = Shapes.ClipText.ClipGlyphs
				Else
					formatOptions.ClipText = Shapes.ClipText.ClipNone
				End If
			End Set
		End Property
		''' <summary>
		''' Gets or sets the additional space between lines.
		''' </summary>
		Public Property LineSpacing() As Single
			Get
				Return formatOptions.LineSpacing
			End Get
			Set(value As Single)
				formatOptions.LineSpacing = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the orientation of the text box expressed as an angle between the x-axis and the bottom side in the counterclockwise direction.
		''' </summary>
		Public Property Orientation() As Single
			Get
				Return formatOptions.Orientation
			End Get
			Set(value As Single)
				formatOptions.Orientation = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the alignment of text within the text box.
		''' </summary>
		Public Property Align() As TextAlign
			Get
				Return formatOptions.Align
			End Get
			Set(value As TextAlign)
				formatOptions.Align = value
			End Set
		End Property
		''' <summary>
		''' Gets or sets the format options used to format the text.
		''' </summary>
		Public Property TextFormatOptions() As PDFTextFormatOptions
			Get
				Return formatOptions
			End Get
			Set(value As PDFTextFormatOptions)
				formatOptions = value
			End Set
		End Property
		''' <summary>
		''' Static utility method
		''' Returns index of first symbol which will not be out of the rectangle
		''' </summary>
		''' <param name="textToFit">The string containing text</param>
		''' <param name="displayFont">The font which will be used for text</param>
		''' <param name="width">Width of display area</param>
		''' <param name="height">Height of display area</param>
		''' <param name="lineSpacing">Line Spacing</param>
		''' <param name="firstLineIndent">Indentation of the first line</param>
		''' <returns></returns>
		Public Shared Function FitText(textToFit As String, displayFont As PDFFont, width As Single, height As Single, lineSpacing As Single, firstLineIndent As Single) As Integer
			Return FitText(textToFit, displayFont, width, height, lineSpacing, firstLineIndent, False)
		End Function

		''' <summary>
		''' Static utility method
		''' Returns index of first symbol which will not be out of the rectangle
		''' </summary>
		''' <param name="textToFit">The string containing text</param>
		''' <param name="displayFont">The font which will be used for text</param>
		''' <param name="width">Width of display area</param>
		''' <param name="height">Height of display area</param>
		''' <param name="lineSpacing">Line Spacing</param>
		''' <param name="firstLineIndent">Indentation of the first line</param>
		''' <param name="keepWhiteSpaces">Keep white spaces</param>
		''' <returns></returns>
		Public Shared Function FitText(textToFit As String, displayFont As PDFFont, width As Single, height As Single, lineSpacing As Single, firstLineIndent As Single, keepWhiteSpaces As Boolean) As Integer
			Return FitText(textToFit, displayFont, width, height, lineSpacing, firstLineIndent, keepWhiteSpaces, False)
		End Function

		''' <summary>
		''' Static utility method
		''' Returns index of first symbol which will not be out of the rectangle
		''' </summary>
		''' <param name="textToFit">The string containing text</param>
		Public Shared Function FitText(textToFit As String, displayFont As PDFFont, width As Single, height As Single, lineSpacing As Single, firstLineIndent As Single, keepWhiteSpaces As Boolean, breakLongWords As Boolean) As Integer
			Dim lineHeight As Single = lineSpacing + FontExtensions.GetLineHeight(displayFont)
			Dim options As New PDFTextFormatOptions()
			options.LineSpacing = lineSpacing
			options.FirstLineIndent = firstLineIndent
			options.KeepWhiteSpaces = keepWhiteSpaces
			options.BreakLongWords = breakLongWords
			' The temporary box has no canvas, so width is used without unit conversion.
			Dim textBox As New PDFTextBox(textToFit, displayFont, Nothing, Nothing, 0, 0, width, height, options)

			Dim totalLinesCount As Integer = 0
			Dim linesInfoList As ArrayList = textBox.FormatText(totalLinesCount)

			' Here spacing is counted after every line. With lines of 12 and spacing 2, a height
			' of 40 fits 2 lines, not 3.
			Dim fittedHeightLinesCount As Integer = CInt(Fix(height / lineHeight))
			If fittedHeightLinesCount >= totalLinesCount Then
				' Everything fits, so the whole length is returned.
				Return textToFit.Length
			End If

			Dim fitTextLength As Integer = 0
			For i As Integer = 0 To fittedHeightLinesCount - 1
				Dim li As LineInfo = CType(linesInfoList(i), LineInfo)
				Dim text As String = li.Text
				' Each line is searched from where the previous one ended, so repeated lines match
				' the right occurrence. The full piece length, CR included, is then added.
				fitTextLength = textToFit.IndexOf(text.Trim(ControlChars.Cr, ControlChars.Lf), fitTextLength) + text.Length
			Next i

			Return fitTextLength
		End Function

		''' <summary>
		''' Returns length of the text, that completely fits in specified width in case of using specified font.
		''' </summary>
		''' <param name="textToFit">The text to fit.</param>
		''' <param name="usedFont">The used font.</param>
		''' <param name="availableWidth">The available width.</param>
		''' <param name="isLineStart">Whether the text starts a line.</param>
		''' <returns>Length of the text, that completely fits in specified width in case of using specified font.</returns>
		Protected Overridable Function GetFittedTextLength(ByVal textToFit As String, ByVal usedFont As PDFFont, ByVal availableWidth As Single, ByVal isLineStart As Boolean) As Integer
			Dim fullStringLength As Integer = 0
			Dim wordLength As Integer = 0
			Dim totalWhiteSpaceAdjustment As Integer = 0
			Dim fullStringWidth As Single = 0
			Dim trimChars As Char() = {" "c}
			Dim sepChars As Char() = {" "c, ControlChars.Cr}

			Dim wordEndsWithWhiteSpace As Boolean = False
			Dim processingFirstWord As Boolean = True

			Dim adjustedText As String
			' Leading spaces are kept only when KeepWhiteSpaces is set and the Align value is
			' below 73. Otherwise they are trimmed here and their count is added back to the
			' result, so the length still indexes textToFit.
			If formatOptions.KeepWhiteSpaces AndAlso CInt(formatOptions.Align) < 73 Then
				adjustedText = textToFit
			Else
				' Calling TrimStart() function allows for fewer characters to be considered.
				' Will add back the number of characters eliminated by this call at the end.
				adjustedText = textToFit.TrimStart(trimChars)
				totalWhiteSpaceAdjustment = textToFit.Length - adjustedText.Length
			End If

			' For SJIS (CJK) format, call a function to handle the text fit.
			If TypeOf CObj(usedFont) Is CJKFont Then
				' The trimmed leading-space count is added back here too.
				Return totalWhiteSpaceAdjustment + GetFittedCJKTextLength(adjustedText, CType(CObj(usedFont), CJKFont), availableWidth)
			End If

			' Now break the string up into words, delimited by either white space
			' or a carriage return
			Do
				' Now search for the next word end, which is either a space or a CR
				Dim delimiterIndex As Integer = adjustedText.IndexOfAny(sepChars)

				Dim word As String
				If delimiterIndex >= 0 Then
					If delimiterIndex = 0 Then
						' The text starts with a delimiter, so take it alone
						wordLength = 1
						wordEndsWithWhiteSpace = False
					Else
						' Take the word up to the delimiter
						wordLength = delimiterIndex
						wordEndsWithWhiteSpace = True
					End If
					word = adjustedText.Substring(0, wordLength)
					adjustedText = adjustedText.Substring(wordLength)
				Else
					' There is no space or CR, so consume the rest of the string
					word = adjustedText
					wordLength = word.Length
					adjustedText = ""
					wordEndsWithWhiteSpace = True
				End If

				' Find out how wide the word is
				Dim currentWordWidth As Single = FontExtensions.MeasureString(Font, word)
				' Check for first word to avoid leaving orphan letters on this line
				If wordEndsWithWhiteSpace AndAlso fullStringWidth + currentWordWidth > availableWidth AndAlso Not processingFirstWord Then
					Exit Do
				End If
				fullStringWidth += currentWordWidth
				fullStringLength += wordLength

				If wordEndsWithWhiteSpace Then
					If processingFirstWord Then
						' This is our first word
						processingFirstWord = False
						' Check for long first word processing...
						If currentWordWidth > availableWidth AndAlso formatOptions.BreakLongWords Then
							' We will split this text as best as possible
							Dim fittedWordWidth As Single = 0
							Dim currentCharWidth As Single = 0
							fullStringLength = 0
							fullStringLength = 0
							' Run through the characters until we get past the line width
							Do While fullStringLength < word.Length
								currentCharWidth = FontExtensions.MeasureString(Font, word.Substring(fullStringLength, 1))
								' If not even the first character fits, the length stays 0 (plus
								' any trimmed spaces). A 0 result makes FormatText stop, dropping
								' the rest of the text.
								If fittedWordWidth + currentCharWidth > availableWidth Then
									Exit Do
								End If
								fittedWordWidth += currentCharWidth
								fullStringLength += 1
							Loop
							' break out of the do loop and return the fitted length
							Exit Do
						End If
					End If
				End If

				' Check to see if were at the end of the string to build.
				If word <> "" AndAlso word(0) = ControlChars.Cr Then
					Exit Do
				End If
			Loop While adjustedText <> ""

			' Return the total length of the width-restricted items that will fit on the current line.
			Return fullStringLength + totalWhiteSpaceAdjustment
		End Function

		''' <summary>
		''' Returns length of the text (split by words), that completely fits in specified width. The text contains CJK characters.
		''' </summary>
		Protected Overridable Function GetFittedCJKTextLength(ByVal textToFit As String, ByVal usedFont As CJKFont, ByVal availableWidth As Single) As Integer
			Dim stringLength As Integer = textToFit.Length

			Dim fittedStringLength As Integer = 0

			Dim lastCJKCharIndex As Integer = 0
			Dim lastSpaceCharIndex As Integer = 0
			Dim lastCRCharIndex As Integer = -1

			Dim currentStringWidth As Single = 0
			Dim compareIndex As Integer = 0
			Dim sepChars As Char() = {" "c, ControlChars.Cr}
			While fittedStringLength < stringLength
				' Any character with code above 256 is a CJK character and a valid break point.
				' Its index is recorded before the width test, so the character that overflows is
				' recorded too.
				If AscW(textToFit(fittedStringLength)) > 256 Then
					lastCJKCharIndex = fittedStringLength
				End If
				If textToFit(fittedStringLength) = " "c Then
					lastSpaceCharIndex = fittedStringLength
				End If
				' If we encounter a carriage return, remember that and stop.
				If textToFit(fittedStringLength) = ControlChars.Cr Then
					lastCRCharIndex = fittedStringLength
					Exit While
				End If
				' Glyph widths are in thousandths of an em. A width of 500 at size 12 gives 6
				' units.
				Dim currentCharWidth As Single = usedFont.GetCJKCharWidth(AscW(textToFit(fittedStringLength))) * usedFont.Size / 1000.0F
				If currentStringWidth + currentCharWidth > availableWidth Then
					' We know that this character will not fit, so stop looking.
					Exit While
				End If
				currentStringWidth += currentCharWidth
				fittedStringLength += 1
			End While

			' lastCRCharIndex starts at -1, so this matches only when the loop stopped on a CR.
			' The break goes just past the CR.
			If lastCRCharIndex = fittedStringLength Then
				' If we've found a carriage return, break there.
				compareIndex = lastCRCharIndex + 1
			ElseIf lastCJKCharIndex = fittedStringLength OrElse fittedStringLength = stringLength Then
				compareIndex = fittedStringLength
			ElseIf lastCJKCharIndex = 0 Then
				If lastSpaceCharIndex = 0 Then
					' In this case we don't have spaces on the line,
					' so break after the next separator.
					Dim nextCRCharIndex As Integer = textToFit.IndexOfAny(sepChars, lastSpaceCharIndex)
					If nextCRCharIndex = -1 Then
						compareIndex = textToFit.Length
					Else
						compareIndex = nextCRCharIndex + 1
					End If
				Else
					' We have regular spaces here, and it was the word that
					' was too long to fit in the allotted space.
					compareIndex = lastSpaceCharIndex + 1
				End If
			Else
				' Break right after the last CJK character that fit.
				compareIndex = lastCJKCharIndex + 1
			End If

			Return compareIndex
		End Function

		''' <summary>
		''' Wraps the text for the current textblock.
		''' </summary>
		''' <param name="lineCount">Number of lines produced.</param>
		''' <returns>Array list of formatted lines</returns>
		Friend Overridable Function FormatText(ByRef lineCount As Integer) As ArrayList
			Dim curItemPos As Integer = 0
			' Index of first character that will be not printed
			Dim stringStart As Integer = 0
			Dim isFirstLine As Boolean = True

			' ------------------------------------------------------------------
			'   Now, Replace tabs with spaces and normalize line breaks
			' ------------------------------------------------------------------
			Dim sb As New StringBuilder(Text)
			sb.Replace(vbTab, "    ")

			' CRLF must become CR before lone LF does. In the other order each CRLF would turn
			' into CR CR and add an empty line.
			sb.Replace(vbCrLf, vbCr)

			sb.Replace(vbLf, vbCr)
			Dim remains As String = sb.ToString()

			' ------------------------------------------------------------------
			' Initialize collection and add the first string to display.
			' ------------------------------------------------------------------
			Dim list As New ArrayList(16)
			' The list always starts with one entry, so even empty text reports lineCount 1.
			list.Add(New LineInfo())

			Do
				Dim curItem As LineInfo = CType(list(curItemPos), LineInfo)
				' in this case we calculate position to draw the subsequent text
				Dim widthLeft As Single
				If ownerCanvas IsNot Nothing Then
					widthLeft = If(isFirstLine, ownerCanvas.LogicalUnit.ToPDFUnitX(Width - formatOptions.FirstLineIndent), ownerCanvas.LogicalUnit.ToPDFUnitX(Width))
				Else
					widthLeft = If(isFirstLine, Width - formatOptions.FirstLineIndent, Width)
				End If
				' The extra 0.01 lets a line whose measured width is within 0.01 of the space
				' still fit.
				stringStart = GetFittedTextLength(remains, _font, widthLeft + 0.01F, False)
				' Zero comes back only when nothing is left or nothing fits. The LineInfo added
				' for this pass then stays in the list without text.
				If stringStart = 0 Then
					Exit Do
				End If
				isFirstLine = False

				' Assign part of text
				curItem.Text = remains.Substring(0, stringStart)
				Dim stringLen As Integer = curItem.Text.Length
				Dim lastChar As Char = curItem.Text(stringLen - 1)

				If lastChar = ControlChars.Cr Then
					curItem.IsLineEnd = True
					isFirstLine = True
				End If
				' Stopping here means no empty trailing LineInfo is added after the last piece.
				If stringStart = remains.Length Then
					Exit Do
				End If
				remains = remains.Substring(stringStart)

				curItemPos += 1
				list.Add(New LineInfo())
			Loop
			' The count equals list.Count, because an entry is added only before another pass.
			lineCount = curItemPos + 1
			Return list
		End Function

		Friend Overrides Sub pdf4net_symbol00003(stream As Stream, ByRef spacing As Integer)
			Dim stringSpacing As Integer = -1
			MyBase.pdf4net_symbol00003(stream, stringSpacing)

			' Abs keeps the setters below from throwing. It also rewrites Right and Bottom from
			' Left and Top along the canvas axes.
			Width = Math.Abs(Width)
			Height = Math.Abs(Height)

			Dim textRenderingMode As String = getTextRenderingMode()
			Dim horOffset As Single = 0             'current string horizontal offset
			Dim vertOffset As Single = 0            'current string vertical offset
			Dim baselineOffset As Single = 0        'vertical offset to adjust the baseline in text block
			Dim numItems As Integer = 0
			Dim lineInfos As ArrayList = FormatText(numItems)
			Dim wordSpacing As Single = 0.0F        'additional word spacing for the current line
			Dim borderPen As PDFPen = Nothing
			Dim fillBrush As PDFBrush = Nothing

			Font.GetResource().GetName()

			' ownerCanvas is used without a check from here on, so DrawOn needs the box to be on a
			' canvas.
			Dim lineInterval As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(Me.LineSpacing) + FontExtensions.GetLineHeight(Font)
			' This descent includes the line spacing. An interval of 16 (2 spacing + 14 line
			' height) with ascent 10 gives 6.
			Dim fontDescent As Single = lineInterval - FontExtensions.GetAscent(Font)
			Dim firstLineIndent As Single = 0
			Dim clippedHeight As Single = 0

			' The block height counts spacing after every line, including the last.
			Dim blockHeight As Single = numItems * lineInterval

			Dim textBaseline As Single = FontExtensions.GetAscent(Font)
			Dim lineOffsetX As Single = 0
			Dim lineOffsetY As Single = 0

			Dim textCommands As New StringBuilder(1024)

			Dim clipBoxCommand As String = Nothing

			' Copies of the canvas pen and brush are taken before clipping and put back after the
			' matching Q.
			If formatOptions.ClipText = Shapes.ClipText.ClipGlyphs Then
				borderPen = New PDFPen(ownerCanvas.DefaultPen)
				fillBrush = New PDFBrush(ownerCanvas.DefaultBrush)

				' The "q" written by GetClipBox is closed by the "Q" written after the decoration
				' pass.
				clipBoxCommand = GetClipBox(fontDescent)
				textCommands.Append(clipBoxCommand)
			End If

			If (Align And TextAlign.Top) = TextAlign.Top Then
				vertOffset = lineInterval
			End If
			If (Align And TextAlign.Middle) = TextAlign.Middle Then
				' Example: a height of 100 and 3 lines of 16 give (100 - 48) / 2 + 16 = 42 down to
				' the first line.
				vertOffset = (ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) - blockHeight) / 2.0F + lineInterval
			End If
			If (Align And TextAlign.Bottom) = TextAlign.Bottom Then
				vertOffset = ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Height) - blockHeight + lineInterval
			End If

			' Orientation is in degrees counterclockwise. The Tm matrix below is the standard
			' rotation [cos sin -sin cos].
			Dim angleRad As Single = CSng(Me.Orientation * Math.PI / 180.0)
			Dim sinA As Single = CSng(Math.Sin(angleRad))
			Dim cosA As Single = CSng(Math.Cos(angleRad))
			Dim matrixA As Single = cosA
			Dim matrixB As Single = sinA
			Dim matrixC As Single = -sinA
			Dim matrixD As Single = cosA

			Dim isCJK As Boolean = False
			If TypeOf CObj(_font) Is CJKFont Then
				isCJK = True
			End If
			' Raising by the descent puts the first baseline one ascent below the top, not one
			' full interval.
			vertOffset -= fontDescent

			textCommands.AppendFormat("q BT" & vbLf & "{0}" & vbLf & "/{1} {2} Tf" & vbLf, textRenderingMode, Font.GetResource().GetName(), Font.Size)

			' The start point is the box corner moved by (horOffset, vertOffset) rotated by the
			' angle. At 0 degrees this is just Left - XAxisDirectionValue * horOffset.
			Dim translateX As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left) - ownerCanvas.CurrentXAxisDirection * (horOffset * cosA - vertOffset * sinA)
			Dim translateY As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top) - ownerCanvas.CurrentYAxisDirection * (horOffset * sinA + vertOffset * cosA) + baselineOffset

			' Multiplying by the axis directions turns canvas coordinates into PDF page
			' coordinates for Tm.
			textCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} Tm" & vbLf, matrixA, matrixB, matrixC, matrixD, ownerCanvas.CurrentXAxisDirection * translateX, ownerCanvas.CurrentYAxisDirection * translateY)

			Dim lineIndex As Integer = 0
			While lineIndex < numItems
				' Td moves relative to the previous line. The x step is lineOffsetX - horOffset,
				' which undoes the last line's offset and applies this one's. With a 20-unit
				' indent, the first line gets Td x = 0 - (-20) = 20 and the next unindented line
				' gets -20 - 0 = -20.
				If lineIndex > 0 Then lineOffsetY = -lineInterval

				Dim currentLine As LineInfo = CType(lineInfos(lineIndex), LineInfo)

				If formatOptions.ClipText = Shapes.ClipText.ClipWords Then
					' Check to see if we are still within the block
					If (Align And TextAlign.Top) = TextAlign.Top Then
						clippedHeight += lineInterval
						If lineIndex = 0 Then
							clippedHeight -= fontDescent
						End If
					End If
					If (Align And TextAlign.Middle) = TextAlign.Middle Then
						If vertOffset - textBaseline >= 0 Then
							clippedHeight += lineInterval
						Else
							vertOffset += lineInterval
							If lineIndex > 0 Then
								' A skipped line still emits its Td so the lines after it stay in
								' position.
								textCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "0 {0:0.####} Td" & vbLf, lineOffsetY)
							End If
							lineIndex += 1
							Continue While
						End If
					End If
					If (Align And TextAlign.Bottom) = TextAlign.Bottom AndAlso vertOffset - textBaseline < 0 Then
						vertOffset += lineInterval
						If lineIndex > 0 Then
							textCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "0 {0:0.####} Td" & vbLf, lineOffsetY)
						End If
						lineIndex += 1
						Continue While
					End If
					' Once the running height passes the box height, this line and all later ones
					' are dropped.
					If clippedHeight > ownerCanvas.LogicalUnit.ToPDFUnitY(Height) Then
						' This line (and all the rest) will be out of the box.
						Exit While
					End If
				End If

				' Trimming replaces LineInfo.Text in place. The decoration pass below reuses the
				' trimmed text.
				If Not formatOptions.KeepWhiteSpaces Then
					currentLine.Text = currentLine.Text.Trim()
				Else
					currentLine.Text = currentLine.Text.Trim(ControlChars.Cr, ControlChars.Lf)
				End If

				' Get indent for the first line of a paragraph
				If lineIndex = 0 OrElse CType(lineInfos(lineIndex - 1), LineInfo).IsLineEnd Then
					firstLineIndent = ownerCanvas.LogicalUnit.ToPDFUnitX(formatOptions.FirstLineIndent)
				Else
					firstLineIndent = 0
				End If

				Dim encodedString As String = currentLine.Text
				Dim encodedSpace As String = " "
				If TypeOf CObj(_font) Is TrueTypeFont Then
					Dim textTtf As TrueTypeFont = CType(CObj(_font), TrueTypeFont)
					' isCJK is reassigned per line. The value from the last line drawn decides
					' whether "0 Tw" is written at the end.
					isCJK = textTtf.CheckPdfCodePage()
					If isCJK Then
						encodedString = textTtf.EncodeString(encodedString)
						encodedSpace = textTtf.EncodeString(encodedSpace)
					End If
				End If

				' Calc substr width
				If (Align And TextAlign.Left) = TextAlign.Left Then
					' A negative horOffset shifts right, because the offsets are subtracted.
					horOffset = -firstLineIndent
				End If
				If (Align And TextAlign.Center) = TextAlign.Center Then
					horOffset = FontExtensions.MeasureString(Font, currentLine.Text) / 2.0F - ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) / 2.0F
				End If
				If (Align And TextAlign.Right) = TextAlign.Right Then
					horOffset = FontExtensions.MeasureString(Font, currentLine.Text) - ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width)
				End If
				encodedString = encodeStringUnicode(encodedString, isCJK, False)

				If Not TypeOf CObj(_font) Is CJKFont Then
					Dim wordsCount As Integer = currentLine.GetWordsCount()

					If isCJK Then
						encodedSpace = encodeStringUnicode(encodedSpace, isCJK)

						' Apply alignment using word spaces.
						If (Align And TextAlign.Justify) = TextAlign.Justify AndAlso wordsCount <> 0 AndAlso Not currentLine.IsLineEnd Then
							Dim lineWidth As Single = FontExtensions.MeasureString(Font, currentLine.Text)
							' The value is in thousandths of text space. With a box of 200, a line
							' of 170, 3 words and size 10: 30 / 3 * 1000 / 10 = 1000.
							wordSpacing = (ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width - firstLineIndent) - lineWidth) / wordsCount * 1000.0F / _font.Size

							' This closes the hex string, adds a TJ number and reopens it inside
							' the [< >] array written below. A negative TJ number widens the gap.
							Dim insertStr As String = ">-" & wordSpacing.ToString("0.0000", CultureInfo.InvariantCulture) & "<"

							Dim str As New StringBuilder(encodedString)
							Dim i As Integer = 0
							Dim searchStart As Integer = 0
							While True
								Dim pos As Integer = encodedString.IndexOf(encodedSpace, searchStart)
								If pos = -1 Then
									Exit While
								End If
								searchStart = pos + encodedSpace.Length
								' encodedString.IndexOf is taken on the text before any insertion.
								' i * insertStr.Length shifts each insert past the ones already
								' made. Only matches at multiples of 4 characters count, so a
								' match spanning two 4-character codes is skipped.
								If pos Mod 4 = 0 Then
									str.Insert(pos + i * insertStr.Length, insertStr)
									i += 1
								End If
							End While
							encodedString = str.ToString()
						End If
					ElseIf (Align And TextAlign.Justify) = TextAlign.Justify AndAlso wordsCount <> 0 Then
						' Set Tw property for a font that is not CJK.
						If currentLine.IsLineEnd Then
							wordSpacing = 0.0F
						Else
							Dim lineWidth As Single = FontExtensions.MeasureString(Font, currentLine.Text)
							' Example: a box of 200, a line of 170 and 3 words give 10 extra units
							' per word. Paragraph-ending lines get 0 so they are not stretched.
							wordSpacing = (ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width - firstLineIndent) - lineWidth) / wordsCount
						End If

						textCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} Tw" & vbLf, wordSpacing)
					End If
				End If
				textCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf & "[<{2}>] TJ" & vbLf, lineOffsetX - horOffset, lineOffsetY, encodedString)

				lineOffsetX = horOffset
				lineIndex += 1
				vertOffset += lineInterval
			End While

			textCommands.Append("ET Q" & vbLf)

			writeStringToStream(stream, textCommands.ToString())

			' Process underline, strikethru and overline text styles

			If (Align And TextAlign.Top) = TextAlign.Top Then
				vertOffset = 0
			End If
			If (Align And TextAlign.Middle) = TextAlign.Middle Then
				vertOffset = (ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) - blockHeight) / 2.0F
			End If
			If (Align And TextAlign.Bottom) = TextAlign.Bottom Then
				vertOffset = ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Height) - blockHeight
			End If

			If Font.Underline OrElse Font.Strikethrough OrElse Font.Overline Then
				If Brush IsNot Nothing Then
					Dim iWidth As Single = Font.MeasureString("i")
					Dim mWidth As Single = Font.MeasureString("m")
					' The line thickness is a third of the width of "i". When "i" and "m" are
					' equally wide it is a tenth: i = 3 gives 1 or 0.3.
					Dim lineWidth As Single = iWidth / 3.0F
					If iWidth = mWidth Then
						lineWidth = iWidth / 10.0F
					End If
					Pen = New PDFPen(Brush.Color, lineWidth)

					Me.WriteGraphicsStateToStream(stream)

					' Draw stylized line.
					lineIndex = 0
					While lineIndex < numItems
						Dim currentLine As LineInfo = CType(lineInfos(lineIndex), LineInfo)
						vertOffset += lineInterval
						If lineIndex = 0 Then
							vertOffset -= fontDescent
						End If

						If formatOptions.ClipText = Shapes.ClipText.ClipWords Then
							' Check to see if we are still within the block
							If (Align And TextAlign.Top) = TextAlign.Top AndAlso vertOffset - textBaseline >= 0 Then
								clippedHeight += lineInterval
							End If
							If (Align And TextAlign.Middle) = TextAlign.Middle Then
								If vertOffset - textBaseline >= 0 Then
									clippedHeight += lineInterval
								Else
									lineIndex += 1
									Continue While
								End If
							End If
							If (Align And TextAlign.Bottom) = TextAlign.Bottom AndAlso vertOffset - textBaseline < 0 Then
								lineIndex += 1
								Continue While
							End If
							If clippedHeight > ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) Then
								' This line (and all the rest) will be out of the box.
								Exit While
							End If
						End If

						If Not formatOptions.KeepWhiteSpaces Then
							currentLine.Text = currentLine.Text.Trim()
						Else
							currentLine.Text = currentLine.Text.Trim(ControlChars.Cr, ControlChars.Lf)
						End If

						If lineIndex = 0 OrElse CType(lineInfos(lineIndex - 1), LineInfo).IsLineEnd Then
							firstLineIndent = ownerCanvas.LogicalUnit.ToPDFUnitX(formatOptions.FirstLineIndent)
						Else
							firstLineIndent = 0
						End If

						' Calc substring width.
						If (Align And TextAlign.Left) = TextAlign.Left Then
							horOffset = -firstLineIndent
						End If
						If (Align And TextAlign.Center) = TextAlign.Center Then
							horOffset = FontExtensions.MeasureString(Font, currentLine.Text) / 2.0F - ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) / 2.0F
						End If
						If (Align And TextAlign.Right) = TextAlign.Right Then
							horOffset = FontExtensions.MeasureString(Font, currentLine.Text) - ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width)
						End If

						translateX = ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left) - ownerCanvas.CurrentXAxisDirection * (horOffset * cosA - vertOffset * sinA)
						translateY = ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top) - ownerCanvas.CurrentYAxisDirection * (horOffset * sinA + vertOffset * cosA) + baselineOffset

						Dim lineLength As Single
						' wordSpacing holds whatever the text pass left after the last line it
						' drew, not a value for this line.
						If wordSpacing = 0.0F Then
							lineLength = FontExtensions.MeasureString(Font, currentLine.Text)
						Else
							lineLength = ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width)
						End If

						Dim left As Single = 0.0F
						Dim top As Single = 0.0F
						Dim right As Single = 0.0F
						Dim bottom As Single = 0.0F

						Dim lineCommands As New StringBuilder(64)

						If Font.Underline Then
							Dim scale As Single = Font.Size * 0.14F
							' The offset runs perpendicular to the rotated baseline. Size 10 puts
							' the underline 1.4 below it.
							left = translateX + ownerCanvas.CurrentXAxisDirection * scale * sinA
							top = translateY - ownerCanvas.CurrentYAxisDirection * scale * cosA
							right = left + ownerCanvas.CurrentXAxisDirection * lineLength * cosA
							bottom = top + ownerCanvas.CurrentYAxisDirection * lineLength * sinA
							lineCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l S" & vbLf, ownerCanvas.CurrentXAxisDirection * left, ownerCanvas.CurrentYAxisDirection * top, ownerCanvas.CurrentXAxisDirection * right, ownerCanvas.CurrentYAxisDirection * bottom)
						End If

						If Font.Strikethrough Then
							' Strikethrough sits a third of the ascent above the baseline, and
							' overline sits 0.7 above the ascent.
							Dim scale As Single = FontExtensions.GetAscent(Font) / 3.0F
							left = translateX - ownerCanvas.CurrentXAxisDirection * scale * sinA
							top = translateY + ownerCanvas.CurrentYAxisDirection * scale * cosA
							right = left + ownerCanvas.CurrentXAxisDirection * lineLength * cosA
							bottom = top + ownerCanvas.CurrentYAxisDirection * lineLength * sinA
							lineCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l S" & vbLf, ownerCanvas.CurrentXAxisDirection * left, ownerCanvas.CurrentYAxisDirection * top, ownerCanvas.CurrentXAxisDirection * right, ownerCanvas.CurrentYAxisDirection * bottom)
						End If

						If Font.Overline Then
							Dim scale As Single = FontExtensions.GetAscent(Font) + 0.7F
							left = translateX - ownerCanvas.CurrentXAxisDirection * scale * sinA
							top = translateY + ownerCanvas.CurrentYAxisDirection * scale * cosA
							right = left + ownerCanvas.CurrentXAxisDirection * lineLength * cosA
							bottom = top + ownerCanvas.CurrentYAxisDirection * lineLength * sinA
							lineCommands.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l S" & vbLf, ownerCanvas.CurrentXAxisDirection * left, ownerCanvas.CurrentYAxisDirection * top, ownerCanvas.CurrentXAxisDirection * right, ownerCanvas.CurrentYAxisDirection * bottom)
						End If

						writeStringToStream(stream, lineCommands.ToString())
						lineIndex += 1
					End While
				End If
			End If

			If formatOptions.ClipText = Shapes.ClipText.ClipGlyphs Then
				' Restore graphic state (remove clip area)
				writeStringToStream(stream, "Q" & vbCr)

				' Return original pen and brush back.
				ownerCanvas.DefaultPen = borderPen
				ownerCanvas.DefaultBrush = fillBrush
				ownerCanvas.StrokeColorspaceName = ""
				ownerCanvas.FillColorspaceName = ""
			End If
			If (Align And TextAlign.Justify) = TextAlign.Justify AndAlso Not isCJK Then
				' Tw stays in the text state until reset, so this clears the word spacing set for
				' justified lines.
				writeStringToStream(stream, "0 Tw" & vbLf)
			End If
		End Sub

		Protected Function GetClipBox(ByVal topAdjust As Single) As String
			Dim cosA As Single = CSng(Math.Cos(Me.Orientation * Math.PI / 180))
			Dim sinA As Single = CSng(Math.Sin(Me.Orientation * Math.PI / 180))
			Dim tlX As Single = 0.0F
			Dim tlY As Single = 0.0F
			Dim blX As Single = 0.0F
			Dim blY As Single = 0.0F
			Dim trX As Single = 0.0F
			Dim [trY] As Single = 0.0F
			Dim brX As Single = 0.0F
			Dim brY As Single = 0.0F

			If (Align And TextAlign.Top) = TextAlign.Top Then
				' For top-aligned text the top edge is raised by topAdjust and the height grows by
				' the same amount.
				tlX = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left) - topAdjust * sinA
				tlY = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top) + topAdjust * cosA
				' The lower corners are the top corners moved by the height along (sin, -cos).
				blX = tlX + (ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) + topAdjust) * sinA
				blY = tlY - (ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) + topAdjust) * cosA
				trX = blX + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * cosA
				[trY] = blY + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * sinA
				brX = tlX + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * cosA
				brY = tlY + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * sinA
			Else
				tlX = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Left)
				tlY = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Top)
				blX = tlX + ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) * sinA
				blY = tlY - ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Height) * cosA
				trX = blX + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * cosA
				[trY] = blY + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * sinA
				brX = tlX + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * cosA
				brY = tlY + ownerCanvas.LogicalUnit.ToPDFUnitX(Me.Width) * sinA
			End If

			Dim sb As New StringBuilder(64)
			' "W n" sets the clip path without painting it. The "q" is closed by DrawOn.
			sb.AppendFormat("q" & vbLf & "{0:0.####} {1:0.####} m" & vbLf & "{2:0.####} {3:0.####} l" & vbLf & "{4:0.####} {5:0.####} l" & vbLf & "{6:0.####} {7:0.####} l" & vbLf & "h" & vbLf & "W" & vbLf & "n" & vbLf, tlX, tlY, blX, blY, trX, [trY], brX, brY)

			Return sb.ToString()
		End Function

	End Class

End Namespace
