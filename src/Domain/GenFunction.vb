Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Domain
    Public Class GenFunction

        ' A session that the sign-in has not filled gets HTTP 401 and no page.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.StatusCode = 401
                context.Response.End()
            End If
        End Sub

        ' Runs the script in the browser after the postback, full or partial; the callers show no meaning for the flag.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal flag As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal arg3 As String, ByVal arg4 As String)
            File.AppendAllText(HostingEnvironment.MapPath("~/App_Data/ErrorLog.txt"),
                DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

        Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function
    End Class
End Namespace
