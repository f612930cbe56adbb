Imports MySqlConnector

''' <summary>
''' Data access on MariaDB. The connection string is the registry setting "ConnectionString".
''' </summary>
Public Module Database
    Private Function Connect() As MySqlConnection
        Dim conn As New MySqlConnection(EnsureRegistryValue("ConnectionString", "Server=localhost;Database=apy2mydb;User ID=apy2mydb;Password=apy2mydb"))
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' The rows of the query in a DataTable named tableName.
    ''' </summary>
    Function SelectSq(sql As String, tableName As String) As DataTable
        Dim table As New DataTable(tableName)
        Using conn As MySqlConnection = Connect(), adapter As New MySqlDataAdapter(sql, conn)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    ''' <summary>
    ''' Runs one statement and returns the rows it changed. On failure it shows the message and
    ''' returns -1 when showError is set; otherwise the exception goes to the caller.
    ''' </summary>
    Function ExecuteSql(sql As String, showError As Boolean) As Integer
        Try
            Using conn As MySqlConnection = Connect(), cmd As New MySqlCommand(sql, conn)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception When showError
            MsgBox(ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' A key not yet used in tt: the largest key plus one.
    ''' </summary>
    Function NewKey() As ULong
        Using conn As MySqlConnection = Connect(), cmd As New MySqlCommand("select coalesce(max(a), 0) + 1 from tt", conn)
            Return Convert.ToUInt64(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' The statement that saves row key of tt with fields (such as b='...') and p, d and c, whether
    ''' or not the row exists.
    ''' </summary>
    Function BuildSaveSql(fields As String, key As ULong, p As Integer, d As Integer, c As Integer) As String
        Dim values As String = fields & ", p=" & p & ", d=" & d & ", c=" & c
        Return "insert into tt set a=" & key & ", " & values & " on duplicate key update " & values & ";"
    End Function
End Module
