Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET.Graphics

    Partial Public Class PDFColor

        ''' <summary>
        ''' The colour of a PDF colour array as written in /C, /IC or /MK: "[r g b]" (0 to 1),
        ''' "[gray]" or "[c m y k]"; Nothing for an empty array or text that holds no numbers.
        ''' </summary>
        Friend Shared Function Parse(ByVal text As String) As PDFColor
            If text Is Nothing Then Return Nothing
            Dim values As New ArrayList()
            For Each part As String In text.Replace("[", " ").Replace("]", " ").Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim v As Single
                If Single.TryParse(part, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then values.Add(v)
            Next
            Return FromComponents(CType(values.ToArray(GetType(Single)), Single()))
        End Function

        ''' <summary>
        ''' The colour of one (gray), three (RGB) or four (CMYK) components from 0 to 1; Nothing
        ''' for any other count.
        ''' </summary>
        Friend Shared Function FromComponents(ByVal values As Single()) As PDFColor
            If values Is Nothing Then Return Nothing
            Select Case values.Length
                Case 1
                    Return New PDFColor(Clamp(values(0)))
                Case 3
                    Return New PDFColor(ToByte(values(0)), ToByte(values(1)), ToByte(values(2)))
                Case 4
                    Return New PDFColor(Clamp(values(0)), Clamp(values(1)), Clamp(values(2)), Clamp(values(3)))
            End Select
            Return Nothing
        End Function

        Private Shared Function Clamp(ByVal v As Single) As Single
            Return Math.Min(1.0F, Math.Max(0.0F, v))
        End Function

        Private Shared Function ToByte(ByVal v As Single) As Byte
            Return CByte(Math.Round(Clamp(v) * 255.0F))
        End Function

    End Class

End Namespace
