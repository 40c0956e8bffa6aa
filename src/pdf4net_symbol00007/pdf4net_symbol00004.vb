' Maps an ICCBased space onto a device space without reading the profile data itself. The
' constructor takes /Alternate from the stream dictionary in element 1 of the color-space array,
' or derives a device name from the /N component count. pdf4net_symbol00003 then builds a color
' object for that name in the same way the device class does.
Namespace pdf4net_symbol00007
    ''' <summary>
    ''' Summary description for ICCBasedColorSpace.
    ''' </summary>
    Friend Class pdf4net_symbol00004
        Inherits Global.pdf4net_symbol000061.ac
        Private alternateSpace As String

        Public Sub New(ByVal type As String)
            Me.New(type, Nothing)
        End Sub

        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            MyBase.New(type, colorSpaceObject)

            ' Without an array, numberOfComponents stays 3 and the name resolves to "/DeviceRGB".
            Dim arrColorspace As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
            Dim numberOfComponents As Integer = 3
            Me.alternateSpace = ""
            If arrColorspace IsNot Nothing Then
                ' Element 1 is indexed and used without a count or type check, so the array must
                ' hold a stream there.
                Dim iccStreamObject As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00008)

                numberOfComponents = iccStreamObject.pdf4net_symbol00004().aof("/N", 3)
                ' /N and /Alternate are read through aof, with 3 and "" as the second arguments.
                Me.alternateSpace = iccStreamObject.pdf4net_symbol00004().aof("/Alternate", "")
            End If

            ' An explicit /Alternate is kept as is, even a name the conversion below has no branch
            ' for.
            If Me.alternateSpace.Length = 0 Then

                ' For example, /N 4 gives "/DeviceCMYK", and any count other than 1, 3 or 4 gives
                ' "/DeviceRGB".
                Select Case numberOfComponents
                    Case 1
                        Me.alternateSpace = "/DeviceGray"
                    Case 3
                        Me.alternateSpace = "/DeviceRGB"
                    Case 4
                        Me.alternateSpace = "/DeviceCMYK"
                    Case Else
                        Me.alternateSpace = "/DeviceRGB"
                End Select
            End If
        End Sub

        Public Overrides ReadOnly Property pdf4net_symbol00001() As String
            Get
                Return Me.alternateSpace
            End Get
        End Property

        ''' <summary>
        ''' Branches on alternateSpace, not on bqi. An alternate such as "/CalRGB" matches none of
        ''' the three tests and returns ae(0, 0, 0), as does a length mismatch.
        ''' </summary>
        Public Overrides Function pdf4net_symbol00003(ByVal values() As Single) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            Dim cs As Global.pdf4net_symbol000021.pdf4net_symbol000031 = Nothing

            If Me.alternateSpace = "/DeviceRGB" AndAlso values.Length = 3 Then
                cs = New Global.pdf4net_symbol00004.ae(values(0), values(1), values(2))
            End If

            If Me.alternateSpace = "/DeviceCMYK" AndAlso values.Length = 4 Then
                cs = New Global.pdf4net_symbol00002.pdf4net_symbol00009(values(0), values(1), values(2), values(3))
            End If

            If Me.alternateSpace = "/DeviceGray" AndAlso values.Length = 1 Then
                cs = New Global.pdf4net_symbol000031.pdf4net_symbol00006(values(0))
            End If

            If cs Is Nothing Then
                ' set to black (light on)
                cs = New Global.pdf4net_symbol00004.ae(0, 0, 0)
            End If

            Return cs
        End Function

    End Class
End Namespace
