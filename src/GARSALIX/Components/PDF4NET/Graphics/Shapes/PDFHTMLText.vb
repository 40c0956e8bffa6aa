Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports PdfTextUtilities

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' Text with HTML formatting drawn from a point: &lt;font face size color&gt;, &lt;b&gt;,
    ''' &lt;i&gt;, &lt;u&gt;, &lt;o&gt; (overline), &lt;st&gt; (strikethrough), &lt;sup&gt;,
    ''' &lt;sub&gt;, &lt;a href&gt; and &lt;br/&gt;, with the entities &amp;lt; &amp;gt;
    ''' &amp;amp; &amp;quot; &amp;apos; &amp;nbsp; and numeric character references.
    ''' </summary>
    ''' <remarks>
    ''' A face is looked up first in FontsCollection (name to PDFFont), then among the standard
    ''' fonts (Helvetica/Arial, Times, Courier, Symbol, ZapfDingbats). Sizes are in points.
    ''' Colors are HTML colors (#RRGGBB or names). Bold and italic choose the bold and italic
    ''' standard fonts; a TrueType font keeps its own style (give the styled font in
    ''' FontsCollection).
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFHTMLText
        Inherits PDFText

        ''' <summary>
        ''' Superscript and subscript are drawn at the size divided by this; superscript is raised
        ''' by the size of the text before it less that size divided by this.
        ''' </summary>
        Friend Shared ReadOnly SuperSubScriptDivider As Single = 1.5F

        ''' <summary>
        ''' Never Nothing. The setter below swaps a Nothing assignment for an empty table, so
        ''' FindFont always has a table to look in.
        ''' </summary>
        Private m_fontsCollection As Hashtable = New Hashtable()

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFHTMLText"/> class.
        ''' </summary>
        Public Sub New(ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal orientation As Single, ByVal align As TextAlign)
            ' GetAllParts later reads the base's _text, _font, Pen and Brush as the root format
            ' that every tag in the text starts from.
            MyBase.New(text, font, pen, brush, x, y, orientation, align)
        End Sub

        ''' <summary>
        ''' The fonts the face attribute of the font tag can name, by name.
        ''' </summary>
        Public Property FontsCollection() As Hashtable
            Get
                Return m_fontsCollection
            End Get
            Set(ByVal value As Hashtable)
                m_fontsCollection = value
                ' Assigning Nothing yields an empty table instead, so the getter never returns
                ' Nothing and callers can add fonts to it directly.
                If m_fontsCollection Is Nothing Then m_fontsCollection = New Hashtable()
            End Set
        End Property

        ''' <summary>
        ''' The fonts the text is drawn with.
        ''' </summary>
        Friend ReadOnly Property Fonts() As PDFFont()
            Get
                ' Nothing is cached: each read parses the whole text again, so the result follows
                ' the current text and FontsCollection.
                Return getTextFonts()
            End Get
        End Property

        Friend Function GetFonts() As PDFFont()
            ' Same result as the Fonts property, parsed again on each call.
            Return getTextFonts()
        End Function

        ''' <summary>
        ''' Fonts are deduplicated by type name, FontKey and size, not by reference, because
        ''' MakeFont builds a new font object for every part. Text "a&lt;sup&gt;b&lt;/sup&gt;c" in
        ''' Helvetica 12 gives two entries: 12 for "a" and "c", and 8 for "b". Order is that of
        ''' first appearance. Line-break parts and the empty placeholder part count too, since they
        ''' carry fonts.
        ''' </summary>
        Friend Function getTextFonts() As PDFFont()
            Dim result As New ArrayList()
            Dim keys As New Hashtable()
            For Each part As HTMLTextPart In GetAllParts()
                If part.Font Is Nothing Then Continue For
                ' The size is formatted with the invariant culture, so the key reads "12.5"
                ' whatever the current culture's decimal separator is.
                Dim key As String = part.Font.GetType().FullName & "|" & part.Font.FontKey & "|" & part.Font.Size.ToString(CultureInfo.InvariantCulture)
                If Not keys.ContainsKey(key) Then
                    keys(key) = True
                    result.Add(part.Font)
                End If
            Next
            Return CType(result.ToArray(GetType(PDFFont)), PDFFont())
        End Function

#Region "Parsing"

        ''' <summary>
        ''' One entry on the format stack. An opening tag pushes a copy of the top entry with that
        ''' tag's change, and the matching closing tag pops it again.
        ''' </summary>
        Private Class TextState
            Friend Tag As String = ""
            Friend Font As PDFFont
            Friend Size As Single
            Friend Bold As Boolean
            Friend Italic As Boolean
            Friend Underline As Boolean
            Friend Strikethrough As Boolean
            Friend Overline As Boolean
            Friend SuperScript As Boolean
            Friend SubScript As Boolean
            Friend Brush As PDFBrush
            Friend Pen As PDFPen
            Friend Link As String = ""

            Friend Function Copy(ByVal tagName As String) As TextState
                ' A shallow copy: Font, Brush and Pen are shared with the parent state.
                ' ApplyFontAttributes assigns new objects rather than changing the shared ones, so
                ' the enclosing format keeps its own.
                Dim s As TextState = CType(Me.MemberwiseClone(), TextState)
                ' The tag name is recorded so that a closing tag can find the state it opened.
                s.Tag = tagName
                Return s
            End Function
        End Class

        ''' <summary>
        ''' Group 1 is "/" for a closing tag, group 2 the letters-only name, group 3 the attribute
        ''' text and group 4 "/" for a self-closing tag. For "&lt;font size='8'&gt;", group 2 is
        ''' "font" and group 3 is " size='8'".
        ''' </summary>
        Private Shared ReadOnly TagPattern As New Regex("<\s*(/?)\s*([a-zA-Z]+)([^>]*?)(/?)\s*>", RegexOptions.Compiled)
        ''' <summary>
        ''' Group 1 is the attribute name. The value is in group 3 when double-quoted, group 4 when
        ''' single-quoted, or group 5 when unquoted.
        ''' </summary>
        Private Shared ReadOnly AttributePattern As New Regex("([a-zA-Z\-]+)\s*=\s*(""([^""]*)""|'([^']*)'|([^\s""'>]+))", RegexOptions.Compiled)

        ''' <summary>
        ''' Splits the text into parts of one format each; a &lt;br/&gt; is a part of its own. The
        ''' list holds at least one part.
        ''' </summary>
        Friend Function GetAllParts() As ArrayList
            Dim parts As New ArrayList()
            Dim stack As New ArrayList()
            Dim root As New TextState()
            root.Font = _font
            ' Without a font the root size is 10 points, and MakeFont then draws in Helvetica.
            root.Size = If(_font Is Nothing, 10.0F, _font.Size)
            If _font IsNot Nothing Then
                root.Bold = _font.Bold
                root.Italic = _font.Italic
                root.Underline = _font.Underline
                root.Strikethrough = _font.Strikethrough
                root.Overline = _font.Overline
            End If
            root.Brush = Me.Brush
            root.Pen = Me.Pen
            ' The root sits at index 0. The closing-tag search stops at index 1, so the root is
            ' never popped and the stack is never empty.
            stack.Add(root)

            ' Nothing text is parsed as empty, which ends in the single empty part added below.
            Dim source As String = If(_text, "")
            Dim position As Integer = 0
            For Each m As Match In TagPattern.Matches(source)
                ' Text between the end of the previous tag and the start of this one takes the
                ' format on top of the stack.
                If m.Index > position Then AddTextPart(parts, source.Substring(position, m.Index - position), CType(stack(stack.Count - 1), TextState))
                position = m.Index + m.Length
                Dim closing As Boolean = m.Groups(1).Value = "/"
                Dim name As String = m.Groups(2).Value.ToLowerInvariant()
                Dim current As TextState = CType(stack(stack.Count - 1), TextState)
                ' Line breaks are handled before the closing check, so "<br>", "<br/>" and "</br>"
                ' each add a break part. A break never pushes a state, so it cannot unbalance the
                ' stack.
                If name = "br" Then
                    Dim br As New HTMLTextPart()
                    br.IsBR = True
                    br.Font = MakeFont(current)
                    br.Pen = current.Pen
                    br.Brush = current.Brush
                    parts.Add(br)
                    Continue For
                End If
                If closing Then
                    ' Searches from the top down for the nearest open tag of that name and pops it
                    ' together with everything above it. With "<b><i>x</b>y", both b and i close,
                    ' so "y" is plain. A closing tag with no open match is ignored.
                    For i As Integer = stack.Count - 1 To 1 Step -1
                        If CType(stack(i), TextState).Tag = name Then
                            stack.RemoveRange(i, stack.Count - i)
                            Exit For
                        End If
                    Next
                    Continue For
                End If
                ' A self-closing tag other than br changes nothing and pushes nothing.
                If m.Groups(4).Value = "/" Then Continue For
                ' Tags not listed below (for example "span") are still pushed with an unchanged
                ' format, so their closing tags pop in balance.
                Dim state As TextState = current.Copy(name)
                Select Case name
                    Case "b", "strong"
                        state.Bold = True
                    Case "i", "em"
                        state.Italic = True
                    Case "u"
                        state.Underline = True
                    Case "o"
                        state.Overline = True
                    Case "st", "s", "strike"
                        state.Strikethrough = True
                    Case "sup"
                        ' Superscript and subscript exclude each other; the innermost of the two
                        ' wins.
                        state.SuperScript = True
                        state.SubScript = False
                    Case "sub"
                        state.SubScript = True
                        state.SuperScript = False
                    Case "a"
                        ' A missing href gives "", the same as text outside any link.
                        state.Link = GetAttribute(m.Groups(3).Value, "href")
                    Case "font"
                        ApplyFontAttributes(state, m.Groups(3).Value)
                End Select
                stack.Add(state)
            Next
            ' The text after the last tag, in the format left on top of the stack.
            If position < source.Length Then AddTextPart(parts, source.Substring(position), CType(stack(stack.Count - 1), TextState))

            ' Guarantees at least one part. Empty text (or text of only tags) still yields a font
            ' for getTextFonts and for the drawing code's line metrics.
            If parts.Count = 0 Then
                Dim empty As New HTMLTextPart()
                empty.TagText = ""
                empty.Font = MakeFont(root)
                empty.Pen = root.Pen
                empty.Brush = root.Brush
                parts.Add(empty)
            End If
            Return parts
        End Function

        Private Sub AddTextPart(ByVal parts As ArrayList, ByVal text As String, ByVal state As TextState)
            ' Entities are decoded before measuring, so "&lt;" counts as one character of width.
            Dim decoded As String = DecodeEntities(text)
            If decoded.Length = 0 Then Return
            Dim part As New HTMLTextPart()
            part.TagText = decoded
            part.Font = MakeFont(state)
            part.Pen = state.Pen
            part.Brush = state.Brush
            part.IsSuperScript = state.SuperScript
            part.IsSubScript = state.SubScript
            part.WebLink = state.Link
            ' Width is measured with the part's final font, already reduced for superscript or
            ' subscript. Drawing advances by this width from one part to the next.
            part.Width = FontMetrics.GetStringWidth(part.Font, decoded)
            parts.Add(part)
        End Sub

        ''' <summary>
        ''' Names match case-insensitively, and the first matching attribute wins. An absent
        ''' attribute and an empty quoted value both return "", which callers treat as not given.
        ''' </summary>
        Private Shared Function GetAttribute(ByVal attributes As String, ByVal name As String) As String
            For Each m As Match In AttributePattern.Matches(attributes)
                If String.Compare(m.Groups(1).Value, name, StringComparison.OrdinalIgnoreCase) = 0 Then
                    If m.Groups(3).Success Then Return m.Groups(3).Value
                    If m.Groups(4).Success Then Return m.Groups(4).Value
                    Return m.Groups(5).Value
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' A face that names a font replaces the font and takes Bold and Italic from it, overriding
        ''' any enclosing b or i. The named font's own size is not used; state.Size stays. An
        ''' unknown face leaves the font as it was.
        ''' </summary>
        Private Sub ApplyFontAttributes(ByVal state As TextState, ByVal attributes As String)
            Dim face As String = GetAttribute(attributes, "face")
            If face.Length > 0 Then
                Dim named As PDFFont = FindFont(face)
                If named IsNot Nothing Then
                    state.Font = named
                    state.Bold = named.Bold
                    state.Italic = named.Italic
                End If
            End If
            Dim size As String = GetAttribute(attributes, "size")
            If size.Length > 0 Then
                Dim value As Single
                ' Accepts "12" or "12pt". Zero, negative or unparsable values leave the size
                ' unchanged, e.g. size="0".
                If Single.TryParse(size.Replace("pt", "").Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value) AndAlso value > 0 Then state.Size = value
            End If
            Dim color As String = GetAttribute(attributes, "color")
            If color.Length > 0 Then
                Try
                    ' ColorTranslator.FromHtml reads "#RRGGBB" and colour names; alpha is dropped.
                    ' The brush is replaced when there is one, or when neither brush nor pen is
                    ' set, so the colour then fills the text. The pen keeps its width.
                    Dim c As System.Drawing.Color = System.Drawing.ColorTranslator.FromHtml(color)
                    Dim pdfColor As New PDFColor(c.R, c.G, c.B)
                    If state.Brush IsNot Nothing OrElse state.Pen Is Nothing Then state.Brush = New PDFBrush(pdfColor)
                    If state.Pen IsNot Nothing Then state.Pen = New PDFPen(pdfColor, state.Pen.Width)
                Catch ex As Exception
                    ' An unknown colour leaves the colour as it was.
                End Try
            End If
        End Sub

        ''' <summary>
        ''' An exact key match is tried first, then a case-insensitive scan. A key whose value is
        ''' not a PDFFont returns Nothing from that match, and ApplyFontAttributes then leaves the
        ''' face unchanged.
        ''' </summary>
        Private Function FindFont(ByVal face As String) As PDFFont
            If m_fontsCollection IsNot Nothing Then
                If m_fontsCollection.ContainsKey(face) Then Return TryCast(m_fontsCollection(face), PDFFont)
                For Each e As DictionaryEntry In m_fontsCollection
                    If String.Compare(CStr(e.Key), face, StringComparison.OrdinalIgnoreCase) = 0 Then Return TryCast(e.Value, PDFFont)
                Next
            End If
            ' Standard faces are created at 10 points, but only their face is used, since MakeFont
            ' applies the format's size.
            Select Case face.Trim().ToLowerInvariant()
                Case "helvetica", "arial", "sans-serif"
                    Return New PDFFont(FontFace.Helvetica, 10)
                Case "times", "timesroman", "times roman", "times new roman", "serif"
                    Return New PDFFont(FontFace.TimesRoman, 10)
                Case "courier", "courier new", "monospace"
                    Return New PDFFont(FontFace.Courier, 10)
                Case "symbol"
                    Return New PDFFont(FontFace.Symbol, 10)
                Case "zapfdingbats"
                    Return New PDFFont(FontFace.ZapfDingbats, 10)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The font of a format: the face at the size, bold, italic and decorations of the
        ''' format; superscript and subscript at the reduced size.
        ''' </summary>
        Private Shared Function MakeFont(ByVal state As TextState) As PDFFont
            ' The source font is never changed; a new font is built at the format's size except
            ' for font kinds left as they are.
            Dim source As PDFFont = state.Font
            Dim size As Single = state.Size
            ' Superscript and subscript shrink the size: 12 / 1.5 = 8.
            If state.SuperScript OrElse state.SubScript Then size = size / SuperSubScriptDivider
            Dim result As PDFFont
            If source Is Nothing Then
                result = New PDFFont(FontFace.Helvetica, size)
                result.Bold = state.Bold
                result.Italic = state.Italic
            ElseIf TypeOf source Is TrueTypeFont Then
                ' A TrueType font keeps its own style. Bold and Italic of the format are not
                ' applied to it.
                result = New TrueTypeFont(CType(source, TrueTypeFont), size)
            ElseIf TypeOf source Is CJKFont Then
                Dim cjk As New CJKFont(CType(source, CJKFont))
                cjk.Size = size
                cjk.Bold = state.Bold
                cjk.Italic = state.Italic
                result = cjk
            ElseIf source.GetType() Is GetType(PDFFont) Then
                result = New PDFFont(source.FontFace, size)
                result.Bold = state.Bold
                result.Italic = state.Italic
            Else
                ' Other font kinds (PostScript) are drawn as they are.
                result = source
            End If
            ' Decorations are set only on a newly built font, so a font drawn as it is keeps its
            ' own underline settings.
            If result IsNot source Then
                result.Underline = state.Underline
                result.Strikethrough = state.Strikethrough
                result.Overline = state.Overline
            End If
            Return result
        End Function

        ''' <summary>
        ''' Replaces the character entities by their characters.
        ''' </summary>
        Friend Shared Function DecodeEntities(ByVal text As String) As String
            ' Text without "&" is returned as is, without copying.
            If text.IndexOf("&"c) < 0 Then Return text
            Dim sb As New StringBuilder(text.Length)
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If c = "&"c Then
                    Dim semi As Integer = text.IndexOf(";"c, i)
                    ' The semicolon must come within 10 characters of the "&", i.e. names of at
                    ' most 9 characters. An "&" with no valid entity after it stays a literal "&",
                    ' and scanning goes on at the next character.
                    If semi > i AndAlso semi - i <= 10 Then
                        Dim entity As String = text.Substring(i + 1, semi - i - 1)
                        Dim decoded As String = Nothing
                        ' Named entities match case-insensitively, so "&LT;" also gives "<".
                        Select Case entity.ToLowerInvariant()
                            Case "lt" : decoded = "<"
                            Case "gt" : decoded = ">"
                            Case "amp" : decoded = "&"
                            Case "quot" : decoded = """"
                            Case "apos" : decoded = "'"
                            Case "nbsp" : decoded = ChrW(160)
                            Case Else
                                ' "&#x41;" and "&#65;" both give "A". Text that is not a number,
                                ' like "&#xZZ;", leaves the sequence as written.
                                If entity.StartsWith("#x", StringComparison.OrdinalIgnoreCase) Then
                                    Dim code As Integer
                                    If Integer.TryParse(entity.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, code) Then decoded = ChrW(code)
                                ElseIf entity.StartsWith("#") Then
                                    Dim code As Integer
                                    If Integer.TryParse(entity.Substring(1), NumberStyles.Integer, CultureInfo.InvariantCulture, code) Then decoded = ChrW(code)
                                End If
                        End Select
                        If decoded IsNot Nothing Then
                            sb.Append(decoded)
                            ' Scanning resumes after the semicolon, so "&amp;lt;" decodes once to
                            ' "&lt;", not "<".
                            i = semi + 1
                            Continue While
                        End If
                    End If
                End If
                sb.Append(c)
                i += 1
            End While
            Return sb.ToString()
        End Function

#End Region

#Region "Drawing"

        ''' <summary>
        ''' Writes the parts line by line from (X, Y): each part as "BT /font size Tf mode Tr
        ''' Tm Td &lt;text&gt; Tj ET" after its pen and brush settings, and the underline,
        ''' strikethrough and overline as strokes. The lines are aligned by Align as one box.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            ' Index -1, or no owning canvas, falls back to the base class's drawing.
            If index = -1 OrElse ownerCanvas Is Nothing Then
                MyBase.pdf4net_symbol00003(stream, index)
                Exit Sub
            End If
            Dim parts As ArrayList = GetAllParts()

            ' Lines split at the line breaks.
            Dim lines As New ArrayList()
            Dim current As New ArrayList()
            ' The first line exists before any part, so n breaks give n + 1 lines, and a trailing
            ' break gives an empty last line.
            lines.Add(current)
            For Each part As HTMLTextPart In parts
                If part.IsBR Then
                    current = New ArrayList()
                    lines.Add(current)
                Else
                    current.Add(part)
                End If
            Next

            Dim heights(lines.Count - 1) As Single
            Dim ascents(lines.Count - 1) As Single
            Dim widths(lines.Count - 1) As Single
            Dim total As Single = 0
            ' For each line: height is the largest line height of its fonts, ascent the largest
            ' ascent, and width the sum of part widths.
            For k As Integer = 0 To lines.Count - 1
                Dim line As ArrayList = CType(lines(k), ArrayList)
                Dim h As Single = 0
                Dim a As Single = 0
                Dim w As Single = 0
                For Each part As HTMLTextPart In line
                    h = Math.Max(h, FontMetrics.GetAscentLength(part.Font))
                    a = Math.Max(a, FontMetrics.GetFontAscent(part.Font))
                    w += part.Width
                Next
                ' A line with no parts, between two breaks, takes its height and ascent from the
                ' control's font.
                If line.Count = 0 AndAlso _font IsNot Nothing Then
                    h = FontMetrics.GetAscentLength(_font)
                    a = FontMetrics.GetFontAscent(_font)
                End If
                heights(k) = h
                ascents(k) = a
                widths(k) = w
                total += h
            Next

            Dim boxTop As Single = 0
            ' Flags are tested with And, so a combined value such as middle-center applies both.
            ' For line heights 12 and 14 with Middle, total is 26 and boxTop is 13, so the block
            ' is centred vertically on (X, Y).
            If (textAlign And TextAlign.Middle) = TextAlign.Middle Then boxTop = total / 2.0F
            If (textAlign And TextAlign.Bottom) = TextAlign.Bottom Then boxTop = total

            ' Text space is rotated by the orientation about (X, Y). Every Td offset lies in that
            ' rotated frame, so all lines turn together.
            Dim angle As Double = textOrientation * Math.PI / 180.0
            Dim cosA As Single = CSng(Math.Cos(angle))
            Dim sinA As Single = CSng(Math.Sin(angle))
            ' The position is converted to PDF units and signed by the canvas axis directions.
            Dim px As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(Me.X)
            Dim py As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(Me.Y)

            ' The pen, brush and font fields are swapped per part so that writeGraphicSettings and
            ' getTextRenderingMode use the part's own. Finally restores them even if writing
            ' fails.
            Dim savedFont As PDFFont = _font
            Dim savedPen As PDFPen = Me.Pen
            Dim savedBrush As PDFBrush = Me.Brush
            Dim above As Single = 0
            Try
                For k As Integer = 0 To lines.Count - 1
                    Dim line As ArrayList = CType(lines(k), ArrayList)
                    Dim dx As Single = 0
                    If (textAlign And TextAlign.Center) = TextAlign.Center Then dx = -widths(k) / 2.0F
                    If (textAlign And TextAlign.Right) = TextAlign.Right Then dx = -widths(k)
                    ' Each baseline lies below boxTop by the heights of the lines above plus this
                    ' line's ascent.
                    Dim baseline As Single = boxTop - above - ascents(k)
                    Dim s As Single = 0
                    For p As Integer = 0 To line.Count - 1
                        Dim part As HTMLTextPart = CType(line(p), HTMLTextPart)
                        Dim raise As Single = 0
                        If part.IsSuperScript Then
                            ' Superscript is raised by the previous part's size less that size /
                            ' 1.5: after a 12-point part, 12 - 8 = 4. A superscript that opens a
                            ' line uses its own reduced size: 8 - 5.33 = 2.67.
                            Dim reference As PDFFont = If(p > 0, CType(line(p - 1), HTMLTextPart).Font, part.Font)
                            raise = reference.Size - reference.Size / SuperSubScriptDivider
                        ElseIf part.IsSubScript Then
                            ' Subscript drops a quarter of its own reduced size: 12 becomes 8, so
                            ' it drops 2.
                            raise = -part.Font.Size / 4.0F
                        End If
                        Me.Pen = part.Pen
                        Me.Brush = part.Brush
                        _font = part.Font
                        ' Parts with empty text, or with neither pen nor brush, are not written,
                        ' but their width still advances the next part.
                        If part.TagText.Length > 0 AndAlso (part.Pen IsNot Nothing OrElse part.Brush IsNot Nothing) Then
                            MyBase.writeGraphicSettings(stream)
                            Dim sb As New StringBuilder(128)
                            ' The font resource name and size set Tf; the next line is the text
                            ' rendering mode from getTextRenderingMode.
                            sb.AppendFormat(CultureInfo.InvariantCulture, "BT" & vbLf & "/{0} {1:0.####} Tf" & vbLf & "{2}" & vbLf, part.Font.GetResource().GetName(), part.Font.Size, getTextRenderingMode())
                            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4:0.####} {5:0.####} Tm" & vbLf, cosA, sinA, -sinA, cosA, px, py)
                            sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf, dx + s, baseline + raise)
                            ' EncodeText gives the hex string written inside <> for Tj.
                            sb.AppendFormat("<{0}> Tj" & vbLf & "ET" & vbLf, EncodeText(part.TagText))
                            writeStringToStream(stream, sb.ToString())
                            ' Decorations are written after ET at the same origin and offset as
                            ' the text, including any superscript raise.
                            WriteDecorations(stream, part, px, py, cosA, sinA, dx + s, baseline + raise)
                        End If
                        s += part.Width
                    Next
                    ' Heights accumulate so the next line starts below every line drawn so far.
                    above += heights(k)
                Next
            Finally
                _font = savedFont
                Me.Pen = savedPen
                Me.Brush = savedBrush
            End Try
        End Sub

        ' Underline, strikethrough and overline of a part: strokes along its baseline in the
        ' colour of the part.
        Private Sub WriteDecorations(ByVal stream As Stream, ByVal part As HTMLTextPart, ByVal px As Single, ByVal py As Single, ByVal cosA As Single, ByVal sinA As Single, ByVal tx As Single, ByVal ty As Single)
            Dim font As PDFFont = part.Font
            ' Only fonts with at least one decoration draw anything.
            If Not (font.Underline OrElse font.Strikethrough OrElse font.Overline) Then Return
            Dim color As PDFBaseColor = Nothing
            If part.Brush IsNot Nothing Then color = part.Brush.Color
            ' The brush colour is preferred and the pen colour is the fallback; with neither,
            ' nothing is drawn.
            If color Is Nothing AndAlso part.Pen IsNot Nothing Then color = part.Pen.Color
            If color Is Nothing Then Return
            Dim savedPen As PDFPen = Me.Pen
            Dim savedBrush As PDFBrush = Me.Brush
            ' Stroke width is 5% of the size with a minimum of 0.5: size 8 gives 0.5, size 20
            ' gives 1. The brush is cleared so that only the stroke settings are written.
            Me.Pen = New PDFPen(color, Math.Max(0.5F, font.Size * 0.05F))
            Me.Brush = Nothing
            MyBase.writeGraphicSettings(stream)
            Dim offsets As New ArrayList()
            ' Offsets above the baseline: underline at -14% of the size (-1.4 at size 10),
            ' strikethrough at a third of the ascent, overline at the ascent plus 0.7.
            If font.Underline Then offsets.Add(-font.Size * 0.14F)
            If font.Strikethrough Then offsets.Add(FontMetrics.GetFontAscent(font) / 3.0F)
            If font.Overline Then offsets.Add(FontMetrics.GetFontAscent(font) + 0.7F)
            Dim sb As New StringBuilder(64)
            For Each offset As Single In offsets
                ' The point (tx, ty + offset) is rotated by the same angle as the text matrix and
                ' moved to (px, py), so each line runs along the rotated baseline for the part's
                ' width.
                Dim x0 As Single = px + tx * cosA - (ty + offset) * sinA
                Dim y0 As Single = py + tx * sinA + (ty + offset) * cosA
                Dim x1 As Single = x0 + part.Width * cosA
                Dim y1 As Single = y0 + part.Width * sinA
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} m {2:0.####} {3:0.####} l S" & vbLf, x0, y0, x1, y1)
            Next
            writeStringToStream(stream, sb.ToString())
            ' This restores the part's pen and brush set by the caller; the caller's Finally
            ' restores the control's own.
            Me.Pen = savedPen
            Me.Brush = savedBrush
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A run of HTML text in one format, or a line break.
    ''' </summary>
    Friend Class HTMLTextPart
        ''' <summary>
        ''' Already decoded text, without tags or entities.
        ''' </summary>
        Friend TagText As String = ""
        Friend Font As PDFFont
        Friend Pen As PDFPen
        Friend Brush As PDFBrush
        ''' <summary>Width of TagText in points.</summary>
        Friend Width As Single
        ''' <summary>
        ''' A break part carries a font, pen and brush but no text or width.
        ''' </summary>
        Friend IsBR As Boolean
        Friend IsSuperScript As Boolean
        Friend IsSubScript As Boolean
        Friend WebLink As String = ""

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' A shallow copy: Font, Pen and Brush are shared with the source part.
        ''' </summary>
        Friend Sub New(ByVal part As HTMLTextPart)
            TagText = part.TagText
            Font = part.Font
            Pen = part.Pen
            Brush = part.Brush
            Width = part.Width
            IsBR = part.IsBR
            IsSuperScript = part.IsSuperScript
            IsSubScript = part.IsSubScript
            WebLink = part.WebLink
        End Sub

        ''' <summary>
        ''' Counts only U+0020, so a non-breaking space from "&amp;nbsp;" is not counted.
        ''' </summary>
        Friend Function SpaceCount() As Integer
            Dim n As Integer = 0
            For Each c As Char In TagText
                If c = " "c Then n += 1
            Next
            Return n
        End Function
    End Class

    ''' <summary>
    ''' A line of a HTML text box: the parts on it and whether it ends with a line break.
    ''' </summary>
    Friend Class HTMLLine
        ''' <summary>
        ''' Holds HTMLTextPart items in drawing order.
        ''' </summary>
        Friend PartsContained As New ArrayList()
        Friend EndsWithBR As Boolean

        ''' <summary>
        ''' The largest font of the line (Nothing for a line without parts).
        ''' </summary>
        Friend Function MaxFont() As PDFFont
            Dim result As PDFFont = Nothing
            For Each part As HTMLTextPart In PartsContained
                ' The first of several fonts of equal size is kept, because a tie does not replace
                ' it.
                If part.Font IsNot Nothing AndAlso (result Is Nothing OrElse part.Font.Size > result.Size) Then result = part.Font
            Next
            Return result
        End Function

        Friend Function LineWidth() As Single
            Dim w As Single = 0
            For Each part As HTMLTextPart In PartsContained
                ' Break parts are skipped; their Width is 0 in any case.
                If Not part.IsBR Then w += part.Width
            Next
            Return w
        End Function

        Friend Function SpaceCount() As Integer
            Dim n As Integer = 0
            For Each part As HTMLTextPart In PartsContained
                If Not part.IsBR Then n += part.SpaceCount()
            Next
            Return n
        End Function

        ''' <summary>
        ''' Removes these characters from the start of the line.
        ''' </summary>
        Friend WriteOnly Property WhiteSpacesFromBeginning() As Char()
            Set(ByVal value As Char())
                ' Trims parts in order until one still has text. Parts trimmed to nothing stay in
                ' the list with width 0. With " " and "  ab", the parts become "" and "ab". Widths
                ' are measured again after trimming.
                For Each part As HTMLTextPart In PartsContained
                    If part.IsBR Then Continue For
                    part.TagText = part.TagText.TrimStart(value)
                    part.Width = FontMetrics.GetStringWidth(part.Font, part.TagText)
                    If part.TagText.Length > 0 Then Exit For
                Next
            End Set
        End Property

        ''' <summary>
        ''' Removes these characters from the end of the line.
        ''' </summary>
        Friend WriteOnly Property WhiteSpacesFromEnd() As Char()
            Set(ByVal value As Char())
                ' Same as trimming the start, but from the last part backwards.
                For i As Integer = PartsContained.Count - 1 To 0 Step -1
                    Dim part As HTMLTextPart = CType(PartsContained(i), HTMLTextPart)
                    If part.IsBR Then Continue For
                    part.TagText = part.TagText.TrimEnd(value)
                    part.Width = FontMetrics.GetStringWidth(part.Font, part.TagText)
                    If part.TagText.Length > 0 Then Exit For
                Next
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A tag found in HTML text and where it starts; tags sort by position.
    ''' </summary>
    Friend Class HTMLTag
        Implements IComparable(Of HTMLTag), IComparable

        Friend TagText As String = ""
        Friend Position As Integer

        Public Function CompareTo(ByVal other As HTMLTag) As Integer Implements IComparable(Of HTMLTag).CompareTo
            ' Nothing sorts before any tag.
            If other Is Nothing Then Return 1
            Return Position.CompareTo(other.Position)
        End Function

        Public Function CompareTo1(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' An object that is not an HTMLTag is treated as Nothing, so this tag sorts after it.
            Return CompareTo(TryCast(obj, HTMLTag))
        End Function
    End Class

    ''' <summary>
    ''' Measures of fonts in points at their size, as the HTML text lays them out.
    ''' </summary>
    Friend Module FontMetrics
        Friend Function GetStringWidth(ByVal font As PDFFont, ByVal text As String) As Single
            ' A missing font or empty text measures 0 without measuring.
            If font Is Nothing OrElse text Is Nothing OrElse text.Length = 0 Then Return 0
            Return FontExtensions.MeasureString(font, text)
        End Function

        ''' <summary>
        ''' The height of a line of the font.
        ''' </summary>
        Friend Function GetAscentLength(ByVal font As PDFFont) As Single
            If font Is Nothing Then Return 0
            Return FontExtensions.GetLineHeight(font)
        End Function

        ''' <summary>
        ''' The height of the font above the baseline.
        ''' </summary>
        Friend Function GetFontAscent(ByVal font As PDFFont) As Single
            If font Is Nothing Then Return 0
            Return FontExtensions.GetAscent(font)
        End Function
    End Module

    ''' <summary>
    ''' Text written back in the HTML form it is read from.
    ''' </summary>
    Friend NotInheritable Class PDFTextHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The text with &amp;, &lt;, &gt; and &quot; written as entities.
        ''' </summary>
        Friend Shared Function EscapeLiteral(ByVal text As String) As String
            If text Is Nothing Then Return ""
            ' "&" is replaced first, so the entities added afterwards are not escaped again: "<"
            ' becomes "&lt;", not "&amp;lt;". DecodeEntities turns all four back.
            Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        End Function
    End Class

    ''' <summary>
    ''' A line of a text box: its text and whether it ends a paragraph (ends with a line break).
    ''' </summary>
    Friend Class LineInfo
        Friend Text As String = ""
        Friend IsLineEnd As Boolean

        ''' <summary>
        ''' The number of spaces in the text: the gaps word spacing widens.
        ''' </summary>
        Friend Function GetWordsCount() As Integer
            Dim n As Integer = 0
            ' Nothing text counts as no spaces.
            If Text Is Nothing Then Return 0
            For Each c As Char In Text
                ' Counts spaces, not words: "a b c" gives 2.
                If c = " "c Then n += 1
            Next
            Return n
        End Function
    End Class

    Partial Public Class PDFHTMLTextBox
        ''' <summary>
        ''' The fonts the text of the box is drawn with.
        ''' </summary>
        Friend ReadOnly Property Fonts() As PDFFont()
            Get
                ' Computed again on each read through the box's getTextFonts.
                Return getTextFonts()
            End Get
        End Property
    End Class

End Namespace
