Imports System.Security.Cryptography
Imports System.Text
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Modes
Imports Org.BouncyCastle.Crypto.Parameters

Public Class CryptoTests
    Private ReadOnly crypto As New CryptoHelper

    ''' <summary>
    ''' Feeds each digest back in as the next input, so n=2 gives hash(hash(data)) and n=0 returns
    ''' data unchanged.
    ''' </summary>
    Private Shared Function Rounds(alg As HashAlgorithm, data As Byte(), n As Integer) As Byte()
        For i As Integer = 1 To n
            data = alg.ComputeHash(data)
        Next
        Return data
    End Function

    <Fact>
    Sub PayloadComesBackWithItsPassword()
        Dim plain As Byte() = {1, 2, 3}
        ' The payload goes through Base64 only because DecryptPayload takes text, and the same
        ' password bytes must be used on both sides.
        Dim text As String = Convert.ToBase64String(crypto.EncryptPayload(plain, Encoding.UTF8.GetBytes("pw")))
        Assert.Equal(plain, crypto.DecryptPayload(text, Encoding.UTF8.GetBytes("pw")))
        ' A wrong password gives bytes other than the plaintext rather than an exception.
        Assert.NotEqual(plain, crypto.DecryptPayload(text, Encoding.UTF8.GetBytes("other")))
    End Sub

    <Fact>
    Sub RandomKeysAndKeyTable()
        ' GenerateRandomKey(20, 16) yields 20 bytes, and two calls differ.
        Assert.Equal(20, crypto.GenerateRandomKey(20, 16).Length)
        Assert.NotEqual(crypto.GenerateRandomKey(20, 16), crypto.GenerateRandomKey(20, 16))
        Assert.Equal(12, crypto.RandomAsciiString(12).Length)
        Assert.NotEqual(crypto.RandomAsciiString(12), crypto.RandomAsciiString(12))
        ' Out of 1000 random characters at most 100 may be "?", which bounds how often a character
        ' falls outside ASCII.
        Assert.InRange(crypto.RandomAsciiString(1000).Count(Function(c) c = "?"c), 0, 100)
        ' Clearing the shared table forces GenerateKeyTable to build a new 1024-byte table.
        CryptoState.c0035 = Nothing
        Dim table As Byte() = crypto.GenerateKeyTable()
        Assert.Equal(1024, table.Length)
        ' Once CryptoState.c0035 is set, GenerateKeyTable returns that same array instance instead
        ' of a new one.
        CryptoState.c0035 = table
        Assert.Same(table, crypto.GenerateKeyTable())
    End Sub

    <Fact>
    Sub IteratedHashes()
        Dim data As Byte() = Encoding.UTF8.GetBytes("data")
        Dim once As Byte() = Rounds(SHA256.Create(), data, 1)
        Dim twice As Byte() = Rounds(SHA256.Create(), data, 2)
        ' HashIterated(data, n) matches n rounds of SHA-256.
        Assert.Equal(once, crypto.HashIterated(data, 1))
        Assert.Equal(twice, crypto.HashIterated(data, 2))
        Assert.Equal(Convert.ToBase64String(twice), crypto.HashToBase64(data, 2))
        ' HashToHex with a count of 1 equals the lowercase hex of two SHA-256 rounds, so it hashes
        ' once more than its count.
        Assert.Equal(BitConverter.ToString(twice).Replace("-", "").ToLower(), crypto.HashToHex(data, 1))
    End Sub

    <Fact>
    Sub CounterStampedText()
        Dim text As String = "text " & ChrW(1046)
        ' The text includes a Cyrillic character so that the round trip covers non-ASCII text.
        Dim cipher As String = crypto.EncryptTextWithCounter(text, 77)
        Assert.Equal(text, crypto.DecryptTextWithCounter(cipher, 77))
        Assert.Equal("", crypto.DecryptTextWithCounter(cipher, 78))
        Assert.Null(crypto.DecryptBytesWithCounter("", 0))
        Assert.Null(crypto.DecryptBytesWithCounter(cipher, 78))
        ' Two encryptions of the same text and counter differ, so each call adds fresh randomness.
        Assert.NotEqual(cipher, crypto.EncryptTextWithCounter(text, 77))
    End Sub

    <Fact>
    Sub BlowfishRecordPayloads()
        RecordDecoder.RecordData = Enumerable.Repeat(CByte(7), 100).ToArray()
        Dim iv As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
        ' The plaintext is the stamp 1234 as four little-endian bytes, then "abcdHello", then 0,
        ' 0, 2, which is 16 bytes or two 8-byte blocks.
        Dim plain As New List(Of Byte)(BitConverter.GetBytes(1234))
        plain.AddRange(Encoding.ASCII.GetBytes("abcdHello"))
        plain.AddRange(New Byte() {0, 0, 2})
        Dim cipher As New CbcBlockCipher(New BlowfishEngine())
        cipher.Init(True, New ParametersWithIV(New KeyParameter(Enumerable.Repeat(CByte(7), 16).ToArray()), iv))
        Dim out(plain.Count - 1) As Byte
        For i As Integer = 0 To out.Length - 1 Step 8
            cipher.ProcessBlock(plain.ToArray(), i, out, i)
        Next
        ' The message is two leading characters, then the 8-byte IV, then the ciphertext.
        Dim text As String = "xy" & Encoding.Default.GetString(iv) & Encoding.Default.GetString(out)

        ' With the matching stamp the payload is the bytes between the stamp and the trailing
        ' bytes, and DecryptBlowfishText then drops the first four characters, leaving "Hello".
        Assert.Equal(Encoding.ASCII.GetBytes("abcdHello"), crypto.DecryptBlowfishPayload(1234, text))
        Assert.Equal("Hello", crypto.DecryptBlowfishText(1234, text))
        Assert.Equal("", crypto.DecryptBlowfishText(999, text))
        ' A wrong stamp gives {3} from the payload call and "" from the text call.
        Assert.Equal(New Byte() {3}, crypto.DecryptBlowfishPayload(999, text))
        ' A message too short to hold the IV and one block gives {1}, and so do a ciphertext that
        ' is not whole blocks and a null RecordData.
        Assert.Equal(New Byte() {1}, crypto.DecryptBlowfishPayload(1234, "xy1234567"))
        Assert.Equal(New Byte() {1}, crypto.DecryptBlowfishPayload(1234, text & "z"))
        RecordDecoder.RecordData = Nothing
        Assert.Equal(New Byte() {1}, crypto.DecryptBlowfishPayload(1234, text))
    End Sub

    <Fact>
    Sub SeedDigests()
        Dim seed As Byte() = Encoding.Default.GetBytes("seed")
        ' Sha256Iterated hashes the seed's bytes 80 times, and Sha1IteratedText uses 47 SHA-1
        ' rounds, both returned as Encoding.Default text.
        Dim sha256 As Byte() = Rounds(System.Security.Cryptography.SHA256.Create(), seed, 80)
        Assert.Equal(sha256, crypto.Sha256Iterated("seed"))
        ' An empty seed gives the single byte 0 rather than a digest.
        Assert.Equal(New Byte() {0}, crypto.Sha256Iterated(""))
        Assert.Equal(sha256, crypto.Sha256IteratedBytes("seed"))
        Assert.Equal(Encoding.Default.GetString(sha256), crypto.Sha256IteratedText("seed"))
        Assert.Equal(Encoding.Default.GetString(Rounds(SHA1.Create(), seed, 47)), crypto.Sha1IteratedText("seed"))
    End Sub

    Private Shared Function Aes256Message(text As String, checksum As Byte) As String
        ' The salt 1..16 also serves as the IV, and the key is 32 bytes of PBKDF2-SHA1 over "pw"
        ' with 2048 iterations.
        Dim salt As Byte() = Enumerable.Range(1, 16).Select(Function(i) CByte(i)).ToArray()
        Dim plain As New List(Of Byte)(Encoding.Default.GetBytes(text))
        ' After the text come the byte 3 and the checksum byte; Aes.Create defaults to CBC with
        ' PKCS7 padding.
        plain.AddRange(New Byte() {3, checksum})
        Using aes As Aes = Aes.Create(), kdf As New Rfc2898DeriveBytes(Encoding.Default.GetBytes("pw"), salt, 2048, HashAlgorithmName.SHA1)
            aes.Key = kdf.GetBytes(32)
            aes.IV = salt
            Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain.ToArray(), 0, plain.Count)
            ' The message text is the salt followed by the ciphertext.
            Return Encoding.Default.GetString(salt.Concat(cipher).ToArray())
        End Using
    End Function

    <Fact>
    Sub Aes256PayloadWithChecksum()
        ' For "Hi" the checksum is 72 + 105 = 177.
        Dim sum As Byte = crypto.ComputeByteChecksum(Encoding.Default.GetBytes("Hi"))
        Assert.Equal(Encoding.Default.GetBytes("Hi"), crypto.DecryptAes256Payload(Aes256Message("Hi", sum), "pw"))
        ' A checksum off by one makes DecryptAes256Payload return {0} instead of the text.
        Assert.Equal(New Byte() {0}, crypto.DecryptAes256Payload(Aes256Message("Hi", sum + 1), "pw"))
    End Sub

    <Fact>
    Sub ChecksumIsTheByteSumMod256()
        ' The sum is 200 + 100 + 5 = 305, and 305 - 256 = 49.
        Assert.Equal(49, crypto.ComputeByteChecksum({200, 100, 5}))
    End Sub

    <Fact>
    Sub ZeroStringEmptiesTheString()
        Dim secret As String = "secret"
        Assert.Equal("", crypto.ZeroString(secret))
        ' The caller's variable is emptied too, so ZeroString must take its argument ByRef.
        Assert.Equal("", secret)
    End Sub

    <Fact>
    Sub UnicodeStringOfTheValueBytes()
        Assert.Equal("AB" & ChrW(0) & ChrW(0), crypto.ToUnicodeString(CLng(&H420041)))
        Assert.Equal("AB", crypto.ToUnicodeString(&H420041))
    End Sub

    <Fact>
    Sub BenchmarksWriteTheirLine()
        Dim log As New IO.StringWriter()
        Dim listener As New TextWriterTraceListener(log)
        ' The benchmarks write only to Debug, so a listener captures their lines.
        Debug.Listeners.Add(listener)
        Try
            crypto.BenchmarkEncryption()
            crypto.BenchmarkHashing()
        Finally
            Debug.Listeners.Remove(listener)
        End Try
        Dim lines As String() = log.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        Assert.EndsWith("f1000", lines(0))
        ' The second line is a time made of digits, colons and dots, then 44 Base64 characters
        ' ending in one "=", which is the length of a 32-byte digest.
        Assert.Matches("^[0-9:.]+ [A-Za-z0-9+/]{43}=$", lines(1))
    End Sub
End Class
