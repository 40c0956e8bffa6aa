Namespace GARSALIX.Components.PDF4NET.Graphics

    Partial Public Class PDFColor

        ''' <summary>
        ''' The colour of a PDF colour array as written in /C, /IC or /MK: "[r g b]" (0 to 1),
        ''' "[gray]" or "[c m y k]"; Nothing for an empty array or text that holds no numbers.
        ''' </summary>
        Friend Shared Function Parse(ByVal text As String) As PDFColor
            If text Is Nothing Then Return Nothing
            Select Case Numeric.ParseNumericArray(System.Text.Encoding.ASCII.GetBytes(text)).Length
                Case 1, 3, 4
                    Return CreateColorFromComponents(text)
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
