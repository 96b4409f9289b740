Imports System.Data.SqlClient
Imports System.Reflection

Namespace DAL
    ''' <summary>
    ''' Runs stored procedures and SQL text on SQL Server for the business objects. Each call opens its own
    ''' connection, except ExecuteReader, whose reader closes the connection when it is closed, and the
    ''' transaction form, which runs on the transaction's connection. Nothing slots in a parameter array are
    ''' skipped and a parameter with no value goes as NULL. A parameter belongs to one command at a time and some
    ''' callers send one array twice (the two-phase payments), so every call lets its parameters go when it is done.
    ''' </summary>
    Public NotInheritable Class SqlHelper

        Private Shared Function PrepareCommand(ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal commandType As CommandType, ByVal commandText As String, ByVal commandParameters As SqlParameter()) As SqlCommand
            Dim command As New SqlCommand(commandText, connection, transaction)
            command.CommandType = commandType
            If commandParameters IsNot Nothing Then
                For Each parameter As SqlParameter In commandParameters
                    If parameter Is Nothing Then Continue For
                    If parameter.Value Is Nothing Then parameter.Value = DBNull.Value
                    command.Parameters.Add(parameter)
                Next
            End If
            Return command
        End Function

        ''' <summary>
        ''' The value form: the callers hand SqlParameter objects, of which only the name and the value
        ''' are taken, so a value keeps its own type whatever the parameter was declared as.
        ''' </summary>
        Private Shared Function ValueParameters(ByVal parameterValues As Object()) As SqlParameter()
            Dim result As New List(Of SqlParameter)
            If parameterValues IsNot Nothing Then
                For Each value As Object In parameterValues
                    Dim parameter As SqlParameter = TryCast(value, SqlParameter)
                    If parameter IsNot Nothing Then result.Add(New SqlParameter(parameter.ParameterName, If(parameter.Value, DBNull.Value)))
                Next
            End If
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Mono's SqlException.Message puts the server's text after its own message ("001" &amp; vbLf &amp;
        ''' "001"), and the callers compare Message with codes such as "001". With its own message set to
        ''' Mono's placeholder, the getter returns the errors' text alone.
        ''' </summary>
        Private Shared Function Corrected(ByVal ex As SqlException) As SqlException
            Dim field As FieldInfo = GetType(Exception).GetField("_message", BindingFlags.NonPublic Or BindingFlags.Instance)
            If field IsNot Nothing Then field.SetValue(ex, "SQL Exception has occured.")
            Return ex
        End Function

        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As Integer
            Try
                Using connection As New SqlConnection(connectionString)
                    connection.Open()
                    Dim command As SqlCommand = PrepareCommand(connection, Nothing, commandType, commandText, commandParameters)
                    ExecuteNonQuery = command.ExecuteNonQuery()
                    command.Parameters.Clear()
                End Using
            Catch ex As SqlException
                Throw Corrected(ex)
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues() As Object) As Integer
            Return ExecuteNonQuery(connectionString, CommandType.StoredProcedure, spName, ValueParameters(parameterValues))
        End Function

        Public Shared Function ExecuteScalar(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As Object
            Try
                Using connection As New SqlConnection(connectionString)
                    connection.Open()
                    Dim command As SqlCommand = PrepareCommand(connection, Nothing, commandType, commandText, commandParameters)
                    ExecuteScalar = command.ExecuteScalar()
                    command.Parameters.Clear()
                End Using
            Catch ex As SqlException
                Throw Corrected(ex)
            End Try
        End Function

        Public Shared Function ExecuteScalar(ByVal transaction As SqlTransaction, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As Object
            Try
                Dim command As SqlCommand = PrepareCommand(transaction.Connection, transaction, commandType, commandText, commandParameters)
                ExecuteScalar = command.ExecuteScalar()
                command.Parameters.Clear()
            Catch ex As SqlException
                Throw Corrected(ex)
            End Try
        End Function

        Public Shared Function ExecuteScalar(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues() As Object) As Object
            Return ExecuteScalar(connectionString, CommandType.StoredProcedure, spName, ValueParameters(parameterValues))
        End Function

        Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As SqlDataReader
            Dim connection As New SqlConnection(connectionString)
            Try
                connection.Open()
                Dim command As SqlCommand = PrepareCommand(connection, Nothing, commandType, commandText, commandParameters)
                ExecuteReader = command.ExecuteReader(CommandBehavior.CloseConnection)
                command.Parameters.Clear()
            Catch ex As SqlException
                connection.Dispose()
                Throw Corrected(ex)
            Catch
                connection.Dispose()
                Throw
            End Try
        End Function

        Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues() As Object) As SqlDataReader
            Return ExecuteReader(connectionString, CommandType.StoredProcedure, spName, ValueParameters(parameterValues))
        End Function

        Public Shared Function ExecuteDataset(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As DataSet
            Try
                Using connection As New SqlConnection(connectionString)
                    connection.Open()
                    Dim dataSet As New DataSet()
                    Dim command As SqlCommand = PrepareCommand(connection, Nothing, commandType, commandText, commandParameters)
                    Using adapter As New SqlDataAdapter(command)
                        adapter.Fill(dataSet)
                    End Using
                    command.Parameters.Clear()
                    Return dataSet
                End Using
            Catch ex As SqlException
                Throw Corrected(ex)
            End Try
        End Function

    End Class
End Namespace
