Namespace pdf4net_symbol000011
''' <summary>
''' Device or CIE based color space with tint transformation.
''' </summary>
Friend Class pdf4net_symbol00010
    Inherits Global.pdf4net_symbol000061.ac

    ''' <summary>
    ''' Taken from the second element of the color space array. It stays Nothing when the space is
    ''' built without an array.
    ''' </summary>
    Private colorantName As String
    ''' <summary>
    ''' The space that tint values are converted into. Its name decides which color type the
    ''' conversion builds.
    ''' </summary>
    Private alternateSpace As Global.pdf4net_symbol000061.ac

    ''' <summary>
    ''' Function evaluated on the tint. It stays Nothing when the array has fewer than four
    ''' elements, and then every conversion returns black RGB.
    ''' </summary>
    Private tintTransform As Global.GARSALIX.Components.PDF4NET.Functions.PDFFunction

    ''' <summary>
    ''' Results keyed only by the first tint component. Only conversions that matched a supported
    ''' alternate space are stored here.
    ''' </summary>
    Private cache As Dictionary(Of Single, Global.pdf4net_symbol000021.pdf4net_symbol000031)

#Region "Construction"

    ''' <summary>
    ''' With no array, the alternate space stays CMYK and there is no tint function.
    ''' </summary>
    Public Sub New(ByVal type As String)
        Me.New(type, Nothing)
        Return
    End Sub


    Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
        MyBase.New(type, colorSpaceObject)
        Me.cache = New Dictionary(Of Single, Global.pdf4net_symbol000021.pdf4net_symbol000031)()
        Dim colorArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
        If colorArray IsNot Nothing Then Me.colorantName = TryCast(colorArray.pdf4net_symbol00002()(1), Global.pdf4net_symbol000041.pdf4net_symbol000061).pdf4net_symbol00002()
        ' Set before the array is examined, so a short array still leaves a CMYK alternate.
        Me.alternateSpace = New Global.pdf4net_symbol000021.pdf4net_symbol00004("/DeviceCMYK")

        If colorArray IsNot Nothing AndAlso colorArray.pdf4net_symbol00002().Count > 2 Then
            ' The third array element goes through the shared factory and replaces the CMYK
            ' default.
            Me.alternateSpace = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", colorArray.pdf4net_symbol00002()(2))

            If colorArray.pdf4net_symbol00002().Count > 3 Then
                Me.tintTransform = Global.GARSALIX.Components.PDF4NET.Functions.PDFFunction.pdf4net_symbol00001(colorArray.pdf4net_symbol00002()(3))
            End If
        End If

    End Sub


#End Region  'Construction


    Public Overrides Function pdf4net_symbol00001() As String
        ' The reported name is the alternate space's name, not this space's own type.
        Return Me.alternateSpace.pdf4net_symbol00001()

    End Function

    ''' <summary>
    ''' Starts from black RGB, which is returned and not cached when the function is missing, when
    ''' its pdf4net_symbol00001() value is not 1, or when the output count and alternate space don't
    ''' pair. The tint array needs at least one element, because tint(0) is read first.
    ''' </summary>
    Public Overrides Function pdf4net_symbol00003(ByVal tint As Single()) As Global.pdf4net_symbol000021.pdf4net_symbol000031
        Dim result As Global.pdf4net_symbol000021.pdf4net_symbol000031 = New Global.pdf4net_symbol00004.ae(0.0F, 0.0F, 0.0F)

        If Me.cache.ContainsKey(tint(0)) Then
            result = Me.cache(tint(0))

        ElseIf Not (Me.tintTransform Is Nothing) AndAlso Me.tintTransform.pdf4net_symbol00001() = 1 Then
            Dim cacheable As Boolean = False

            If Me.tintTransform.pdf4net_symbol00002() = 4 Then
                ' Example: a tint of {0.5} with a value of 4 and a /DeviceCMYK alternate evaluates
                ' four numbers and caches a four-component color under the key 0.5.
                Dim cmyk As Single() = Me.tintTransform.pdf4net_symbol00005(tint)

                If Me.alternateSpace.pdf4net_symbol00004() = "/DeviceCMYK" OrElse Me.alternateSpace.pdf4net_symbol00004() = "/ICCBased" Then
                    result = New Global.pdf4net_symbol00002.pdf4net_symbol00009(cmyk(0), cmyk(1), cmyk(2), cmyk(3))
                    cacheable = True
                End If

            ElseIf Me.tintTransform.pdf4net_symbol00002() = 3 Then
                Dim components As Single() = Me.tintTransform.pdf4net_symbol00005(tint)

                If Me.alternateSpace.pdf4net_symbol00004() = "/DeviceRGB" OrElse Me.alternateSpace.pdf4net_symbol00004() = "/CalRGB" OrElse Me.alternateSpace.pdf4net_symbol00004() = "/ICCBased" Then
                    ' The RGB color class throws for components outside 0..1, so the function's
                    ' three outputs must already lie in that range.
                    result = New Global.pdf4net_symbol00004.ae(components(0), components(1), components(2))
                    cacheable = True
                ElseIf Me.alternateSpace.pdf4net_symbol00004() = "/Lab" Then
                    ' For a Lab alternate, the three outputs are handed to that space's own
                    ' conversion, which clamps them to RGB.
                    result = Me.alternateSpace.pdf4net_symbol00003(components)
                    cacheable = True
                End If
            End If

            If cacheable Then Me.cache(tint(0)) = result
        End If

        Return result
    End Function

End Class
End Namespace
