Namespace pdf4net_symbol00008
''' <summary>
''' AES in CBC mode with PKCS#7 padding, fed in pieces: input is buffered to whole blocks, and the
''' last block is padded (encrypting) or unpadded (decrypting) by the final call.
''' </summary>
Friend Class pdf4net_symbol000041

    Private cipher As Global.pdf4net_symbol00009.CbcBlockCipher
    Private padding As New Global.pdf4net_symbol00007.Pkcs7Padding
    Private buf As Byte()
    Private bufOff As Integer
    Private forEncryption As Boolean

    Public Sub New()
        cipher = New Global.pdf4net_symbol00009.CbcBlockCipher
        buf = New Byte(cipher.GetBlockSize() - 1) {}
    End Sub

    ''' <summary>
    ''' Sets the direction, the initialisation vector and the key.
    ''' </summary>
    Public Sub pdf4net_symbol00001(ByVal encrypting As Boolean, ByVal iv As Byte(), ByVal key As Byte())
        forEncryption = encrypting
        bufOff = 0
        Array.Clear(buf, 0, buf.Length)
        cipher.Init(encrypting, iv, key)
    End Sub

    ''' <summary>
    ''' How many bytes pdf4net_symbol00001(input, ...) gives for len more input bytes. A full last
    ''' block is held back, as the final call may need it.
    ''' </summary>
    Public Function pdf4net_symbol00002(ByVal len As Integer) As Integer
        Dim total As Integer = len + bufOff
        Dim leftOver As Integer = total Mod buf.Length
        If leftOver = 0 Then
            Return Math.Max(0, total - buf.Length)
        End If
        Return total - leftOver
    End Function

    ''' <summary>
    ''' How many bytes the final call gives at most, with len more input bytes.
    ''' </summary>
    Public Function pdf4net_symbol00001(ByVal len As Integer) As Integer
        Dim total As Integer = len + bufOff
        Dim leftOver As Integer = total Mod buf.Length
        If leftOver = 0 Then
            If forEncryption Then Return total + buf.Length
            Return total
        End If
        Return total - leftOver + buf.Length
    End Function

    ''' <summary>
    ''' Processes len input bytes, writing every block completed before the last one.
    ''' </summary>
    Public Function pdf4net_symbol00001(ByVal input As Byte(), ByVal inOff As Integer, ByVal len As Integer, ByVal output As Byte(), ByVal outOff As Integer) As Integer
        Dim blockSize As Integer = buf.Length
        Dim resultLen As Integer = 0
        Dim gapLen As Integer = blockSize - bufOff
        If len > gapLen Then
            Array.Copy(input, inOff, buf, bufOff, gapLen)
            resultLen += cipher.ProcessBlock(buf, 0, output, outOff)
            bufOff = 0
            len -= gapLen
            inOff += gapLen
            While len > blockSize
                resultLen += cipher.ProcessBlock(input, inOff, output, outOff + resultLen)
                len -= blockSize
                inOff += blockSize
            End While
        End If
        Array.Copy(input, inOff, buf, bufOff, len)
        bufOff += len
        Return resultLen
    End Function

    ''' <summary>
    ''' Writes the last block, padded when encrypting; when decrypting, the padding is taken off.
    ''' Returns the number of bytes written and resets the cipher.
    ''' </summary>
    Public Function pdf4net_symbol00001(ByVal output As Byte(), ByVal outOff As Integer) As Integer
        Dim blockSize As Integer = buf.Length
        Dim resultLen As Integer = 0
        If forEncryption Then
            If bufOff = blockSize Then
                resultLen = cipher.ProcessBlock(buf, 0, output, outOff)
                bufOff = 0
            End If
            padding.AddPadding(buf, bufOff)
            resultLen += cipher.ProcessBlock(buf, 0, output, outOff + resultLen)
        Else
            If bufOff <> blockSize Then
                Throw New ArgumentException("last block incomplete in decryption")
            End If
            cipher.ProcessBlock(buf, 0, buf, 0)
            resultLen = blockSize - padding.PadCount(buf)
            Array.Copy(buf, 0, output, outOff, resultLen)
        End If
        bufOff = 0
        cipher.Reset()
        Return resultLen
    End Function
End Class
End Namespace
