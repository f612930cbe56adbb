' Packs string values into a compact binary record of typed entries, encrypts it with CryptoHelper
' under a numeric counter, and reverses the process. SerializeValues validates each non-empty
' value and appends the entries EncodeValue builds: a field-index byte, a type-code byte, then a
' fixed-size or length-prefixed payload. Readers walk the same layout. FindValue returns one
' field, while ParseValues fills a whole array after resetting it to RecordDecoder.DefaultValues.
' LoadRecordRow, LoadSetting and GetLastRunStamp apply this to database rows and settings strings,
' decrypting with the record key as counter.
Imports System.Text
Imports System.BitConverter

Public Module TypedValueCodec

    ''' <summary>
    ''' Empty text yields an empty string; any other text is encrypted.
    ''' </summary>
    Function EncryptText(text As String, counter As ULong) As String
        Dim s As String
        Dim crypto As New CryptoHelper
        s = ""
        If Len(text) = 0 Then
        Else
            Dim ab() As Byte = System.Text.Encoding.UTF8.GetBytes(text)
            If UBound(ab) >= 0 Then
                ' The reading functions in this module pass the record key as the counter, so the
                ' counter used here must match the one supplied when reading.
                s = crypto.EncryptWithCounter(ab, counter)
            End If
        End If
        Return s
    End Function

    Function EncryptValues(values As String(), types As Byte(), counter As ULong) As String
        'compile, encrypt
        Dim s As String
        Dim crypto As New CryptoHelper
        s = ""
        Dim asOutput As Byte() = SerializeValues(values, types)
        ' SerializeValues starts from a one-byte array, so when no field was encoded UBound is 0
        ' and the result stays empty. Any real entry is at least three bytes.
        If UBound(asOutput) > 0 Then s = crypto.EncryptWithCounter(asOutput, counter)

        Return s
    End Function

    ''' <summary>
    ''' values must have at least as many items as types. Position i becomes field index i, so it
    ''' must fit a byte. Empty values are skipped entirely, and ParseValues later fills those slots
    ''' with defaults.
    ''' </summary>
    Function SerializeValues(values As String(), types As Byte()) As Byte()
        Dim i, lastIdx, j As Int32
        Dim ab() As Byte
        Dim asOutput(0) As Byte
        Dim isValid As Boolean = True
        SerializeValues = Nothing
        lastIdx = -1
        For i = 0 To UBound(types)
            If Len(values(i)) > 0 Then
                Select Case types(i)
                    Case TypeCodes.dtBIT, TypeCodes.dtBYTE, TypeCodes.dtINT16, TypeCodes.dtINT32, TypeCodes.dtCs64, TypeCodes.dtSing, TypeCodes.dtDoub, TypeCodes.dtINT64
                        ' A numeric or date value that fails IsNumeric or IsDate is dropped
                        ' without any message.
                        isValid = IsNumeric(values(i))
                    Case TypeCodes.dtDtime, TypeCodes.dtSTIME, TypeCodes.dtSD
                        isValid = IsDate(values(i))
                    Case Else
                        ' Over-long text aborts the whole serialization after the message, and the
                        ' function returns Nothing.
                        If Len(values(i)) < 16777215 Then
                            isValid = True
                        Else
                            MsgBox("Content too long (>16 MB)")
                            Exit Function
                        End If
                End Select


                If isValid Then
                    ab = EncodeValue(values(i), types(i), i)
                    ' lastIdx is the index of the last byte written and starts at -1, so the first
                    ' entry overwrites the initial zero byte. A 3-byte BIT entry resizes the array
                    ' to indices 0..2 and sets lastIdx to 2.
                    ReDim Preserve asOutput(lastIdx + UBound(ab) + 1)
                    For j = 0 To UBound(ab)
                        asOutput(lastIdx + j + 1) = ab(j)
                    Next

                    lastIdx = lastIdx + UBound(ab) + 1
                End If
            End If
        Next

        SerializeValues = asOutput
    End Function

    ''' <summary>
    ''' Builds one entry: byte 0 is the field index, byte 1 the type code, and the payload starts at
    ''' lengpos. Numbers use BitConverter's byte layout, and dates become ASCII digit strings of 14,
    ''' 6 or 8 characters. A type code that matches no case yields a header-only two-byte entry,
    ''' which both readers also step over as two bytes.
    ''' </summary>
    Private Function EncodeValue(value As String, typeCode As Byte, fieldIndex As Byte) As Byte()
        Dim leng As Int32 = Len(value)
        Dim lengpos As Int32 = 2
        Dim about(1) As Byte

        Dim ab8() As Byte

        If leng = 0 Then Return Nothing
        Select Case typeCode
            Case TypeCodes.dtBIT
                ReDim about(2)
                ' Any text other than "0" is stored as 1.
                If value <> "0" Then about(2) = 1
            Case TypeCodes.dtBYTE
                ReDim about(2)
                about(2) = CByte(value)
            Case TypeCodes.dtINT16
                ReDim about(3)
                GetBytes(CShort(value)).CopyTo(about, lengpos)
            Case TypeCodes.dtINT32
                ReDim about(5)
                GetBytes(CInt(value)).CopyTo(about, lengpos)
            Case TypeCodes.dtCs64
                ReDim about(9)

                ' Currency is kept as hundredths in an Int64. Convert.ToInt64 rounds to even on a
                ' tie, so "12.345" becomes 1234.
                Dim c64 As Decimal = Convert.ToDecimal(value) * 100
                Dim i64 As Int64 = Convert.ToInt64(c64)
                GetBytes(i64).CopyTo(about, lengpos)
            Case TypeCodes.dtSing
                ReDim about(5)
                GetBytes(Convert.ToSingle(value)).CopyTo(about, lengpos)
            Case TypeCodes.dtDoub
                ReDim about(9)
                GetBytes(Convert.ToDouble(value)).CopyTo(about, lengpos)
            Case TypeCodes.dtDtime
                ReDim about(15)
                Dim sdd As String = Convert.ToDateTime(value).ToString("yyyyMMddHHmmss")
                Encoding.ASCII.GetBytes(sdd).CopyTo(about, lengpos)

            Case TypeCodes.dtSTIME
                ReDim about(7)
                Dim sdd As String = Convert.ToDateTime(value).ToString("HHmmss")
                Encoding.ASCII.GetBytes(sdd).CopyTo(about, lengpos)

            Case TypeCodes.dtSD
                ReDim about(9)
                Dim sdd As String = Convert.ToDateTime(value).ToString("yyyyMMdd")
                Encoding.ASCII.GetBytes(sdd).CopyTo(about, lengpos)

            Case TypeCodes.dtINT64
                ReDim about(9)
                Dim i64 As Int64 = CLng(value)
                GetBytes(i64).CopyTo(about, lengpos)

            Case TypeCodes.dtMEMO, TypeCodes.dtTEXT
                Dim ab() As Byte = System.Text.Encoding.UTF8.GetBytes(value)
                leng = UBound(ab) + 1
                ' Text is retyped by its UTF-8 byte length to TXT8, TXT16 or TXT24, with a 1-, 2-
                ' or 3-byte length prefix taken from the low bytes of GetBytes, so MEMO and TEXT
                ' never appear in stored data. A 300-byte string gets TXT16, prefix bytes 2C 01,
                ' and its text from index 4.
                Select Case leng
                    Case Is < 255
                        ReDim about(leng + 2)
                        typeCode = TypeCodes.dtTXT8
                        lengpos = 3
                        about(2) = leng
                    Case Is < 65535
                        ReDim about(leng + 3)
                        typeCode = TypeCodes.dtTXT16
                        lengpos = 4
                        ab8 = GetBytes(leng)
                        about(2) = ab8(0)
                        about(3) = ab8(1)
                    Case Is < 16777215
                        ReDim about(leng + 4)
                        typeCode = TypeCodes.dtTXT24
                        lengpos = 5
                        ab8 = GetBytes(leng)
                        about(2) = ab8(0)
                        about(3) = ab8(1)
                        about(4) = ab8(2)

                    Case Else
                        MsgBox("Content too long (>16 MB)")
                        Return Nothing
                End Select

                ab.CopyTo(about, lengpos)
        End Select

        about(0) = fieldIndex
        about(1) = typeCode

        Return about

    End Function

    ''' <summary>
    ''' Scans entries until the first one whose field index matches and decodes its payload to text;
    ''' an absent field gives "". Each entry's end is computed before the index test, with pos
    ''' marking where the payload starts. Any out-of-range read jumps to er1, shows a message and
    ''' returns "".
    ''' </summary>
    Function FindValue(data As Byte(), fieldIndex As Byte, counter As ULong) As String

        Dim j, i As Int32
        Dim pos As Int32
        Dim abuff() As Byte

        FindValue = ""
        If data Is Nothing Then Return FindValue

        On Error GoTo er1

        i = 0
        While 1
            If i > UBound(data) Then Return FindValue
            Dim i32 As Int32
            Dim thisk As Byte = data(i)
            Dim kt As Byte = data(i + 1)
            i = i + 2
            pos = i
            Select Case kt
                Case TypeCodes.dtBIT, TypeCodes.dtBYTE
                    i = i + 1
                Case TypeCodes.dtINT16
                    i = i + 2
                Case TypeCodes.dtINT32, TypeCodes.dtSing
                    i = i + 4
                Case TypeCodes.dtDoub, TypeCodes.dtCs64, TypeCodes.dtINT64
                    i = i + 8
                Case TypeCodes.dtDtime
                    i = i + 14
                Case TypeCodes.dtSTIME
                    i = i + 6
                Case TypeCodes.dtSD
                    i = i + 8
                Case TypeCodes.dtTXT8
                    i32 = data(i)
                    i = i + i32 + 1
                Case TypeCodes.dtTXT16
                    i32 = ToUInt16(data, i)
                    i = i + i32 + 2
                Case TypeCodes.dtTXT24
                    ' The 24-bit length is copied into a four-byte buffer whose top byte stays
                    ' zero, so ToInt32 reads it as a plain length.
                    ReDim abuff(3)
                    For j = 0 To 2
                        abuff(j) = data(i + j)
                    Next
                    i32 = ToInt32(abuff, 0)
                    i = i + i32 + 3

            End Select
            If thisk = fieldIndex Then
                Select Case kt
                    Case TypeCodes.dtBIT
                        If data(pos) = 0 Then Return "0" Else Return "1"
                    Case TypeCodes.dtBYTE
                        Return data(pos).ToString
                    Case TypeCodes.dtINT16
                        Return ToInt16(data, pos).ToString
                    Case TypeCodes.dtINT32
                        Return ToInt32(data, pos).ToString
                    Case TypeCodes.dtCs64
                        ' Stored hundredths are divided back, so 1234 reads as "12.34".
                        Return (ToInt64(data, pos) / 100).ToString
                    Case TypeCodes.dtSing
                        Return ToSingle(data, pos).ToString
                    Case TypeCodes.dtDoub
                        Return ToDouble(data, pos).ToString
                    Case TypeCodes.dtINT64
                        Return ToInt64(data, pos).ToString
                    Case TypeCodes.dtDtime
                        Dim sdd As String = Encoding.UTF8.GetString(data, pos, 14)
                        ' Dates come back through Date.ToString, so the text follows the current
                        ' culture rather than the stored digits.
                        Return New Date(sdd.Substring(0, 4), sdd.Substring(4, 2), sdd.Substring(6, 2), sdd.Substring(8, 2), sdd.Substring(10, 2), sdd.Substring(12, 2)).ToString

                    Case TypeCodes.dtSD
                        Dim sdd As String = Encoding.UTF8.GetString(data, pos, 8)
                        Return DateSerial(sdd.Substring(0, 4), sdd.Substring(4, 2), sdd.Substring(6, 2)).ToString

                    Case TypeCodes.dtSTIME
                        Dim sdd As String = Encoding.UTF8.GetString(data, pos, 6)
                        Return TimeSerial(sdd.Substring(0, 2), sdd.Substring(2, 2), sdd.Substring(4, 2)).ToString

                    Case TypeCodes.dtTXT8
                        Return System.Text.Encoding.UTF8.GetString(data, pos + 1, i32)
                    Case TypeCodes.dtTXT16
                        Return System.Text.Encoding.UTF8.GetString(data, pos + 2, i32)
                    Case TypeCodes.dtTXT24
                        Return System.Text.Encoding.UTF8.GetString(data, pos + 3, i32)
                    Case Else
                        Return FindValue
                End Select
            End If

        End While


        Return FindValue
er1:
        MsgBox("Corrupted Data")
    End Function

    Function FindStoredValue(encoded As String, fieldIndex As Byte, counter As ULong) As String
        Dim crypto As New CryptoHelper
        FindStoredValue = ""
        Dim abOutput() As Byte
        ' If decryption gives Nothing, the result is "".
        abOutput = crypto.DecryptBytesWithCounter(encoded, counter)
        If abOutput Is Nothing Then Return FindStoredValue
        Return FindValue(abOutput, fieldIndex, counter)


    End Function

    ''' <summary>
    ''' The decrypted text holds a stamp character, a flag character, then the value, and text
    ''' shorter than three characters gives Nothing. valueFlag is passed back even when the value is
    ''' withheld. The value is returned only in debug mode, when the flag is 0, or when forceRead is
    ''' set.
    ''' </summary>
    Function LoadSetting(recordKey As ULong, sEncF As String, Optional ByRef valueFlag As Byte = 1, Optional stampLimit As Long = -1, Optional forceRead As Boolean = False) As String
        Dim crypto As New CryptoHelper
        LoadSetting = Nothing
        If sEncF = "" Or sEncF Is Nothing Then Exit Function

        Dim b0 As String = crypto.DecryptTextWithCounter(sEncF, recordKey)
        If Len(b0) < 3 Then Exit Function
        Dim stamp As Byte = Asc(Left(b0, 1))
        valueFlag = Asc(Mid(b0, 2, 1))
        ' The default stampLimit of -1 makes IsValidStamp accept any stamp.
        If Not IsValidStamp(stamp, stampLimit, valueFlag = 1) Then Exit Function
        If AppConfig.DebugMode Or valueFlag = 0 Or forceRead Then LoadSetting = Mid(b0, 3)
    End Function
    ''' <summary>
    ''' Takes the first tt row whose a equals the key, decodes its b column into
    ''' RecordDecoder.ColumnNames in place using the key as counter, and returns that row. When no
    ''' row matches, the result is Nothing.
    ''' </summary>
    Function LoadRecordRow(recordKey As ULong) As DataRow
        Dim s1 As String = "select * from tt where a=" & recordKey.ToString & " limit 1;"
        Dim ds1 As DataTable = Nothing
        LoadRecordRow = Nothing
        ds1 = Database.SelectSq(s1, "")
        For Each dr1 As DataRow In ds1.Rows
            LoadValues(dr1.Item("b").ToString, RecordDecoder.ColumnNames, recordKey)
            LoadRecordRow = dr1
            Exit For
        Next
        ds1 = Nothing
    End Function

    ''' <summary>
    ''' Returns 1 when decoding succeeds and 0 when decryption gives Nothing or the data is corrupt;
    ''' asOutput is filled in place.
    ''' </summary>
    Function LoadValues(encoded As String, ByRef asOutput() As String, counter As ULong) As Int32
        Dim abOutput() As Byte
        Dim crypto As New CryptoHelper
        LoadValues = 0
        abOutput = crypto.DecryptBytesWithCounter(encoded, counter)
        If abOutput Is Nothing Then Return 0
        Return ParseValues(abOutput, asOutput)

    End Function

    Function ParseValues(data As Byte(), ByRef asOutput() As String) As Int32
        Dim j, i As Int32
        Dim abuff() As Byte
        Dim thisk As Byte, kt As Byte
        Dim i32 As Int32

        Try

            ' Each slot is reset to its default first, so fields skipped as empty on writing read
            ' back as defaults. DefaultValues must be at least as long as asOutput.
            For i = 0 To UBound(asOutput)
                asOutput(i) = RecordDecoder.DefaultValues(i)
            Next
            If data Is Nothing Then Return 0

            i = 0
            While 1
                If i > UBound(data) Then Exit While

                Dim i64 As Int64

                ' Entries are stored by their own field index, so a repeated index keeps the last
                ' value. An index beyond asOutput throws into the Catch, and fields filled before
                ' that stay set.
                thisk = data(i)
                kt = data(i + 1)
                i = i + 2
                ' An unknown type code moves past only the two header bytes, matching
                ' EncodeValue's header-only entries.
                Select Case kt
                    Case TypeCodes.dtBIT
                        If data(i) = 0 Then asOutput(thisk) = "0" Else asOutput(thisk) = "1"
                        i = i + 1
                    Case TypeCodes.dtBYTE
                        asOutput(thisk) = data(i).ToString
                        i = i + 1
                    Case TypeCodes.dtINT16
                        asOutput(thisk) = ToInt16(data, i).ToString
                        i = i + 2
                    Case TypeCodes.dtINT32
                        asOutput(thisk) = ToInt32(data, i).ToString
                        i = i + 4
                    Case TypeCodes.dtCs64
                        i64 = ToInt64(data, i)
                        asOutput(thisk) = (i64 / 100).ToString
                        i = i + 8
                    Case TypeCodes.dtSing
                        asOutput(thisk) = ToSingle(data, i).ToString
                        i = i + 4
                    Case TypeCodes.dtDoub
                        asOutput(thisk) = ToDouble(data, i).ToString
                        i = i + 8
                    Case TypeCodes.dtINT64
                        asOutput(thisk) = ToInt64(data, i).ToString
                        i = i + 8
                    Case TypeCodes.dtDtime
                        Dim sdd As String = Encoding.UTF8.GetString(data, i, 14)
                        ' Dates are rebuilt through CDate and stored as culture-formatted text;
                        ' date-only values keep just the date, and times keep just the time of
                        ' day.
                        asOutput(thisk) = CDate(sdd.Substring(0, 4) & "-" & sdd.Substring(4, 2) & "-" & sdd.Substring(6, 2) & " " & sdd.Substring(8, 2) & ":" & sdd.Substring(10, 2) & ":" & sdd.Substring(12, 2)).ToString
                        i = i + 14
                    Case TypeCodes.dtSD
                        Dim sdd As String = Encoding.UTF8.GetString(data, i, 8)
                        asOutput(thisk) = CDate(sdd.Substring(0, 4) & "-" & sdd.Substring(4, 2) & "-" & sdd.Substring(6, 2)).Date
                        i = i + 8
                    Case TypeCodes.dtSTIME
                        Dim sdd As String = Encoding.UTF8.GetString(data, i, 6)
                        asOutput(thisk) = CDate(sdd.Substring(0, 2) & ":" & sdd.Substring(2, 2) & ":" & sdd.Substring(4, 2)).TimeOfDay.ToString
                        i = i + 6

                    Case TypeCodes.dtTXT8
                        i32 = data(i)
                        asOutput(thisk) = System.Text.Encoding.UTF8.GetString(data, i + 1, i32)
                        i = i + i32 + 1
                    Case TypeCodes.dtTXT16
                        i32 = ToUInt16(data, i)
                        asOutput(thisk) = System.Text.Encoding.UTF8.GetString(data, i + 2, i32)
                        i = i + i32 + 2
                    Case TypeCodes.dtTXT24
                        ReDim abuff(3)
                        For j = 0 To 2
                            abuff(j) = data(i + j)
                        Next
                        i32 = ToInt32(abuff, 0)
                        asOutput(thisk) = System.Text.Encoding.UTF8.GetString(data, i + 3, i32)
                        i = i + i32 + 3

                End Select

            End While
            Return 1

        Catch ex As Exception
            MessageBox.Show("Corrupted Data")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A negative limit disables the check and returns True; for any other limit the result is
    ''' False.
    ''' </summary>
    Function IsValidStamp(stamp As Byte, limit As Long, isActive As Boolean) As Boolean

        IsValidStamp = False
        If limit < 0 Then Return True

        On Error GoTo er
done:
        Return IsValidStamp
er:

        IsValidStamp = False
        Resume done
    End Function
    ''' <summary>
    ''' The imp_aktif mode always counts as set. Otherwise the sixth character decides, but only
    ''' when flags is longer than six characters, and shorter text counts as set. For example,
    ''' "0000010" is set and "0000000" is not.
    ''' </summary>
    Function IsFlagSet(flags As String, mode As Integer) As Boolean
        Dim s1 As String = "1"
        Select Case mode
            Case TypeCodes.imp_aktif
                s1 = "1"
                Return True
            Case Else
        End Select
        If Len(flags) > 6 Then s1 = Mid(flags, 6, 1)
        Return s1 = "1"

    End Function

    ''' <summary>
    ''' Returns a day number, as ToDayNumber counts them, kept encrypted in the first tt row with
    ''' d=0 and p=3 and decrypted with that row's a as counter. When no row exists or its text is
    ''' not numeric, yesterday's day number is returned and saved as the number, Chr(17) and "0".
    ''' </summary>
    Public Function GetLastRunStamp() As Int64
        Dim crypto As New CryptoHelper
        Dim recKey As ULong = 0
        Dim b8 As Byte()
        Dim found As Boolean
        Dim s1 As String = ""
        Dim s As String = "select a,b from tt where d=0 and p=3 limit 1;"
        Dim ds1 As DataTable = Database.SelectSq(s, "")
        If ds1.Rows.Count > 0 Then
            Dim dr1 As DataRow = ds1.Rows(0)
            recKey = dr1.Item("a")
            b8 = crypto.DecryptBytesWithCounter(dr1.Item("b").ToString, recKey)
            ' The saved text is the number, Chr(17) and a flag; the number is the part before Chr(17).
            If b8 IsNot Nothing Then s1 = Split(System.Text.Encoding.UTF8.GetString(b8), Chr(17))(0)


            dr1 = Nothing
        End If
        If IsNumeric(s1) Then
            GetLastRunStamp = s1
            found = True
        Else
            GetLastRunStamp = ToDayNumber(DateAdd(DateInterval.Day, -1, Now.Date))

        End If

        If Not found Then

            GetLastRunStamp = ToDayNumber(DateAdd(DateInterval.Day, -1, Now.Date))


            ' A row found with unreadable text keeps its key; otherwise a new key is taken, and
            ' that key also serves as the encryption counter below.
            If recKey = 0 Then recKey = Database.NewKey()

            Dim s2 As String = EncryptText(GetLastRunStamp.ToString & Chr(17) & "0", recKey)
            s = Database.BuildSaveSql("b='" & s2 & "'", recKey, TypeCodes.imp_extdata, 0, 0)
            Database.ExecuteSql(s, True)




        End If
        ds1 = Nothing
    End Function

End Module
