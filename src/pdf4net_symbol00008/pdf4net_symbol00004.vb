' Converts DeviceN tints through the space's tint transform. The constructor takes the colorant
' array from element 1, the alternate space from element 2, resolved through the factory in ac,
' and the function from element 3. pdf4net_symbol00003 runs the function when its
' pdf4net_symbol00001 matches the colorant count and wraps the output as CMYK or RGB depending on
' the alternate. The byte overload normalises bytes to 0..1 and delegates to the float path.
Namespace pdf4net_symbol00008
    ''' <summary>
    ''' Represents a DeviceN color space.
    ''' </summary>
    Friend Class pdf4net_symbol00004
        Inherits Global.pdf4net_symbol000061.ac
        ' colorant names
        Private colorants As Global.pdf4net_symbol000051.pdf4net_symbol00005

        ' alternate color space name
        Private alternateSpace As String

        ' tint transform function
        Private tintTransform As GARSALIX.Components.PDF4NET.Functions.PDFFunction

        Private colorCache As Dictionary(Of Single, Global.pdf4net_symbol000021.pdf4net_symbol000031)

        Public Sub New(ByVal type As String)
            Me.New(type, Nothing)
        End Sub

        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            MyBase.New(type, colorSpaceObject)
            Me.colorCache = New Dictionary(Of Single, Global.pdf4net_symbol000021.pdf4net_symbol000031)()

            Dim arrColorspace As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
            ' Without an array, colorants and tintTransform stay Nothing, so every conversion
            ' returns ae(0, 0, 0).
            If arrColorspace Is Nothing Then
                Me.alternateSpace = "/DeviceCMYK"
                Return
            End If
            ' TryCast leaves colorants Nothing if element 1 is not an array.
            Me.colorants = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00005)

            ' default device cmyk
            Me.alternateSpace = "/DeviceCMYK"

            ' Count > 2 guards index 2. With only two elements the alternate stays "/DeviceCMYK"
            ' and no function is built.
            If arrColorspace.pdf4net_symbol00002().Count > 2 Then
                Dim alternateObj As Global.pdf4net_symbol00008.pdf4net_symbol000011 = arrColorspace.pdf4net_symbol00002()(2)
                Dim alternateArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(alternateObj, Global.pdf4net_symbol000051.pdf4net_symbol00005)
                If Not alternateArray Is Nothing Then
                    ' Only the first element of an array alternate reaches the factory, so the
                    ' stored name comes from that element alone.
                    alternateObj = alternateArray.pdf4net_symbol00002()(0)
                End If

                ' The empty name makes the factory skip its device-name test and decide from
                ' alternateObj; its result is never Nothing.
                Dim alternate As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", alternateObj)
                ' Reads the factory result's reported name, which for the calibrated, ICC-based
                ' and DeviceN spaces is their alternate rather than their own name.
                Me.alternateSpace = alternate.pdf4net_symbol00001

                If arrColorspace.pdf4net_symbol00002().Count > 3 Then
                    Me.tintTransform = GARSALIX.Components.PDF4NET.Functions.PDFFunction.pdf4net_symbol00001(arrColorspace.pdf4net_symbol00002()(3))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads colorants directly, so it needs an array in element 1 of the color-space array.
        ''' </summary>
        Friend ReadOnly Property bqx() As Integer
            Get
                Return Me.colorants.pdf4net_symbol00002().Count
            End Get
        End Property

        Public Overrides ReadOnly Property pdf4net_symbol00001() As String
            Get
                Return Me.alternateSpace
            End Get
        End Property

        Public Overrides Function pdf4net_symbol00002(ByVal values() As Byte) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            Dim components As Single() = New Single(values.Length - 1) {}
            For i As Integer = 0 To components.Length - 1
                ' Each byte becomes a fraction, e.g. 128 gives about 0.502 and 255 gives 1.
                components(i) = values(i) / 255.0F
            Next i
            Return Me.pdf4net_symbol00003(components)
        End Function

        Public Overrides Function pdf4net_symbol00003(ByVal values() As Single) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            ' set to black (light on)
            Dim cs As Global.pdf4net_symbol000021.pdf4net_symbol000031 = New Global.pdf4net_symbol00004.ae(0, 0, 0)

            ' AndAlso stops before colorants is read when no function exists.
            If Not Me.tintTransform Is Nothing AndAlso Me.tintTransform.pdf4net_symbol00001() = Me.colorants.pdf4net_symbol00002().Count Then
                ' Four outputs are used only with a "/DeviceCMYK" alternate, and three only with
                ' "/DeviceRGB" or "/CalRGB". Any other combination keeps ae(0, 0, 0).
                If Me.tintTransform.pdf4net_symbol00002() = 4 AndAlso Me.alternateSpace = "/DeviceCMYK" Then
                    Dim cmyk As Single() = Me.tintTransform.pdf4net_symbol00005(values)
                    cs = New Global.pdf4net_symbol00002.pdf4net_symbol00009(cmyk(0), cmyk(1), cmyk(2), cmyk(3))
                ElseIf Me.tintTransform.pdf4net_symbol00002() = 3 Then
                    If Me.alternateSpace = "/DeviceRGB" OrElse Me.alternateSpace = "/CalRGB" Then
                        Dim rgb As Single() = Me.tintTransform.pdf4net_symbol00005(values)
                        cs = New Global.pdf4net_symbol00004.ae(rgb(0), rgb(1), rgb(2))
                    End If
                End If
            End If

            Return cs
        End Function

    End Class
End Namespace
