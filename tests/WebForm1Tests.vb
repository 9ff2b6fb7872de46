''' <summary>
''' Checks the page and its error button against two running sites shared by the class: one started
''' from the repository, and a copy with tracing disabled. Click posts the page back with a chosen
''' User-Agent, and LastPostDetails then reads the newest POST listed on the trace page.
''' </summary>
Public Class WebForm1Tests
    Implements IClassFixture(Of Site), IClassFixture(Of TracingOffSite)

    ReadOnly Site As Site
    ''' <summary>
    ''' Declared as Site even though the constructor receives the TracingOffSite fixture, because
    ''' only Site members are used.
    ''' </summary>
    ReadOnly TracingOffSite As Site

    Public Sub New(site As Site, tracingOffSite As TracingOffSite)
        Me.Site = site
        Me.TracingOffSite = tracingOffSite
    End Sub

    <Fact>
    Public Sub PageShowsTheErrorButton()
        Assert.Contains("<input type=""submit"" name=""butError""", Site.Client.GetStringAsync("WebForm1.aspx").Result)
    End Sub

    <Fact>
    Public Sub ClickRedirectsToTheTracePageWhichShowsTheWarning()
        Dim response = Site.Click("Mozilla/5.0 (X11; Linux x86_64)")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/Trace.aspx", response.Headers.Location.OriginalString)
        Dim details = Site.LastPostDetails()
        Assert.Contains("<span style=""color:red"">Error</span></td><td><span style=""color:red"">Non-AOL&nbsp;Browser</span>", details)
        Assert.Contains("System.IO.FileNotFoundException", details)
    End Sub

    <Fact>
    Public Sub WarningNamesAnAolBrowser()
        ' The response is ignored, and only the trace entry that this POST adds is checked.
        Site.Click("Mozilla/4.0 (compatible; MSIE 6.0; AOL 9.0; Windows NT 5.1)")
        Assert.Contains("<span style=""color:red"">AOL&nbsp;Browser</span>", Site.LastPostDetails())
    End Sub

    <Fact>
    Public Sub ClickRedirectsWithTracingOffToo()
        ' With ?., a missing Location header makes the comparison fail against Nothing instead of
        ' throwing.
        Assert.Equal("/Trace.aspx", TracingOffSite.Click("Mozilla/5.0 (X11; Linux x86_64)").Headers.Location?.OriginalString)
    End Sub
End Class
