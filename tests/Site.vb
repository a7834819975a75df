' Starts the site as ./start does, on a new copy of the sample database, and stops it at the end.
Public Class Site
    Implements IDisposable

    Public Const Url As String = "http://127.0.0.1:8080/admin/passwordresetportal/reporting/"
    Private ReadOnly Server As Process

    Public Sub New()
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
        File.Delete(Path.Combine(root, "src/App_Data/site.db"))
        Server = Process.Start(New ProcessStartInfo("bash", "start") With {.WorkingDirectory = root, .UseShellExecute = False})
        For i As Integer = 1 To 120
            Try
                If Client("admin").GetAsync(Url & "default.aspx").Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        Dispose()
        Throw New TimeoutException("The site did not start.")
    End Sub

    ' A browser signed in as one of the sample accounts, keeping its own session cookie. Redirects are
    ' followed by Follow, since the client drops the sign-in on a redirect.
    Public Shared Function Client(ByVal account As String) As HttpClient
        Dim browser As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        browser.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(account & ":sample")))
        Return browser
    End Function

    Public Shared Function Follow(ByVal browser As HttpClient, ByVal response As HttpResponseMessage) As HttpResponseMessage
        Return browser.GetAsync(New Uri(response.RequestMessage.RequestUri, response.Headers.Location)).Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", Server.Id.ToString).WaitForExit()
        Server.WaitForExit()
    End Sub
End Class
