''' <summary>
''' Puts the connection string that the pages read as Application("strConnect") in place from
''' Web.config's appSettings.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application("strConnect") = System.Configuration.ConfigurationManager.AppSettings("strConnect")
    End Sub
End Class
