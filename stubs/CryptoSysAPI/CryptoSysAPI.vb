' Stand-in for the commercial CryptoSysAPI library that CryptoHelper calls and that no registry
' serves: only the members CryptoHelper uses, doing the real work through
' System.Security.Cryptography and, for Blowfish, BouncyCastle.
Imports System.Security.Cryptography
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Modes
Imports Org.BouncyCastle.Crypto.Parameters

''' <summary>
''' Gives CryptoHelper AES and Blowfish in CBC mode, PBKDF2, SHA-1 and SHA-256 hashes, Base64 and
''' random bytes, all done by System.Security.Cryptography or BouncyCastle, with Aes128 and Aes256
''' adding nothing to AesCbc so that the length of the key alone picks the AES size.
''' </summary>
Public Enum Mode
    CBC
End Enum

Public Enum HashAlgorithm
    Sha1
    Sha256
End Enum

''' <summary>AES in CBC mode without padding; the key length picks AES-128 or AES-256.</summary>
Public Class AesCbc
    Public Shared Function Pad(data As Byte()) As Byte()
        Dim n As Integer = 16 - data.Length Mod 16
        Dim result(data.Length + n - 1) As Byte
        data.CopyTo(result, 0)
        For i As Integer = data.Length To result.Length - 1
            result(i) = CByte(n)
        Next
        Return result
    End Function

    ''' <summary>Strips PKCS#7 padding; data whose padding is not valid comes back unchanged.</summary>
    Public Shared Function Unpad(data As Byte()) As Byte()
        If data.Length = 0 OrElse data.Length Mod 16 <> 0 Then Return data
        Dim n As Integer = data(data.Length - 1)
        If n < 1 OrElse n > 16 Then Return data
        For i As Integer = data.Length - n To data.Length - 1
            If data(i) <> n Then Return data
        Next
        Dim result(data.Length - n - 1) As Byte
        Array.Copy(data, result, result.Length)
        Return result
    End Function

    ''' <summary>
    ''' The mode argument is never read, so every call runs CBC whatever is passed.
    ''' </summary>
    Public Shared Function Encrypt(data As Byte(), key As Byte(), mode As Mode, iv As Byte()) As Byte()
        Return Transform(data, key, iv, True)
    End Function

    ''' <summary>Gives an empty array for input that is not whole blocks.</summary>
    Public Shared Function Decrypt(data As Byte(), key As Byte(), mode As Mode, iv As Byte()) As Byte()
        Return Transform(data, key, iv, False)
    End Function

    Private Shared Function Transform(data As Byte(), key As Byte(), iv As Byte(), encrypting As Boolean) As Byte()
        If data.Length = 0 OrElse data.Length Mod 16 <> 0 Then Return New Byte() {}
        Using aes As Aes = Aes.Create()
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.None
            aes.Key = key
            aes.IV = iv
            Using t As ICryptoTransform = If(encrypting, aes.CreateEncryptor(), aes.CreateDecryptor())
                Return t.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Using
    End Function
End Class

Public Class Aes128
    Inherits AesCbc
End Class

Public Class Aes256
    Inherits AesCbc
End Class

Public Class Blowfish
    ''' <summary>CBC without padding; Nothing when the data can't be decrypted.</summary>
    Public Shared Function Decrypt(data As Byte(), key As Byte(), mode As Mode, iv As Byte()) As Byte()
        Try
            If data.Length = 0 OrElse data.Length Mod 8 <> 0 Then Return Nothing
            Dim cipher As New CbcBlockCipher(New BlowfishEngine())
            cipher.Init(False, New ParametersWithIV(New KeyParameter(key), iv))
            Dim result(data.Length - 1) As Byte
            For i As Integer = 0 To data.Length - 1 Step 8
                cipher.ProcessBlock(data, i, result, i)
            Next
            Return result
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class

Public Class Pbe
    ''' <summary>PBKDF2 with the HMAC of hashAlg.</summary>
    Public Shared Function Kdf2(dkLen As Integer, password As Byte(), salt As Byte(), iterations As Integer, Optional hashAlg As HashAlgorithm = HashAlgorithm.Sha1) As Byte()
        Dim name As HashAlgorithmName = If(hashAlg = HashAlgorithm.Sha256, HashAlgorithmName.SHA256, HashAlgorithmName.SHA1)
        Using kdf As New Rfc2898DeriveBytes(password, salt, iterations, name)
            Return kdf.GetBytes(dkLen)
        End Using
    End Function
End Class

Public Class Hash
    Public Shared Function BytesFromBytes(data As Byte(), alg As HashAlgorithm) As Byte()
        If alg = HashAlgorithm.Sha256 Then Return Sha256.BytesHash(data)
        Return Sha1.BytesHash(data)
    End Function

    Public Shared Function HexFromBytes(data As Byte(), alg As HashAlgorithm) As String
        Return BitConverter.ToString(BytesFromBytes(data, alg)).Replace("-", "")
    End Function
End Class

Public Class Sha256
    Public Shared Function BytesHash(data As Byte()) As Byte()
        Using h As New SHA256Managed()
            Return h.ComputeHash(data)
        End Using
    End Function
End Class

Public Class Sha1
    Public Shared Function BytesHash(data As Byte()) As Byte()
        Using h As New SHA1Managed()
            Return h.ComputeHash(data)
        End Using
    End Function
End Class

Public Class Cnv
    Public Shared Function ToBase64(data As Byte()) As String
        Return Convert.ToBase64String(data)
    End Function

    Public Shared Function FromBase64(text As String) As Byte()
        Return Convert.FromBase64String(text)
    End Function
End Class

Public Class Rng
    Public Shared Function NonceBytes(n As Integer) As Byte()
        Dim result(n - 1) As Byte
        Using r As RandomNumberGenerator = RandomNumberGenerator.Create()
            r.GetBytes(result)
        End Using
        Return result
    End Function

    ''' <summary>n fresh random bytes; the seed adds nothing to the system generator.</summary>
    Public Shared Function KeyBytes(n As Integer, seed As Byte()) As Byte()
        Return NonceBytes(n)
    End Function

    ''' <summary>A random Integer from lower to upper inclusive.</summary>
    Public Shared Function Number(lower As Integer, upper As Integer) As Integer
        Dim range As Long = CLng(upper) - lower + 1
        Return CInt(lower + BitConverter.ToUInt32(NonceBytes(4), 0) Mod range)
    End Function
End Class
