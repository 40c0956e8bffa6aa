' Runs a block cipher in cipher block chaining mode, one block per call. The wrapped
' pdf4net_symbol000031 cipher supplies the block size through egy and does the per-block work
' through btk. Init stores the IV, resets the chain and keys the cipher; ProcessBlock then chains
' consecutive calls through currentVector, so blocks must arrive in order, and Reset restarts the
' chain from the IV.
Namespace pdf4net_symbol00009

Friend Class CbcBlockCipher


    ''' <summary>
    ''' initialVector keeps the IV for Reset, currentVector holds the value chained into the next
    ''' block, and nextVector is scratch space swapped with currentVector during decryption.
    ''' </summary>
    Private initialVector(), currentVector(), nextVector() As Byte
    Private blockSize As Integer
    Private cipher As Global.pdf4net_symbol000031.pdf4net_symbol00001
    Private encrypting As Boolean


    Public Sub New()
        cipher = New Global.pdf4net_symbol000031.pdf4net_symbol00001
        blockSize = cipher.egy()
        initialVector = New Byte(blockSize - 1) {}
        currentVector = New Byte(blockSize - 1) {}
        nextVector = New Byte(blockSize - 1) {}
    End Sub


    Public Function GetUnderlyingCipher() As Global.pdf4net_symbol000031.pdf4net_symbol00001
        Return cipher
    End Function


    Public Sub Init(ByVal forEncryption As Boolean, ByVal iv() As Byte, ByVal keyData() As Byte)
        encrypting = forEncryption
        ' Copied before Reset so the chain starts from the new IV; an iv longer than the block
        ' size makes Array.Copy throw, and a shorter one fills only the leading bytes.
        Array.Copy(iv, 0, initialVector, 0, iv.Length)
        Reset()
        cipher.btk(encrypting, keyData)
    End Sub

    Public ReadOnly Property IsPartialBlockOkay() As Boolean
        Get
            Return False
        End Get
    End Property


    Public Function GetBlockSize() As Integer
        Return cipher.egy()
    End Function


    Public Function ProcessBlock(ByVal input() As Byte, ByVal inputOffset As Integer, ByVal output() As Byte, ByVal outputOffset As Integer) As Integer
        If Not encrypting Then
            Return DecryptBlock(input, inputOffset, output, outputOffset)
        Else
            Return EncryptBlock(input, inputOffset, output, outputOffset)
        End If
    End Function

    Public Sub Reset()
        Array.Copy(initialVector, 0, currentVector, 0, initialVector.Length)
        cipher.egz()
    End Sub


    Private Function EncryptBlock(ByVal input() As Byte, ByVal inputOffset As Integer, ByVal output() As Byte, ByVal outputOffset As Integer) As Integer

        If inputOffset + blockSize > input.Length Then

            Throw New ArgumentException("input buffer too short")
        End If

        Dim i As Integer
        Dim result As Integer

        For i = 0 To blockSize - 1

            ' The plaintext is XORed into the chaining value before encryption, and the ciphertext
            ' then becomes the next chaining value.
            currentVector(i) = currentVector(i) Xor input(inputOffset + i)
        Next

        result = cipher.btk(currentVector, 0, output, outputOffset)


        Array.Copy(output, outputOffset, currentVector, 0, currentVector.Length)
        Return result

    End Function


    Private Function DecryptBlock(ByVal input() As Byte, ByVal inputOffset As Integer, ByVal output() As Byte, ByVal outputOffset As Integer) As Integer

        If inputOffset + blockSize > input.Length Then
            Throw New ArgumentException("input buffer too short")
        End If

        ' The ciphertext is saved before btk writes output, so decrypting in place, with input and
        ' output as the same array, still chains from the original ciphertext.
        Array.Copy(input, inputOffset, nextVector, 0, blockSize)

        Dim result As Integer

        result = cipher.btk(input, inputOffset, output, outputOffset)


        Dim i As Integer

        For i = 0 To blockSize - 1
            output(outputOffset + i) = output(outputOffset + i) Xor currentVector(i)
        Next

        Dim temp() As Byte
        ' Swapping makes the saved ciphertext the chaining value without allocating; the old array
        ' is overwritten on the next call.
        temp = currentVector
        currentVector = nextVector
        nextVector = temp

        Return result

    End Function
End Class

End Namespace
