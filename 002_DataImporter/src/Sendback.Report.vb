' Reports one application run to a remote endpoint: PerformSendback gathers a fresh GUID, user,
' domain, email address, app name and version, keeps six of them in SendbackPing, and posts all as
' a form. ServerUrl lets an environment variable send the post to another server while keeping the
' path.
Imports System.Net.Http

Partial Public Class sendback

    Async Function PerformSendback() As Task(Of Boolean)
        _params = New Dictionary(Of String, String)
        Dim requestGuid As Guid = Guid.NewGuid()

        _params.Add("guid", requestGuid.ToString)
        _params.Add("user", Environment.UserName)
        _params.Add("domain", Environment.UserDomainName)
        _params.Add("AD_Email", GetEmailAddress())
        _params.Add("state", "1")
        _params.Add("appname", "DataImporter")
        _params.Add("appversion", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)

        ' SendbackPing gets every field except state, in fixed positions 0 to 5.
        SendbackPing(0) = _params.Item("guid")
        SendbackPing(1) = _params.Item("user")
        SendbackPing(2) = _params.Item("domain")
        SendbackPing(3) = _params.Item("AD_Email")
        SendbackPing(4) = _params.Item("appname")
        SendbackPing(5) = _params.Item("appversion")

        Dim httpClient As HttpClient = New HttpClient()
        Dim content As FormUrlEncodedContent = New FormUrlEncodedContent(_params)

        Dim response As HttpResponseMessage = Await httpClient.PostAsync(ServerUrl("https://telemetry.example/dataimporter.php"), content)
        Dim reply As String = Await response.Content.ReadAsStringAsync()

        ' True only for a success status; a failed connection surfaces as an exception from the
        ' awaited call instead.
        Return response.IsSuccessStatusCode
    End Function

    ''' <summary>
    ''' With the environment variable DATAIMPORTER_SERVER set (e.g. http://127.0.0.1:8080), a server
    ''' URL keeps its path and goes to that server instead; without it the URL stays as written.
    ''' </summary>
    Friend Shared Function ServerUrl(ByVal url As String) As String
        Dim server As String = Environment.GetEnvironmentVariable("DATAIMPORTER_SERVER")
        If String.IsNullOrEmpty(server) Then Return url
        ' Trimming the server's trailing slash keeps the path's leading slash from doubling; any
        ' query string in the URL is dropped, since AbsolutePath excludes it.
        Return server.TrimEnd("/"c) & New Uri(url).AbsolutePath
    End Function
End Class
