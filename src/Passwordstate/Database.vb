Namespace Passwordstate

    ''' <summary>Runs SQL through the provider that the connection string names, values as parameters @p0, @p1...</summary>
    Friend Module Database

        Private Function CreateCommand(sql As String, values() As Object) As DbCommand
            Dim setting = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString")
            Dim connection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
            connection.ConnectionString = setting.ConnectionString
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = sql
            For index = 0 To values.Length - 1
                Dim parameter = command.CreateParameter()
                parameter.ParameterName = "@p" & index
                parameter.Value = values(index)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using command = CreateCommand(sql, values), connection = command.Connection
                Dim table As New DataTable
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        Function Execute(sql As String, ParamArray values() As Object) As Integer
            Using command = CreateCommand(sql, values), connection = command.Connection
                Return command.ExecuteNonQuery()
            End Using
        End Function

    End Module

End Namespace
