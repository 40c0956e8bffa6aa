' Holds the component values of a color in an ICC-based space and writes them, in
' invariant-culture form, as operands of the SCN and scn operators.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    ''' An color that uses a ICCColorSpace 
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFICCColor
        Inherits PDFExtendedColor

        Private _colorComponents() As Double

#Region " Public constructors "

        Public Sub New(ByVal colorSpace As PDFICCColorSpace)
            MyBase.New(colorSpace)
            ' The base constructor call has to come first in Visual Basic, so the null check
            ' follows it; a null space still throws before the instance can be used.
            If colorSpace Is Nothing Then Throw New ArgumentNullException("colorSpace", "colorSpace cannot be null")
        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Gets or sets the color value
        ''' </summary>
        ''' <value>Array of numbers; actual values and their interpretation will depend on the value of the N entry in the ICC profile.</value>
        Public Property ColorComponents() As Double()
            Get
                Return _colorComponents
            End Get
            Set(ByVal value As Double())
                If value Is Nothing Then Throw New ArgumentNullException("ColorComponents", "ColorComponents array cannot be null.")
                ' cs is the space passed to the constructor, so its ColorComponents count fixes
                ' the accepted array length. PDFICCStream limits that count to 1, 3 or 4, so a
                ' three-component profile accepts only arrays of length 3.
                Dim cs As PDFICCColorSpace = TryCast(MyBase.colorSpace, PDFICCColorSpace)
                If value.Length <> cs.ColorComponents Then
                    Throw New ArgumentOutOfRangeException("ColorComponents", value, "Array length must match the number of color components defined on the underlying ICC colorspace.")
                End If

                _colorComponents = value
            End Set
        End Property

#End Region

#Region " Internal methods "

        ''' <summary>
        ''' ColorComponents must be set before this is called, because the array starts as Nothing.
        ''' Each value gets up to six decimals and a trailing space, so {0.2, 0.5, 1} gives "0.2 0.5
        ''' 1 SCN".
        ''' </summary>
        Friend Overrides Function StrokeColorCommand() As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To _colorComponents.Length - 1
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", _colorComponents(i))
            Next
            sb.Append("SCN")
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Uses the same formatting as the stroke command but ends with the lowercase nonstroking
        ''' operator scn.
        ''' </summary>
        Friend Overrides Function FillColorCommand() As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To _colorComponents.Length - 1
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", _colorComponents(i))
            Next
            sb.Append("scn")
            Return sb.ToString
        End Function
#End Region

    End Class
End Namespace
