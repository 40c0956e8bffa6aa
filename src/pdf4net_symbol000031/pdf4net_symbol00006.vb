' Stores one gray level and renders it with equal red, green and blue channels.
' pdf4net_symbol00003 copies it into a new instance with the same level.
Namespace pdf4net_symbol000031
    ''' <summary>
    ''' Represents a Grayscale color
    ''' </summary>
    Friend Class pdf4net_symbol00006
        Inherits Global.pdf4net_symbol000021.pdf4net_symbol000031
        Private grayValue As Single

        ''' <summary>
        ''' The parameterless form starts at level 0, which renders as black.
        ''' </summary>
        Public Sub New()
            Me.New(0)
        End Sub

        Public Sub New(ByVal gray As Single)
            pdf4net_symbol00001 = gray
        End Sub

        Public Property pdf4net_symbol00001() As Single
            Get
                Return grayValue
            End Get
            Set(ByVal value As Single)
                grayValue = value
            End Set
        End Property

        ''' <summary>
        ''' Prints the level with up to six decimals and a '.' separator whatever the current
        ''' culture.
        ''' </summary>
        Public Overrides Function ToString() As String
            ' display string
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.######}", pdf4net_symbol00001)
        End Function

        Public Overrides Function pdf4net_symbol00002(ByVal alpha As Single) As System.Drawing.Color
            ' convert to rgb
            Dim red As Integer = CInt((255.0F * pdf4net_symbol00001))
            ' All three channels use the same product, so level 0.5 gives 128 in each because CInt
            ' rounds 127.5 to even. Levels outside 0..1 push the product past 0..255, and
            ' Color.FromArgb throws ArgumentException.
            Dim green As Integer = CInt((255.0F * pdf4net_symbol00001))
            Dim blue As Integer = CInt((255.0F * pdf4net_symbol00001))
            Dim alphaValue As Integer = CInt((255.0F * alpha))
            Return System.Drawing.Color.FromArgb(alphaValue, red, green, blue)
        End Function

        Public Overrides Function pdf4net_symbol00003() As Global.pdf4net_symbol000021.pdf4net_symbol000031
            Return New pdf4net_symbol00006(pdf4net_symbol00001)
        End Function

    End Class
End Namespace
