Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace pdf4net_symbol00004
    ''' <summary>
    ''' The colour operators of a PDFColor in the colour space of the document.
    ''' </summary>
    Friend NotInheritable Class pdf4net_symbol00002

        Private Sub New()
        End Sub

        ''' <summary>
        ''' "r g b RG", "c m y k K" or "g G" for the stroke colour (lower-case operators for the
        ''' fill colour); in a grayscale document an RGB colour gives its luminance. A missing
        ''' colour gives black.
        ''' </summary>
        Friend Shared Function pdf4net_symbol00001(ByVal color As PDFColor, ByVal colorSpace As GARSALIX.Components.PDF4NET.ColorSpace, ByVal stroke As Boolean) As StringBuilder
            If color Is Nothing Then color = New PDFColor(CByte(0), CByte(0), CByte(0))
            Dim sb As New StringBuilder(32)
            Select Case colorSpace
                Case GARSALIX.Components.PDF4NET.ColorSpace.CMYK
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} {4}", color.C, color.M, color.Y, color.K, If(stroke, "K", "k"))
                Case GARSALIX.Components.PDF4NET.ColorSpace.Grayscale
                    Dim gray As Single = (0.3F * color.R + 0.59F * color.G + 0.11F * color.B) / 255.0F
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1}", gray, If(stroke, "G", "g"))
                Case Else
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3}", color.R / 255.0F, color.G / 255.0F, color.B / 255.0F, If(stroke, "RG", "rg"))
            End Select
            Return sb
        End Function

    End Class
End Namespace
