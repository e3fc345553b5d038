Namespace ASP

    ''' <summary>The application of the site (Global.asax): every session starts with this node's passive setting.</summary>
    Public Class global_asax
        Inherits HttpApplication

        Protected Sub Session_Start(sender As Object, e As EventArgs)
            Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("PassiveNode"))
        End Sub
    End Class

End Namespace
