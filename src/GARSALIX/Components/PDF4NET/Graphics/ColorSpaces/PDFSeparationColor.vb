Imports System.Runtime.InteropServices
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    ''' A color in a separation space, given by a single tint value.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSeparationColor
        Inherits PDFExtendedColor

        ''' <summary>
        ''' The default tint of 1 means the full amount of colorant.
        ''' </summary>
        Private _tint As Double = 1

        '''<summary>
        '''Creates a new instance of class
        '''</summary>
        '''<param name="colorSpace">The <see cref="PDFSeparationColorSpace">color space</see> in which the color is defined.
        '''</param>
        Public Sub New(ByVal colorSpace As PDFSeparationColorSpace)
            MyBase.New(colorSpace)
        End Sub

        '''<summary>
        '''A numeric value which represent the amount of colorant to apply.
        ''' All values between 0 and 1, inclusive, shall be valid. 
        '''</summary>
        '''<remarks>The numeric value value is clamped to the valid range of 0 to 1</remarks>
        Public Property Tint() As Double
            Get
                Return _tint
            End Get
            Set(ByVal value As Double)

                ' set value
                _tint = value

                ' clamp value 
                If _tint < 0 Then
                    ' Out-of-range values are clamped rather than rejected, so -0.2 stores 0 and
                    ' 1.5 stores 1. NaN passes both tests unchanged.
                    _tint = 0
                End If

                If _tint > 1 Then
                    _tint = 1
                End If
            End Set
        End Property

        Friend Overrides Function StrokeColorCommand() As String
            ' The tint is the only operand, written with at most six decimals. A tint of 0.5
            ' writes "0.5 SCN".
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.######} SCN", _tint)
        End Function

        Friend Overrides Function FillColorCommand() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.######} scn", _tint)
        End Function
    End Class

End Namespace
