Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Security

    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSecurityManager
        Inherits PDFObject

#Region "Instance variables"
        ''' <summary>
        ''' When False, four &amp;HFF bytes join the document-key hash, the dictionary is written
        ''' with /V 4 /R 4, and /EncryptMetadata false is added.
        ''' </summary>
        Private fEncryptMetadata As Boolean

        Private algorithm As EncryptionAlgorithm
        ''' <summary>
        ''' Raw user password bytes. Nothing and an empty array both end up as the bare pad table in
        ''' doPassD. CompareOwnerPassword overwrites this with the 32 bytes it recovers.
        ''' </summary>
        Private fUserPassword() As Byte
        ''' <summary>
        ''' When Nothing or empty, the padded user password is used in its place as the input for
        ''' the O value.
        ''' </summary>
        Private fOwnerPassword() As Byte
        Private fKeySize As EncryptionKeySize

        ''' <summary>
        ''' Each allowed action adds its own bit to P. FullQualityPrint counts only while AllowPrint
        ''' is also true.
        ''' </summary>
        Private fAllowPrint As Boolean
        Private fFullQualityPrint As Boolean
        Private fAllowModifyDocument As Boolean
        Private fAllowInteractiveEdit As Boolean
        Private fAllowFormsFill As Boolean
        Private fAllowAssembleDocument As Boolean
        Private fAllowExtractContent As Boolean
        Private fAllowAccessibilityExtractContent As Boolean

#End Region

#Region "Properties"
        Public Property EncryptMetadata() As Boolean
            Get
                Return fEncryptMetadata
            End Get
            Set(ByVal value As Boolean)
                ' Turning this off also pins the key at 128 bits. While it stays off, the KeySize
                ' setter drops any change.
                fEncryptMetadata = value
                ' Plain metadata is written as revision 4, whose RC4 key is 128 bits
                If Not fEncryptMetadata Then
                    fKeySize = EncryptionKeySize.Use128BitKey
                End If
            End Set
        End Property

        Public Property EncryptionAlgorithm() As EncryptionAlgorithm
            Get
                Return algorithm
            End Get
            Set(ByVal value As EncryptionAlgorithm)
                algorithm = value
                ' AES always takes a 16-byte key, so the key size is forced to 128 bits. Switching
                ' back to RC4 leaves it at 128 until KeySize is set again.
                If algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES Then
                    fKeySize = EncryptionKeySize.Use128BitKey
                End If
            End Set
        End Property

        Public Property UserPassword() As Byte()
            Get
                Return fUserPassword
            End Get
            Set(ByVal value As Byte())
                fUserPassword = value
            End Set
        End Property

        Public Property OwnerPassword() As Byte()
            Get
                Return fOwnerPassword
            End Get
            Set(ByVal value As Byte())
                fOwnerPassword = value
            End Set
        End Property

        Public Property KeySize() As EncryptionKeySize
            Get
                Return fKeySize
            End Get
            Set(ByVal value As EncryptionKeySize)
                ' Changes are dropped silently under AES or with plain metadata. Setting a 40-bit
                ' key first and then choosing AES also ends at 128 bits, so choose the algorithm
                ' and metadata setting before the key size.
                If algorithm <> GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES AndAlso fEncryptMetadata Then
                    fKeySize = value
                End If
            End Set
        End Property

        Public Property AllowPrint() As Boolean
            Get
                Return fAllowPrint
            End Get
            Set(ByVal value As Boolean)
                fAllowPrint = value
            End Set
        End Property

        Public Property FullQualityPrint() As Boolean
            Get
                Return fFullQualityPrint
            End Get
            Set(ByVal value As Boolean)
                fFullQualityPrint = value
            End Set
        End Property

        Public Property AllowModifyDocument() As Boolean
            Get
                Return fAllowModifyDocument
            End Get
            Set(ByVal value As Boolean)
                fAllowModifyDocument = value
            End Set
        End Property

        Public Property AllowInteractiveEdit() As Boolean
            Get
                Return fAllowInteractiveEdit
            End Get
            Set(ByVal value As Boolean)
                fAllowInteractiveEdit = value
            End Set
        End Property

        Public Property AllowFormsFill() As Boolean
            Get
                Return fAllowFormsFill
            End Get
            Set(ByVal value As Boolean)
                fAllowFormsFill = value
            End Set
        End Property

        Public Property AllowAssembleDocument() As Boolean
            Get
                Return fAllowAssembleDocument
            End Get
            Set(ByVal value As Boolean)
                fAllowAssembleDocument = value
            End Set
        End Property

        Public Property AllowExtractContent() As Boolean
            Get
                Return fAllowExtractContent
            End Get
            Set(ByVal value As Boolean)
                fAllowExtractContent = value
            End Set
        End Property

        Public Property AllowAccessibilityExtractContent() As Boolean
            Get
                Return fAllowAccessibilityExtractContent
            End Get
            Set(ByVal value As Boolean)
                fAllowAccessibilityExtractContent = value
            End Set
        End Property

        ''' <summary>
        ''' This is only read here. When it equals 3, every step takes the 128-bit path (50
        ''' rehashes, 20 RC4 passes, a 16-byte U comparison), even for a 40-bit key.
        ''' </summary>
        Friend Property Revision() As Integer
        Friend Property RTEntriesEndOffset() As Long
        ''' <summary>
        ''' Permission value: a fixed base plus one addend per allowed action. With every flag on,
        ''' the sum is 4294963392 + 3900 = 4294967292. A nonzero RTEntriesEndOffset is returned as
        ''' is instead, and then no flag has any effect.
        ''' </summary>
        Friend ReadOnly Property P() As Long
            Get
                If Me.RTEntriesEndOffset = 0 Then
                    Dim res As Long = 4294963392L
                    If fAllowPrint Then
                        res = res + 4L ' print
                        If fFullQualityPrint Then
                            res = res + 2048L ' full quality print
                        End If
                    End If
                    If fAllowModifyDocument Then
                        res = res + 8L ' modify document
                    End If
                    If fAllowExtractContent Then
                        res = res + 16L ' extract content
                    End If
                    If fAllowInteractiveEdit Then
                        res = res + 32L ' interactive edit
                    End If
                    If fAllowFormsFill Then
                        res = res + 256L ' forms fill
                    End If
                    If fAllowAccessibilityExtractContent Then
                        res = res + 512L ' accessibility extract content
                    End If
                    If fAllowAssembleDocument Then
                        res = res + 1024L ' assemble document
                    End If
                    Return res
                Else
                    Return Me.RTEntriesEndOffset
                End If
            End Get
        End Property

        Friend Property RTID() As Byte()
        ''' <summary>
        ''' Returns the RTU array itself rather than a copy, so a caller that changes it changes the
        ''' stored U value.
        ''' </summary>
        Friend ReadOnly Property RTKey() As Byte()
            Get
                Return RTU
            End Get
        End Property

#End Region

#Region "Private fields"

        ''' <summary>
        ''' 32-byte pad table. It is appended to short passwords, hashed with RTID for the 128-bit U
        ''' value, and encrypted directly as the 40-bit U value.
        ''' </summary>
        Private ReadOnly padBytes() As Byte = New Byte() {&H28, &HBF, &H4E, &H5E, &H4E, &H75, &H8A, &H41, &H64, &H0, &H4E, &H56, &HFF, &HFA, &H1, &H8, &H2E, &H2E, &H0, &HB6, &HD0, &H68, &H3E, &H80, &H2F, &HC, &HA9, &HFE, &H64, &H53, &H69, &H7A}
        ''' <summary>
        ''' Appended to the per-object hash input only under AES.
        ''' </summary>
        Private ReadOnly salt() As Byte = New Byte() {&H73, &H41, &H6C, &H54}

        ''' <summary>
        ''' RC4 permutation state, rebuilt by rc4init and stirred by rc4Crypt. Every key operation
        ''' on an instance shares it, so such calls must not interleave.
        ''' </summary>
        Private key As Byte() = New Byte(255) {}
        ''' <summary>
        ''' The 32-byte O value, either computed from the owner password or copied from an existing
        ''' document's value.
        ''' </summary>
        Private RTO() As Byte = New Byte(31) {}
        ''' <summary>
        ''' tmpO holds the owner password and doPassD the user password, each padded to 32 bytes;
        ''' RTU holds the 32-byte U value.
        ''' </summary>
        Private tmpO() As Byte = New Byte(31) {}
        Private RTU() As Byte = New Byte(31) {}
        Private doPassD() As Byte = New Byte(31) {}

        ''' <summary>
        ''' Document key, set by CreateRTIDAndEFK: 16 bytes for a 128-bit key, 5 for 40-bit.
        ''' </summary>
        Private encryptionKey As Byte()
        ''' <summary>
        ''' Length of each per-object key. It stays zero until CreateRTO runs.
        ''' </summary>
        Private objectKeyLength As Integer
        Private hasher As pdf4net_symbol000021.Md5Hash

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Creates a new PDF-security manager.
        ''' </summary>
        Public Sub New()
            ' Defaults allow every action, with no passwords, RC4, a 128-bit key and encrypted
            ' metadata, which writes /V 2 /R 3.
            fAllowPrint = True
            fFullQualityPrint = True
            fAllowModifyDocument = True
            fAllowInteractiveEdit = True
            fAllowFormsFill = True
            fAllowAssembleDocument = True
            fAllowExtractContent = True
            fAllowAccessibilityExtractContent = True

            fUserPassword = Nothing
            fOwnerPassword = Nothing
            fKeySize = EncryptionKeySize.Use128BitKey
            algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.RC4
            fEncryptMetadata = True
        End Sub

        ''' <summary>
        ''' Derives all key material in a fixed order: pad the passwords, build or copy the O value,
        ''' hash it into the document key, then compute the U value from that key. Each step reads
        ''' what the step before wrote, so the order cannot change. RTID must be set first. A
        ''' non-Nothing ownerValue of at least 32 bytes is copied rather than computed, which is the
        ''' path used when checking an existing document.
        ''' </summary>
        Friend Sub CreateRTO(ByVal ownerValue As Byte())
            hasher = New pdf4net_symbol000021.Md5Hash()
            generateKey()
            CreateRTU(ownerValue)
            CreateRTIDAndEFK()
            computeEfka()
            ' A 40-bit key gives 10: 5 key bytes plus the 5 object bytes that createCurrentKey
            ' appends. Otherwise 16 is used, the most that createCurrentKey copies out of the
            ' hash.
            If EncryptionKeySize.Use128BitKey = fKeySize Then
                objectKeyLength = 16
            Else
                objectKeyLength = 10
            End If
        End Sub

        ''' <summary>
        ''' Pads both passwords to 32 bytes: the password first, cut off past 32 bytes, then the
        ''' start of the pad table. A 5-byte user password fills bytes 0-4, and pad bytes 0-26 fill
        ''' bytes 5-31.
        ''' </summary>
        Private Sub generateKey()
            If fUserPassword Is Nothing Then
                Array.Copy(padBytes, 0, doPassD, 0, 32)
            Else
                Array.Copy(fUserPassword, 0, doPassD, 0, Math.Min(fUserPassword.Length, 32))
                If fUserPassword.Length < 32 Then
                    Array.Copy(padBytes, 0, doPassD, fUserPassword.Length, 32 - fUserPassword.Length)
                End If
            End If

            ' Without an owner password, the padded user password becomes the owner input, so O is
            ' derived from the user password.
            If fOwnerPassword Is Nothing OrElse fOwnerPassword.Length = 0 Then
                Array.Copy(doPassD, 0, tmpO, 0, 32)
            Else
                Array.Copy(fOwnerPassword, 0, tmpO, 0, Math.Min(fOwnerPassword.Length, 32))
                If fOwnerPassword.Length < 32 Then
                    Array.Copy(padBytes, 0, tmpO, fOwnerPassword.Length, 32 - fOwnerPassword.Length)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Hashes the padded user password, the O value, the four low bytes of P (low byte first)
        ''' and RTID, then keeps the first 16 or 5 bytes as the document key.
        ''' </summary>
        Private Sub CreateRTIDAndEFK()

            Me.encryptionKey = New Byte((If((fKeySize = EncryptionKeySize.Use128BitKey), 16, 5)) - 1) {}

            ' Calculate hash
            Dim ms As New MemoryStream()
            ms.Write(Me.doPassD, 0, Me.doPassD.Length)
            ms.Write(Me.RTO, 0, Me.RTO.Length)

            Dim perms As Long = Me.P
            Dim pBytes As Byte() = New Byte(3) {}
            ' With every permission allowed, P is 4294967292, which gives the bytes FC FF FF FF.
            pBytes(0) = CByte(perms And &HFFL)
            pBytes(1) = CByte((perms >> 8) And &HFFL)
            pBytes(2) = CByte((perms >> 16) And &HFFL)
            pBytes(3) = CByte((perms >> 24) And &HFFL)

            ms.Write(pBytes, 0, 4)
            ms.Write(RTID, 0, RTID.Length)
            ' Plain metadata changes the hash input, so the key differs from the one derived with
            ' metadata encrypted.
            If Not Me.fEncryptMetadata Then
                ms.WriteByte(&HFF)
                ms.WriteByte(&HFF)
                ms.WriteByte(&HFF)
                ms.WriteByte(&HFF)
            End If
            ' The hash must yield at least 16 bytes, because up to 16 are copied out here.
            Dim hash As Byte() = Me.hasher.ComputeHash(ms.ToArray())
            Array.Copy(hash, 0, Me.encryptionKey, 0, Me.encryptionKey.Length)

            If fKeySize = EncryptionKeySize.Use128BitKey OrElse Revision = 3 Then
                ' For 128-bit keys (or revision 3) hash the key 50 more times
                Me.hasher.Initialize()

                For i As Integer = 0 To 49
                    ' Each round hashes the whole current key and keeps the first 16 or 5 bytes of
                    ' the result.
                    Array.Copy(Me.hasher.ComputeHash(Me.encryptionKey), 0, Me.encryptionKey, 0, Me.encryptionKey.Length)
                    Me.hasher.Initialize()
                Next i

            End If
        End Sub

        ''' <summary>
        ''' Fills RTO, despite its name. With ownerValue Nothing, the hash of the padded owner
        ''' password (rehashed 50 times on the 128-bit path) is cut to 16 or 5 bytes and used as the
        ''' RC4 key that encrypts the padded user password. CompareOwnerPassword undoes exactly
        ''' these passes.
        ''' </summary>
        Private Sub CreateRTU(ByVal ownerValue As Byte())
            If ownerValue Is Nothing Then
                ' calculate the O value from the owner password
                Dim m_RTOValue As Byte() = Me.hasher.ComputeHash(Me.tmpO)

                If Me.fKeySize = EncryptionKeySize.Use128BitKey OrElse Revision = 3 Then
                    Dim i As Integer = 0
                    Do While i < 50
                        m_RTOValue = Me.hasher.ComputeHash(m_RTOValue)
                        i += 1
                    Loop
                End If

                Dim m_reducedkey As Byte() = New Byte((If(Me.fKeySize = EncryptionKeySize.Use128BitKey, 16, 5)) - 1) {}

                Array.Copy(m_RTOValue, 0, m_reducedkey, 0, m_reducedkey.Length)
                Me.rc4init(m_reducedkey, 0, m_reducedkey.Length)
                Me.rc4Crypt(Me.doPassD, 0, Me.RTO.Length, Me.RTO)

                ' The 40-bit path stops after this single RC4 pass.
                If Me.fKeySize <> EncryptionKeySize.Use128BitKey AndAlso Revision <> 3 Then
                    Return
                End If

                ' Passes 1 to 19 XOR every hash byte with the pass number. The pass above, with
                ' plain hash bytes, counts as pass 0.
                For i As Integer = 1 To 19
                    Dim j As Integer = 0
                    Do While j < m_reducedkey.Length
                        m_reducedkey(j) = CByte(m_RTOValue(j) Xor i)
                        j += 1
                    Loop
                    Me.rc4init(m_reducedkey, 0, m_reducedkey.Length)
                    Me.rc4Crypt(Me.RTO, 0, Me.RTO.Length, Me.RTO)
                Next i
                Return
            End If

            ' copy actual O value
            Array.Copy(ownerValue, 0, Me.RTO, 0, Me.RTO.Length)
        End Sub

        ''' <summary>
        ''' Computes the U value from the document key, so CreateRTIDAndEFK must already have run.
        ''' </summary>
        Private Sub computeEfka()
            If Me.fKeySize = EncryptionKeySize.Use128BitKey OrElse Revision = 3 Then
                ' Hash of (padBytes + RTID)
                Dim helper As New MemoryStream()
                helper.Write(Me.padBytes, 0, Me.padBytes.Length)
                helper.Write(Me.RTID, 0, Me.RTID.Length)

                Dim rtukey As Byte() = Me.hasher.ComputeHash(helper.ToArray())
                ' Only the first 16 hash bytes are kept. The 32-byte RC4 pass below also runs over
                ' whatever bytes 16-31 still hold; those bytes are replaced with random values
                ' afterwards.
                Array.Copy(rtukey, 0, Me.RTU, 0, 16)

                ' Encrypt the U value using the encryption key
                Me.rc4init(Me.encryptionKey, 0, Me.encryptionKey.Length)
                Me.rc4Crypt(Me.RTU, 0, Me.RTU.Length, Me.RTU)

                For i As Integer = 1 To 19
                    Dim j As Integer = 0
                    ' The XOR result lands in rtukey, which is reused as scratch space, so
                    ' encryptionKey stays unchanged for the per-object keys. Pass i uses every key
                    ' byte XOR i, for i from 1 to 19.
                    Do While j < Me.encryptionKey.Length
                        ' Modify the encryption key by XORing each byte with
                        ' the loop counter
                        rtukey(j) = CByte(Me.encryptionKey(j) Xor i)
                        j += 1
                    Loop
                    ' Encrypt the first 16 bytes of the U value again
                    Me.rc4init(rtukey, 0, Me.encryptionKey.Length)
                    Me.rc4Crypt(Me.RTU, 0, 16, Me.RTU)
                Next

                ' Bytes 16-31 of the U value contain arbitrary values and do not affect
                ' the ability to open the document in PDF readers
                Dim rnd As New Random()

                For i As Integer = 16 To 31
                    ' These bytes change on every call, which is why CompareUserPassword checks
                    ' only the first 16 on this path.
                    Me.RTU(i) = CByte(rnd.Next(256))
                Next
            Else
                ' Revision 2: the U value is the padding encrypted with the encryption key
                Me.rc4init(Me.encryptionKey, 0, Me.encryptionKey.Length)
                ' All 32 pad bytes are encrypted straight into RTU.
                Me.rc4Crypt(Me.padBytes, 0, Me.padBytes.Length, Me.RTU)
            End If
        End Sub

        ''' <summary>
        ''' Per-object key: the hash of the document key followed by the low three bytes of objId
        ''' and the low two bytes of objRevision, low byte first, plus the salt under AES. The first
        ''' objectKeyLength bytes are kept. Object 12, revision 0 appends 0C 00 00 00 00.
        ''' </summary>
        Private Function createCurrentKey(ByVal objId As Integer, ByVal objRevision As Integer) As Byte()
            Dim b(4) As Byte
            b(0) = CByte(objId And &HFF)
            b(1) = CByte((objId >> 8) And &HFF)
            b(2) = CByte((objId >> 16) And &HFF)
            b(3) = CByte(objRevision And &HFF)
            b(4) = CByte((objRevision >> 8) And &HFF)

            Dim AesCompKey As New MemoryStream()
            AesCompKey.Write(encryptionKey, 0, encryptionKey.Length)
            AesCompKey.Write(b, 0, b.Length)

            If (algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES) Then
                AesCompKey.Write(salt, 0, salt.Length)
            End If

            Dim hash As Byte() = hasher.ComputeHash(AesCompKey.ToArray())
            Dim result As Byte() = New Byte((objectKeyLength) - 1) {}
            Array.Copy(hash, 0, result, 0, objectKeyLength)

            Return result
        End Function

        ''' <summary>
        ''' RC4 key schedule. It resets the 256-byte state, then swaps entries driven by the key
        ''' bytes from k(offset), cycling through len bytes. len must be at least 1.
        ''' </summary>
        Private Sub rc4init(ByVal k As Byte(), ByVal offset As Integer, ByVal len As Integer)
            Dim index1 As Integer = 0
            Dim index2 As Integer = 0

            For i As Integer = 0 To 255
                key(i) = CByte(i)
            Next

            For i As Integer = 0 To 255
                index2 = (CInt(k(index1 + offset)) + CInt(key(i)) + index2) And &HFF
                Dim tmp As Byte = key(i)
                key(i) = key(index2)
                key(index2) = tmp
                index1 = (index1 + 1) Mod len
            Next
        End Sub

        ''' <summary>
        ''' RC4 keystream XOR over k(offset) through k(offset+len-1), written to output from index
        ''' 0. The counters restart at zero on every call, and every call in this class follows an
        ''' rc4init. Input and output may be the same array at offset 0, because each byte is read
        ''' before it is written.
        ''' </summary>
        Private Sub rc4Crypt(ByVal k As Byte(), ByVal offset As Integer, ByVal len As Integer, ByVal output As Byte())
            len += offset
            Dim x As Integer = 0
            Dim y As Integer = 0

            For i As Integer = offset To len - 1
                x = (x + 1) And &HFF
                y = (CInt(key(x)) + y) And &HFF
                Dim tmp As Byte = key(x)
                key(x) = key(y)
                key(y) = tmp
                output(i - offset) = CByte(k(i) Xor key((CInt(key(x)) + CInt(key(y))) And &HFF))
            Next
        End Sub

        ''' <summary>
        ''' Checks a U value against the one computed from the user password.
        ''' </summary>
        ''' <param name="inpUserPassword">The U value to check</param>
        ''' <param name="ownerValue">The O value of the document</param>
        ''' <returns>True if the values match, False otherwise.</returns>
        Friend Function CompareUserPassword(ByVal inpUserPassword As Byte(), ByVal ownerValue As Byte()) As Boolean
            ' Rebuilds every key from the current user password and the document's O value, then
            ' compares the given U value with the new RTU. It checks 16 bytes on the 128-bit path
            ' and 32 otherwise, so the given array needs at least that many. The keys stay set
            ' whether or not the values match.
            CreateRTO(ownerValue)
            Dim res As Boolean = True
            Dim len As Integer = If(Me.fKeySize = EncryptionKeySize.Use128BitKey OrElse Revision = 3, 16, 32)
            For i As Integer = 0 To len - 1
                If inpUserPassword(i) <> RTU(i) Then
                    res = False
                    Exit For
                End If
            Next
            Return res
        End Function

        ''' <summary>
        ''' Recovers the padded user password from the O value by way of the owner password and
        ''' stores it in fUserPassword. It then calls CompareUserPassword, so inpOwnerPassword is
        ''' compared as a U value. ownerValue must hold 32 bytes.
        ''' </summary>
        Friend Function CompareOwnerPassword(ByVal inpOwnerPassword As Byte(), ByVal ownerValue As Byte()) As Boolean
            Me.hasher = New pdf4net_symbol000021.Md5Hash()

            generateKey()
            ' Same derivation as in CreateRTU: the hash of the padded owner password, rehashed 50
            ' times on the 128-bit path.
            Dim doPassDHash As Byte() = Me.hasher.ComputeHash(Me.tmpO)
            Dim i As Integer
            If fKeySize = EncryptionKeySize.Use128BitKey OrElse Revision = 3 Then
                For i = 0 To 49
                    doPassDHash = hasher.ComputeHash(doPassDHash)
                Next
            End If

            Dim reducedPassW As Byte() = New Byte((If((fKeySize = EncryptionKeySize.Use128BitKey), 16, 5)) - 1) {}
            Array.Copy(doPassDHash, 0, reducedPassW, 0, reducedPassW.Length)

            Dim ownerPass As Byte() = New Byte(31) {}
            ' RC4 XOR is its own inverse, so one pass decrypts a 40-bit O value.
            If fKeySize = EncryptionKeySize.Use40BitKey AndAlso Revision <> 3 Then
                rc4init(reducedPassW, 0, reducedPassW.Length)
                rc4Crypt(ownerValue, 0, ownerValue.Length, ownerPass)
            Else
                Array.Copy(ownerValue, 0, ownerPass, 0, ownerPass.Length)
                ' Passes run from 19 down to 0, reversing the encryption order. At i = 0 the XOR
                ' leaves the plain hash bytes, which matches the first pass in CreateRTU.
                i = 19
                Do While i >= 0
                    Dim j As Integer = 0
                    Do While j < reducedPassW.Length
                        reducedPassW(j) = CByte(doPassDHash(j) Xor i)
                        j += 1
                    Loop

                    rc4init(reducedPassW, 0, reducedPassW.Length)
                    rc4Crypt(ownerPass, 0, ownerPass.Length, ownerPass)
                    i -= 1
                Loop
            End If

            ' This replaces any user password set earlier with the 32 recovered bytes.
            Me.fUserPassword = ownerPass

            Return Me.CompareUserPassword(inpOwnerPassword, ownerValue)
        End Function

        ''' <summary>
        ''' Encrypts one object's bytes with its per-object key. RC4 returns an array of the same
        ''' length, and AES hands the data to the cipher with a fresh IV. Any other algorithm value
        ''' returns Nothing.
        ''' </summary>
        Friend Function encryptData(ByVal data As Byte(), ByVal objId As Integer, ByVal objRevision As Integer) As Byte()
            Dim res As Byte() = Nothing
            If Me.algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.RC4 Then
                ' RC4 encryption
                Dim objKey As Byte() = createCurrentKey(objId, objRevision)
                rc4init(objKey, 0, objKey.Length)
                res = New Byte(data.Length - 1) {}
                rc4Crypt(data, 0, data.Length, res)
            ElseIf Me.algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES Then
                ' AES encryption
                Dim ticks As Long = GC.GetTotalMemory(False)
                Dim dt As DateTime = DateTime.Now
                Dim ticksMiliSec As Long = dt.Ticks + Environment.TickCount
                ' Each IV byte takes one of two counters (memory use, or clock ticks plus the tick
                ' count) shifted right by 7 down to 0. The 16 bytes are then hashed, and the hash
                ' output becomes the IV.
                Dim iv As Byte() = New Byte(15) {}
                iv(0) = CByte((ticks >> 7) And &HFFL)
                iv(1) = CByte((ticks >> 6) And &HFFL)
                iv(2) = CByte((ticks >> 5) And &HFFL)
                iv(3) = CByte((ticks >> 4) And &HFFL)
                iv(4) = CByte((ticks >> 3) And &HFFL)
                iv(5) = CByte((ticks >> 2) And &HFFL)
                iv(6) = CByte((ticks >> 1) And &HFFL)
                iv(7) = CByte((ticks) And &HFFL)

                iv(8) = CByte((ticksMiliSec >> 7) And &HFFL)
                iv(9) = CByte((ticksMiliSec >> 6) And &HFFL)
                iv(10) = CByte((ticksMiliSec >> 5) And &HFFL)
                iv(11) = CByte((ticksMiliSec >> 4) And &HFFL)
                iv(12) = CByte((ticksMiliSec >> 3) And &HFFL)
                iv(13) = CByte((ticksMiliSec >> 2) And &HFFL)
                iv(14) = CByte((ticksMiliSec >> 1) And &HFFL)
                iv(15) = CByte((ticksMiliSec) And &HFFL)

                iv = hasher.ComputeHash(iv)

                Dim objKey As Byte() = createCurrentKey(objId, objRevision)
                Dim cipher As New pdf4net_symbol000031.BufferedCipher(True, objKey, iv)
                res = cipher.Process(data)
            End If
            Return res
        End Function

        ''' <summary>
        ''' Reverses encryptData. Under AES the first 16 bytes are the IV and the rest is content,
        ''' so 48 bytes of input give 32 bytes of content. Input of 16 bytes or fewer, or any cipher
        ''' exception, returns Nothing, and callers must handle that.
        ''' </summary>
        Friend Function decryptData(ByVal data As Byte(), ByVal objId As Integer, ByVal objRevision As Integer) As Byte()
            Dim res As Byte() = Nothing

            If algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.RC4 Then
                ' rc4 decryption
                Dim objKey As Byte() = createCurrentKey(objId, objRevision)
                Me.rc4init(objKey, 0, objKey.Length)
                res = New Byte((data.Length) - 1) {}
                rc4Crypt(data, 0, data.Length, res)
            ElseIf algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES Then
                ' Aes decryption
                If data.Length <= 16 Then
                    Return res
                End If
                Dim iv As Byte() = New Byte(15) {}
                Array.Copy(data, 0, iv, 0, iv.Length)
                Dim content As Byte() = New Byte((data.Length - iv.Length) - 1) {}
                Array.Copy(data, iv.Length, content, 0, content.Length)
                Dim objKey As Byte() = createCurrentKey(objId, objRevision)

                Dim cipher As New pdf4net_symbol000031.BufferedCipher(False, objKey, iv)

                Try
                    res = cipher.Process(content)
                Catch
                End Try
            End If

            Return res
        End Function

        ''' <summary>
        ''' Writes the encryption dictionary after the base-class output. AES or plain metadata give
        ''' /Length 128 /V 4 /R 4 (CFM AESV2 or V2), a 128-bit RC4 key gives /V 2 /R 3, and a 40-bit
        ''' key gives /Length 40 /V 1 /R 2.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As Stream, ByRef len As Integer)
            MyBase.pdf4net_symbol00003(outStream, len)

            Dim length As Integer
            Dim handlerRevision As Integer
            Dim algorithmVersion As Integer
            Dim strCfm As String

            If algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES Then
                length = 128
                algorithmVersion = 4
                handlerRevision = 4
                strCfm = "AESV2"
            Else
                strCfm = "V2"
                If Not fEncryptMetadata Then
                    length = 128
                    algorithmVersion = 4
                    handlerRevision = 4
                Else
                    If (fKeySize = EncryptionKeySize.Use128BitKey) Then
                        length = 128
                        algorithmVersion = 2
                        handlerRevision = 3
                    Else
                        length = 40
                        algorithmVersion = 1
                        handlerRevision = 2
                    End If
                End If
            End If

            ' /P is written as a signed 32-bit value
            Dim perms As Long = Me.P
            Dim contentBuffer As New System.Text.StringBuilder()
            ' The signed form of 4294967292 is 2147483644 - 2147483648 = -4.
            contentBuffer.AppendFormat(ObjToFormattedString, DirectCast(Me, PDFBaseObject).ObjectNumber, length,
                                       encodeByteArrayAsHex(Me.RTO),
                                       encodeByteArrayAsHex(Me.RTU),
                                       CInt((perms And &H7FFFFFFFL) - (perms And &H80000000L)), algorithmVersion, handlerRevision)
            ' Only /V 4 /R 4 dictionaries carry the crypt filter block and the EncryptMetadata
            ' entry.
            If algorithmVersion = 4 AndAlso handlerRevision = 4 Then
                contentBuffer.AppendFormat(cfBlock, strCfm, length)
                If Not Me.fEncryptMetadata Then
                    contentBuffer.Append(EncryptMetadataFalse)
                End If
            End If
            contentBuffer.Append(EndObj)

            writeStringToStream(outStream, contentBuffer.ToString())
        End Sub

        ''' <summary>
        ''' Arguments in order: object number, key length in bits, O and U as hex, signed P, V, R.
        ''' </summary>
        Private Const ObjToFormattedString As String =
                              "{0} 0 obj" & vbLf & "<<" & vbLf & "/Filter /Standard" & vbLf & "/Length {1}" & vbLf & _
                      "/O <{2}>" & vbLf & "/U <{3}>" & vbLf & "/P {4}" & vbLf & "/V {5}" & vbLf & "/R {6}" & vbLf
        Private Const EndObj As String = ">>" & vbLf & "endobj" & vbLf
        ''' <summary>
        ''' Arguments: the CFM name and the key length in bits.
        ''' </summary>
        Private Const cfBlock As String = "/StmF /StdCF" & vbLf & "/StrF /StdCF" & vbLf & _
                      "/CF <</StdCF <</CFM /{0} /AuthEvent /DocOpen /Length {1}>> >>" & vbLf

        Private Const EncryptMetadataFalse As String = "/EncryptMetadata false" & vbLf

        ''' <summary>
        ''' Builds the same dictionary as pdf4net_symbol00003, so a change to one must be made in
        ''' both. It writes once per save session: a second call with the same session ID returns at
        ''' once.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim length As Integer
            Dim handlerRevision As Integer
            Dim algorithmVersion As Integer
            Dim strCfm As String

            If algorithm = GARSALIX.Components.PDF4NET.Security.EncryptionAlgorithm.AES Then
                length = 128
                algorithmVersion = 4
                handlerRevision = 4
                strCfm = "AESV2"
            Else
                strCfm = "V2"
                If Not fEncryptMetadata Then
                    length = 128
                    algorithmVersion = 4
                    handlerRevision = 4
                Else
                    If (fKeySize = EncryptionKeySize.Use128BitKey) Then
                        length = 128
                        algorithmVersion = 2
                        handlerRevision = 3
                    Else
                        length = 40
                        algorithmVersion = 1
                        handlerRevision = 2
                    End If
                End If
            End If

            ' /P is written as a signed 32-bit value
            Dim perms As Long = Me.P
            Dim contentBuffer As New System.Text.StringBuilder()
            contentBuffer.AppendFormat(ObjToFormattedString, DirectCast(Me, PDFBaseObject).ObjectNumber, length,
                                       encodeByteArrayAsHex(Me.RTO),
                                       encodeByteArrayAsHex(Me.RTU),
                                       CInt((perms And &H7FFFFFFFL) - (perms And &H80000000L)), algorithmVersion, handlerRevision)

            If (algorithmVersion = 4 AndAlso handlerRevision = 4) Then
                contentBuffer.AppendFormat(cfBlock, strCfm, length)
                If Not Me.fEncryptMetadata Then
                    contentBuffer.Append(EncryptMetadataFalse)
                End If
            End If
            contentBuffer.Append(EndObj)

            ' The change in stream position is the byte length of the written object, and that
            ' length is what the cross-reference list receives.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, contentBuffer)
            Dim [end] As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, [end] - start)
        End Sub

#End Region

    End Class

End Namespace
