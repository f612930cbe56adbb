Public Class CryptoHelper

    Private Const KeyTableSize As Integer = 1024     ' size of the key table in bytes
    Private Const KeyLength As Integer = 16          ' Use key length of 16 bytes (128 bits)
    Private Const Aes256KeyLength As Integer = 32    ' AES256 key length of 32 bytes (256 bits)
    Private Const ByteRange As Integer = 256         ' (2^8) for 8-bit shift division
    Private Const Sha256DigestSize As Integer = 32   ' SHA256 digest size in bytes
    Private Const MaxDigestSize As Integer = 128
    Private Const IvLength As Integer = 16

    Private benchStart As Date
    Private benchEnd As Date
    Private hashStart As Date
    Private hashEnd As Date

    ' Encrypts bytes with AES256 using a key derived from the password.
    ' The initialization vector and the key derivation salt are appended to the cipher text.
    Public Function EncryptPayload(ByVal plainBytes As Byte(), ByVal password As Byte(), Optional ByVal derivedKeyLength As Integer = Aes256KeyLength, Optional ByVal iterations As Integer = 7437) As Byte()
        Dim salt As Byte() = GenerateRandomKey(Aes256KeyLength, Aes256KeyLength)
        Dim iv As Byte() = GenerateRandomKey(KeyLength, KeyLength)
        Dim derivedKey As Byte() = CryptoSysAPI.Pbe.Kdf2(derivedKeyLength, password, salt, iterations)
        Dim paddedText As Byte() = CryptoSysAPI.Aes256.Pad(plainBytes)
        Dim cipherText As Byte() = CryptoSysAPI.Aes256.Encrypt(paddedText, derivedKey, CryptoSysAPI.Mode.CBC, iv)
        ReDim Preserve cipherText(cipherText.Length + iv.Length - 1)
        iv.CopyTo(cipherText, UBound(cipherText) - iv.Length + 1)
        ReDim Preserve cipherText(cipherText.Length + salt.Length - 1)
        salt.CopyTo(cipherText, UBound(cipherText) - salt.Length + 1)
        Return cipherText
    End Function

    ' Decrypts a Base64 payload created by EncryptPayload.
    '@param	base64Text Base64 cipher text with initialization vector and salt at the end
    '@param password  Password bytes used to derive the key
    '@return	Decrypted bytes
    Public Function DecryptPayload(ByVal base64Text As String, ByVal password As Byte(), Optional ByVal derivedKeyLength As Integer = Aes256KeyLength, Optional ByVal iterations As Integer = 7437) As Byte()

        Dim cipherText() As Byte
        cipherText = CryptoSysAPI.Cnv.FromBase64(base64Text)

        Dim salt(Aes256KeyLength - 1) As Byte
        Array.Copy(cipherText, UBound(cipherText) - salt.Length + 1, salt, 0, salt.Length)    ' get the salt contained in cipher text
        ReDim Preserve cipherText(0 To UBound(cipherText) - salt.Length)

        ' Get the initialization vector
        Dim iv(KeyLength - 1) As Byte
        Array.Copy(cipherText, UBound(cipherText) - iv.Length + 1, iv, 0, iv.Length)    ' get the IV contained in cipher text
        ReDim Preserve cipherText(0 To UBound(cipherText) - iv.Length)

        ' Derive key
        Dim DerivedKey As Byte()
        DerivedKey = CryptoSysAPI.Pbe.Kdf2(derivedKeyLength, password, salt, iterations)

        ' Decrypt and strip padding
        Return CryptoSysAPI.Aes256.Unpad( _
            CryptoSysAPI.Aes256.Decrypt(cipherText, DerivedKey, CryptoSysAPI.Mode.CBC, iv))

    End Function


    ' Creates a random key of the given length from a fresh nonce.
    '@param	size Length of the key to be created
    '@param nonceLength  Length of the nonce used as seed
    '@return	Array of random bytes
    Public Function GenerateRandomKey(ByVal size As Integer, ByVal nonceLength As Integer) As Byte()
        Dim PSeed As Byte() = CryptoSysAPI.Rng.NonceBytes(nonceLength)
        Dim Pwd As Byte() = CryptoSysAPI.Rng.KeyBytes(size, PSeed)
        Return Pwd
    End Function

    Public Function RandomAsciiString(ByVal length As Integer) As String
        Dim ab As Byte() = Me.GenerateRandomKey(length, 16)
        ' Keeps the low seven bits, so that no byte falls outside ASCII and turns into "?".
        For i As Integer = 0 To UBound(ab)
            ab(i) = ab(i) And 127
        Next
        Return System.Text.Encoding.ASCII.GetString(ab)
    End Function

    ' Hashes the data with SHA256 and hashes the result again until
    ' the given number of iterations is reached.
    '@param	data	Data for processing
    '@param	iterations	Number of hash iterations
    '@return	The final digest
    Public Function HashIterated(ByVal data As Byte(), ByVal iterations As Integer) As Byte()
        Dim pbDataToHash As Byte()
        pbDataToHash = CryptoSysAPI.Hash.BytesFromBytes(data, CryptoSysAPI.HashAlgorithm.Sha256)
        For i As Integer = 2 To iterations
            pbDataToHash = CryptoSysAPI.Hash.BytesFromBytes(pbDataToHash, CryptoSysAPI.HashAlgorithm.Sha256)
        Next
        Return pbDataToHash
    End Function

    Public Function HashToBase64(ByVal data As Byte(), Optional ByVal iterations As Integer = 10437) As String
        Return CryptoSysAPI.Cnv.ToBase64(Me.HashIterated(data, iterations))
    End Function

    Public Function HashToHex(ByRef data As Byte(), Optional ByVal iterations As Integer = 10013) As String
        Return CryptoSysAPI.Hash.HexFromBytes(Me.HashIterated(data, iterations), CryptoSysAPI.HashAlgorithm.Sha256).ToLower
    End Function

    ' Encrypts bytes with AES128 to return an encrypted and Base64-encoded string.
    '@param	plainBytes	Bytes to encrypt
    '@param	counter	Optional 64-bit stamp appended to the plain text
    '			and checked again at decryption
    '@return	Base64 encoded string including key offset and initialization vector
    Public Function EncryptWithCounter(ByVal plainBytes As Byte(), Optional ByVal counter As ULong = 0) As String
        ' Get initialization vector
        Dim iv As Byte() = GenerateRandomKey(KeyLength, KeyLength)
        ' Use random keyoffset to feed into permutation tables
        Dim iKeyOffset As Integer = CryptoSysAPI.Rng.Number(1, 65535)
        Dim permKey() As Byte = CreatePermutationKey(iKeyOffset, KeyLength)
        ' Add string terminator and int64 stamp (in little-endian order)
        Dim stamp() As Byte = BitConverter.GetBytes(counter)
        Dim pbIn(plainBytes.Length + stamp.Length) As Byte
        plainBytes.CopyTo(pbIn, 0)
        pbIn(plainBytes.Length) = CryptoState.c0030
        stamp.CopyTo(pbIn, plainBytes.Length + 1)
        Dim pbPaddedPlaintext() As Byte = CryptoSysAPI.Aes128.Pad(pbIn)
        Dim pbCipherText() As Byte = CryptoSysAPI.Aes128.Encrypt(pbPaddedPlaintext, permKey, CryptoSysAPI.Mode.CBC, iv)
        ReDim Preserve pbCipherText(0 To UBound(pbCipherText) + IvLength + 2)
        pbCipherText(UBound(pbCipherText) - IvLength - 1) = Convert.ToByte(iKeyOffset \ ByteRange)
        pbCipherText(UBound(pbCipherText) - IvLength) = Convert.ToByte(iKeyOffset Mod ByteRange)
        iv.CopyTo(pbCipherText, UBound(pbCipherText) - IvLength + 1)

        Return CryptoSysAPI.Cnv.ToBase64(pbCipherText)
    End Function

    Public Function EncryptTextWithCounter(ByVal plainText As String, Optional ByVal counter As ULong = 0) As String
        ' Convert into byte array
        Dim plainBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)
        Return EncryptWithCounter(plainBytes, counter)
    End Function

    ' Decrypts a Base64-encoded cipher-text that includes the key offset and the
    ' initialization vector at the end. On error Nothing is returned.
    ' The decrypted message must end with the same 64-bit stamp that was used at encryption.
    '@param	base64Text A Base64-encoded string
    '@param	counter	Optional stamp to check for successful decryption
    '@return	The plain bytes
    Public Function DecryptBytesWithCounter(ByVal base64Text As String, Optional ByVal counter As ULong = 0) As Byte()
        If base64Text = "" Then Return Nothing
        ' Convert the Base64 encoded string to a byte array
        Dim pbuCiphertext As Byte() = CryptoSysAPI.Cnv.FromBase64(base64Text)
        If pbuCiphertext.Length < IvLength + 2 Then Return Nothing
        ' Extract the initialization vector appended to the end of the cipher-text
        Dim iv(IvLength - 1) As Byte
        Array.Copy(pbuCiphertext, UBound(pbuCiphertext) - iv.Length + 1, iv, 0, iv.Length)
        ' Read the original keyoffset value
        Dim iKeyOffset As Integer = pbuCiphertext(UBound(pbuCiphertext) - IvLength - 1) * ByteRange + pbuCiphertext(UBound(pbuCiphertext) - IvLength)
        ' Use the keyoffset to feed into permutation tables
        Dim permKey() As Byte = CreatePermutationKey(iKeyOffset, KeyLength)
        ' Drop the initialization vector and keyoffset from the cipher-text
        ReDim Preserve pbuCiphertext(0 To UBound(pbuCiphertext) - (IvLength + 2))
        ' Decrypt ciphertext back into padded PlainText and remove padding
        Dim PaddedText() As Byte = CryptoSysAPI.Aes128.Decrypt(pbuCiphertext, permKey, CryptoSysAPI.Mode.CBC, iv)
        If PaddedText.Length = 0 Then Return Nothing
        Dim pbText() As Byte = CryptoSysAPI.Aes128.Unpad(PaddedText)
        ' Extract and check stamp
        Try
            Dim stamp As Long = BitConverter.ToInt64(pbText, UBound(pbText) - 7)
            If stamp = counter And pbText(UBound(pbText) - 8) = CryptoState.c0030 Then
                ' Remove string terminator and stamp
                ReDim Preserve pbText(0 To UBound(pbText) - 9)
                Return pbText
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    Public Function DecryptTextWithCounter(ByVal cipherText As String, Optional ByVal counter As ULong = 0) As String
        Dim strT As String = ""
        Dim pb As Byte() = DecryptBytesWithCounter(cipherText, counter)
        If pb Is Nothing Then Return strT
        strT = System.Text.Encoding.UTF8.GetString(pb)
        Return strT
    End Function

    ' Returns the shared key table, or creates a new random one if none is set.
    ' @return The key table, bytes between 0 and 255
    Public Function GenerateKeyTable() As Byte()
        Dim bytKeyTable As Byte() = CryptoState.c0035
        If bytKeyTable Is Nothing Then
            Dim pbSeed As Byte() = CryptoSysAPI.Rng.NonceBytes(64)
            bytKeyTable = CryptoSysAPI.Rng.KeyBytes(KeyTableSize, pbSeed)
        End If
        Return bytKeyTable
    End Function

    ' Creates a reproducible permutation key from the key table.
    ' The same key offset always returns the same key, so the same
    ' key offset must be used at encryption as well as at decryption.
    '@param keyOffset The key offset used as seed
    '@param iKeyLength The length of the new key array
    '@return The new key array
    Private Function CreatePermutationKey(ByVal keyOffset As Integer, Optional ByVal iKeyLength As Integer = KeyLength) As Byte()

        Dim bytPermKey(iKeyLength - 1) As Byte
        If CryptoState.c0035 Is Nothing Then CryptoState.c0035 = Me.GenerateKeyTable()
        ' Persistent way of randomizing, always returns the same permuted value
        Dim Counter As Integer
        Dim p As Integer = keyOffset Mod KeyTableSize
        Dim pk As Integer = CryptoState.c0035(p) Mod 3 + 1
        Dim q As Integer = keyOffset \ KeyTableSize + 1

        Dim bltKeyPair1 As Integer, bltKeyPair2 As Integer, tk As Integer
        For Counter = 1 To iKeyLength
            tk = p + Counter * q
            bltKeyPair1 = CryptoState.c0035((tk) Mod KeyTableSize)
            bltKeyPair2 = CryptoState.c0035((tk + pk) Mod KeyTableSize)
            bytPermKey(Counter - 1) = CryptoState.c0035((bltKeyPair1 * ByteRange + bltKeyPair2) Mod KeyTableSize) ' not limited to 256 keys
        Next

        Return bytPermKey

    End Function

    Public Function ZeroString(ByRef str As String) As String
        Dim ii As Integer
        For ii = 1 To Len(str)
            Mid(str, ii, 1) = vbNullChar
        Next ii
        str = ""
        Return str
    End Function

    Public Sub BenchmarkEncryption()
        benchStart = Now
        Dim s As String = ""
        For Counter As Integer = 0 To 1000
            s = System.Text.Encoding.UTF8.GetString( _
                Me.DecryptBytesWithCounter( _
                Me.EncryptTextWithCounter("asd asd ò Anna Verdi shared ТАНЫ Оролцоо ба Монголчууд Эвтэй Байхдаа.'s photo ef f" & Counter, 22334121341345 + Counter), _
                  22334121341345 + Counter) _
            )
        Next
        benchEnd = Now
        Dim elapsed As TimeSpan = benchEnd.Subtract(benchStart)
        Debug.WriteLine(elapsed.ToString & " " & s)
    End Sub


    Public Sub BenchmarkHashing()
        Dim elapsed As TimeSpan
        Dim pbb() As Byte = System.Text.Encoding.UTF8.GetBytes("asd asd ò Anna Verdirdi shared ТАНЫ Оролцоо ба Монголнголчууд Эвтэй Байхдаа.'s photo ef f")

        hashStart = Now

        Dim s As String = ""
        s = Me.HashToBase64(pbb, 10437)

        hashEnd = Now
        elapsed = hashEnd.Subtract(hashStart)
        Debug.WriteLine(elapsed.ToString & " " & s)

    End Sub


    ' Creates a reproducible permutation key from the record data table.
    '@param	keyOffset Key offset used as seed
    '@param iKeyLength  Length of the key to be created
    '@return	The new key array
    Private Function CreateRecordPermutationKey(ByVal keyOffset As Integer, Optional ByVal iKeyLength As Integer = KeyLength) As Byte()

        Dim bytPermKey(iKeyLength - 1) As Byte
        ' Persistent way of randomizing, always returns the same permuted value
        Dim Counter As Integer
        RecordDecoder.RecordCount = UBound(RecordDecoder.RecordData) + 1
        Dim p As Integer = keyOffset Mod RecordDecoder.RecordCount
        Dim pk As Integer = RecordDecoder.RecordData(p) Mod 3 + 1
        Dim q As Integer = keyOffset \ RecordDecoder.RecordCount + 1

        Dim bltKeyPair1 As Integer, bltKeyPair2 As Integer, tk As Integer
        For Counter = 1 To iKeyLength
            tk = p + Counter * q
            bltKeyPair1 = RecordDecoder.RecordData((tk) Mod RecordDecoder.RecordCount)
            bltKeyPair2 = RecordDecoder.RecordData((tk + pk) Mod RecordDecoder.RecordCount)
            bytPermKey(Counter - 1) = RecordDecoder.RecordData((bltKeyPair1 * ByteRange + bltKeyPair2) Mod RecordDecoder.RecordCount) ' not limited to 256 keys
        Next

        Return bytPermKey

    End Function

    Public Function DecryptBlowfishPayload(ByVal stamp As Long, ByVal cipherText As String) As Byte()
        Dim invalid As Boolean = False
        If RecordDecoder.RecordData Is Nothing Then
            invalid = True
        End If
        If cipherText.Length < 10 Then
            invalid = True
        End If
        If (cipherText.Length - 2) Mod 8 <> 0 Then
            invalid = True
        End If
        If invalid Then
            Return New Byte() {1}
        End If
        Dim keyOffset As Integer = Asc(cipherText.Substring(0, 1)) * ByteRange + Asc(cipherText.Substring(1, 1))
        Dim PermKey As Byte() = Me.CreateRecordPermutationKey(keyOffset, KeyLength)
        Dim iVector As String = cipherText.Substring(2, 8)
        Dim cipherBody As String = cipherText.Substring(10)
        If cipherBody.Length = 0 Then
            Return New Byte() {2}
        End If
        Dim cipherBytes() As Byte = System.Text.Encoding.[Default].GetBytes(cipherBody)
        Dim ivBytes() As Byte = System.Text.Encoding.[Default].GetBytes(iVector)
        Dim plainBytes As Byte() = CryptoSysAPI.Blowfish.Decrypt(cipherBytes, PermKey, CryptoSysAPI.Mode.CBC, ivBytes)
        If plainBytes Is Nothing Then
            Return New Byte() {4}
        End If
        Dim decryptedStamp As Long = BitConverter.ToInt32(plainBytes, 0)
        If stamp <> decryptedStamp Then
            Return New Byte() {3}
        End If
        ' skip the 4-byte stamp at the start and the padding at the end
        Dim result(UBound(plainBytes) - 4 - 1 - plainBytes(UBound(plainBytes))) As Byte
        Array.Copy(plainBytes, 4, result, 0, result.Length)
        Return result
    End Function

    Public Function DecryptBlowfishText(ByVal stamp As Integer, ByVal cipherText As String, Optional ByVal skip As Integer = 4) As String
        ' A failed decryption gives a one-byte error code; text shorter than skip, as that is, gives "".
        Dim s As String = System.Text.Encoding.[Default].GetString(Me.DecryptBlowfishPayload(stamp, cipherText))
        If s.Length < skip Then Return ""
        Return s.Substring(skip)
    End Function

    Public Function ToUnicodeString(ByVal value As Long) As String

        Return System.Text.Encoding.Unicode.GetString(BitConverter.GetBytes(value)) ' gets 64 bits

    End Function

    Public Function ToUnicodeString(ByVal value As Integer) As String

        Return System.Text.Encoding.Unicode.GetString(BitConverter.GetBytes(value)) ' gets 32 bits

    End Function

    ' Creates an 80 times iterated SHA256 digest from the seed string.
    ' The same seed always generates the same digest.
    '@param	seed	String containing seed value
    '@return	Array of bytes
    Public Function Sha256Iterated(ByVal seed As String) As Byte()
        If seed.Length = 0 Then
            Return New Byte(0) {}
        End If
        Dim pbuKeyBytes As Byte() = System.Text.Encoding.[Default].GetBytes(seed)
        Dim digest As Byte() = CryptoSysAPI.Sha256.BytesHash(pbuKeyBytes)
        For iii As Integer = 1 To 79
            digest = CryptoSysAPI.Sha256.BytesHash(digest)
        Next
        Return digest
    End Function

    Public Function Sha256IteratedBytes(ByVal seed As String) As Byte()
        Return Me.Sha256Iterated(seed)
    End Function

    Public Function Sha256IteratedText(ByVal seed As String) As String
        If seed.Length = 0 Then
            Return ""
        End If
        Dim pbuKeyBytes As Byte() = System.Text.Encoding.[Default].GetBytes(seed)
        Dim digest As Byte() = CryptoSysAPI.Sha256.BytesHash(pbuKeyBytes)
        For iii As Integer = 1 To 79
            digest = CryptoSysAPI.Sha256.BytesHash(digest)
        Next
        Return System.Text.Encoding.[Default].GetString(digest)
    End Function

    Public Function Sha1IteratedText(ByVal seed As String) As String
        Dim pbuKeyBytes As Byte() = System.Text.Encoding.[Default].GetBytes(seed)
        Dim digest As Byte() = CryptoSysAPI.Sha1.BytesHash(pbuKeyBytes)
        For iii As Integer = 1 To 46
            digest = CryptoSysAPI.Sha1.BytesHash(digest)
        Next
        Return System.Text.Encoding.[Default].GetString(digest)
    End Function

    Public Function DecryptAes256Payload(ByVal strInput As String, ByVal password As String) As Byte()

        Dim plainBytes As Byte() = Nothing
        Dim iv As Byte() = New Byte(IvLength - 1) {}
        If Len(strInput) = 0 Or Len(password) = 0 Then
            Return New Byte(0) {}
        End If
        Dim n As Integer

        Dim passwordBytes As Byte() = System.Text.Encoding.[Default].GetBytes(password)
        Dim pbuCiphertext As Byte() = System.Text.Encoding.[Default].GetBytes(strInput)

        n = pbuCiphertext.Length
        n = n - IvLength
        '*  Extract the initialization vector and the cipher text from the
        '*  message and decrypt the text.
        Array.Copy(pbuCiphertext, iv, IvLength)
        Dim pCipher As Byte() = New Byte(pbuCiphertext.Length - IvLength - 1) {}
        Buffer.BlockCopy(pbuCiphertext, IvLength, pCipher, 0, pCipher.Length)

        Dim pKey As Byte() = CryptoSysAPI.Pbe.Kdf2(Aes256KeyLength, passwordBytes, iv, 2048, CryptoSysAPI.HashAlgorithm.Sha1)
        plainBytes = CryptoSysAPI.Aes256.Decrypt(pCipher, pKey, CryptoSysAPI.Mode.CBC, iv)

        ' Remove the padding from the decrypted message.
        Dim length As Integer = plainBytes(n - 1)
        If length <= 16 Then
            Array.Resize(plainBytes, n - length)
        Else
            Return New Byte(0) {}
        End If

        '*  Check if the checksum has been tampered with or if the incorrect
        '*  key was used.
        If (plainBytes(UBound(plainBytes) - 1) <> &H3) Then
            Return New Byte(0) {}
        End If
        Dim checksum As Byte = plainBytes(UBound(plainBytes))
        ReDim Preserve plainBytes(0 To UBound(plainBytes) - 2)
        If (ComputeByteChecksum(plainBytes) <> checksum) Then
            Return New Byte(0) {}
        End If
        Return plainBytes
    End Function

    ' Computes a one-byte checksum of a message.
    Public Function ComputeByteChecksum(ByRef message As Byte()) As Byte
        Dim i As Integer
        Dim sum As Integer = 0

        For i = LBound(message) To UBound(message)
            sum = sum + message(i)
        Next i

        Return sum Mod ByteRange

    End Function

End Class
