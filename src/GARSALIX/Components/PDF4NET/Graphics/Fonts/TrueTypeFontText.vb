Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts.TrueType

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts

    Partial Public Class TrueTypeFont

        ''' <summary>
        ''' Whether texts of the font are written with two-byte glyph codes (a Type 0 font with
        ''' Identity-H); otherwise with one-byte WinAnsi codes.
        ''' </summary>
        Friend Function CheckPdfCodePage() As Boolean
            Return unicode
        End Function

        ''' <summary>
        ''' The text as glyph codes: one character a glyph, whose code is the glyph index. The
        ''' glyphs are recorded in the descriptor for the widths (/W) and the ToUnicode map of
        ''' the font, and for the subset embedded.
        ''' </summary>
        Friend Function EncodeString(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Dim sb As New StringBuilder(text.Length)
            For Each ch As Char In text
                sb.Append(ChrW(RegisterChar(AscW(ch))))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Records the glyph of a character in the descriptor and gives its index (0 when the
        ''' font has no glyph for it).
        ''' </summary>
        Private Function RegisterChar(ByVal code As Integer) As Integer
            Dim ci As CharInfo = Nothing
            If cmaps IsNot Nothing Then ci = cmaps.GetCharInfo(code)
            Dim glyph As Integer = If(ci Is Nothing, 0, ci.GlyphIndex)
            Dim descriptor As Global.pdf4net_symbol00005.pdf4net_symbol000041 = Nothing
            If Me.definition IsNot Nothing Then descriptor = Me.definition.FontDescriptor
            If descriptor IsNot Nothing Then
                If Not descriptor.DifferentGlyphs.ContainsKey(glyph) AndAlso ci IsNot Nothing Then descriptor.DifferentGlyphs(glyph) = code
                If descriptor.GlyphWidths Is Nothing Then descriptor.GlyphWidths = New Hashtable()
                If Not descriptor.GlyphWidths.ContainsKey(glyph) Then
                    descriptor.GlyphWidths(glyph) = CSng(If(ci Is Nothing, If(cmaps Is Nothing, 0, cmaps.GetGlyphAdvance(0)), ci.Advance))
                End If
            End If
            Return glyph
        End Function

        ''' <summary>
        ''' Forgets the characters recorded so far unless keep is True.
        ''' </summary>
        Friend Sub SetEncodedChars(ByVal keep As Boolean)
            If keep OrElse Me.definition Is Nothing OrElse Me.definition.FontDescriptor Is Nothing Then Return
            Me.definition.FontDescriptor.DifferentGlyphs.Clear()
        End Sub

        ''' <summary>
        ''' Records the glyphs of the characters, so they are in the widths, the ToUnicode map and
        ''' the embedded subset; the characters recorded before are forgotten unless keep is True.
        ''' </summary>
        Friend Sub SetEncodedChars(ByVal chars As String, ByVal keep As Boolean)
            SetEncodedChars(keep)
            If chars Is Nothing Then Return
            For Each ch As Char In chars
                If cmaps IsNot Nothing AndAlso cmaps.GetCharInfo(AscW(ch)) IsNot Nothing Then RegisterChar(AscW(ch))
            Next
        End Sub

        ''' <summary>
        ''' The font program (the font file; a font of a collection as a file of its own).
        ''' </summary>
        Friend ReadOnly Property FontData() As Byte()
            Get
                If cmaps Is Nothing Then Return Nothing
                Return cmaps.GetEmbeddingData()
            End Get
        End Property

        ''' <summary>
        ''' The font program with only the glyphs recorded so far (glyph indexes unchanged).
        ''' </summary>
        Friend Function GetSubsetData() As Byte()
            If cmaps Is Nothing Then Return Nothing
            If Me.definition Is Nothing OrElse Me.definition.FontDescriptor Is Nothing Then Return cmaps.GetEmbeddingData()
            Return cmaps.GetSubsetData(Me.definition.FontDescriptor.DifferentGlyphs.Keys)
        End Function

    End Class

End Namespace
