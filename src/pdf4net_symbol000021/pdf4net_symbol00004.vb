' Builds a color object from float components according to the name in bqi. "/DeviceRGB" takes
' three values, "/DeviceCMYK" four and "/DeviceGray" one; any other name or count yields a new
' ae(0, 0, 0).
Namespace pdf4net_symbol000021
    ''' <summary>
    ''' DeviceGray, DeviceRGB, and DeviceCMYK color spaces
    ''' </summary>
    Friend Class pdf4net_symbol00004
        Inherits Global.pdf4net_symbol000061.ac
        Public Sub New(ByVal type As String)
            Me.New(type, Nothing)
        End Sub

        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            MyBase.New(type, colorSpaceObject)
        End Sub

        ''' <summary>
        ''' Name and count must both match, so "/DeviceCMYK" with three values falls through to the
        ''' fallback. values is read only after the name test succeeds, so a name outside the three
        ''' returns the fallback even for Nothing.
        ''' </summary>
        Public Overrides Function pdf4net_symbol00003(ByVal values() As Single) As Global.pdf4net_symbol000021.pdf4net_symbol000031

            Dim cs As Global.pdf4net_symbol000021.pdf4net_symbol000031 = Nothing

            If Me.bqi = "/DeviceRGB" AndAlso values.Length = 3 Then
                cs = New Global.pdf4net_symbol00004.ae(values(0), values(1), values(2))
            End If

            If Me.bqi = "/DeviceCMYK" AndAlso values.Length = 4 Then
                cs = New Global.pdf4net_symbol00002.pdf4net_symbol00009(values(0), values(1), values(2), values(3))
            End If

            If Me.bqi = "/DeviceGray" AndAlso values.Length = 1 Then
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
