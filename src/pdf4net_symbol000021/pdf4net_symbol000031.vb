' Abstract base for color values. pdf4net_symbol00001 asks pdf4net_symbol00002 for a fully opaque
' color, and subclasses override pdf4net_symbol00002 and pdf4net_symbol00003 to supply their own
' conversion and copy. Two shared helpers convert between byte RGB and CMYK fractions, using the
' same formula as the CMYK class.
Namespace pdf4net_symbol000021
    ''' <summary>
    ''' Summary description for Color.
    ''' </summary>
    Friend MustInherit Class pdf4net_symbol000031

        Public Overridable Function pdf4net_symbol00001() As System.Drawing.Color

            ' Passes alpha 1, which pdf4net_symbol00002 turns into 255.
            Return pdf4net_symbol00002(1)
        End Function

        Public Overridable Function pdf4net_symbol00002(ByVal alpha As Single) As System.Drawing.Color

            ' Without an override the result is black, and only the alpha channel depends on the
            ' argument.
            Dim alphaByte As Integer = CInt((255.0F * alpha))

            Return System.Drawing.Color.FromArgb(alphaByte, 0, 0, 0)
        End Function

        Public Overridable Function pdf4net_symbol00003() As pdf4net_symbol000031

            ' The base returns the same instance, not a copy; the subclasses shown here override
            ' this to return a new object.
            Return Me

        End Function

        ''' <summary>
        ''' Converts bytes to CMYK by pulling the common minimum out as black. 255,0,0 gives
        ''' 0,1,1,0, and 128,128,128 gives 0,0,0 with about 0.498 black.
        ''' </summary>
        Public Shared Function pdf4net_symbol00004(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte) As Double()
            Dim cyan As Double = 1.0F - r / 255.0F
            Dim magenta As Double = 1.0F - g / 255.0F
            Dim yellow As Double = 1.0F - b / 255.0F
            Dim black As Double = 1.0
            Dim minimum As Double = 1.0

            If cyan < minimum Then
                minimum = cyan
            End If
            If magenta < minimum Then
                minimum = magenta
            End If
            If yellow < minimum Then
                minimum = yellow
            End If

            ' All-zero bytes make every inverted value 1. This branch then returns 0,0,0,1 instead
            ' of dividing by 1 - minimum = 0.
            If minimum = 1.0 Then
                cyan = 0.0
                magenta = 0.0
                yellow = 0.0
            Else
                cyan = (cyan - minimum) / (1.0 - minimum)
                magenta = (magenta - minimum) / (1.0 - minimum)
                yellow = (yellow - minimum) / (1.0 - minimum)
            End If
            black = minimum

            Return New Double() {cyan, magenta, yellow, black}
        End Function

        ''' <summary>
        ''' Goes the other way with the same rounding as the CMYK class. A channel outside 0..255
        ''' after rounding makes CByte throw OverflowException.
        ''' </summary>
        Public Shared Function pdf4net_symbol00004(ByVal cValue As Double, ByVal mValue As Double, ByVal yValue As Double, ByVal kValue As Double) As Byte()
            cValue = (cValue * (1 - kValue) + kValue)
            mValue = (mValue * (1 - kValue) + kValue)
            yValue = (yValue * (1 - kValue) + kValue)

            Dim r As Byte = CByte(Fix((1 - cValue) * 255 + 0.5))
            Dim g As Byte = CByte(Fix((1 - mValue) * 255 + 0.5))
            Dim b As Byte = CByte(Fix((1 - yValue) * 255 + 0.5))

            Return New Byte() {r, g, b}
        End Function

        ''' <summary>
        ''' Protected, so only derived classes can construct it.
        ''' </summary>
        Protected Sub New()
        End Sub
    End Class
End Namespace
