Imports MySqlConnector

''' <summary>Reads and prepares the council database behind the running program (MariaDB).</summary>
Public Module Db
    Public Const ConnectionString As String = "Server=127.0.0.1;Port=13306;User ID=torriza;Password=torriza;Database=torriza_council"

    Private Function Command(ByVal connection As MySqlConnection, ByVal sql As String, ByVal args() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, connection)
        For i As Integer = 0 To args.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>Runs sql with the values as @p0, @p1, ...; returns the first column of the first row.</summary>
    Public Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Dim value = Command(connection, sql, args).ExecuteScalar()
            Return If(TypeOf value Is DBNull, Nothing, value)
        End Using
    End Function

    ''' <summary>Runs an INSERT with the values as @p0, @p1, ...; returns the new row's id.</summary>
    Public Function Insert(ByVal sql As String, ByVal ParamArray args() As Object) As Long
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Dim cmd = Command(connection, sql, args)
            cmd.ExecuteNonQuery()
            Return cmd.LastInsertedId
        End Using
    End Function
End Module
