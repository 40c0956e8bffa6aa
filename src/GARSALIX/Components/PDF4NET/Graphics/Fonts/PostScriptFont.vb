Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts
    ''' <summary>
    ''' Represents PostScript Type1 font type.
    ''' </summary>
    <ComVisible(True)> Public NotInheritable Class PostScriptFont
        Inherits PDFFont

        Friend widths As Single()
        Private segmentLengths As Integer()
        Private mMetricsFile As String
        Private mFontDataFile As String

        ''' <summary>
        ''' Creates a new PostScript Type1 font instance based on the metrics font data file.
        ''' </summary>
        ''' <param name="metricsFile">Metrics data file that describes PostScript font.</param>
        ''' <param name="fontDataFile">Font data PFB file.</param>
        ''' <param name="size">Size of font.</param>
        ''' <param name="embed">Whether the font data is embedded.</param>
        Public Sub New(ByVal metricsFile As String, ByVal fontDataFile As String, ByVal size As Single, ByVal embed As Boolean)
            Me.size = size
            mMetricsFile = metricsFile
            mFontDataFile = fontDataFile

            Dim metrics As Global.pdf4net_symbol00009.FontInfo
            Dim pfmReader As Global.pdf4net_symbol00010.Pfm_FontReader

            ' The metrics reader is chosen by file extension, ignoring case. Any extension other
            ' than .afm or .pfm throws after only size and the two paths are stored.
            If metricsFile.ToLower().EndsWith(".afm") Then
                metrics = Global.pdf4net_symbol00007.Afm_FontReader.Read(metricsFile)
            ElseIf metricsFile.ToLower().EndsWith(".pfm") Then
                pfmReader = New Global.pdf4net_symbol00010.Pfm_FontReader(metricsFile)
                metrics = pfmReader.Read()
            Else
                Throw New Exception("File """ & metricsFile & """ is not valid Type1 metrics file.")
            End If

            ' The bounding box uses the invariant culture with up to four decimals. The separator
            ' is therefore always '.', as PDF requires. For example, -166.25 stays -166.25 and
            ' 1000 prints as 1000.
            Dim bbox As String = "[" & metrics.FontBBox.LLX.ToString("0.####", NumberFormatInfo.InvariantInfo) & " " & metrics.FontBBox.LLY.ToString("0.####", NumberFormatInfo.InvariantInfo) & " " & metrics.FontBBox.URX.ToString("0.####", NumberFormatInfo.InvariantInfo) & " " & metrics.FontBBox.URY.ToString("0.####", NumberFormatInfo.InvariantInfo) & "]"

            Dim fontName As String = Me.EscapeName(metrics.FontName)
            ' creates a FontDescriptor for metrics info

            Dim desc As New Global.pdf4net_symbol00005.pdf4net_symbol000041(fontName, metrics.Flags, bbox, metrics.ItalicAngle, metrics.Ascender, metrics.Descender, 0.0F, metrics.CapHeight, metrics.XHeight, metrics.StdVW, metrics.StdHW, metrics.SpaceWidth, metrics.MaxAdvance, metrics.SpaceWidth)
            ' fontDataFile is read only when embed is True.
            If embed Then
                ' FontFile for Type 1 fonts
                desc.FontFileType = 1
                desc.SetFontFileData(Global.pdf4net_symbol00005.Type1_PfbReader.Read(fontDataFile, segmentLengths).ToArray())
                desc.SetSegmentLengths(segmentLengths)
            End If

            ' loop through the font's characters and build the width table
            Dim j As Integer = 0
            ' The PDF Widths array holds only codes from metrics.pdf4net_symbol00002() to
            ' pdf4net_symbol00003(). Its length is last minus first plus one, which matches the
            ' FirstChar and LastChar passed below. Each width is rounded to a whole unit, and a
            ' line break follows every 21 entries.
            Dim sb As New StringBuilder(256)
            sb.Append("[ ")


            ' There are 256 entries, one per byte code. Codes outside the range get the default
            ' width metrics.pdf4net_symbol00010(), used only by charWidth.
            Me.widths = New Single(255) {}

            Dim i As Integer
            For i = 0 To 255
                If i >= metrics.FirstChar AndAlso i <= metrics.LastChar Then
                    widths(i) = metrics.GetCharAdvance(i)
                    sb.Append(widths(i).ToString("0", NumberFormatInfo.InvariantInfo) & " ")
                    j += 1
                    If j > 20 Then
                        sb.Append(vbLf)
                        j = 0
                    End If
                Else
                    widths(i) = metrics.SpaceWidth
                End If
            Next
            sb.Append(" ]")


            Dim encodingName As String = "WinAnsiEncoding"
            If metrics.EncodingScheme = "AdobeStandardEncoding" OrElse metrics.EncodingScheme = "StandardEncoding" Then
                encodingName = "WinAnsiEncoding"
            End If

            ' CByte throws OverflowException if the first or last code falls outside 0 to 255.
            Me.definition = New pdf4net_symbol00004.pdf4net_symbol000021("Type1", fontName, CByte(metrics.FirstChar), CByte(metrics.LastChar), sb.ToString(), encodingName, desc)
            Dim fontObject As pdf4net_symbol00004.pdf4net_symbol000021 = Me.pdf4net_symbol00005()
            Me.fontMetrics = New PDFFontMetrics(fontObject.FontDescriptor)
        End Sub

        ''' <summary>
        ''' Creates the clone of given font with specified font size.
        ''' </summary>
        ''' <param name="font">Font to clone.</param>
        ''' <param name="size">Font size.</param>
        Public Sub New(ByVal font As PostScriptFont, ByVal size As Single)
            Me.size = size
            MyBase.bold = font.Bold
            MyBase.italic = font.Italic
            underline = font.Underline
            strikethrough = font.Strikethrough
            overline = font.Overline

            Me.definition = font.FontDefinition
            ' The clone shares the widths array with the source font.
            Me.widths = font.widths

            Dim fontObject As pdf4net_symbol00004.pdf4net_symbol000021 = Me.pdf4net_symbol00005()
            Me.fontMetrics = New PDFFontMetrics(fontObject.FontDescriptor)

        End Sub
        ''' <summary>
        ''' Returns width of the specified character. 
        ''' </summary>
        ''' <param name="chr">The character code.</param>
        ''' <returns>The width of the character.</returns>
        Friend Function charWidth(ByVal chr As Byte) As Single
            ' chr is a Byte, so it always indexes inside the 256-entry table.
            Return widths(chr)
        End Function

        ''' <summary>
        ''' Font face of the font.
        ''' </summary>
        Private Property Face As FontFace
            Get
                Return FontFace.Helvetica
            End Get
            Set(ByVal value As FontFace)
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether the font is bold.
        ''' </summary>
        Public Overrides Property Bold As Boolean
            Get
                Return MyBase.bold
            End Get
            Set(ByVal value As Boolean)
                MyBase.bold = value

                ' construct base name
                Dim baseName As String = definition.BaseFont
                ' Any ",suffix" is stripped from the base name and rebuilt from the style flags.
                ' For example, "Foo,Italic" with bold and italic set gives "Foo,BoldItalic". If
                ' the stem already contains BOLD, ignoring case, only ",Italic" is added when
                ' italic is set. Otherwise the name is left as it was.
                Dim index As Integer = baseName.IndexOf(",")
                Dim s As String
                If index = -1 Then
                    s = baseName
                Else
                    s = baseName.Substring(0, index)
                End If

                If s.ToUpper().IndexOf("BOLD") = -1 Then
                    baseName = s & Me.StyleSuffix
                Else
                    If MyBase.italic Then
                        baseName = s & ",Italic"
                    End If
                End If

                ' update the base font name
                definition.BaseFont = baseName
                ' The font object and its descriptor both carry the base name, so both are updated
                ' to keep them equal.
                definition.FontDescriptor.FontName = baseName

            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether the font is italic.
        ''' </summary>
        Public Overrides Property Italic As Boolean
            Get
                Return MyBase.italic
            End Get
            Set(ByVal value As Boolean)

                MyBase.italic = value


                ' construct base name
                Dim baseName As String = definition.BaseFont
                ' This mirrors the Bold setter. A stem that already contains ITALIC gets only
                ' ",Bold" when bold is set.
                Dim index As Integer = baseName.IndexOf(",")
                Dim s As String
                If index = -1 Then
                    s = baseName
                Else
                    s = baseName.Substring(0, index)
                End If

                If s.ToUpper().IndexOf("ITALIC") = -1 Then
                    baseName = s & Me.StyleSuffix
                Else
                    If MyBase.bold Then
                        baseName = s & ",Bold"
                    End If
                End If

                ' update the base font name
                definition.BaseFont = baseName
                definition.FontDescriptor.FontName = baseName

            End Set

        End Property

        ''' <summary>
        ''' Style suffix appended to the base font name.
        ''' </summary>
        Friend ReadOnly Property StyleSuffix As String
            Get
                ' The result is ",Bold", ",Italic", ",BoldItalic", or empty when neither flag is
                ' set.
                Dim fontStyle As String = ""
                If MyBase.bold Then fontStyle = "Bold"
                If MyBase.italic Then fontStyle &= "Italic"
                If fontStyle <> "" Then fontStyle = "," & fontStyle

                ' return
                Return fontStyle
            End Get
        End Property

        Private Property EncodingCode As Integer
            Get
                Return -1
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

    End Class
End Namespace
