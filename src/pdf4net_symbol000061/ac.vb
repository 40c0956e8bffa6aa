' Abstract base for color spaces that keeps the space's name in bqi and its source object in bqh.
' The shared factory pdf4net_symbol00004 picks the subclass. Callers then use pdf4net_symbol00003
' to turn float components into a color object, or pdf4net_symbol00002 for bytes. The base
' versions of both return ae(0, 0, 0), so a subclass that overrides neither yields that for every
' input. pdf4net_symbol00001 reports the name used for conversion.
Namespace pdf4net_symbol000061
    ''' <summary>
    ''' Summary description for ColorSpace.
    ''' </summary>
    Friend MustInherit Class ac
        ' colorspace object array
        Protected bqh As Global.pdf4net_symbol00008.pdf4net_symbol000011

        ' colorspace type
        Protected bqi As String

        ''' <summary>
        ''' Stores both arguments as given; any parsing of the object is left to the subclass
        ''' constructors.
        ''' </summary>
        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            Me.bqi = type
            Me.bqh = colorSpaceObject
        End Sub

        '''<summary>
        ''' gets colorspace type name
        '''</summary>
        '''<returns></returns>
        Public Function pdf4net_symbol00004() As String
            Return Me.bqi
        End Function

        '''<summary>
        ''' sets colorspace type name
        '''</summary>
        Public Sub pdf4net_symbol00004(ByVal value As String)
            ' Changing bqi after construction changes what the device class converts, because it
            ' branches on this field.
            Me.bqi = value
        End Sub

        ''' <summary>
        ''' Every subclass shown here except the device class overrides this to report its alternate
        ''' space instead of its own name.
        ''' </summary>
        Public Overridable ReadOnly Property pdf4net_symbol00001() As String
            Get
                Return Me.bqi
            End Get
        End Property

        ''' <summary>
        ''' The name argument is tested first: any of the three device names gives the device class
        ''' whatever colorSpaceObject holds. Otherwise the object decides. Every unmatched case
        ''' falls through to "/DeviceRGB" at the end, so the result is never Nothing.
        ''' </summary>
        Public Shared Function pdf4net_symbol00004(ByVal name As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011) As ac
            Dim colorSpace As ac = Nothing

            If name = "/DeviceRGB" OrElse name = "/DeviceCMYK" OrElse name = "/DeviceGray" Then
                colorSpace = New Global.pdf4net_symbol000021.pdf4net_symbol00004(name, colorSpaceObject)
            ElseIf Not colorSpaceObject Is Nothing Then
                ' A pdf4net_symbol000061 object gives the device class, named by that object's
                ' pdf4net_symbol00002 string whatever it is. A string outside the three device
                ' names then makes every conversion return ae(0, 0, 0).
                Dim nodes As Global.pdf4net_symbol000041.pdf4net_symbol000061 = TryCast(colorSpaceObject, Global.pdf4net_symbol000041.pdf4net_symbol000061)
                If Not nodes Is Nothing Then
                    colorSpace = New Global.pdf4net_symbol000021.pdf4net_symbol00004(nodes.pdf4net_symbol00002(), colorSpaceObject)
                Else
                    Dim ed As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    ' Count > 0 guards index 0, and an empty array reaches the final fallback.
                    If Not ed Is Nothing AndAlso ed.pdf4net_symbol00002().Count > 0 Then
                        nodes = TryCast(ed.pdf4net_symbol00002()(0), Global.pdf4net_symbol000041.pdf4net_symbol000061)
                        If Not nodes Is Nothing Then
                            ' The checks are separate Ifs but test distinct names, so at most one
                            ' matches. A first element such as "/Pattern" matches none and leaves
                            ' colorSpace Nothing.
                            If nodes.pdf4net_symbol00002() = "/DeviceRGB" OrElse nodes.pdf4net_symbol00002() = "/DeviceCMYK" OrElse nodes.pdf4net_symbol00002() = "/DeviceGray" Then
                                colorSpace = New Global.pdf4net_symbol000021.pdf4net_symbol00004(nodes.pdf4net_symbol00002(), colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/ICCBased" Then
                                colorSpace = New Global.pdf4net_symbol00007.pdf4net_symbol00004("/ICCBased", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/Indexed" Then
                                colorSpace = New Global.pdf4net_symbol00003.ad("/Indexed", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/Separation" Then
                                colorSpace = New Global.pdf4net_symbol000011.pdf4net_symbol00010("/Separation", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/Lab" Then
                                colorSpace = New Global.pdf4net_symbol000031.pdf4net_symbol00004("/Lab", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/CalGray" Then
                                colorSpace = New Global.pdf4net_symbol00007.pdf4net_symbol000031("/CalGray", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/CalRGB" Then
                                colorSpace = New Global.pdf4net_symbol000041.pdf4net_symbol000021("/CalRGB", colorSpaceObject)
                            End If
                            If nodes.pdf4net_symbol00002() = "/DeviceN" Then
                                colorSpace = New Global.pdf4net_symbol00008.pdf4net_symbol00004("/DeviceN", colorSpaceObject)
                            End If
                        End If
                    End If
                End If
            End If
            ' The fallback still keeps the passed object in bqh, even though the name becomes
            ' "/DeviceRGB".
            If colorSpace Is Nothing Then
                colorSpace = New Global.pdf4net_symbol000021.pdf4net_symbol00004("/DeviceRGB", colorSpaceObject)
            End If
            Return colorSpace
        End Function

        ''' <summary>
        ''' The base byte overload ignores values; among the classes shown, only the DeviceN class
        ''' overrides it.
        ''' </summary>
        Public Overridable Function pdf4net_symbol00002(ByVal values() As Byte) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            ' set to black (light on)
            Return New Global.pdf4net_symbol00004.ae(0, 0, 0)
        End Function

        ''' <summary>
        ''' The base float overload likewise ignores values.
        ''' </summary>
        Public Overridable Function pdf4net_symbol00003(ByVal values() As Single) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            ' set to black (light on)
            Return New Global.pdf4net_symbol00004.ae(0, 0, 0)
        End Function
    End Class
End Namespace
