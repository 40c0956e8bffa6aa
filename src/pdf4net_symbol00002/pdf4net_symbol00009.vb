' Holds four Single components and turns them into a display color. egu applies the subtractive
' formula and rounds each channel to a step of 1/255. pdf4net_symbol00002 then scales egu's three
' values and the caller's alpha to 0..255 for Color.FromArgb. The constructors and
' pdf4net_symbol00003 all go through the four properties, so a copy keeps exactly the stored
' values.
Namespace pdf4net_symbol00002
    ''' <summary>
    ''' represents a CMYK color
    ''' </summary>
    Friend Class pdf4net_symbol00009
        Inherits Global.pdf4net_symbol000021.pdf4net_symbol000031
        Private cyanValue, magentaValue, yellowValue, blackValue As Single

        ''' <summary>
        ''' With no arguments the components are 0, 0, 0 and 1, for which egu yields three zeros.
        ''' </summary>
        Public Sub New()
            pdf4net_symbol00001 = 0
            Me.pdf4net_symbol00004 = 0
            Me.pdf4net_symbol00005 = 0
            Me.pdf4net_symbol00006 = 1
        End Sub

        Public Sub New(ByVal c As Single, ByVal m As Single, ByVal y As Single, ByVal k As Single)
            pdf4net_symbol00001 = c
            Me.pdf4net_symbol00004 = m
            Me.pdf4net_symbol00005 = y
            Me.pdf4net_symbol00006 = k
        End Sub

        Public Property pdf4net_symbol00001() As Single
            Get
                Return cyanValue
            End Get
            Set(ByVal value As Single)
                cyanValue = value
            End Set
        End Property
        Public Property pdf4net_symbol00004() As Single
            Get
                Return magentaValue
            End Get
            Set(ByVal value As Single)
                magentaValue = value
            End Set
        End Property
        Public Property pdf4net_symbol00005() As Single
            Get
                Return yellowValue
            End Get
            Set(ByVal value As Single)
                yellowValue = value
            End Set
        End Property
        Public Property pdf4net_symbol00006() As Single
            Get
                Return blackValue
            End Get
            Set(ByVal value As Single)
                blackValue = value
            End Set
        End Property

        ''' <summary>
        ''' Each component prints with up to six decimals and the invariant '.' separator, joined by
        ''' single spaces, e.g. 0.5 becomes "0.5" and 1 becomes "1".
        ''' </summary>
        Public Overrides Function ToString() As String
            ' display string
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.######} {1:0.######} {2:0.######} {3:0.######}", pdf4net_symbol00001, pdf4net_symbol00004, pdf4net_symbol00005, pdf4net_symbol00006)
        End Function

        Public Overrides Function pdf4net_symbol00002(ByVal alpha As Single) As System.Drawing.Color
            ' convert to rgb
            Dim rgb As Global.pdf4net_symbol00004.ae = Me.egu()

            ' CInt rounds half to even, so a product of 127.5 becomes 128. A product outside
            ' 0..255 makes Color.FromArgb throw ArgumentException.
            Dim red As Integer = CInt((255.0F * rgb.pdf4net_symbol00001()))
            Dim green As Integer = CInt((255.0F * rgb.pdf4net_symbol00004()))
            Dim blue As Integer = CInt((255.0F * rgb.pdf4net_symbol00005()))
            Dim a As Integer = CInt((255.0F * alpha))

            Return System.Drawing.Color.FromArgb(a, red, green, blue)

        End Function

        Public Function egu() As Global.pdf4net_symbol00004.ae
            Dim c As Double = pdf4net_symbol00001
            Dim m As Double = pdf4net_symbol00004
            Dim y As Double = pdf4net_symbol00005
            Dim k As Double = pdf4net_symbol00006

            ' k pulls each channel toward 1 through component*(1-k)+k, e.g. c=0.5 and k=0.5 give
            ' 0.75, and k=1 gives 1 whatever the component.
            Dim r As Double = (c * (1 - k) + k)
            Dim g As Double = (m * (1 - k) + k)
            Dim b As Double = (y * (1 - k) + k)

            ' Inverting, scaling by 255 and adding 0.5 before Fix rounds to the nearest byte, and
            ' dividing by 255 turns it back into a fraction. For c=1, m=0, y=0, k=0 the bytes are
            ' 0, 255, 255 and the results 0, 1, 1. A value outside 0..255 makes CByte throw
            ' OverflowException.
            r = (CByte(Fix((1 - r) * 255 + 0.5)) / 255.0F)
            g = (CByte(Fix((1 - g) * 255 + 0.5)) / 255.0F)
            b = (CByte(Fix((1 - b) * 255 + 0.5)) / 255.0F)

            Return New Global.pdf4net_symbol00004.ae(CSng(r), CSng(g), CSng(b))
        End Function

        ''' <summary>
        ''' Returns a new instance rather than Me, so changing the copy's properties leaves this one
        ''' untouched.
        ''' </summary>
        Public Overrides Function pdf4net_symbol00003() As Global.pdf4net_symbol000021.pdf4net_symbol000031
            Return New pdf4net_symbol00009(pdf4net_symbol00001, pdf4net_symbol00004, pdf4net_symbol00005, pdf4net_symbol00006)
        End Function

    End Class
End Namespace
