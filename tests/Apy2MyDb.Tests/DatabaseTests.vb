''' <summary>
''' These tests need a reachable MariaDB with table tt, reached through the registry's
''' ConnectionString. They save rows with BuildSaveSql and ExecuteSql, then read them back through
''' LoadRecordRow, SelectSq and GetLastRunStamp.
''' </summary>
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
        ' A key that no row has yields Nothing.
        Assert.Null(LoadRecordRow(key + 1000UL))
    End Sub

    <Fact>
    Sub FailingStatementShowsTheBoxAndGivesMinusOne()
        Dim result As Integer
        Assert.Equal(1, CloseBoxes(Sub() result = Database.ExecuteSql("select * from no_such_table", True)))
        Assert.Equal(-1, result)
    End Sub

    <Fact>
    Sub LastRunStampIsSavedAndReadBack()
        ' Deleting the stamp rows makes GetLastRunStamp create one. That first call returns
        ' yesterday's day number and leaves exactly one row with d=0 and p=3.
        Database.ExecuteSql("delete from tt where d=0 and p=3", True)
        Assert.Equal(CLng(ToDayNumber(Now.Date.AddDays(-1))), GetLastRunStamp())
        Dim rows As DataTable = Database.SelectSq("select a from tt where d=0 and p=3", "")
        Assert.Equal(1, rows.Rows.Count)
        Dim key As ULong = rows.Rows(0)("a")
        ' After the row is overwritten with "12345", Chr(17) and "0" under its own key, the stamp
        ' reads back as 12345.
        Database.ExecuteSql(Database.BuildSaveSql("b='" & EncryptText("12345" & Chr(17) & "0", key) & "'", key, 3, 0, 0), True)
        Assert.Equal(12345L, GetLastRunStamp())
    End Sub
End Class
