Public Class DatabaseTests
    <Fact>
    Sub SavedValuesComeBackThroughLoadRecordRow()
        Dim key As ULong = Database.NewKey()
        Dim types As Byte() = {TypeCodes.dtTEXT, TypeCodes.dtINT32}
        Dim b As String = EncryptValues({"hello", "42"}, types, key)
        Assert.Equal(1, Database.ExecuteSql(Database.BuildSaveSql("b='" & b & "'", key, 0, 1, 0), True))
        RecordDecoder.ColumnNames = New String(1) {}
        RecordDecoder.DefaultValues = {"", ""}
        Dim row As DataRow = LoadRecordRow(key)
        Assert.Equal(key, CULng(row("a")))
        Assert.Equal({"hello", "42"}, RecordDecoder.ColumnNames)
        Assert.Null(LoadRecordRow(key + 1000UL))
    End Sub

    <Fact>
    Sub FailingStatementShowsTheBoxAndGivesMinusOne()
        Dim result As Integer
        Assert.Equal(1, CloseBoxes(Sub() result = Database.ExecuteSql("select * from no_such_table", True)))
        Assert.Equal(-1, result)
    End Sub
End Class
