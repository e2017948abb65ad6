' A small replacement for Microsoft.ApplicationBlocks.Data (served by no registry), handing on to Npgsql on PostgreSQL, which runs here in place of SQL Server.
Imports Npgsql

Namespace Microsoft.ApplicationBlocks.Data
    Public NotInheritable Class SqlHelper
        Private Sub New()
        End Sub

        ' Calls the function spName with the values as its arguments, by position.
        Private Shared Function Command(ByVal cn As NpgsqlConnection, ByVal spName As String, ByVal values As Object()) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(spName, cn)
            cmd.CommandType = CommandType.StoredProcedure
            If values IsNot Nothing Then
                For Each v As Object In values
                    cmd.Parameters.Add(New NpgsqlParameter() With {.Value = If(v, DBNull.Value)})
                Next
            End If
            Return cmd
        End Function

        ' The caller closes the reader, which closes its connection.
        Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues As Object()) As NpgsqlDataReader
            Dim cn As New NpgsqlConnection(connectionString)
            Try
                cn.Open()
                Return Command(cn, spName, parameterValues).ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal spName As String, ByVal ParamArray parameterValues As Object()) As Integer
            Using cn As New NpgsqlConnection(connectionString)
                cn.Open()
                Return Command(cn, spName, parameterValues).ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
