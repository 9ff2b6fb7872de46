''' <summary>
''' Runs the start script of a folder on a port of its own and uses the site over HTTP as a browser
''' does, without following redirects.
''' </summary>
Public Class Site
    Implements IDisposable

    Protected Shared ReadOnly Repo As String = AppContext.BaseDirectory & "../../../../"
    ReadOnly Server As Process
    Public ReadOnly Client As HttpClient

    Public Sub New()
        Me.New(Repo, 18080)
    End Sub

    Protected Sub New(folder As String, port As Integer)
        Client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri($"http://127.0.0.1:{port}/")}
        Server = Process.Start("bash", {folder & "start", port.ToString()})
        Dim deadline = Date.Now.AddMinutes(3)
        Do
            Try
                Client.GetAsync("WebForm1.aspx").Result.EnsureSuccessStatusCode()
                Exit Do
            Catch ex As Exception When Date.Now < deadline And Not Server.HasExited
                Threading.Thread.Sleep(1000)
            Catch
                Dispose()
                Throw
            End Try
        Loop
    End Sub

    ''' <summary>Posts the page back as a click on butError does.</summary>
    Public Function Click(userAgent As String) As HttpResponseMessage
        Dim page = Client.GetStringAsync("WebForm1.aspx").Result
        Dim fields = From m In Regex.Matches(page, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
                     Select New KeyValuePair(Of String, String)(m.Groups(1).Value, m.Groups(2).Value)
        Dim request As New HttpRequestMessage(HttpMethod.Post, "WebForm1.aspx") With {
            .Content = New FormUrlEncodedContent(fields.Append(New KeyValuePair(Of String, String)("butError", "Error")))}
        request.Headers.TryAddWithoutValidation("User-Agent", userAgent)
        Return Client.Send(request)
    End Function

    ''' <summary>The details of the last POST that the trace page lists.</summary>
    Public Function LastPostDetails() As String
        Dim list = Client.GetStringAsync("Trace.aspx").Result
        Return Client.GetStringAsync(Regex.Matches(list, "POST</td><td><a href=""([^""]+)""").Last().Groups(1).Value).Result
    End Function

    ''' <summary>Ends the start script, which ends its servers and removes its nginx folder.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", Server.Id.ToString()).WaitForExit()
        Server.WaitForExit()
    End Sub
End Class

''' <summary>The site copied beside the tests, with tracing off in its Web.config.</summary>
Public Class TracingOffSite
    Inherits Site

    Public Sub New()
        MyBase.New(CopyWithTracingOff(AppContext.BaseDirectory & "tracing-off/"), 18090)
    End Sub

    Shared Function CopyWithTracingOff(folder As String) As String
        Directory.CreateDirectory(folder & "src")
        File.Copy(Repo & "start", folder & "start", True)
        For Each name In Directory.GetFiles(Repo & "src")
            File.WriteAllText(folder & "src/" & Path.GetFileName(name), File.ReadAllText(name).Replace("enabled=""true""", "enabled=""false"""))
        Next
        Return folder
    End Function
End Class
