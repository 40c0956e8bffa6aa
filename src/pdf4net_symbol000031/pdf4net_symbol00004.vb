Namespace pdf4net_symbol000031
''' <summary>
''' Lab color space.
''' </summary>
Friend Class pdf4net_symbol00004
    Inherits Global.pdf4net_symbol000061.ac

    ''' <summary>
    ''' White point XYZ used to scale the converted values, with a default when /WhitePoint is
    ''' absent.
    ''' </summary>
    Private whitePoint() As Single
    ''' <summary>
    ''' Read from /BlackPoint, with a default of three zeros.
    ''' </summary>
    Private blackPoint() As Single
    ''' <summary>
    ''' Four bounds: minimum and maximum for a*, then minimum and maximum for b*. The default is
    ''' -100..100 for both.
    ''' </summary>
    Private range() As Single

    ''' <summary>
    ''' Always /DeviceRGB, because conversion produces RGB colors.
    ''' </summary>
    Private outputSpaceName As String


#Region "Construction"

    Public Sub New(ByVal type As String)
        Me.New(type, Nothing)
        Return
    End Sub

    ''' <summary>
    ''' The parameters are the second array element, taken either as a dictionary or as a stream's
    ''' dictionary. Any key that is missing or not an array leaves its field to the defaults set
    ''' afterwards.
    ''' </summary>
    Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
        MyBase.New(type, colorSpaceObject)
        Dim colorArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
        Me.outputSpaceName = "/DeviceRGB"

        If Not (colorArray Is Nothing) AndAlso colorArray.pdf4net_symbol00002().Count > 1 Then
            Dim parameters As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(colorArray.pdf4net_symbol00002()(1), Global.pdf4net_symbol00001.pdf4net_symbol00002)

            If parameters Is Nothing Then
                Dim parameterStream As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(colorArray.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                If Not (parameterStream Is Nothing) Then parameters = parameterStream.pdf4net_symbol00004()
            End If

            If Not (parameters Is Nothing) Then
                Dim whitePointArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(parameters.aof()(CObj("/WhitePoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                If Not (whitePointArray Is Nothing) Then Me.whitePoint = whitePointArray.ebm()
                Dim blackPointArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(parameters.aof()(CObj("/BlackPoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                If Not (blackPointArray Is Nothing) Then Me.blackPoint = blackPointArray.ebm()
                Dim rangeArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(parameters.aof()(CObj("/Range")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                If Not (rangeArray Is Nothing) Then Me.range = rangeArray.ebm()
            End If
        End If

        If Me.whitePoint Is Nothing Then Me.whitePoint = New Single() {0.9505F, 1.0F, 1.089F}
        If Me.blackPoint Is Nothing Then Me.blackPoint = New Single(2) {}
        If Me.range Is Nothing Then Me.range = New Single() {-100.0F, 100.0F, -100.0F, 100.0F}

    End Sub

#End Region  'Construction


    ''' <summary>
    ''' Returns the field itself, so changes made by a caller alter later clamping.
    ''' </summary>
    Public Overloads Function pdf4net_symbol00002() As Single()
        Return Me.range
    End Function


    Public Overrides Function pdf4net_symbol00001() As String
        Return Me.outputSpaceName
    End Function

    ''' <summary>
    ''' Converts L*a*b* to XYZ, then to linear RGB, then applies gamma encoding. Any input that is
    ''' not three values gives black. a* and b* are clamped in place, which changes the caller's
    ''' array, but L* is not clamped.
    ''' </summary>
    Public Overrides Function pdf4net_symbol00003(ByVal b As Single()) As Global.pdf4net_symbol000021.pdf4net_symbol000031
        Dim result As Global.pdf4net_symbol000021.pdf4net_symbol000031 = New Global.pdf4net_symbol00004.ae(0.0F, 0.0F, 0.0F)

        If Not (b Is Nothing) AndAlso b.Length = 3 Then
            If b(1) < Me.range(0) Then b(1) = Me.range(0)
            If b(1) > Me.range(1) Then b(1) = Me.range(1)
            If b(2) < Me.range(2) Then b(2) = Me.range(2)
            If b(2) > Me.range(3) Then b(2) = Me.range(3)
            ' Inverse of the Lab function: a value above 6/29 is cubed, otherwise the linear
            ' segment 3·(6/29)²·(t − 4/29) is used.
            Dim delta As Double = 6 / 29
            Dim fy As Double = (b(0) + 16.0F) / 116.0
            Dim fx As Double = fy + b(1) / 500.0
            Dim fz As Double = fy - b(2) / 200.0
            Dim x As Double = If(fx > delta, Me.whitePoint(0) * (fx * fx * fx), (fx - 4 / 29) * 3 * (delta * delta) * Me.whitePoint(0))
            If x < 0 Then x = 0 Else If x > Me.whitePoint(0) Then x = Me.whitePoint(0)
            Dim y As Double = If(fy > delta, Me.whitePoint(1) * (fy * fy * fy), (fy - 4 / 29) * 3 * (delta * delta) * Me.whitePoint(1))
            ' An L* of exactly 100 pins Y to the white point's Y.
            If fy = 1 Then y = Me.whitePoint(1)
            If y < 0 Then y = 0 Else If y > Me.whitePoint(1) Then y = Me.whitePoint(1)
            Dim z As Double = If(fz > delta, Me.whitePoint(2) * (fz * fz * fz), (fz - 4 / 29) * 3 * (delta * delta) * Me.whitePoint(2))
            If z < 0 Then z = 0 Else If z > Me.whitePoint(2) Then z = Me.whitePoint(2)
            Dim rgb As Double() = New Double(2) {}
            ' Example: L*=100 with a*=b*=0 gives XYZ equal to the white point, and these rows then
            ' give about 1.000, 1.000 and 1.0003.
            rgb(0) = x * 3.240479 - y * 1.53715 - z * 0.498535
            rgb(1) = (-x) * 0.969256 + y * 1.875992 + z * 0.041556
            rgb(2) = x * 0.055648 - y * 0.204043 + z * 1.057311

            For index As Int32 = 0 To 2
                ' The linear segment handles values up to 0.0031308, so negative values never
                ' reach Math.Pow. The clamp to 0..1 keeps the RGB constructor from throwing; the
                ' example above ends as white (1, 1, 1).
                rgb(index) = If(rgb(index) <= 0.0031308, 12.92 * rgb(index), 1.055 * Math.Pow(rgb(index), 1 / 2.4) - 0.055)
                rgb(index) = If(rgb(index) > 1, 1, If(rgb(index) < 0, 0, rgb(index)))
            Next
            result = New Global.pdf4net_symbol00004.ae(CSng(rgb(0)), CSng(rgb(1)), CSng(rgb(2)))
        End If

        Return result
    End Function

End Class

End Namespace
