Namespace pdf4net_symbol000031
''' <summary>
''' The AES block transform (one 16-byte block at a time, no chaining) that CbcBlockCipher chains:
''' egy is the block size, btk(forEncryption, key) takes the key and btk(input, ...) transforms one
''' block. The rounds are those of System.Security.Cryptography.Aes in ECB mode without padding.
''' </summary>
Friend Class pdf4net_symbol00001

    Private Const BlockSize As Integer = 16
    Private transform As System.Security.Cryptography.ICryptoTransform

    Public Function egy() As Integer
        Return BlockSize
    End Function

    ''' <summary>
    ''' Nothing to reset: a block transform keeps no state between blocks.
    ''' </summary>
    Public Sub egz()
    End Sub

    Public Sub btk(ByVal forEncryption As Boolean, ByVal key As Byte())
        Using aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
            aes.Mode = System.Security.Cryptography.CipherMode.ECB
            aes.Padding = System.Security.Cryptography.PaddingMode.None
            aes.Key = key
            If forEncryption Then
                transform = aes.CreateEncryptor()
            Else
                transform = aes.CreateDecryptor()
            End If
        End Using
    End Sub

    Public Function btk(ByVal input As Byte(), ByVal inputOffset As Integer, ByVal output As Byte(), ByVal outputOffset As Integer) As Integer
        If transform Is Nothing Then Throw New InvalidOperationException("AES engine not initialised")
        Return transform.TransformBlock(input, inputOffset, BlockSize, output, outputOffset)
    End Function
End Class
End Namespace
