Public Module CryptoState
    ' The terminator byte between the plain bytes and the 8-byte stamp.
    Public Const c0030 As Byte = 0
    ' The shared 1024-byte key table; CreatePermutationKey fills it when it is Nothing.
    Public c0035 As Byte() = Nothing
End Module
