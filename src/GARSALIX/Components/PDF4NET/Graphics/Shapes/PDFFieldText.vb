Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports PdfTextUtilities

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' The text of a form field's appearance: one line in a box of the appearance stream (origin
    ''' bottom-left), inside the margins, placed horizontally by the alignment and centred
    ''' vertically, marked as the field's variable text (/Tx BMC ... EMC). Text given as
    ''' "PDF4NETComb|||n###text" is spread over n equal cells (a comb field).
    ''' </summary>
    Friend Class PDFText2
        Inherits PDFText

        ''' <summary>
        ''' Marks a comb value. For example, "PDF4NETComb|||5###ABC" yields 5 cells and the value
        ''' "ABC".
        ''' </summary>
        Private Const CombPrefix As String = "PDF4NETComb|||"

        ''' <summary>
        ''' Box size in the appearance stream's units. Each layout subtracts the margins from it to
        ''' get the area the text is placed in.
        ''' </summary>
        Protected m_boxWidth As Single
        Protected m_boxHeight As Single
        Protected m_leftMargin As Single
        Protected m_rightMargin As Single
        Protected m_topMargin As Single
        Protected m_bottomMargin As Single
        Protected m_rotation As Integer
        Protected m_pageRotation As Integer
        Protected m_defaultAppearance As String
        Protected m_flag As Boolean

        Friend Sub New(ByVal text As String, ByVal font As PDFFont, ByVal brush As PDFBrush, ByVal align As TextAlign, _
                       ByVal boxWidth As Single, ByVal boxHeight As Single, ByVal orientation As Single, _
                       ByVal leftMargin As Single, ByVal rightMargin As Single, ByVal topMargin As Single, ByVal bottomMargin As Single, _
                       ByVal rotation As Integer, ByVal pageRotation As Integer, ByVal defaultAppearance As String, ByVal flag As Boolean)
            MyBase.New(text, font, Nothing, brush, 0, 0, orientation, align)
            m_boxWidth = boxWidth
            m_boxHeight = boxHeight
            m_leftMargin = leftMargin
            m_rightMargin = rightMargin
            m_topMargin = topMargin
            m_bottomMargin = bottomMargin
            m_rotation = rotation
            m_pageRotation = pageRotation
            ' A Nothing default appearance becomes an empty string, so TextState can call Trim on
            ' it without a null check.
            m_defaultAppearance = If(defaultAppearance, "")
            m_flag = flag
        End Sub

        ''' <summary>
        ''' The text state operators: the default appearance string, or the font and the colour
        ''' of the brush.
        ''' </summary>
        Protected Function TextState() As String
            ' A non-blank default appearance is used whole: its trimmed text is written, and no
            ' font or colour operators are generated.
            If m_defaultAppearance.Trim().Length > 0 Then Return m_defaultAppearance.Trim() & vbLf
            Dim sb As New StringBuilder
            ' Invariant culture with at most four decimals, so a size of 12.5 is written "12.5"
            ' even where the current culture uses a decimal comma.
            sb.AppendFormat(CultureInfo.InvariantCulture, "/{0} {1:0.####} Tf" & vbLf, _font.GetResource().GetName(), _font.Size)
            ' A colour operator is written only when the brush colour is a PDFColor. Otherwise the
            ' text state gets no colour operator.
            If Me.Brush IsNot Nothing AndAlso TypeOf Me.Brush.Color Is PDFColor Then
                sb.Append(Global.pdf4net_symbol00004.pdf4net_symbol00002.pdf4net_symbol00001(CType(Me.Brush.Color, PDFColor), GARSALIX.Components.PDF4NET.ColorSpace.RGB, False).ToString() & vbLf)
            End If
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The x of a line of the given width inside the margins.
        ''' </summary>
        Protected Function LineX(ByVal lineWidth As Single) As Single
            Dim available As Single = m_boxWidth - m_leftMargin - m_rightMargin
            ' The Center bit is tested first, so a value with both Center and Right set is
            ' centred. With a box of 100, margins of 2 and a line of 40: available is 96 and x = 2
            ' + 28 = 30.
            If (textAlign And TextAlign.Center) = TextAlign.Center Then Return m_leftMargin + (available - lineWidth) / 2.0F
            ' With the same numbers, right alignment gives x = 100 - 2 - 40 = 58.
            If (textAlign And TextAlign.Right) = TextAlign.Right Then Return m_boxWidth - m_rightMargin - lineWidth
            Return m_leftMargin
        End Function

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            If _font Is Nothing Then Exit Sub
            Dim value As String = _text
            Dim cells As Integer = 0
            If value.StartsWith(CombPrefix) Then
                Dim rest As String = value.Substring(CombPrefix.Length)
                Dim sep As Integer = rest.IndexOf("###")
                ' sep > 0 needs at least one character before "###". If "###" is missing or comes
                ' first, cells stays 0 and the whole text, prefix included, is drawn as one line.
                If sep > 0 Then
                    ' A failed parse leaves cells at 0, and the cells > 0 test below sends a
                    ' negative count to the single-line path too.
                    Integer.TryParse(rest.Substring(0, sep), cells)
                    value = rest.Substring(sep + 3)
                End If
            End If

            Dim lineHeight As Single = FontExtensions.GetAscent(_font) - FontExtensions.GetDescent(_font)
            Dim available As Single = m_boxHeight - m_topMargin - m_bottomMargin
            ' Centres the ascent-to-descent band between the margins and puts the baseline one
            ' descent above the band's bottom. If GetDescent gives -3 and GetAscent 9, a box 20
            ' high with margins of 2 gives y = 2 + (16 - 12) / 2 + 3 = 7.
            Dim y As Single = m_bottomMargin + (available - lineHeight) / 2.0F - FontExtensions.GetDescent(_font)

            Dim sb As New StringBuilder(128)
            ' BMC/EMC, q/Q and BT/ET must nest in this order. q/Q keeps the text state set here
            ' from leaking into the rest of the appearance stream.
            sb.Append("/Tx BMC" & vbLf & "q" & vbLf & "BT" & vbLf)
            sb.Append(TextState())
            If cells > 0 Then
                ' Each character is centred in its own cell of the comb.
                Dim cellWidth As Single = (m_boxWidth - m_leftMargin - m_rightMargin) / cells
                ' Td moves relative to the previous line start, and BT starts at (0, 0). These
                ' track the last absolute position so each Td gets only the offset from it.
                Dim lastX As Single = 0
                Dim lastY As Single = 0
                ' Characters past the cell count are dropped. A shorter value leaves the trailing
                ' cells empty.
                For i As Integer = 0 To Math.Min(cells, value.Length) - 1
                    Dim c As String = value.Substring(i, 1)
                    ' With a width of 100, no margins and 5 cells, each cell is 20 wide. A
                    ' character 8 wide in cell 2 gets x = 40 + 6 = 46.
                    Dim x As Single = m_leftMargin + i * cellWidth + (cellWidth - FontExtensions.MeasureString(_font, c)) / 2.0F
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf & "<{2}> Tj" & vbLf, x - lastX, y - lastY, EncodeText(c))
                    lastX = x
                    lastY = y
                Next
            Else
                ' One Td from the BT origin, so the absolute position is written as the offset.
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf & "<{2}> Tj" & vbLf, LineX(FontExtensions.MeasureString(_font, value)), y, EncodeText(value))
            End If
            sb.Append("ET" & vbLf & "Q" & vbLf & "EMC" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

    End Class

    ''' <summary>
    ''' The text of a multi-line form field: the text wrapped to the width inside the margins,
    ''' lines from the top, each placed by the alignment; with clip the text is clipped to the
    ''' area inside the margins.
    ''' </summary>
    Friend Class PDFTextBox2
        Inherits PDFText2

        ''' <summary>
        ''' When True, the text is clipped to the rectangle inside the margins.
        ''' </summary>
        Private m_clip As Boolean

        Friend Sub New(ByVal text As String, ByVal font As PDFFont, ByVal brush As PDFBrush, _
                       ByVal boxWidth As Single, ByVal boxHeight As Single, ByVal leftMargin As Single, ByVal rightMargin As Single, _
                       ByVal topMargin As Single, ByVal bottomMargin As Single, ByVal align As TextAlign, ByVal rotation As Integer, ByVal pageRotation As Integer, _
                       ByVal defaultAppearance As String, ByVal clip As Boolean, ByVal flag As Boolean)
            MyBase.New(text, font, brush, align, boxWidth, boxHeight, 0, leftMargin, rightMargin, topMargin, bottomMargin, rotation, pageRotation, defaultAppearance, flag)
            m_clip = clip
        End Sub

        ''' <summary>
        ''' The text broken into lines no wider than width: at line breaks, and between words.
        ''' </summary>
        Private Function WrapLines(ByVal width As Single) As ArrayList
            Dim lines As New ArrayList
            ' CRLF and lone CR are turned into LF first, so each break splits exactly once.
            Dim paragraphs As String() = _text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
            For Each paragraph As String In paragraphs
                Dim line As String = ""
                ' Splitting on single spaces turns runs of spaces into empty words, which are kept
                ' as extra spaces in the line.
                For Each word As String In paragraph.Split(" "c)
                    Dim candidate As String = If(line.Length = 0, word, line & " " & word)
                    ' The line.Length > 0 test lets a word wider than the limit stand alone on its
                    ' own line, unbroken.
                    If line.Length > 0 AndAlso FontExtensions.MeasureString(_font, candidate) > width Then
                        lines.Add(line)
                        line = word
                    Else
                        line = candidate
                    End If
                Next
                ' An empty paragraph adds an empty line, so blank lines still take vertical space.
                lines.Add(line)
            Next
            Return lines
        End Function

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            If _font Is Nothing Then Exit Sub
            Dim available As Single = m_boxWidth - m_leftMargin - m_rightMargin
            ' Lines step down by the font's line height here, not by the ascent-minus-descent band
            ' PDFText2 centres.
            Dim lineHeight As Single = FontExtensions.GetLineHeight(_font)
            Dim sb As New StringBuilder(256)
            sb.Append("/Tx BMC" & vbLf & "q" & vbLf)
            If m_clip Then
                ' The clip is set before BT. "n" ends the path without painting it, and the
                ' enclosing Q removes the clip again.
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} re W n" & vbLf, m_leftMargin, m_bottomMargin, available, m_boxHeight - m_topMargin - m_bottomMargin)
            End If
            sb.Append("BT" & vbLf)
            sb.Append(TextState())
            ' The first baseline sits one ascent below the top margin. Lines that fall below the
            ' bottom margin are still written and are hidden only when clipping is on.
            Dim y As Single = m_boxHeight - m_topMargin - FontExtensions.GetAscent(_font)
            Dim lastX As Single = 0
            Dim lastY As Single = 0
            For Each line As String In WrapLines(available)
                Dim x As Single = LineX(FontExtensions.MeasureString(_font, line))
                ' These are relative offsets, as in the comb path. The first line moves from (0,
                ' 0), and later lines move by -lineHeight vertically plus the change in x.
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} Td" & vbLf & "<{2}> Tj" & vbLf, x - lastX, y - lastY, EncodeText(line))
                lastX = x
                lastY = y
                y -= lineHeight
            Next
            sb.Append("ET" & vbLf & "Q" & vbLf & "EMC" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

    End Class

End Namespace
