''' <summary>
''' Builds one record of eight fields by hand and checks the text DecodeRecordFields makes of each.
''' A 300-character text, a two-byte UTF-8 "é", a float 0.5 and a Date stored through ToBinary are
''' among them.
''' </summary>
Public Class RecordDecoderTests
    <Fact>
    Sub DecodesEachFieldType()
        Dim r As New List(Of Byte)(New Byte() {0, 1, 1, 1, 4})
        r.AddRange(BitConverter.GetBytes(-7))
        r.AddRange(New Byte() {2, 10, 255, 44, 1})
        r.AddRange(Enumerable.Repeat(CByte(65), 300))
        r.AddRange(New Byte() {3, 255, 2, &HC3, &HA9})
        r.AddRange(New Byte() {4, 25})
        r.AddRange(BitConverter.GetBytes(1440))
        r.AddRange(New Byte() {5, 22})
        r.AddRange(BitConverter.GetBytes(0.5F))
        r.AddRange(New Byte() {7, 8})
        r.AddRange(BitConverter.GetBytes(New Date(2026, 1, 2, 15, 4, 5).ToBinary()))
        r.AddRange(New Byte() {6, 2, 9})
        Dim data As Byte() = r.ToArray()

        ' Dates and times come out in fixed formats such as "1997-03-21", "12:00" and
        ' "20260102150405", not in the culture's format.
        Dim fields As String() = DecodeRecordFields(data, 8)
        Assert.Equal({"1", "-7", New String("A"c, 300), ChrW(233), "1997-03-21", "12:00", "9", "20260102150405"}, fields)

        Dim decoded As String() = Nothing
        ' Asking for only 3 fields of this 8-field record shows one message box, and the first
        ' three fields still come back.
        Assert.Equal(1, CloseBoxes(Sub() decoded = DecodeRecordFields(data, 3)))
        Assert.Equal({"1", "-7", New String("A"c, 300)}, decoded)
    End Sub
End Class
