' Stand-in for SQL Server's provider behind asp:SqlDataSource, put in its place by web.config's
' tagMapping: the factory comes from the providerName of the connection string that the data source uses.
Namespace Stubs

    Public Class SqlDataSource
        Inherits System.Web.UI.WebControls.SqlDataSource

        Protected Overrides Function GetDbProviderFactory() As DbProviderFactory
            For Each setting As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                If setting.ConnectionString = ConnectionString Then Return DbProviderFactories.GetFactory(setting.ProviderName)
            Next
            Return MyBase.GetDbProviderFactory()
        End Function
    End Class

End Namespace
