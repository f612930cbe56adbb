' Packs a text, a whole number and a date from the command line, saves them as a row of tt and
' prints the fields read back from the database.
Module Program
    Sub Main(args As String())
        Dim types As Byte() = {TypeCodes.dtTEXT, TypeCodes.dtINT64, TypeCodes.dtSD}
        Dim key As ULong = Database.NewKey()
        Dim b As String = EncryptValues(args, types, key)
        Database.ExecuteSql(Database.BuildSaveSql("b='" & b & "'", key, 0, 0, 0), True)

        RecordDecoder.ColumnNames = New String(types.Length - 1) {}
        RecordDecoder.DefaultValues = New String(types.Length - 1) {}
        LoadRecordRow(key)
        Console.WriteLine("Row " & key & ":")
        For Each field As String In RecordDecoder.ColumnNames
            Console.WriteLine("  " & field)
        Next
    End Sub
End Module
