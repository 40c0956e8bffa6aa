Namespace pdf4net_symbol00010
    ''' <summary>
    ''' The metrics of one character of a Type 1 font (a line of the AFM CharMetrics section or an
    ''' entry of the PFM width table): its code, its advance width in thousandths of the font size
    ''' and its glyph name.
    ''' </summary>
    Friend Class CharMetric
        ''' <summary>The character code (C in AFM); -1 for an unencoded glyph.</summary>
        Friend Code As Integer
        ''' <summary>The advance width (WX in AFM).</summary>
        Friend Width As Single
        ''' <summary>The glyph name (N in AFM).</summary>
        Friend Name As String = ""
    End Class

    ''' <summary>
    ''' The extended text metrics of a PFM file (EXTTEXTMETRIC) in font units.
    ''' </summary>
    Friend Class PfmExtendedMetrics
        Friend Size As Integer
        ''' <summary>Point size, orientation, master height, minimum and maximum scale, master units.</summary>
        Friend ScaleData As Byte()
        Friend CapHeight As Integer
        Friend XHeight As Integer
        Friend LowerCaseAscent As Integer
        Friend LowerCaseDescent As Integer
        ''' <summary>Slant in tenths of a degree.</summary>
        Friend Slant As Integer
        Friend SuperScript As Integer
        Friend SubScript As Integer
        Friend SuperScriptSize As Integer
        Friend SubScriptSize As Integer
        Friend UnderlineOffset As Integer
        Friend UnderlineWidth As Integer
    End Class
End Namespace
