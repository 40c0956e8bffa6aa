Imports System.Globalization

Namespace pdf4net_symbol00004
''' <summary>
''' Represents color element in RGB color space
''' </summary>
Friend Class ae
    Inherits Global.pdf4net_symbol000021.pdf4net_symbol000031

    ''' <summary>
    ''' Components in 0..1. The parameterless constructor writes them directly, while the other
    ''' constructor goes through the range-checked setters.
    ''' </summary>
    Private red As Single
    Private green As Single
    Private blue As Single

#Region "Construction"

    Public Sub New()
        Me.red = 0
        Me.green = 0
        Me.blue = 0
        Return
    End Sub

    ''' <summary>
    ''' Passing through the setters means any component outside 0..1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub New(ByVal r As Single, ByVal g As Single, ByVal b As Single)
        Me.pdf4net_symbol00001 = r
        Me.pdf4net_symbol00004 = g
        Me.pdf4net_symbol00005 = b
        Return
    End Sub
#End Region  'Construction


#Region "Properties"
    ''' <summary>
    ''' Red part
    ''' </summary>
    Public Property pdf4net_symbol00001() As Single
        Get
            Return Me.red
        End Get
        Set(ByVal value As Single)
            ' Both 0 and 1 are accepted; only values outside that closed range throw. The same
            ' check guards green and blue.
            If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException("R", value, "Red must be greater than 0 and less than 1")
            Me.red = value
            Return
        End Set
    End Property


    ''' <summary>
    ''' Green part
    ''' </summary>
    Public Property pdf4net_symbol00004() As Single
        Get
            Return Me.green
        End Get
        Set(ByVal value As Single)
            If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException("G", value, "Green must be greater than 0 and less than 1")
            Me.green = value
            Return
        End Set
    End Property

    ''' <summary>
    ''' Blue part
    ''' </summary>
    Public Property pdf4net_symbol00005() As Single
        Get
            Return Me.blue
        End Get
        Set(ByVal value As Single)
            If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException("B", value, "Blue must be greater than 0 and less than 1")
            Me.blue = value
            Return
        End Set
    End Property

#End Region  'Properties

    ''' <summary>
    ''' Invariant culture with up to six decimals and trailing zeros dropped, so (0.5, 1, 0) becomes
    ''' "0.5 1 0" whatever the current locale.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format(CultureInfo.InvariantCulture, "{0:0.######} {1:0.######} {2:0.######}", Me.red, Me.green, Me.blue)
    End Function

    ''' <summary>
    ''' Each value is scaled to 0..255 with CInt, which rounds half to even: 0.5 gives 127.5, which
    ''' becomes 128. An alpha outside 0..1 yields a byte value that Color.FromArgb rejects with an
    ''' exception.
    ''' </summary>
    Public Overrides Function pdf4net_symbol00002(ByVal alpha As Single) As Color
        Dim redValue As Int32 = CInt(255 * Me.red)
        Dim greenValue As Int32 = CInt(255 * Me.green)
        Dim blueValue As Int32 = CInt(255 * Me.blue)
        Dim alphaValue As Int32 = CInt(255 * alpha)
        Return Color.FromArgb(alphaValue, redValue, greenValue, blueValue)

    End Function

    Public Overrides Function pdf4net_symbol00003() As Global.pdf4net_symbol000021.pdf4net_symbol000031
        ' A new instance with the same components, so changes to the copy don't affect this color.
        Return New ae(Me.red, Me.green, Me.blue)

    End Function


End Class

End Namespace
