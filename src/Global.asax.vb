Imports System.Configuration

Namespace ASP
    ' The application class that the page's designer names; src/Global.asax inherits it.
    Public Class global_asax
        Inherits System.Web.HttpApplication

        ' Stands in for the larger program's sign-in, which puts the signed-in user into the session: here from appSettings.
        Public Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
            For Each key As String In {"HoCode", "UserCode", "UserName"}
                Session(key) = ConfigurationManager.AppSettings(key)
            Next
        End Sub
    End Class
End Namespace
