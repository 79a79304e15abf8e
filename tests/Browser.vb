Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySqlConnector

' Drives the running page over HTTP the way a browser does: one session, the form's fields posted back.
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/"
    Public Const PageUrl As String = Site & "BloodBank/BBLabResultView.aspx"
    Private ReadOnly client As HttpClient = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Html As String

    Public Function Open(ByVal url As String) As String
        Html = client.GetStringAsync(url).Result
        Return Html
    End Function

    ' Clicks the control: a submit button posts its name, any other control goes through __doPostBack. Changes are name=value.
    Public Function Click(ByVal control As String, ByVal ParamArray changes() As String) As String
        Dim form As Dictionary(Of String, String) = Fields()
        For Each change As String In changes
            form(change.Split("="c)(0)) = change.Substring(change.IndexOf("="c) + 1)
        Next
        If Html.Contains("type=""submit"" name=""" & control & """") Then
            form(control) = "x"
        Else
            form("__EVENTTARGET") = control
        End If
        Html = client.PostAsync(PageUrl, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ' The value of the named field in the page now.
    Public Function Fields() As Dictionary(Of String, String)
        Dim form As Dictionary(Of String, String) = New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input([^>]*)>")
            Dim name As Match = Regex.Match(input.Value, " name=""([^""]*)""")
            Dim value As Match = Regex.Match(input.Value, " value=""([^""]*)""")
            If name.Success AndAlso Regex.IsMatch(input.Value, "type=""(hidden|text)""") Then
                form(name.Groups(1).Value) = WebUtility.HtmlDecode(value.Groups(1).Value)
            End If
        Next
        For Each sel As Match In Regex.Matches(Html, "<select name=""([^""]*)""[\s\S]*?selected=""selected"" value=""([^""]*)""")
            form(sel.Groups(1).Value) = sel.Groups(2).Value
        Next
        Return form
    End Function

    ' The look-up page method, as the page's script posts to it.
    Public Function LoadAjax(ByVal type As String, ByVal filter As String) As String
        Dim body As String = "{""paramData"":{""Type"":""" & type & """,""sFilter"":""" & filter & """}}"
        Dim content As StringContent = New StringContent(body, Encoding.UTF8, "application/json")
        Return Regex.Unescape(client.PostAsync(PageUrl & "/LoadAjax", content).Result.Content.ReadAsStringAsync().Result)
    End Function

    ' Runs SQL on the page's database; values fill the ? marks in order.
    Public Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using connection As MySqlConnection = New MySqlConnection("Server=127.0.0.1;Database=bloodbank;User ID=bloodbank;Password=bloodbank")
            connection.Open()
            Dim command As MySqlCommand = New MySqlCommand(sql, connection)
            For Each value As Object In values
                command.Parameters.Add(New MySqlParameter With {.Value = value})
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
