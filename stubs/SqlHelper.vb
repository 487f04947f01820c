' Stand-in for SqlHelper, Microsoft's data access block, which no registry serves. It runs the
' named stored procedure on MariaDB through MySqlConnector, each parameter passed by its name.
Imports System.Data.SqlClient
Imports MySqlConnector

Namespace Global.Microsoft.ApplicationBlocks.Data
    Public NotInheritable Class SqlHelper

        ' Opens the connection and gives the command with the parameters copied over by name.
        Private Shared Function CreateCommand(ByVal connection As MySqlConnection, ByVal commandType As CommandType, ByVal commandText As String, ByVal commandParameters() As SqlParameter) As MySqlCommand
            Dim command As New MySqlCommand(commandText, connection)
            command.CommandType = commandType
            For Each parameter As SqlParameter In commandParameters
                command.Parameters.AddWithValue(parameter.ParameterName, parameter.Value)
            Next
            connection.Open()
            Return command
        End Function

        ' Closing the reader closes its connection.
        Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As IDataReader
            Dim connection As New MySqlConnection(connectionString)
            Try
                Return CreateCommand(connection, commandType, commandText, commandParameters).ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Dispose()
                Throw
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As Integer
            Using connection As New MySqlConnection(connectionString)
                Return CreateCommand(connection, commandType, commandText, commandParameters).ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function ExecuteScalar(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray commandParameters() As SqlParameter) As Object
            Using connection As New MySqlConnection(connectionString)
                Return CreateCommand(connection, commandType, commandText, commandParameters).ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
