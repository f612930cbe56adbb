''' <summary>
''' Type codes of packed record entries, and the modes and row kinds that go with them.
''' </summary>
Public Module TypeCodes
    Public Const dtBIT As Byte = 1
    Public Const dtBYTE As Byte = 2
    Public Const dtINT16 As Byte = 3
    Public Const dtINT32 As Byte = 4
    Public Const dtCs64 As Byte = 5
    Public Const dtSing As Byte = 6
    Public Const dtDoub As Byte = 7
    Public Const dtDtime As Byte = 8
    Public Const dtINT64 As Byte = 9
    Public Const dtTEXT As Byte = 10
    Public Const dtMEMO As Byte = 12
    Public Const dtSTIME As Byte = 22
    Public Const dtSD As Byte = 25
    Public Const dtTXT24 As Byte = 253
    Public Const dtTXT16 As Byte = 254
    Public Const dtTXT8 As Byte = 255

    Public Const imp_aktif As Byte = 1
    ' GetLastRunStamp saves its row with p = imp_extdata and reads it back with p=3.
    Public Const imp_extdata As Byte = 3
End Module
