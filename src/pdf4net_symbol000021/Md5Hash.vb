' Computes an MD5 digest in managed code over a slice of a byte array. ComputeHash drives the
' sequence: Initialize loads the starting chaining words, HashCore buffers input and feeds each
' complete 64-byte block to Transform, and HashFinal appends padding and the 64-bit bit count,
' encodes the four state words little-endian into 16 bytes and then zeroes the state. The state,
' the bit counter and the 64-byte buffer are instance fields shared across these calls, so one
' instance cannot hash two inputs at once, and HashCore after HashFinal needs Initialize first.
Namespace pdf4net_symbol000021


Friend Class Md5Hash
    Implements IDisposable

    ' constants for MD5Transform routine. 
    Private Const S11 As Byte = 7
    Private Const S12 As Byte = 12
    Private Const S13 As Byte = 17
    Private Const S14 As Byte = 22
    Private Const S21 As Byte = 5
    Private Const S22 As Byte = 9
    Private Const S23 As Byte = 14
    Private Const S24 As Byte = 20
    Private Const S31 As Byte = 4
    Private Const S32 As Byte = 11
    Private Const S33 As Byte = 16
    Private Const S34 As Byte = 23
    Private Const S41 As Byte = 6
    Private Const S42 As Byte = 10
    Private Const S43 As Byte = 15
    Private Const S44 As Byte = 21


    ''' <summary>
    ''' One byte of 128, which is a single 1 bit, followed by zeros, built once in the shared
    ''' constructor; HashFinal feeds only its first padLen bytes.
    ''' </summary>
    Private Shared padding() As Byte


    ' F, G, H and I are basic MD5 functions. 
    Private Shared Function F(ByVal x As UInt32, ByVal y As UInt32, ByVal z As UInt32) As UInt32

        Return ((x And y) Or ((Not x) And z))
    End Function

    Private Shared Function G(ByVal x As UInt32, ByVal y As UInt32, ByVal z As UInt32) As UInt32
        Return ((x And z) Or (y And (Not z)))
    End Function

    Private Shared Function H(ByVal x As UInt32, ByVal y As UInt32, ByVal z As UInt32) As UInt32
        Return (x Xor y Xor z)
    End Function

    Private Shared Function I(ByVal x As UInt32, ByVal y As UInt32, ByVal z As UInt32) As UInt32
        Return (y Xor (x Or (Not z)))
    End Function

    ''' <summary>
    ''' x + y modulo 2^32.
    ''' </summary>
    Private Shared Function Add(ByVal x As UInt32, ByVal y As UInt32) As UInt32
        ' Summing as ULong and masking keeps 32 bits without tripping VB's overflow check on
        ' UInteger addition; for example, &HFFFFFFFF plus 2 gives 1.
        Return CUInt((CULng(x) + CULng(y)) And &HFFFFFFFFUL)
    End Function

    Private Shared Function RotateLeft(ByVal value As UInt32, ByVal shift As Byte) As UInt32
        ' Holds only for shift 1 to 31; every caller passes one of the S constants, which range
        ' from 4 to 23.
        Return ((value << shift) Or (value >> (32 - shift)))
    End Function

    ''' <summary>
    ''' One step: add the round function of b, c and d, the message word x and the constant ac into
    ''' a, rotate by s, then add b; a is ByRef, so Transform's own local is updated in place.
    ''' </summary>
    Private Shared Sub FF(ByRef a As UInt32, ByVal b As UInt32, ByVal c As UInt32,
                          ByVal d As UInt32, ByVal x As UInt32, ByVal s As Byte, ByVal ac As UInt32)

        ' The additions wrap modulo 2^32 (Add), as MD5 needs.
        a = Add(a, Add(Add(F(b, c, d), x), ac))
        a = RotateLeft(a, s)
        a = Add(a, b)

    End Sub

    Private Shared Sub GG(ByRef a As UInt32, ByVal b As UInt32, ByVal c As UInt32,
                          ByVal d As UInt32, ByVal x As UInt32, ByVal s As Byte, ByVal ac As UInt32)

        a = Add(a, Add(Add(G(b, c, d), x), ac))
        a = RotateLeft(a, s)
        a = Add(a, b)

    End Sub

    Private Shared Sub HH(ByRef a As UInt32, ByVal b As UInt32, ByVal c As UInt32,
                          ByVal d As UInt32, ByVal x As UInt32, ByVal s As Byte, ByVal ac As UInt32)

        a = Add(a, Add(Add(H(b, c, d), x), ac))
        a = RotateLeft(a, s)
        a = Add(a, b)
    End Sub

    Private Shared Sub II(ByRef a As UInt32, ByVal b As UInt32, ByVal c As UInt32,
                          ByVal d As UInt32, ByVal x As UInt32, ByVal s As Byte, ByVal ac As UInt32)

        a = Add(a, Add(Add(I(b, c, d), x), ac))
        a = RotateLeft(a, s)
        a = Add(a, b)
    End Sub


    ''' <summary>
    ''' Chaining words carried from block to block; Transform adds into them and HashFinal encodes
    ''' and then zeroes them.
    ''' </summary>
    Private state(3) As UInt32
    ''' <summary>
    ''' Total input length in bits as a 64-bit value, low word first; it also tells how many bytes
    ''' are waiting in buffer.
    ''' </summary>
    Private bitCounts(1) As UInt32
    ''' <summary>
    ''' Tail of the input that has not yet made a full 64-byte block.
    ''' </summary>
    Private buffer(63) As Byte
    ''' <summary>
    ''' Last digest returned by ComputeHash; Nothing until the first call.
    ''' </summary>
    Private hashValue As Byte()


    Friend Sub New()
        Me.Initialize()
    End Sub


    ''' <summary>
    ''' buffer is not cleared, but a zero count makes HashCore fill it from index 0, so stale bytes
    ''' are overwritten before Transform reads it.
    ''' </summary>
    Public Overridable Sub Initialize()

        bitCounts(0) = 0
        bitCounts(1) = 0

        state(0) = 1732584193
        state(1) = 4023233417
        state(2) = 2562383102
        state(3) = 271733878
    End Sub


    ''' <summary>
    ''' Hashes input(startIndex) through input(endIndex - 1); endIndex is exclusive, so the byte
    ''' count is endIndex - startIndex.
    ''' </summary>
    Protected Overridable Sub HashCore(ByVal input As Byte(), ByVal startIndex As Integer, ByVal endIndex As Integer)

        ' Bytes already buffered: the bit count divided by 8, modulo 64.
        Dim index As Integer = CInt(bitCounts(0) >> 3 And &H3FUL)

        Dim total As Integer = CInt(bitCounts(0)) + (endIndex - startIndex << 3)

        Dim newCount As UInt32 = CUInt(total)
        bitCounts(0) = CUInt(total)

        ' If the low word ends smaller than the bits just added, it wrapped, so one is carried
        ' into the high word; the next step adds the part of the byte count that the shift by 3
        ' pushes past 32 bits.
        If newCount < CUInt(endIndex - startIndex << 3) Then
            bitCounts(1) += 1
        End If

        bitCounts(1) += CUInt(endIndex - startIndex) >> 29

        Dim partLen As Integer = 64 - index
        Dim j As Integer

        ' Example: with 10 bytes buffered and 100 new, partLen is 54. Those 54 complete the
        ' buffer, which is transformed, and j becomes 54. The loop does not run, since 54 + 63 is
        ' not below 100, and the last 46 bytes go to buffer at index 0.
        If endIndex - startIndex >= partLen Then

            CopyBytes(buffer, index, input, startIndex, partLen)
            Me.Transform(buffer, 0)

            j = partLen

            ' Full blocks are transformed straight from input without copying; the loop stops once
            ' fewer than 64 bytes remain.
            While j + 63 < (endIndex - startIndex)

                Me.Transform(input, startIndex + j)

                j += 64
            End While

            index = 0

        Else

            ' Too few bytes to complete a block, so all of them are appended after the bytes
            ' already buffered.
            j = 0
        End If

        CopyBytes(buffer, index, input, startIndex + j, (endIndex - startIndex) - j)

    End Sub


    Protected Overridable Function HashFinal() As Byte()

        Dim digest(15) As Byte
        Dim bits(7) As Byte
        Dim index As Integer
        Dim padLen As Integer

        ' The count is encoded before the padding is hashed, because HashCore adds the padding's
        ' own bits to bitCounts.
        Encode(bits, 0, bitCounts, 0, 8)

        index = CInt(bitCounts(0) >> 3 And &H3FUL)

        ' Padding brings the buffered length to 56 modulo 64, and the 8 count bytes then complete
        ' a block: 3 bytes buffered gives padLen 53 and one final block, while 60 buffered gives
        ' padLen 60 and two blocks.
        padLen = If(index < 56, (56 - index), (120 - index))

        Me.HashCore(padding, 0, padLen)

        Me.HashCore(bits, 0, 8)
        Encode(digest, 0, state, 0, 16)


        ' Once these are cleared, a HashCore without Initialize would start from zero words;
        ' ComputeHash always calls Initialize first.
        bitCounts(0) = 0
        bitCounts(1) = 0

        state(0) = 0
        state(1) = 0
        state(2) = 0
        state(3) = 0

        Return digest

    End Function

    ''' <summary>
    ''' Decodes the 64 bytes at offset into 16 little-endian words, runs four rounds of 16 steps in
    ''' which the roles of a, b, c and d rotate, then adds the results into state.
    ''' </summary>
    Private Sub Transform(ByVal block As Byte(), ByVal offset As Integer)

        Dim a As UInt32 = state(0)
        Dim b As UInt32 = state(1)
        Dim c As UInt32 = state(2)
        Dim d As UInt32 = state(3)
        Dim x(15) As UInt32

        Decode(x, 0, block, offset, 64)
        FF(a, b, c, d, x(0), S11, &HD76AA478UL)
        FF(d, a, b, c, x(1), S12, &HE8C7B756UL)
        FF(c, d, a, b, x(2), S13, &H242070DBUL)
        FF(b, c, d, a, x(3), S14, &HC1BDCEEEUL)
        FF(a, b, c, d, x(4), S11, &HF57C0FAFUL)
        FF(d, a, b, c, x(5), S12, &H4787C62AUL)
        FF(c, d, a, b, x(6), S13, &HA8304613UL)
        FF(b, c, d, a, x(7), S14, &HFD469501UL)
        FF(a, b, c, d, x(8), S11, &H698098D8UL)
        FF(d, a, b, c, x(9), S12, &H8B44F7AFUL)
        FF(c, d, a, b, x(10), S13, &HFFFF5BB1UL)
        FF(b, c, d, a, x(11), S14, &H895CD7BEUL)
        FF(a, b, c, d, x(12), S11, &H6B901122UL)
        FF(d, a, b, c, x(13), S12, &HFD987193UL)
        FF(c, d, a, b, x(14), S13, &HA679438EUL)
        FF(b, c, d, a, x(15), S14, &H49B40821UL)

        GG(a, b, c, d, x(1), S21, &HF61E2562UL)
        GG(d, a, b, c, x(6), S22, &HC040B340UL)
        GG(c, d, a, b, x(11), S23, &H265E5A51UL)
        GG(b, c, d, a, x(0), S24, &HE9B6C7AAUL)
        GG(a, b, c, d, x(5), S21, &HD62F105DUL)
        GG(d, a, b, c, x(10), S22, &H2441453UL)
        GG(c, d, a, b, x(15), S23, &HD8A1E681UL)
        GG(b, c, d, a, x(4), S24, &HE7D3FBC8UL)
        GG(a, b, c, d, x(9), S21, &H21E1CDE6UL)
        GG(d, a, b, c, x(14), S22, &HC33707D6UL)
        GG(c, d, a, b, x(3), S23, &HF4D50D87UL)
        GG(b, c, d, a, x(8), S24, &H455A14EDUL)
        GG(a, b, c, d, x(13), S21, &HA9E3E905UL)
        GG(d, a, b, c, x(2), S22, &HFCEFA3F8UL)
        GG(c, d, a, b, x(7), S23, &H676F02D9UL)
        GG(b, c, d, a, x(12), S24, &H8D2A4C8AUL)

        HH(a, b, c, d, x(5), S31, &HFFFA3942UL)
        HH(d, a, b, c, x(8), S32, &H8771F681UL)
        HH(c, d, a, b, x(11), S33, &H6D9D6122UL)
        HH(b, c, d, a, x(14), S34, &HFDE5380CUL)
        HH(a, b, c, d, x(1), S31, &HA4BEEA44UL)
        HH(d, a, b, c, x(4), S32, &H4BDECFA9UL)
        HH(c, d, a, b, x(7), S33, &HF6BB4B60UL)
        HH(b, c, d, a, x(10), S34, &HBEBFBC70UL)
        HH(a, b, c, d, x(13), S31, &H289B7EC6UL)
        HH(d, a, b, c, x(0), S32, &HEAA127FAUL)
        HH(c, d, a, b, x(3), S33, &HD4EF3085UL)
        HH(b, c, d, a, x(6), S34, &H4881D05UL)
        HH(a, b, c, d, x(9), S31, &HD9D4D039UL)
        HH(d, a, b, c, x(12), S32, &HE6DB99E5UL)
        HH(c, d, a, b, x(15), S33, &H1FA27CF8UL)
        HH(b, c, d, a, x(2), S34, &HC4AC5665UL)

        II(a, b, c, d, x(0), S41, &HF4292244UL)
        II(d, a, b, c, x(7), S42, &H432AFF97UL)
        II(c, d, a, b, x(14), S43, &HAB9423A7UL)
        II(b, c, d, a, x(5), S44, &HFC93A039UL)
        II(a, b, c, d, x(12), S41, &H655B59C3UL)
        II(d, a, b, c, x(3), S42, &H8F0CCC92UL)
        II(c, d, a, b, x(10), S43, &HFFEFF47DUL)
        II(b, c, d, a, x(1), S44, &H85845DD1UL)
        II(a, b, c, d, x(8), S41, &H6FA87E4FUL)
        II(d, a, b, c, x(15), S42, &HFE2CE6E0UL)
        II(c, d, a, b, x(6), S43, &HA3014314UL)
        II(b, c, d, a, x(13), S44, &H4E0811A1UL)
        II(a, b, c, d, x(4), S41, &HF7537E82UL)
        II(d, a, b, c, x(11), S42, &HBD3AF235UL)
        II(c, d, a, b, x(2), S43, &H2AD7D2BBUL)
        II(b, c, d, a, x(9), S44, &HEB86D391UL)

        state(0) = Add(state(0), a)
        state(1) = Add(state(1), b)
        state(2) = Add(state(2), c)
        state(3) = Add(state(3), d)

        Dim k As Integer = 0

        While k < x.Length

            x(k) = 0
            k += 1
        End While

    End Sub


    ''' <summary>
    ''' Writes each UInt32 as four bytes, least significant first; length counts output bytes taken
    ''' four per word, so 16 bytes writes four words.
    ''' </summary>
    Private Shared Sub Encode(ByVal dest As Byte(), ByVal destOffset As Integer, ByVal src() As UInt32, ByVal srcOffset As Integer, ByVal length As Integer)

        Dim i As Integer = destOffset + length
        Dim j As Integer = srcOffset
        Dim k As Integer = destOffset

        While k < i

            dest(k) = CByte(src(j) And &HFFUL)
            dest(k + 1) = CByte((src(j) >> 8) And &HFFUL)
            dest(k + 2) = CByte((src(j) >> 16) And &HFFUL)
            dest(k + 3) = CByte((src(j) >> 24) And &HFFUL)

            j += 1
            k += 4
        End While

    End Sub

    ''' <summary>
    ''' Inverse of Encode: each word is built from four bytes, the first being least significant;
    ''' length counts source bytes.
    ''' </summary>
    Private Shared Sub Decode(ByVal dest As UInt32(), ByVal destOffset As Integer, ByVal src As Byte(), ByVal srcOffset As Integer, ByVal length As Integer)

        Dim i As Integer = srcOffset + length
        Dim j As Integer = destOffset
        Dim k As Integer = srcOffset
        While k < i

            dest(j) = CUInt(src(k)) Or CUInt(src(k + 1)) << 8 Or CUInt(src(k + 2)) << 16 Or CUInt(src(k + 3)) << 24

            j += 1
            k += 4
        End While
    End Sub


    ''' <summary>
    ''' Forward copy of length bytes; a length of 0 copies nothing, which happens when the input
    ''' ends exactly on a block boundary.
    ''' </summary>
    Private Shared Sub CopyBytes(ByVal dest As Byte(), ByVal destOffset As Integer, ByVal src() As Byte, ByVal srcOffset As Integer, ByVal length As Integer)

        Dim i As Integer = srcOffset + length
        Dim j As Integer = srcOffset
        Dim k As Integer = destOffset

        While j < i

            dest(k) = src(j)

            j += 1
            k += 1
        End While
    End Sub


    Public Overridable ReadOnly Property CanReuseTransform() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overridable ReadOnly Property CanTransformMultipleBlocks() As Boolean
        Get
            Return False
        End Get
    End Property


    Public Overridable ReadOnly Property Hash() As Byte()
        Get
            Return hashValue
        End Get

    End Property
    Public Overridable ReadOnly Property HashSize() As Integer
        Get
            ' Size in bits, matching the 16-byte digest HashFinal returns.
            Return 128
        End Get

    End Property
    Public Overridable ReadOnly Property InputBlockSize() As Integer
        Get
            Return 1
        End Get

    End Property
    Public Overridable ReadOnly Property OutputBlockSize() As Integer

        Get
            Return 1
        End Get

    End Property

    Public Sub Clear()
        Dispose(False)
    End Sub


    ''' <summary>
    ''' A Nothing array fails on data.Length before any hashing starts.
    ''' </summary>
    Public Function ComputeHash(ByVal data() As Byte) As Byte()
        Return Me.ComputeHash(data, 0, data.Length)
    End Function

    ''' <summary>
    ''' count becomes an exclusive end index for HashCore; the digest is also kept for the Hash
    ''' property.
    ''' </summary>
    Public Function ComputeHash(ByVal data() As Byte, ByVal offset As Integer, ByVal count As Integer) As Byte()

        Me.Initialize()
        Me.HashCore(data, offset, offset + count)

        hashValue = Me.HashFinal()


        Return hashValue

    End Function


    ''' <summary>
    ''' Only Clear passes False and so resets through Initialize; Dispose() passes True and leaves
    ''' the fields as they are.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If Not disposing Then

            Me.Initialize()

        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Runs once before the class is first used, so padding exists before any HashFinal.
    ''' </summary>
    Shared Sub New()
        padding = New Byte(63) {}
        padding(0) = 128
    End Sub
End Class

End Namespace
