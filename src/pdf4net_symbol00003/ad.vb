Namespace pdf4net_symbol00003
''' <summary>
''' Indexed color space
''' </summary>
Friend Class ad
    Inherits Global.pdf4net_symbol000061.ac

    ''' <summary>
    ''' Highest valid palette index, clamped to 0..255. The palette therefore has maxIndex + 1
    ''' entries, at most 256.
    ''' </summary>
    Private maxIndex As Integer
    ''' <summary>
    ''' Packed component bytes, one entry after another: three per entry for RGB, four for CMYK and
    ''' one for gray.
    ''' </summary>
    Private lookupTable() As Byte
    ''' <summary>
    ''' Name reported by the base space, which is also returned as this space's name and selects the
    ''' entry width.
    ''' </summary>
    Private baseSpaceName As String

#Region "Construction"

    Public Sub New(ByVal type As String)
        Me.New(type, Nothing)
        Return
    End Sub

    ''' <summary>
    ''' Reads the array as base space, maximum index, then lookup data. Without an array, maxIndex
    ''' stays 0 and the table stays Nothing, so every lookup yields black.
    ''' </summary>
    Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
        MyBase.New(type, colorSpaceObject)
        Dim colorArray As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)
        If colorArray Is Nothing Then Return
        Dim baseSpace As Global.pdf4net_symbol000061.ac = Global.pdf4net_symbol000061.ac.pdf4net_symbol00004("", colorArray.pdf4net_symbol00002()(1))
        Me.baseSpaceName = baseSpace.pdf4net_symbol00001()
        ' CInt rounds the number to the nearest integer before clamping, so 255.6 becomes 256 and
        ' is then clamped to 255.
        Me.maxIndex = CInt(TryCast(colorArray.pdf4net_symbol00002()(2), Global.pdf4net_symbol00002.pdf4net_symbol00007).pdf4net_symbol00002())
        If Me.maxIndex < 0 Then Me.maxIndex = 0
        If Me.maxIndex > 255 Then Me.maxIndex = 255
        ' A string is tried first. A stream is used only when the fourth element is not a string,
        ' and its bytes are decoded using its /Filter entry, with an empty default.
        Dim lookupString As Global.pdf4net_symbol00010.pdf4net_symbol00003 = TryCast(colorArray.pdf4net_symbol00002()(3), Global.pdf4net_symbol00010.pdf4net_symbol00003)
        If Not (lookupString Is Nothing) Then
            Me.lookupTable = lookupString.pdf4net_symbol00002()
            Return
        End If
        Dim lookupStream As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(colorArray.pdf4net_symbol00002()(3), Global.pdf4net_symbol000051.pdf4net_symbol00008)
        If Not (lookupStream Is Nothing) Then
            Dim filter As String = lookupStream.pdf4net_symbol00004().aof("/Filter", "")
            Me.lookupTable = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(lookupStream.pdf4net_symbol00004(), filter)
        End If
    End Sub


#End Region  'Construction

    Public Overrides Function pdf4net_symbol00001() As String
        Return Me.baseSpaceName
    End Function

#Region "public methods"


    ''' <summary>
    ''' Builds the whole palette by converting each index through the lookup below. For example, a
    ''' maxIndex of 255 gives 256 colors, and one single-element array is reused for every call.
    ''' </summary>
    Public Overloads Function pdf4net_symbol00002() As Color()
        Dim colors As Color() = New Color(Me.maxIndex) {}
        Dim components As Single() = New Single(0) {}

        For index As Int32 = 0 To colors.Length - 1
            components(0) = index
            colors(index) = Me.pdf4net_symbol00003(components).pdf4net_symbol00001()
        Next

        Return colors

    End Function


#End Region  'public methods

    ''' <summary>
    ''' Fix truncates toward zero, so 2.9 picks entry 2. An index outside 0..maxIndex, a missing
    ''' table, a table too short for the entry, or any other base space leaves the result Nothing,
    ''' and it falls back to black RGB.
    ''' </summary>
    Public Overrides Function pdf4net_symbol00003(ByVal components As Single()) As Global.pdf4net_symbol000021.pdf4net_symbol000031
        Dim result As Global.pdf4net_symbol000021.pdf4net_symbol000031 = Nothing

        If components.Length > 0 Then
            Dim item As Int32 = CInt(Fix(components(0)))
            If item >= 0 AndAlso item <= Me.maxIndex AndAlso Not (Me.lookupTable Is Nothing) Then
                ' Example: index 2 reads bytes 6, 7 and 8. A byte of 255 becomes 1.0, and 0
                ' becomes 0.
                If Me.baseSpaceName = "/DeviceRGB" AndAlso item * 3 + 2 < Me.lookupTable.Length Then
                    Dim offset As Int32 = item * 3
                    Dim red As Byte = Me.lookupTable(offset)
                    Dim green As Byte = Me.lookupTable(offset + 1)
                    Dim blue As Byte = Me.lookupTable(offset + 2)
                    result = New Global.pdf4net_symbol00004.ae(red / 255.0F, green / 255.0F, blue / 255.0F)
                End If

                ' The bounds test ensures that all four bytes of the entry lie inside the table.
                If Me.baseSpaceName = "/DeviceCMYK" AndAlso item * 4 + 3 < Me.lookupTable.Length Then
                    Dim offset As Int32 = item * 4
                    Dim cyan As Byte = Me.lookupTable(offset)
                    Dim magenta As Byte = Me.lookupTable(offset + 1)
                    Dim yellow As Byte = Me.lookupTable(offset + 2)
                    Dim black As Byte = Me.lookupTable(offset + 3)
                    result = New Global.pdf4net_symbol00002.pdf4net_symbol00009(cyan / 255.0F, magenta / 255.0F, yellow / 255.0F, black / 255.0F)
                End If

                ' A gray entry is one byte, so the index itself is the offset.
                If Me.baseSpaceName = "/DeviceGray" AndAlso item < Me.lookupTable.Length Then
                    Dim gray As Byte = Me.lookupTable(item)
                    result = New Global.pdf4net_symbol000031.pdf4net_symbol00006(gray / 255.0F)
                End If
            End If
        End If

        If result Is Nothing Then result = New Global.pdf4net_symbol00004.ae(0.0F, 0.0F, 0.0F)
        Return result

    End Function

End Class

End Namespace
