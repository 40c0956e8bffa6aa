Namespace pdf4net_symbol000031
Friend Class BitStreamHelper
    '
    '* Helper used to extract individual bits from a stream into
    '* an int value
    '*
    Public Shared Function ReadBits(ByVal bcount As Integer, ByVal stream As System.IO.BinaryReader, ByRef buff As Byte, ByRef bpos As Integer, ByRef res As Integer) As Boolean
        Dim ret As Boolean = True
        res = 0

        Dim shift As Integer = 0
        Dim mask As Integer = 0

        If bcount <= bpos Then
            shift = bpos - bcount ' >>> the top bit starting position
            mask = bcount ' >>> the number/count of bits read

            res = (CInt(buff) >> shift) And masks(mask)

            bpos = bpos - bcount
            If bpos = 0 Then
                Dim nextByte As Integer = stream.BaseStream.ReadByte()
                If nextByte >= 0 Then
                    buff = CByte(nextByte)
                    bpos = 8
                Else
                    ret = False
                End If
            End If
        Else
            mask = bpos
            shift = 0

            Dim srcMask As Integer = bpos
            Dim srcShift As Integer = bcount - srcMask
            While True
                Dim bitsRead As Integer = (CInt(buff) >> shift) And masks(mask)

                bitsRead = bitsRead << srcShift ' >>> move the bits read to their target positions

                res = res + bitsRead

                bcount = bcount - srcMask
                If bcount = 0 Then
                    If bpos = 8 Then
                        Dim lastByte As Integer = stream.BaseStream.ReadByte()
                        If lastByte >= 0 Then
                            buff = CByte(lastByte)
                        Else
                            bpos = 0
                            ret = False
                        End If
                    End If
                    Exit While
                End If
                ' >>> bpos reached 0 and bcount is > 0
                buff = stream.ReadByte()
                bpos = 8

                If bcount >= 8 Then
                    srcMask = 8
                    mask = 8
                    srcShift = bcount - srcMask
                Else
                    srcMask = bcount
                    mask = srcMask
                    shift = 8 - srcMask
                    srcShift = 0
                    bpos = bpos - srcMask
                End If
            End While
        End If
        Return ret
    End Function

    '* Helper function used to write a 32bit integer (big-endian)
    '*
    '* toOutBuffer: the target out stream
    '* value32bit: the value to be written to the out stream
    Friend Shared Sub WriteInt32(ByVal toOutBuffer As System.IO.Stream, ByVal value32bit As Integer)

        toOutBuffer.WriteByte(CType(((value32bit >> 24) And &HFF), Byte))
        toOutBuffer.WriteByte(CType(((value32bit >> 16) And &HFF), Byte))
        toOutBuffer.WriteByte(CType(((value32bit >> 8) And &HFF), Byte))
        toOutBuffer.WriteByte(CType(((value32bit) And &HFF), Byte))

    End Sub

    '* Helper function used to write a 16bit integer (big-endian)
    '*
    '* toOutBuffer: the target out stream
    '* value16bit: the value to be written to the out stream
    Friend Shared Sub WriteInt16(ByVal toOutBuffer As System.IO.Stream, ByVal value16bit As Short)
        toOutBuffer.WriteByte(CType(((value16bit >> 8) And &HFF), Byte))
        toOutBuffer.WriteByte(CType(((value16bit) And &HFF), Byte))
    End Sub

    Private Shared masks() As Byte = New Byte(8) {0, &H1 _
            , &H3, 7, &HF, &H1F _
            , &H3F, &H7F, &HFF}
End Class
End Namespace
