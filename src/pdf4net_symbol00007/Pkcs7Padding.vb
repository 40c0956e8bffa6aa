Namespace pdf4net_symbol00007
Friend Class Pkcs7Padding
    '
    'The PKCS#7 padding is the following: n padding bytes all of value n
    'are added to the message for each encryption block
    '
    Public Function AddPadding(ByVal block As Byte(), ByVal offset As Integer) As Integer

        Dim code As Byte = CByte((block.Length - offset) And &HFF)

        Do While offset < block.Length
            block(offset) = code
            offset += 1
        Loop

        Return code 'The number of bytes added

    End Function

    Public Function PadCount(ByVal block As Byte()) As Integer
        Dim len As Integer = (block((block.Length) - 1) And &HFF)

        If len > block.Length OrElse len < 1 Then Throw New ArgumentException("pad block corrupted")

        For i As Integer = 1 To len
            If block((block.Length) - i) <> len Then Throw New ArgumentException("pad block corrupted")

        Next

        Return len 'The number of bytes of padding
    End Function

    Public Sub New()
    End Sub
End Class
End Namespace
