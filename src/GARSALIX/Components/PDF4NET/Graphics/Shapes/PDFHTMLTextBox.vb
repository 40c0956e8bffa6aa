Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
''' <summary>Represents rich text box that fits HTML formatted text into the specified box area and range.</summary>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class PDFHTMLTextBox
    Inherits PDFTextBox

    ''' <summary>
    ''' The number of characters of Text skipped. It also decides which open tags are carried over
    ''' to the displayed text.
    ''' </summary>
    Private startDisplayFromValue As Integer

    Private fontsCollectionValue As Hashtable = New Hashtable()

    ''' <summary>
    ''' Initializes a new instance of the GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFHTMLTextBox class without setting any parameters.
    ''' </summary>
    ''' <remarks>
    ''' Properties holding fonts, dimensions and other values will have their default values.
    ''' </remarks>
    Public Sub New()
        startDisplayFromValue = 0
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFHTMLTextBox class, with all of it's parameters.
    ''' </summary>
    ''' <param name="text">The text to be inserted into PDFHTMLTextBox instance. Font tags are HANDLED in this string.</param>
    ''' <param name="font">The font to be used to display the text on the canvas.</param>
    ''' <param name="pen">The pen used to draw the text on the canvas.</param>
    ''' <param name="brush">The brush to be used to display the text on the canvas</param>
    ''' <param name="left">X coordinate of the origin of the text's bounding rectangle.</param>
    ''' <param name="top">Y coordinate of the origin of the text's bounding rectangle.</param>
    ''' <param name="width">The width of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="height">The height of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="textFormatOptions">The text format options to be used while displaying the text on the canvas.</param>
    ''' <param name="startDisplayFrom">The number of characters that will be skipped from text before displaying it inside the box.</param>
    Public Sub New(text As String, font As PDFFont, pen As PDFPen, brush As PDFBrush, left As Single, top As Single, width As Single, height As Single, textFormatOptions As PDFTextFormatOptions, startDisplayFrom As Integer)
        MyBase.New(text, font, pen, brush, left, top, width, height, textFormatOptions)
        startDisplayFromValue = startDisplayFrom
    End Sub

    ''' <summary>Returns required height for displaying text in lines stored in Lines array.</summary>
    Public ReadOnly Property RequiredHeight As Single
        Get
            ' Sums LineSpacing plus the tallest font's ascent length for each line, including
            ' spacing after the last line. E.g. 3 lines, spacing 2 and ascent length 10 give 36.
            Dim i As Integer = 0
            Dim height As Single = 0
            Dim lines As ArrayList = Me.GetAllLines(i)
            For j As Integer = 0 To i - 1
                Dim line As HTMLLine = CType(lines(j), HTMLLine)
                height = height + LineSpacing + FontMetrics.GetAscentLength(line.MaxFont())
            Next
            Return height
        End Get
    End Property

    ''' <summary>For property description, please see value help for properties in Visual Studio .NET IDE.</summary>
    ''' <remarks>
    ''' StartDisplayFrom property specifies the number of characters that will be skipped from text before displaying it inside the box 
    ''' </remarks>
    ''' <seealso>
    ''' During operation with PDFHTMLTextBox object, setting this property will do nothing to the Text property,
    ''' but will influence GetAllLines method result.
    ''' </seealso>
    Public Property StartDisplayFrom As Integer
        Get
            Return startDisplayFromValue
        End Get
        Set(value As Integer)
            startDisplayFromValue = value
        End Set
    End Property

    ''' <summary>For property description, please see value help for properties in Visual Studio .NET IDE.</summary>
    Public Property FontsCollection As Hashtable
        Get
            Return fontsCollectionValue
        End Get
        Set(value As Hashtable)
            fontsCollectionValue = value
            ' Never left as Nothing, so PDFHTMLText always receives a collection.
            If fontsCollectionValue Is Nothing Then
                fontsCollectionValue = New Hashtable()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns length of the last line, that was written inside the PDFHTMLTextBox object.
    ''' </summary>
    ''' <remarks>
    ''' This property should be used to determine whether the next text should be written at the same line as previous or should be written in the next one.
    ''' </remarks>
    Public ReadOnly Property LastLineWidth As Single
        Get
            Dim i As Integer = 0
            Dim lines As ArrayList = Me.GetAllLines(i)
            ' Justified text stretches every line that does not end in <br/> to the box width, as
            ' DrawTextOnStream does, so only then is the box width returned.
            If textAlign <> TextAlign.TopJustified AndAlso textAlign <> TextAlign.MiddleJustified AndAlso textAlign <> TextAlign.BottomJustified Then
                Dim line As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                Return line.LineWidth()
            End If
            ' The check ignores case and surrounding white space, but matches only the exact
            ' "<br/>" form.
            If Me.Text.Trim().ToLower().EndsWith("<br/>") Then
                Dim line As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                Return line.LineWidth()
            End If
            Return Me.Width
        End Get
    End Property

    ''' <exclude />
    Friend Function getTextFonts() As PDFFont()
        ' A throwaway PDFHTMLText parses the whole Text, ignoring StartDisplayFrom, only to list
        ' its fonts.
        Dim ht As PDFHTMLText = New PDFHTMLText(Text, Font, Pen, Brush, 0, 0, 0, TextAlign.TopLeft)
        ht.FontsCollection = fontsCollectionValue
        Return ht.getTextFonts()
    End Function

    ''' <summary>
    ''' Finds whichever comes first from startPos: an opening tag, returned with its attributes up
    ''' to "&gt;", or a closing tag, returned as the tagEnd prefix only. An opening tag ending in
    ''' "/&gt;" is passed over, and finding neither tag yields Nothing.
    ''' </summary>
    Private Function GetNextOccurence(text As String, startPos As Integer, tagStart As String, tagEnd As String) As HTMLTag
        Dim startI As Integer = -1
        Dim endI As Integer = -1
        Dim tgB As HTMLTag = Nothing
        startI = text.IndexOf(tagStart, startPos)
        endI = text.IndexOf(tagEnd, startPos)
        If startI = -1 AndAlso endI = -1 Then Return tgB
        If startI = -1 Then
            tgB = New HTMLTag()
            tgB.TagText = tagEnd
            tgB.Position = endI
            Return tgB
        End If
        If endI = -1 Then
            Dim close As Integer = text.IndexOf(">", startI)
            If text(close - 1) <> "/"c Then
                tgB = New HTMLTag()
                tgB.TagText = text.Substring(startI, close - startI + 1)
                tgB.Position = startI
            Else
                Return GetNextOccurence(text, close + 1, tagStart, tagEnd)
            End If
            Return tgB
        End If
        If startI < endI Then
            Dim close As Integer = text.IndexOf(">", startI)
            If text(close - 1) <> "/"c Then
                tgB = New HTMLTag()
                tgB.TagText = text.Substring(startI, close - startI + 1)
                tgB.Position = startI
            Else
                Return GetNextOccurence(text, close + 1, tagStart, tagEnd)
            End If
            Return tgB
        End If
        tgB = New HTMLTag()
        tgB.TagText = tagEnd
        tgB.Position = endI
        Return tgB
    End Function

    ''' <summary>
    ''' Walks the tags in order like a stack, where a closing tag cancels the most recent unmatched
    ''' opening. What remains are the openings still in effect at the end of the text, plus any
    ''' closings with no opening before them. E.g. in "&lt;b&gt;x&lt;i&gt;y&lt;/i&gt;" the tag "i"
    ''' leaves nothing and "b" leaves "&lt;b&gt;".
    ''' </summary>
    Private Function FindAllReplaceBoundaries(text As String, tag As String) As ArrayList
        Dim openTg As String = "<" & tag
        Dim closeTg As String = "</" & tag
        Dim found As New ArrayList()
        Dim tg As HTMLTag = GetNextOccurence(text, 0, openTg, closeTg)
        While tg IsNot Nothing
            If tg.TagText.StartsWith(openTg) Then found.Add(tg)
            If tg.TagText.StartsWith(closeTg) Then
                If found.Count > 0 Then
                    Dim t As HTMLTag = CType(found(found.Count - 1), HTMLTag)
                    If t.TagText.StartsWith(openTg) Then
                        found.Remove(t)
                    Else
                        found.Add(tg)
                    End If
                Else
                    found.Add(tg)
                End If
            End If
            tg = GetNextOccurence(text, tg.Position + tg.TagText.Length, openTg, closeTg)
        End While
        Return found
    End Function

    ''' <exclude />
    Friend Function getHTMLInTextTags() As HTMLTag()
        ' When nothing is skipped there are no tags to carry over, so callers must accept Nothing.
        If startDisplayFromValue = 0 Then Return Nothing
        Dim tagsForRemoval As ArrayList = New ArrayList()
        ' StartDisplayFrom must lie within 0..Text.Length, or Substring throws.
        Dim tempString As String = Text.Substring(0, StartDisplayFrom)
        ' Tags are gathered one name at a time, so the array stays grouped by name until it is
        ' sorted.
        Dim tagsToBeRemoved As String() = {"font", "b", "i", "u", "o", "st", "sup", "sub"}
        For Each tstr As String In tagsToBeRemoved
            Dim tagsFound As ArrayList = FindAllReplaceBoundaries(tempString, tstr)
            tagsForRemoval.AddRange(tagsFound)
        Next
        Return CType(tagsForRemoval.ToArray(GetType(HTMLTag)), HTMLTag())
    End Function

    ''' <exclude />
    Friend Function GetStartDisplayFromHTMLText() As String
        Dim s As String = Text.Substring(StartDisplayFrom)
        Dim tagsForRemoval As HTMLTag() = getHTMLInTextTags()
        If tagsForRemoval IsNot Nothing Then
            ' Sorted with HTMLTag's own ordering. Prepending from the last entry back keeps that
            ' order in the result. E.g. Text "<b>Hi <i>there</i></b>" with StartDisplayFrom 9 gets
            ' the open <b> and <i> put in front of "there</i></b>".
            Array.Sort(Of HTMLTag)(tagsForRemoval)
            For i As Integer = tagsForRemoval.Length - 1 To 0 Step -1
                s = tagsForRemoval(i).TagText & s
            Next
        End If
        Return s
    End Function

    ''' <exclude />
    ''' <summary>
    ''' Returns the length of the part of the input string that could fit into given width. 
    ''' </summary>
    ''' <param name="textToFit">String representing the text to be fitted</param>
    ''' <param name="usedFont">Font that is used for the text</param>
    ''' <param name="availableWidth">Usable line width</param>
    ''' <param name="isLineStart">True if the line to which text belongs is not started other parts of the text are write, otherwise false</param>
    ''' <returns>The length of the fitted part</returns>
    Protected Overrides Function GetFittedTextLength(textToFit As String, usedFont As PDFFont, availableWidth As Single, isLineStart As Boolean) As Integer
        ' Fits whole words of one part into availableWidth. Returns textToFit.Length when
        ' everything fits, a shorter positive length when it breaks after a word, or a negative
        ' length when even the first word is too wide.
        Dim nReturnLength As Integer = 0
        Dim nFoundIndex As Integer = 0
        Dim nSpacesLength As Integer = 0
        Dim fFoundLength As Single = 0
        Dim aszDeviders As Char() = {" "c, vbLf(0), vbCr(0)}
        Dim Linecontinue As Boolean = False
        Dim bCanBreakTheLine As Boolean = True

        Dim TrimedStr As String = textToFit.TrimStart()
        nSpacesLength = textToFit.Length - TrimedStr.Length
        ' Leading spaces always count in the returned length. They take width only when the part
        ' continues a line that already holds text.
        If Not isLineStart Then
            fFoundLength = nSpacesLength * FontMetrics.GetStringWidth(usedFont, " ")
        End If

        Dim cjkFont As CJKFont = TryCast(usedFont, CJKFont)
        ' CJK text uses its own break rules, and the leading-space handling above does not apply
        ' to it.
        If cjkFont IsNot Nothing Then Return GetFittedCJKTextLength(textToFit, cjkFont, availableWidth)

        ' Go while we have text to fit
        Do
            Dim nCurentIndex As Integer = TrimedStr.IndexOfAny(aszDeviders)

            Dim szPart As String
            If nCurentIndex >= 0 Then
                ' A separator becomes a one-character part that never triggers a break, so spaces
                ' and line feeds may overhang the available width.
                If nCurentIndex = 0 Then
                    nFoundIndex = 1
                    Linecontinue = False
                Else
                    nFoundIndex = nCurentIndex
                    Linecontinue = True
                End If
                szPart = TrimedStr.Substring(0, nFoundIndex)

                TrimedStr = TrimedStr.Substring(nFoundIndex)
            Else
                szPart = TrimedStr
                nFoundIndex = szPart.Length
                TrimedStr = ""
                Linecontinue = True
            End If

            Dim dCurrentwidth As Single = FontMetrics.GetStringWidth(usedFont, szPart)
            If Linecontinue AndAlso fFoundLength + dCurrentwidth > availableWidth Then
                ' Once one word has been accepted, an overflow ends the part with a positive
                ' length shorter than the text. The caller reads that as a line break after the
                ' last fitted word.
                If Not bCanBreakTheLine Then
                    Exit Do
                End If
                ' A negative result means the first word of the part does not fit. Its size covers
                ' the leading spaces plus that whole word, so the caller can place the word on an
                ' empty line or split it. E.g. one leading space and a too-wide "abcdef" give -7.
                Return -(nReturnLength + nFoundIndex + nSpacesLength)
            End If
            fFoundLength += dCurrentwidth
            nReturnLength += nFoundIndex

            If Linecontinue Then
                If bCanBreakTheLine Then
                    bCanBreakTheLine = False
                End If
            End If
        Loop While TrimedStr <> ""

        ' Reached when the whole part fits, or through Exit Do when a word after the first
        ' overflows.
        Return nReturnLength + nSpacesLength
    End Function

    ''' <exclude />
    ''' <summary>
    ''' Returns the length of the part of the input CJK string that could fit into given width. 
    ''' </summary>
    ''' <param name="textToFit">String representing the text to be fitted</param>
    ''' <param name="usedFont">CJK font that is used for the text</param>
    ''' <param name="availableWidth">Usable line width</param>
    ''' <returns>The number of fitted characters</returns>
    Protected Overrides Function GetFittedCJKTextLength(textToFit As String, usedFont As CJKFont, availableWidth As Single) As Integer
        ' Breaks are allowed after any space or any character above code 256. The result follows
        ' the same sign convention as GetFittedTextLength.
        Dim textLength As Integer = textToFit.Length
        Dim iteratorNo As Integer = 0
        Dim lastMultiByte As Integer = 0
        Dim lastSingleByte As Integer = 0
        Dim foundLength As Single = 0
        Dim retValue As Integer = 0

        Dim DelimitersStr As Char() = {" "c}

        While iteratorNo < textLength
            If AscW(textToFit(iteratorNo)) > 256 Then
                lastMultiByte = iteratorNo
            End If
            If textToFit(iteratorNo) = " "c Then
                lastSingleByte = iteratorNo
            End If
            ' Glyph widths are in thousandths of the font size: width 500 at size 12 gives 6
            ' units.
            Dim currentWidth As Single = (usedFont.GetCJKCharWidth(AscW(textToFit(iteratorNo))) * usedFont.Size) / 1000.0F

            If foundLength + currentWidth > availableWidth Then
                Exit While
            End If
            foundLength += currentWidth

            iteratorNo += 1
        End While

        ' If the overflowing character is itself above code 256, the line breaks just before it.
        ' If everything fit, the whole text is taken.
        If lastMultiByte = iteratorNo OrElse iteratorNo = textLength Then
            retValue = iteratorNo
        ElseIf lastMultiByte = 0 Then

            If lastSingleByte = 0 Then
                ' If at the whole first word do not fit into the line, we will break the word again
                Dim t As Integer = textToFit.IndexOfAny(DelimitersStr, lastSingleByte)
                If t = -1 Then
                    ' No earlier break point exists, so a negative length up to and including the
                    ' first space, or the whole text, marks a first word that does not fit.
                    retValue = -textToFit.Length
                Else
                    retValue = -(t + 1)
                End If

            Else
                retValue = lastSingleByte + 1
            End If
        Else
            ' Otherwise the break comes after whichever break point was seen last.
            If lastSingleByte > lastMultiByte Then
                retValue = lastSingleByte + 1
            Else
                retValue = lastMultiByte + 1
            End If
        End If

        Return retValue
    End Function

    ''' <exclude />
    ''' <summary>
    ''' Returns array of HTMLLine classes representing the formated lines.
    ''' </summary>
    ''' <returns>Array of lines representing HTMLLine classes</returns>
    Friend Function GetAllLines(ByRef linesNo As Integer) As ArrayList

        ' Lays out the text from StartDisplayFrom onward, with the tags still open at that point
        ' put back in front. Each part's TagText is consumed in place, and iteratorNo advances
        ' only once a part is used up, so one part may be revisited for several lines.
        Dim textToFormat As String = GetStartDisplayFromHTMLText()
        Dim tempHTML As PDFHTMLText = New PDFHTMLText(textToFormat, Font, Pen, Brush, 0, 0, 0, TextAlign.TopLeft)
        tempHTML.FontsCollection = fontsCollectionValue

        Dim allParts As ArrayList = tempHTML.GetAllParts()

        Dim currentTag As HTMLTextPart = Nothing

        Dim iteratorNo As Integer = 0
        Dim currentLength As Integer = 0

        ' With no canvas, as in the shared FitText overloads, Width is used without unit
        ' conversion.
        Dim maxLength As Single = If(ownerCanvas Is Nothing, Width, ownerCanvas.LogicalUnit.ToPDFUnitX(Width))
        ' The first line is narrowed by FirstLineIndent. Continuation lines get the full width.
        Dim availableWidth As Single = If(ownerCanvas Is Nothing, Width - textFormatOptions.FirstLineIndent, ownerCanvas.LogicalUnit.ToPDFUnitX(Width - textFormatOptions.FirstLineIndent))

        Dim totalLineLength As Single = textToFormat.Length * (Font.Metrics.AverageWidth / 1000.0F) * Font.Size

        Dim brRegex As Regex = New Regex("<br/>", RegexOptions.None)
        Dim newLineNum As MatchCollection = brRegex.Matches(textToFormat)

        Dim lines As ArrayList = New ArrayList(32)
        ' The result always holds at least one line, which DrawTextOnStream relies on when it
        ' reads all(0).
        lines.Add(New HTMLLine())
        Dim lineStart As Boolean = True
        Do
            currentTag = CType(allParts(iteratorNo), HTMLTextPart)
            If currentTag.IsBR Then
                Dim TempHTMLLine As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                TempHTMLLine.EndsWithBR = True
                TempHTMLLine.PartsContained.Add(currentTag)
                iteratorNo += 1
                ' A trailing <br/> opens no empty line. Otherwise the next line starts a new
                ' paragraph with the indent applied again.
                If iteratorNo = allParts.Count Then Exit Do
                lines.Add(New HTMLLine())
                availableWidth = If(ownerCanvas Is Nothing, Width - textFormatOptions.FirstLineIndent, ownerCanvas.LogicalUnit.ToPDFUnitX(Width - textFormatOptions.FirstLineIndent))
                lineStart = True
            Else

                ' lineStart makes the leading spaces of the first part on a line cost no width.
                currentLength = GetFittedTextLength(currentTag.TagText, currentTag.Font, availableWidth, lineStart)

                'there is a concern: if the next part won't fit in the line because it is there characters which 
                'can not be hyphened and the part won't fit in the line without them
                If currentLength = currentTag.TagText.Length Then
                    ' The whole part fits, so it moves onto the line and the next part is taken.
                    Dim TempHTMLTag As HTMLTextPart = New HTMLTextPart(currentTag)
                    TempHTMLTag.TagText = currentTag.TagText.Substring(0, currentLength)
                    TempHTMLTag.Width = FontMetrics.GetStringWidth(TempHTMLTag.Font, TempHTMLTag.TagText)

                    currentTag.TagText = currentTag.TagText.Substring(currentLength)

                    iteratorNo += 1
                    availableWidth -= TempHTMLTag.Width
                    lineStart = False

                    Dim TempHTMLLine As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                    TempHTMLLine.PartsContained.Add(TempHTMLTag)
                    If iteratorNo = allParts.Count Then Exit Do
                ElseIf currentLength <= 0 Then
                    ' The line is still empty at full width, so the word is placed anyway, split
                    ' by character when BreakLongWords is set. Moving it to another line of the
                    ' same width would never end.
                    If availableWidth = maxLength Then
                        Dim temptext As String = currentTag.TagText.Substring(0, -currentLength)
                        Dim temp As Single
                        Dim tempWidth As Single
                        'Is BreakLongWords
                        If Me.textFormatOptions.BreakLongWords AndAlso temptext.Length > 1 Then 'decompose a long word
                            temp = 0
                            tempWidth = 0
                            currentLength = 0
                            currentLength = 0
                            While currentLength < temptext.Length
                                tempWidth = FontMetrics.GetStringWidth(currentTag.Font, temptext.Substring(currentLength, 1))
                                If temp + tempWidth > availableWidth Then
                                    Exit While
                                End If
                                temp += tempWidth
                                currentLength += 1
                            End While

                            ' Negated to reuse the negative-length convention below. E.g. if 5 of
                            ' 9 characters fit, the result is -5: "abcde" stays here and "fghi"
                            ' goes on.
                            currentLength = -currentLength
                        End If

                        Dim TempHTMLTag As HTMLTextPart = New HTMLTextPart(currentTag)
                        TempHTMLTag.TagText = currentTag.TagText.Substring(0, -currentLength)
                        TempHTMLTag.Width = FontMetrics.GetStringWidth(TempHTMLTag.Font, TempHTMLTag.TagText)

                        currentTag.TagText = currentTag.TagText.Substring(-currentLength)

                        availableWidth -= TempHTMLTag.Width
                        lineStart = False

                        Dim TempHTMLLine As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                        TempHTMLLine.PartsContained.Add(TempHTMLTag)
                    Else
                        ' The line already holds text, so a new line is started and the same part
                        ' is retried there.
                        lines.Add(New HTMLLine())
                        availableWidth = If(ownerCanvas Is Nothing, Width, ownerCanvas.LogicalUnit.ToPDFUnitX(Width))
                        lineStart = True
                    End If
                Else
                    ' A shorter positive length: the fitted words stay on this line and the rest
                    ' of the part continues on a new line.
                    Dim TempHTMLTag As HTMLTextPart = New HTMLTextPart(currentTag)
                    TempHTMLTag.TagText = currentTag.TagText.Substring(0, currentLength)
                    TempHTMLTag.Width = FontMetrics.GetStringWidth(TempHTMLTag.Font, TempHTMLTag.TagText)

                    currentTag.TagText = currentTag.TagText.Substring(currentLength)

                    Dim TempHTMLLine As HTMLLine = CType(lines(lines.Count - 1), HTMLLine)
                    TempHTMLLine.PartsContained.Add(TempHTMLTag)

                    lines.Add(New HTMLLine())
                    availableWidth = If(ownerCanvas Is Nothing, Width, ownerCanvas.LogicalUnit.ToPDFUnitX(Width))
                    lineStart = True
                End If
            End If
        Loop
        linesNo = lines.Count
        Return lines
    End Function

    ''' <exclude />
    ''' <summary>
    ''' Draws the content to the output stream
    ''' </summary>
    ''' <param name="st">Output stream</param>
    ''' <param name="numofChars">Number of chars used to create</param>
    Friend Overrides Sub pdf4net_symbol00003(st As Stream, ByRef numofChars As Integer)
        ' Negative sizes are made positive in place, which changes the public Width and Height.
        Width = Math.Abs(Width)
        Height = Math.Abs(Height)
        'Get the width and the height in the units of PDF document
        Dim wt As Single = ownerCanvas.LogicalUnit.ToPDFUnitX(Width)
        Dim ht As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(Height)
        Dim fmarg As Single = ownerCanvas.LogicalUnit.ToPDFUnitY(textFormatOptions.FirstLineIndent)
        Dim x As Single = 0
        Dim y As Single = 0
        Dim xst As Single = 0
        Dim yst As Single = 0
        'Get lines
        Dim numOfLines As Integer = 0
        Dim all As ArrayList = GetAllLines(numOfLines)
        Dim breakbox As Single = 0
        Dim wordSpace As Single = 0
        Dim spaceString As String = ""
        Dim clipPen As PDFPen = Nothing
        Dim clipBrush As PDFBrush = Nothing
        ' The gap between the line step and the font ascent of the first line. Taking it off the
        ' first step puts the first baseline one ascent below the top instead of a full line step.
        Dim spaceInc As Single = LineSpacing + FontMetrics.GetAscentLength(CType(all(0), HTMLLine).MaxFont()) - FontMetrics.GetFontAscent(CType(all(0), HTMLLine).MaxFont())

        Dim sb As StringBuilder = New StringBuilder(1024)
        Dim clipBox As String
        If textFormatOptions.ClipText = GARSALIX.Components.PDF4NET.Graphics.Shapes.ClipText.ClipGlyphs Then
            clipPen = New PDFPen(ownerCanvas.DefaultPen)
            clipBrush = New PDFBrush(ownerCanvas.DefaultBrush)
            clipBox = GetClipBox(spaceInc)
            sb.Append(clipBox)
        End If

        Dim radians As Single = CSng(Orientation * Math.PI / 180)
        Dim sin As Single = CSng(Math.Sin(radians))
        Dim cos As Single = CSng(Math.Cos(radians))
        'Rotation matrix
        Dim n11 As Single = cos
        Dim n12 As Single = sin
        Dim n21 As Single = -sin
        Dim n22 As Single = cos
        'Find the start Y coordinate 
        Dim i As Integer = 0
        While i < numOfLines
            Dim line As HTMLLine = CType(all(i), HTMLLine)
            ' breakbox ends as the total text height, used for vertical alignment.
            breakbox += LineSpacing + FontMetrics.GetAscentLength(line.MaxFont())
            i += 1
        End While
        ' Each flag is tested on its own, so a later match overrides an earlier one.
        If (Align And TextAlign.Top) = TextAlign.Top Then
            yst = 0
        End If
        If (Align And TextAlign.Middle) = TextAlign.Middle Then
            ' E.g. a 100-unit box holding 60 units of text starts 20 down.
            yst = (ht - breakbox) / 2
        End If
        If (Align And TextAlign.Bottom) = TextAlign.Bottom Then
            yst = ht - breakbox
        End If
        Dim lineWidth As Single = 0
        Dim lineHeight As Single = 0
        Dim visibleHeight As Single = 0
        Dim j As Integer = 0
        While j < numOfLines
            Dim line As HTMLLine = CType(all(j), HTMLLine)
            lineHeight = FontMetrics.GetFontAscent(line.MaxFont())
            lineWidth = LineSpacing + FontMetrics.GetAscentLength(line.MaxFont())
            yst += lineWidth
            If j = 0 Then
                yst -= spaceInc
            End If
            'Print only visible fonts
            If textFormatOptions.ClipText = GARSALIX.Components.PDF4NET.Graphics.Shapes.ClipText.ClipWords Then
                ' A line counts as visible when its top, baseline minus ascent, is not above the
                ' box. Middle and bottom alignment skip lines that stick out above.
                If (Align And TextAlign.Top) = TextAlign.Top AndAlso yst - lineHeight >= 0 Then visibleHeight += lineWidth
                If (Align And TextAlign.Middle) = TextAlign.Middle Then
                    If yst - lineHeight >= 0 Then
                        visibleHeight += lineWidth
                    Else
                        j += 1
                        Continue While
                    End If
                End If
                If (Align And TextAlign.Bottom) = TextAlign.Bottom AndAlso yst - lineHeight < 0 Then
                    j += 1
                    Continue While
                End If
                If visibleHeight > ht Then
                    'Exit from loop - no more text in visible area
                    Exit While
                End If
            End If
            'First Line Indent process of the HTMLText is not handled inside
            If textFormatOptions.KeepWhiteSpaces AndAlso textFormatOptions.Align < TextAlign.TopJustified Then
                ' Kept white space applies only to alignments below TopJustified in the enum. In
                ' every other case spaces and tabs are also trimmed at line ends.
                Dim wsPreserved As Char() = {vbCr(0), vbLf(0)}
                line.WhiteSpacesFromBeginning = wsPreserved
                line.WhiteSpacesFromEnd = wsPreserved
            Else
                Dim ws As Char() = {vbCr(0), vbLf(0), " "c, vbTab(0)}
                line.WhiteSpacesFromBeginning = ws
                line.WhiteSpacesFromEnd = ws
            End If
            Dim firstLineChange As Single
            ' The indent applies to the first line and to each line after a <br/>, matching the
            ' narrower width GetAllLines gave those lines.
            If j = 0 OrElse CType(all(j - 1), HTMLLine).EndsWithBR Then
                firstLineChange = ownerCanvas.LogicalUnit.ToPDFUnitX(textFormatOptions.FirstLineIndent)
            Else
                firstLineChange = 0
            End If
            If (Align And TextAlign.Left) = TextAlign.Left Then xst = -firstLineChange
            If (Align And TextAlign.Center) = TextAlign.Center Then xst = line.LineWidth() / 2 - wt / 2
            If (Align And TextAlign.Right) = TextAlign.Right Then xst = line.LineWidth() - wt
            Dim spaceNo As Integer = line.SpaceCount()

            If (Align And TextAlign.Justify) = TextAlign.Justify AndAlso spaceNo <> 0 Then
                If Not line.EndsWithBR Then
                    wordSpace = (wt - firstLineChange - line.LineWidth()) / spaceNo
                    spaceString = String.Format(CultureInfo.InvariantCulture, "{0:0.0000} Tw", wordSpace)
                Else
                    spaceString = "0 Tw"
                    wordSpace = 0
                End If
            End If

            Dim s As Single = 0
            Dim s2 As Single = 0
            'Print all segments from current line from start to end
            Dim k As Integer = 0
            While k < line.PartsContained.Count
                Dim tag As HTMLTextPart = CType(line.PartsContained(k), HTMLTextPart)
                Dim CJK As Boolean = False
                If TypeOf tag.Font Is CJKFont Then
                    CJK = True
                End If
                Dim TextToDraw As String = tag.TagText
                Dim spaceToDraw As String = " "

                'True type Font specific
                Dim ttfCast As TrueTypeFont
                If TypeOf tag.Font Is TrueTypeFont Then
                    ttfCast = CType(tag.Font, TrueTypeFont)
                    CJK = ttfCast.IsUnicode()

                    If CJK Then
                        TextToDraw = ttfCast.EncodeString(TextToDraw)
                        spaceToDraw = ttfCast.EncodeString(spaceToDraw)
                    End If
                End If
                TextToDraw = encodeStringUnicode(TextToDraw, CJK, False)
                ' based on how many glyphs you use to draw this part of text, reset s value
                ' here we should use the width of the available text, not the full text width of the part
                ' otherwise the positions will not be calculated ok

                Dim txtWidth As Single = FontMetrics.GetStringWidth(tag.Font, tag.TagText)
                Dim sw As Single
                Dim partWidth As Single
                Dim spaceAdjustment As String
                Dim hexIndex As Integer
                Dim builder As StringBuilder
                Dim singleItem As String
                If CJK Then
                    spaceToDraw = encodeStringUnicode(spaceToDraw, CJK)
                    spaceNo = tag.SpaceCount()
                    sw = FontMetrics.GetStringWidth(tag.Font, " ")
                    ' PDF word spacing (Tw) acts only on the single-byte code 32, so for two-byte
                    ' text the spaces are replaced by a TJ adjustment instead.
                    If (Align And TextAlign.Justify) = TextAlign.Justify AndAlso spaceNo <> 0 AndAlso Not line.EndsWithBR Then
                        partWidth = FontMetrics.GetStringWidth(tag.Font, tag.TagText)
                        txtWidth = (wt - firstLineChange) * partWidth / line.LineWidth()
                        ' The width of the removed space glyphs is added back, and the result is
                        ' scaled to thousandths of the font size as TJ expects. E.g. txtWidth 100,
                        ' part 80 and 2 spaces of width 3 give 13 per space, which is 1300 at size
                        ' 10.
                        wordSpace = (txtWidth - partWidth + spaceNo * sw) / spaceNo * 1000.0F / tag.Font.Size
                        ' we use the JustifyOffset with negative sign, because we create a shift in space positions
                        spaceAdjustment = ">-" & wordSpace.ToString("0.####", CultureInfo.InvariantCulture) & "<"

                        hexIndex = 0
                        builder = New StringBuilder()
                        ' on space substitute, incrementing with 2 bytes
                        While hexIndex < TextToDraw.Length
                            ' Steps 4 hex digits at a time, the encoded size of one two-byte code.
                            ' TextToDraw's length must be a multiple of 4, or Substring throws.
                            singleItem = TextToDraw.Substring(hexIndex, 4)
                            builder.Append(If(singleItem = spaceToDraw, spaceAdjustment, singleItem))
                            hexIndex += 4
                        End While

                        TextToDraw = builder.ToString()
                    End If
                End If
                ' The box's Pen, Brush and Font are overwritten with each part's and are not
                ' restored after drawing.
                Pen = tag.Pen
                Brush = tag.Brush
                Font = tag.Font
                Dim index As Single = 0
                Dim previousTag As HTMLTextPart
                If tag.IsSuperScript Then
                    If k > 0 Then
                        previousTag = CType(line.PartsContained(k - 1), HTMLTextPart)
                        ' Superscript is raised relative to the preceding part's size, or to the
                        ' line's largest font when it comes first.
                        index = previousTag.Font.Size - previousTag.Font.Size / PDFHTMLText.SuperSubScriptDivider
                    Else
                        index = line.MaxFont().Size - line.MaxFont().Size / PDFHTMLText.SuperSubScriptDivider
                    End If
                End If
                If tag.IsSubScript Then
                    ' Subscript drops by a quarter of its own size: 3 units at size 12.
                    index = -tag.Font.Size / 4.0F
                End If
                Dim renderingMode As String = getTextRenderingMode()
                writeGraphicSettings(st)

                If TextToDraw IsNot Nothing AndAlso TextToDraw.Length > 0 Then
                    ' Tw is left out for two-byte fonts, since their spacing is already in the TJ
                    ' array.
                    sb.AppendFormat(CultureInfo.InvariantCulture, "q BT" & vbLf & "{0}" & vbLf & "{1}" & vbLf & "/{2} {3} Tf" & vbLf, renderingMode, If(CJK, "", spaceString), tag.Font.GetResource().GetName(), tag.Font.Size)
                    'Calculate transformed point
                    x = ownerCanvas.LogicalUnit.ToPDFUnitX(Left) + ownerCanvas.CurrentXAxisDirection * s - ownerCanvas.CurrentXAxisDirection * (xst * cos - yst * sin)
                    ' s and s2 run along the rotated baseline, and xst and yst are rotated by the
                    ' orientation before being subtracted.
                    y = ownerCanvas.LogicalUnit.ToPDFUnitY(Top) + ownerCanvas.CurrentYAxisDirection * (s2 + index) - ownerCanvas.CurrentYAxisDirection * (xst * sin + yst * cos)
                    'Put the text on the page
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.#####} {1:0.#####} {2:0.#####} {3:0.#####} {4:0.#####} {5:0.#####} Tm" & vbCr & "[<{6}>] TJ" & vbCr, n11, n12, n21, n22, ownerCanvas.CurrentXAxisDirection * x, ownerCanvas.CurrentYAxisDirection * y, TextToDraw)
                    sb.Append("ET Q" & vbCr)
                End If
                ' Written even when nothing was drawn, so the clip box buffered earlier reaches
                ' the stream with the first part.
                writeStringToStream(st, sb.ToString())

                sb.Remove(0, sb.Length)
                ' advance in X direction for the current font
                Dim currentX As Single
                Dim currentY As Single
                If CJK Then
                    ' txtWidth already holds the justified width when justification applied,
                    ' otherwise the natural width.
                    currentX = txtWidth * cos
                    currentY = txtWidth * sin
                Else
                    ' The advance includes the Tw added for each space of this part, projected
                    ' onto the rotated baseline.
                    currentX = (FontMetrics.GetStringWidth(tag.Font, tag.TagText) + tag.SpaceCount() * wordSpace) * cos
                    currentY = (FontMetrics.GetStringWidth(tag.Font, tag.TagText) + tag.SpaceCount() * wordSpace) * sin
                End If
                s += currentX
                s2 += currentY

                ' Links are added only for unrotated text drawn on a PDFCanvas. The area is offset
                ' from y by the font size.
                If orientation = 0 AndAlso TypeOf ownerCanvas Is PDFCanvas AndAlso tag.WebLink.Trim() <> "" Then
                    Dim pageCanvas As PDFCanvas = CType(ownerCanvas, PDFCanvas)
                    pageCanvas _
                        .DrawAreaWebLink(
                            tag.WebLink,
                            x,
                            y - tag.Font.Size,
                            txtWidth,
                            tag.Font.Size,
                            Nothing)
                End If

                If tag.Font.Underline OrElse tag.Font.Strikethrough OrElse tag.Font.Overline Then
                    ' Decoration lines use a 0.5 pen in the font colour, and the part's own pen is
                    ' put back afterwards.
                    Pen = New PDFPen(If(tag.Brush IsNot Nothing, tag.Brush.Color, tag.Pen.Color), 0.5F)
                    writeGraphicSettings(st)
                    Dim symbol As StringBuilder = New StringBuilder(64)
                    If tag.Font.Underline Then
                        ' Underline 
                        Dim lineOffset As Single = 0.7F
                        ' Offsets run across the rotated baseline: 0.7 for underline, a third of
                        ' the ascent for strikethrough, and the ascent plus 0.7 for overline.
                        Dim ofx As Single = x + ownerCanvas.CurrentXAxisDirection * lineOffset * sin
                        Dim ofy As Single = y - ownerCanvas.CurrentYAxisDirection * lineOffset * cos
                        Dim tox As Single = ofx + ownerCanvas.CurrentXAxisDirection * currentX
                        Dim toy As Single = ofy + ownerCanvas.CurrentYAxisDirection * currentY
                        symbol.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbLf & "{2:0.####} {3:0.####} l" & vbLf & "S" & vbLf, ownerCanvas.CurrentXAxisDirection * ofx, ownerCanvas.CurrentYAxisDirection * ofy, ownerCanvas.CurrentXAxisDirection * tox, ownerCanvas.CurrentYAxisDirection * toy)
                    End If
                    If tag.Font.Strikethrough Then
                        ' Strikethrough 
                        Dim lineOffset As Single = FontMetrics.GetFontAscent(tag.Font) / 3.0F
                        Dim ofx As Single = x - ownerCanvas.CurrentXAxisDirection * lineOffset * sin
                        Dim ofy As Single = y + ownerCanvas.CurrentYAxisDirection * lineOffset * cos
                        Dim tox As Single = ofx + ownerCanvas.CurrentXAxisDirection * currentX
                        Dim toy As Single = ofy + ownerCanvas.CurrentYAxisDirection * currentY
                        symbol.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbLf & "{2:0.####} {3:0.####} l" & vbLf & "S" & vbLf, ownerCanvas.CurrentXAxisDirection * ofx, ownerCanvas.CurrentYAxisDirection * ofy, ownerCanvas.CurrentXAxisDirection * tox, ownerCanvas.CurrentYAxisDirection * toy)
                    End If
                    If tag.Font.Overline Then
                        ' Overline 
                        Dim lineOffset As Single = FontMetrics.GetFontAscent(tag.Font) + 0.7F
                        Dim ofx As Single = x - ownerCanvas.CurrentXAxisDirection * lineOffset * sin
                        Dim ofy As Single = y + ownerCanvas.CurrentYAxisDirection * lineOffset * cos
                        Dim tox As Single = ofx + ownerCanvas.CurrentXAxisDirection * currentX
                        Dim toy As Single = ofy + ownerCanvas.CurrentYAxisDirection * currentY
                        symbol.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m" & vbLf & "{2:0.####} {3:0.####} l" & vbLf & "S" & vbLf, ownerCanvas.CurrentXAxisDirection * ofx, ownerCanvas.CurrentYAxisDirection * ofy, ownerCanvas.CurrentXAxisDirection * tox, ownerCanvas.CurrentYAxisDirection * toy)
                    End If
                    Pen = tag.Pen
                    writeStringToStream(st, symbol.ToString())
                End If

                k += 1
            End While
            j += 1
        End While
        If textFormatOptions.ClipText = GARSALIX.Components.PDF4NET.Graphics.Shapes.ClipText.ClipGlyphs Then
            writeStringToStream(st, "Q" & vbCr)
            ownerCanvas.DefaultPen = clipPen
            ownerCanvas.DefaultBrush = clipBrush
            ownerCanvas.StrokeColorspaceName = ""
            ownerCanvas.FillColorspaceName = ""
        End If
        'Reset white spacing
        If (Align And TextAlign.Justify) = TextAlign.Justify Then
            ' Word spacing is reset after justified text, so that text output after it is not
            ' stretched.
            writeStringToStream(st, "0 Tw" & vbLf)
        End If
    End Sub

    ''' <summary>
    ''' Calculate the count of chars that:
    ''' <list type="bullet">
    ''' <item>
    ''' will fit in a PDFHTMLTextBox object wich have set the provided properties.
    ''' </item>
    ''' <item>
    ''' will fit in the desired page area.
    ''' </item>
    ''' </list>
    ''' </summary>
    ''' <param name="textToFit">The text to be inserted into a PDFHTMLTextBox instance. Font tags are HANDLED in this string.</param>
    ''' <param name="displayFont">The font to be used when text is inserted on the canvas. Font tags could override it.</param>
    ''' <param name="width">The width of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="height">The height of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="lineSpacing">Specifies the spacing between the lines in the units of this canvas.</param>
    ''' <param name="startDisplayFrom">The number of characters that will be skipped from text before displaying it inside the box.</param>
    ''' <param name="breakLongWords">Boolean value indicating whether long words may be broken when they are moved to the next line</param>
    ''' <param name="externalFonts">The collection of fonts that can be used to display the text on the canvas.</param>
    ''' <returns>The length of the sub-string from the beginning wich could be inserted into a PDFHTMLTextBox with the provided properties.</returns>
    Public Shared Function FitText(
        textToFit As String,
        displayFont As PDFFont,
        width As Single,
        height As Single,
        lineSpacing As Single,
        startDisplayFrom As Integer,
        breakLongWords As Boolean,
        externalFonts As Hashtable) As Integer
        ' Builds a measuring box at the origin with no pen, brush or canvas, so widths are not
        ' unit-converted.
        Dim f As PDFTextFormatOptions = New PDFTextFormatOptions()
        f.BreakLongWords = breakLongWords
        f.LineSpacing = lineSpacing

        Dim rbt As PDFHTMLTextBox =
            New PDFHTMLTextBox(
                textToFit,
                displayFont,
                Nothing,
                Nothing,
                0,
                0,
                width,
                height,
                f,
                startDisplayFrom)

        rbt.FontsCollection = externalFonts

        Return rbt.FitText()
    End Function

    ''' <summary>
    ''' Calculate the count of chars that:
    ''' <list type="bullet">
    ''' <item> 
    ''' will fit in a PDFHTMLTextBox object wich have set the provided properties.
    ''' </item>
    ''' <item>
    ''' will fit in the desired page area.
    ''' </item>
    ''' </list>
    ''' </summary>
    ''' <param name="textToFit">The text to be inserted into a PDFHTMLTextBox instance. Font tags are HANDLED in this string.</param>
    ''' <param name="displayFont">The font to be used when text is inserted on the canvas. Font tags could override it.</param>
    ''' <param name="width">The width of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="height">The height of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="lineSpacing">Specifies the spacing between the lines in the units of this canvas.</param>
    ''' <param name="startDisplayFrom">The number of characters that will be skipped from text before displaying it inside the box.</param>
    ''' <param name="breakLongWords">Boolean value indicating whether long words may be broken when they are moved to the next line</param>
    ''' <returns>The length of the sub-string from the beginning wich could be inserted into a PDFHTMLTextBox with the provided properties.</returns>
    Public Shared Function FitText(
        textToFit As String,
        displayFont As PDFFont,
        width As Single,
        height As Single,
        lineSpacing As Single,
        startDisplayFrom As Integer,
        breakLongWords As Boolean) As Integer
        Dim f As PDFTextFormatOptions = New PDFTextFormatOptions()
        f.BreakLongWords = breakLongWords
        f.LineSpacing = lineSpacing

        Dim rbt As PDFHTMLTextBox =
            New PDFHTMLTextBox(
                textToFit,
                displayFont,
                Nothing,
                Nothing,
                0,
                0,
                width,
                height,
                f,
                startDisplayFrom)

        Return rbt.FitText()
    End Function

    ''' <summary>
    ''' Calculate the count of chars that will fit in a PDFHTMLTextBox object wich have set the provided properties.
    ''' </summary>
    ''' <param name="textToFit">The text to be inserted into a PDFHTMLTextBox instance. Font tags are HANDLED in this string.</param>
    ''' <param name="displayFont">The font to be used when text is inserted on the canvas. Font tags could override it.</param>
    ''' <param name="width">The width of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="height">The height of the text's bounding rectangle. It's a value in the canvas's units.</param>
    ''' <param name="lineSpacing">Specifies the spacing between the lines in the units of this canvas.</param>
    ''' <param name="startDisplayFrom">The number of characters that will be skipped from text before displaying it inside the box.</param>
    ''' <returns>The length of the sub-string from the beginning wich could be inserted into a PDFHTMLTextBox with the provided properties.</returns>
    Public Shared Function FitText(
        textToFit As String,
        displayFont As PDFFont,
        width As Single,
        height As Single,
        lineSpacing As Single,
        startDisplayFrom As Integer) As Integer
        ' No external fonts are given, so the box keeps its empty font collection.
        Dim f As PDFTextFormatOptions = New PDFTextFormatOptions()
        f.LineSpacing = lineSpacing

        Dim rbt As PDFHTMLTextBox =
            New PDFHTMLTextBox(
                textToFit,
                displayFont,
                Nothing,
                Nothing,
                0,
                0,
                width,
                height,
                f,
                startDisplayFrom)

        Return rbt.FitText()
    End Function

    ''' <summary>Calculates length of text that could fit into the PDFHTMLTextBox object without changing its dimensions. </summary>
    ''' <returns>Returns the number of characters of the text that could be inserted before the text not to overflow the box rectangle</returns>
    ''' <remarks>
    ''' <para>Lenght describes the number of characters starting from StartDisplayFrom property .</para>
    ''' </remarks>
    ''' <seealso cref="StartDisplayFrom"/>
    Public Function FitText() As Integer

        ' Line height here is the largest font size plus LineSpacing between lines, not the ascent
        ' length RequiredHeight uses.
        Dim h As Single = 0
        Dim i As Integer = 0

        ' HTML line
        Dim lines As ArrayList = Me.GetAllLines(i)

        Dim ln As Integer = 0

        ' in each line
        While ln < i AndAlso h <= Height
            Dim currentLine As HTMLLine = CType(lines(ln), HTMLLine)
            h += currentLine.MaxFont().Size
            If ln > 0 Then
                h += LineSpacing
            End If
            ln += 1
        End While

        ' The loop stops only after the line that overflowed, so that line is dropped. E.g. Height
        ' 30, sizes 12 and spacing 2 give heights 12, 26, 40, leaving 2 lines.
        If h > Height Then
            ln -= 1
        End If

        Dim str As String = Me.Text
        ' Every line fits, so the rest of Text from StartDisplayFrom is returned.
        If ln >= i Then Return str.Length - Me.startDisplayFromValue

        Dim l2 As Integer = Me.startDisplayFromValue
        For j As Integer = 0 To ln - 1
            Dim _line As HTMLLine = CType(lines(j), HTMLLine)
            For k As Integer = 0 To _line.PartsContained.Count - 1
                Dim part As HTMLTextPart = CType(_line.PartsContained(k), HTMLTextPart)
                ' Each part's text is found in Text in order, so markup between parts is skipped
                ' over and counted in the result.
                Dim t As Integer = str.IndexOf(part.TagText, l2)
                Dim matchLength As Integer = part.TagText.Length
                If t = -1 Then
                    ' Falls back to the escaped form when the part text does not appear in Text as
                    ' it is.
                    Dim s As String = PDFTextHelper.EscapeLiteral(part.TagText)
                    t = str.IndexOf(s, l2)
                    matchLength = s.Length
                End If
                If t <> -1 Then l2 = t + matchLength
            Next
        Next

        Return l2 - Me.startDisplayFromValue
    End Function
End Class
End Namespace
