' Starts ./start on spare ports for the tests and stops it afterwards.
Public Class Site
    Implements IDisposable

    Public ReadOnly BaseUrl As String
    ''' <summary>
    ''' The bash process running the start script; Dispose signals it by its id.
    ''' </summary>
    Private ReadOnly Server As Process

    Public Sub New()
        Dim root As String = AppContext.BaseDirectory
        ' Climbs from the test binaries' folder to the first ancestor holding the start script,
        ' which is then run from there.
        Do Until IO.File.Exists(IO.Path.Combine(root, "start"))
            root = IO.Path.GetDirectoryName(root)
        Loop
        ' Port 0 lets the system assign two free ports, read from LocalEndpoint once the listeners
        ' are started; they stop again before launch so the site can bind them.
        Dim ports = {New Sockets.TcpListener(IPAddress.Loopback, 0), New Sockets.TcpListener(IPAddress.Loopback, 0)}
        Dim info As New ProcessStartInfo("bash", "start") With {.WorkingDirectory = root}
        For Each listener In ports
            listener.Start()
        Next
        info.Environment("PORT") = CType(ports(0).LocalEndpoint, IPEndPoint).Port.ToString()
        info.Environment("FCGI_PORT") = CType(ports(1).LocalEndpoint, IPEndPoint).Port.ToString()
        For Each listener In ports
            listener.Stop()
        Next
        BaseUrl = "http://127.0.0.1:" & info.Environment("PORT") & "/"
        Server = Process.Start(info)
        Using client As New HttpClient()
            ' Polls the login page every half second up to 600 times, about five minutes; a
            ' refused connection surfaces from .Result as an AggregateException.
            For attempt As Integer = 1 To 600
                Try
                    If client.GetAsync(BaseUrl & "Login.aspx").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        ' A constructor that throws leaves no fixture to dispose later, so the server is stopped
        ' here.
        Dispose()
        Throw New TimeoutException("The site did not start at " & BaseUrl)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & Server.Id).WaitForExit()
        Server.WaitForExit()
    End Sub
End Class

' A user's browser: keeps its cookies and posts the page's form back with its hidden fields.
Public Class Browser
    ''' <summary>
    ''' HttpClient's default handler keeps cookies and follows redirects, so the sign-in cookie
    ''' persists across requests.
    ''' </summary>
    Private ReadOnly Client As New HttpClient()
    Public Url As Uri
    Public Page As String

    Public Sub Open(ByVal address As String)
        Load(Client.GetAsync(address).Result)
    End Sub

    Public Sub Submit(ByVal fields As Dictionary(Of String, String))
        For Each hidden As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            ' TryAdd keeps the caller's values, such as __EVENTTARGET, over the page's hidden
            ' ones.
            fields.TryAdd(hidden.Groups(1).Value, WebUtility.HtmlDecode(hidden.Groups(2).Value))
        Next
        Load(Client.PostAsync(Url, New FormUrlEncodedContent(fields)).Result)
    End Sub

    Private Sub Load(ByVal response As HttpResponseMessage)
        ' This is the final URI after any redirects, and the next Submit posts back to it.
        Url = response.RequestMessage.RequestUri
        Page = response.Content.ReadAsStringAsync().Result
    End Sub
End Class
