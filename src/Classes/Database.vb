Namespace Passwordstate

    ''' <summary>Runs SQL through the provider that the connection string names, values as parameters @p0, @p1...</summary>
    Friend Module Database

        ''' <summary>
        ''' Opens a new connection on each call and hands back the rows of the statement's result as
        ''' a DataTable. Batches of several statements, as callers send, run as one command, and a
        ''' batch that selects nothing gives an empty table.
        ''' </summary>
        Function Query(sql As String, ParamArray values() As Object) As DataTable
            Dim setting = ConfigurationManager.ConnectionStrings("PasswordstateConnectionString")
            Using connection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
                connection.ConnectionString = setting.ConnectionString
                connection.Open()
                Dim command = connection.CreateCommand()
                command.CommandText = sql
                For index = 0 To values.Length - 1
                    Dim parameter = command.CreateParameter()
                    ' Each name comes from the argument's position, so values(0) binds @p0. SQL
                    ' that uses @p0 twice gets the same value both times.
                    parameter.ParameterName = "@p" & index
                    parameter.Value = values(index)
                    command.Parameters.Add(parameter)
                Next
                Dim table As New DataTable
                ' Load reads every row while the connection is open, so the returned table stays
                ' usable after Using closes the connection.
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

    End Module

End Namespace
