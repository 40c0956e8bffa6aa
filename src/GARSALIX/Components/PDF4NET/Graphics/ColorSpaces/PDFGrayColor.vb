' Represents a one-component color in a device gray space and renders its value as the operand of
' the stroking (SC) and nonstroking (sc) color operators.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    ''' <summary>
    '''  Defines a graycolor value.
    ''' </summary>
    ''' <remarks>
    ''' Gray colors have one component. 
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFGrayColor
        Inherits PDFExtendedColor

        Private _gray As Double

#Region " Public constructors "


        Public Sub New()
            MyBase.New(New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Gray))
            _gray = 0
        End Sub

        Public Sub New(ByVal g As Double)
            Me.New()
            _gray = g
        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Specifies the gray component of the color(between 0 and 1)
        ''' </summary>
        Public Property G() As Double
            Get
                Return _gray
            End Get
            Set(ByVal value As Double)
                ' Both bounds are inclusive, so 0 and 1 are accepted.
                If (value < 0 OrElse value > 1) Then
                    Throw New ArgumentOutOfRangeException("G", value, "Value must be between 0 and 1")
                End If
                _gray = value
            End Set
        End Property

#End Region

#Region " Public methods "

        Public Overloads Overrides Function ToString() As String
            ' Formats with invariant culture and up to six decimals, dropping trailing zeros. For
            ' example, 0.5 gives "0.5", 1/3 gives "0.333333" and 1 gives "1", and a comma
            ' separator is never produced.
            Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######}", _gray)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim pdfObj As PDFGrayColor = TryCast(obj, PDFGrayColor)
            If pdfObj Is Nothing Then Return False
            ' This is an exact Double comparison, so values that differ only past the sixth
            ' decimal are unequal even though ToString writes them the same.
            Return (pdfObj._gray = _gray)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _gray.GetHashCode
        End Function

#End Region

#Region " Internal methods "

        Friend Overrides Function StrokeColorCommand() As String
            ' A gray of 0.25 produces "0.25 SC"; FillColorCommand produces "0.25 sc".
            Return Me.ToString() & " SC"
        End Function

        Friend Overrides Function FillColorCommand() As String
            Return Me.ToString() & " sc"
        End Function

#End Region

    End Class
End Namespace
