' Wraps a block cipher for one-shot use: the constructor sets direction, IV and key, and Process
' runs the input through an update step then a final step, joining both outputs.
Namespace pdf4net_symbol000031
Class BufferedCipher

    Private cipher As Global.pdf4net_symbol00008.pdf4net_symbol000041
    Private flag As Boolean
    Private count As Integer
    Private buffer(15) As Byte

    Public Sub New(ByVal forEncryption As Boolean, ByVal key() As Byte, ByVal iv() As Byte)
        cipher = New Global.pdf4net_symbol00008.pdf4net_symbol000041
        ' When encrypting, the IV is also run through the update step before any data, and its
        ' output is not kept.
        cipher.pdf4net_symbol00001(forEncryption, iv, key)
        If (forEncryption) Then
            Me.DoUpdate(iv, 0, iv.Length)
        End If
    End Sub


    ''' <summary>
    ''' The output size comes from the cipher's estimate for len bytes; if that is zero or less, the
    ''' result stays Nothing, which Process checks for.
    ''' </summary>
    Private Function DoUpdate(ByVal buf() As Byte, ByVal off As Integer, ByVal len As Integer) As Byte()
        Dim olen As Integer = cipher.pdf4net_symbol00002(len)
        Dim res As Byte() = Nothing
        If (olen > 0) Then
            ReDim res(olen - 1)
        Else
            olen = 0
        End If
        cipher.pdf4net_symbol00001(buf, off, len, res, 0)
        Return res
    End Function

    ''' <summary>
    ''' The final step may produce fewer bytes than estimated, so an estimate of 32 with 16 produced
    ''' returns a 16-byte copy.
    ''' </summary>
    Private Function DoFinal() As Byte()
        Dim outputSize As Integer = cipher.pdf4net_symbol00001(0)
        Dim length As Integer = 0
        Dim res As Byte() = New Byte(outputSize - 1) {}
        length = cipher.pdf4net_symbol00001(res, 0)
        If (length <> res.Length) Then
            Dim res1 As Byte() = New Byte(length - 1) {}
            Array.Copy(res, 0, res1, 0, length)
            Return res1
        End If

        Return res
    End Function

    Public Function Process(ByVal buf() As Byte) As Byte()
        Using ms As New IO.MemoryStream
            Dim temp As Byte() = DoUpdate(buf, 0, buf.Length)
            ' The update step yields no bytes for less than a block; the final step runs anyway.
            If (Not temp Is Nothing AndAlso temp.Length > 0) Then
                ms.Write(temp, 0, temp.Length)
            End If
            temp = DoFinal()
            ms.Write(temp, 0, temp.Length)
            Return ms.ToArray
        End Using
    End Function
End Class
End Namespace
