''' <summary>
''' Each test writes values with one encoder and reads them back with another, in both plain and
''' encrypted form. The plain path is SerializeValues into ParseValues or FindValue, and the
''' encrypted path is EncryptValues into LoadValues or FindStoredValue. The tests then cover wrong
''' keys or counters, truncated input and the withheld-setting flag of LoadSetting. CloseBoxes
''' counts the message boxes a call raises, so a test can assert that a good input shows none and a
''' broken one shows exactly one. Several tests set RecordDecoder.DefaultValues first, because
''' unparsable fields take their text from it.
''' </summary>
Public Class CodecTests
    Private ReadOnly crypto As New CryptoHelper
    Private Shared ReadOnly Types As Byte() = {dtBIT, dtBYTE, dtINT16, dtINT32, dtCs64, dtSing, dtDoub, dtDtime, dtINT64, dtTEXT, dtMEMO, dtSTIME, dtSD, dtTEXT, dtINT32, dtSD}
    Private Shared ReadOnly Values As String() = {"1", "200", "-300", "70000", "12.34", "1.5", "2.25", "2026-01-02 15:04:05", "9000000000", "abc", New String("m"c, 40000), "15:04:05", "2026-01-02", New String("t"c, 70000), "x", "no date"}

    <Fact>
    Sub EncryptTextComesBackWithItsKey()
        Assert.Equal("h" & ChrW(233) & "llo", crypto.DecryptTextWithCounter(EncryptText("h" & ChrW(233) & "llo", 5), 5))
        Assert.Equal("7", crypto.DecryptTextWithCounter(EncryptText("7", 5), 5))
        Assert.Equal("", EncryptText("", 5))
    End Sub

    <Fact>
    Sub EveryTypeComesBackThroughParseValues()
        Dim expected As String() = {"1", "200", "-300", "70000", "12.34", "1.5", "2.25", CDate("2026-01-02 15:04:05").ToString, "9000000000", "abc", Values(10), "15:04:05", CStr(#1/2/2026#), Values(13), "-", "-"}
        RecordDecoder.DefaultValues = Enumerable.Repeat("-", Types.Length).ToArray()
        Dim output(Types.Length - 1) As String
        Dim parsed As Integer
        Assert.Equal(0, CloseBoxes(Sub() parsed = ParseValues(SerializeValues(Values, Types), output)))
        Assert.Equal(1, parsed)
        Assert.Equal(expected, output)
        output = New String(Types.Length - 1) {}
        Assert.Equal(1, LoadValues(EncryptValues(Values, Types, 9), output, 9))
        Assert.Equal(expected, output)
        Assert.Equal("", EncryptValues({"", ""}, {dtINT32, dtTEXT}, 9))
    End Sub

    <Fact>
    Sub FindValueFindsEachTypeByIndex()
        Dim data As Byte() = SerializeValues(Values, Types)
        Dim expected As String() = {"1", "200", "-300", "70000", "12.34", "1.5", "2.25", CDate("2026-01-02 15:04:05").ToString, "9000000000", "abc", Values(10), TimeSerial(15, 4, 5).ToString, #1/2/2026#.ToString, Values(13), "", ""}
        Assert.Equal(0, CloseBoxes(Sub()
                                       For i As Integer = 0 To Types.Length - 1
                                           Assert.Equal(expected(i), FindValue(data, i, 0))
                                       Next
                                   End Sub))
        Dim stored As String = crypto.EncryptWithCounter(data, 4)
        Assert.Equal("abc", FindStoredValue(stored, 9, 4))
        Assert.Equal("", FindStoredValue(stored, 9, 5))
        Dim found As String = Nothing
        Assert.Equal(1, CloseBoxes(Sub() found = FindValue({0, dtINT32, 1}, 0, 0)))
        Assert.Equal("", found)
    End Sub

    <Fact>
    Sub LoadValuesFailures()
        RecordDecoder.DefaultValues = {"", ""}
        Dim output(1) As String
        Assert.Equal(0, LoadValues(EncryptValues({"5"}, {dtINT32}, 3), output, 4))
        Dim result As Integer = -1
        Assert.Equal(1, CloseBoxes(Sub() result = ParseValues({5, dtBIT, 1}, output)))
        Assert.Equal(0, result)
    End Sub

    <Fact>
    Sub LoadSettingWithholdsFlaggedValues()
        Dim flag As Byte
        Dim open As String = EncryptText("A" & Chr(0) & "value", 11)
        Assert.Equal("value", LoadSetting(11, open, flag))
        Assert.Equal(0, flag)
        Dim hidden As String = EncryptText("A" & Chr(1) & "value", 11)
        Assert.Null(LoadSetting(11, hidden, flag))
        Assert.Equal(1, flag)
        Assert.Equal("value", LoadSetting(11, hidden, forceRead:=True))
        AppConfig.DebugMode = True
        Try
            Assert.Equal("value", LoadSetting(11, hidden))
        Finally
            AppConfig.DebugMode = False
        End Try
        Assert.Null(LoadSetting(11, EncryptText("A" & Chr(0), 11)))
        Assert.Null(LoadSetting(11, open, flag, 0))
    End Sub

    <Fact>
    Sub IsFlagSetByMode()
        Assert.True(IsFlagSet("0000000", imp_aktif))
        Assert.False(IsFlagSet("0000000", 2))
        Assert.True(IsFlagSet("00000", 2))
        Assert.True(IsFlagSet("0000010", 2))
    End Sub

    <Fact>
    Sub IntegerFieldsRoundFractions()
        Dim data As Byte() = SerializeValues({"3.7", "-2.2", "1.6", "5000000000.4"}, {dtINT32, dtINT16, dtBYTE, dtINT64})
        Assert.Equal({"4", "-2", "2", "5000000000"}, {0, 1, 2, 3}.Select(Function(i) FindValue(data, i, 0)))
    End Sub
End Class
