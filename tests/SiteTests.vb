''' <summary>
''' Drives the site started by "./site start" on http://127.0.0.1:8080/ and reads the event-log
''' folder and the debug-info file. Application state lives as long as the site, so each test
''' records its own error first.
''' </summary>
Public Class SiteTests

    Private Const Site As String = "http://127.0.0.1:8080"
    Private Const ErrorPage As String = "/error/generalerror.aspx"
    Private Const ConnectionFailure As String = "/SQL Server does not exist or access denied.aspx"
    ''' <summary>
    ''' Root is four folders above the test binary's folder; the event-log folder and the debug-info
    ''' file below are located from it.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Private Shared ReadOnly EventLogFolder As String = Path.Combine(Root, ".run/eventlog/Application")
    Private Shared ReadOnly DebugInfoFile As String = Path.Combine(Root, "src/App_Data/debuginfo.log")

    ''' <summary>
    ''' Redirects are not followed, so AssertRedirect can read the 302 status and its Location
    ''' header. The cookie container keeps one session across a test's requests.
    ''' </summary>
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()})
    ''' <summary>
    ''' Holds the event-log file paths that existed at the last MarkLogs call.
    ''' </summary>
    Private eventLogSeen As String()
    ''' <summary>
    ''' Holds the debug-info file's length at the last MarkLogs call, or 0 when the file was
    ''' missing, so that the whole file counts as new.
    ''' </summary>
    Private debugInfoSeen As Long

    Private Function Visit(ByVal url As String) As HttpResponseMessage
        Return Client.GetAsync(Site & url).Result
    End Function

    Private Function EventLogFiles() As String()
        ' A missing folder gives an empty array, so Except still works before anything has been
        ' logged.
        Return If(Directory.Exists(EventLogFolder), Directory.GetFiles(EventLogFolder, "*.log"), New String() {})
    End Function

    Private Sub MarkLogs()
        eventLogSeen = EventLogFiles()
        debugInfoSeen = If(File.Exists(DebugInfoFile), New FileInfo(DebugInfoFile).Length, 0)
    End Sub

    ''' <summary>The event-log entries written since MarkLogs.</summary>
    Private Function NewEventLogEntries() As String()
        ' Each event-log entry is its own file, so new entries are the paths that were absent at
        ' MarkLogs. A file rewritten in place would not be counted.
        Return EventLogFiles().Except(eventLogSeen).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>The debug-info entries written since MarkLogs, each starting with its time.</summary>
    Private Function NewDebugInfoEntries() As String()
        If Not File.Exists(DebugInfoFile) Then Return New String() {}
        ' The text before the mark is skipped, leaving only what was appended after it.
        Dim text As String = File.ReadAllText(DebugInfoFile).Substring(CInt(debugInfoSeen))
        ' The zero-width lookahead splits at each line that starts with a timestamp and a tab, the
        ' format AddDebugInfoDataNoRedirect writes. A multi-line stack trace therefore stays
        ' inside its entry: "T1\tError\t..\n  at X\nT2\t.." gives two entries. The empty piece
        ' before the first match is dropped.
        Return Regex.Split(text, "(?m)^(?=\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\t)").Where(Function(s) s <> "").ToArray()
    End Function

    ''' <summary>The recorded error is cleared: the page opened again stays and logs nothing.</summary>
    Private Sub AssertErrorIsCleared()
        ' Marking first means only what the next visit writes is counted.
        MarkLogs()
        Assert.Equal(HttpStatusCode.OK, Visit(ErrorPage).StatusCode)
        Assert.Empty(NewEventLogEntries())
        Assert.Empty(NewDebugInfoEntries())
    End Sub

    Private Shared Sub AssertRedirect(ByVal response As HttpResponseMessage, ByVal url As String)
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' OriginalString keeps the relative path exactly as the site sent it.
        Assert.Equal(url, response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub UnhandledErrorSendsTheBrowserToTheErrorPage()
        ' The missing page throws in the site, and Application_Error answers with the redirect.
        AssertRedirect(Visit("/no-such-page.aspx"), ErrorPage)
    End Sub

    <Fact>
    Public Sub ErrorPageRenders()
        ' Records a connection-failure error first, because that is the case in which the error
        ' page stays and renders.
        Visit(ConnectionFailure)
        Dim page As String = Visit(ErrorPage).Content.ReadAsStringAsync().Result
        ' Head: stylesheet, jQuery, title, the styling from ReturnCSSStyling, then the Close_Window script.
        Assert.Matches("(?s)<head>.*stylesheet-8000\.css.*jquery-1\.9\.1\.min\.js.*<title>.*<style type=""text/css"">.*function Close_Window\(\).*window\.opener.*#popupFooter.*</head>", page)
        Assert.Contains("ScriptResource.axd", page)
        Assert.Matches("<div id=""MainPanel"" class=""mainPanel""", page)
        Assert.Matches("(?s)<div class=""title""><img id=""Image2"" src=""[^""]*images/black-error-16\.png""[^>]*>&nbsp;General Error</div>", page)
        Assert.Matches("(?s)<div id=""NormalErrorMessage"">\s*<p>An error has occurred\..*event log.*debug log.*administrator.*</p>\s*</div>", page)
        Assert.Matches("(?s)<div class=""popupFooter"" id=""popupFooter"" style=""display: none;"">\s*<a id=""CloseButton"" class=""stLink2"" onclick=""Close_Window\(\);""[^>]*>Close</a>", page)
        For Each url As String In {"/App_Themes/stylesheet-8000.css", "/images/black-error-16.png", "/App_JScript/jquery-1.9.1.min.js"}
            Assert.Equal(HttpStatusCode.OK, Visit(url).StatusCode)
        Next
    End Sub

    <Fact>
    Public Sub RecordedErrorIsWrittenToEventLogAndDebugInfo()
        Visit("/no-such-page.aspx")
        ' Marks after the failing request, so only entries written by opening the error page are
        ' counted.
        MarkLogs()
        ' Any error other than a database-connection failure sends a visitor without a session on.
        AssertRedirect(Visit(ErrorPage), "/sessionendprep.aspx")
        ' The expected details are the message and the stack trace, joined by ", StackTrace = ".
        Dim details As String = "The file '/no-such-page.aspx' does not exist., StackTrace =   at System.Web."
        Assert.Contains("Error Code = " & details, Assert.Single(NewEventLogEntries()))
        ' The fields are tab-separated in the order time, type, title, details.
        Assert.Contains(vbTab & "Error" & vbTab & "General Error" & vbTab & details, Assert.Single(NewDebugInfoEntries()))
        AssertErrorIsCleared()
    End Sub

    <Fact>
    Public Sub MissingSqlClientDriverGoesToItsHelpPageUnlogged()
        ' Requesting this name puts SQLNCLI11 into the recorded error message.
        Visit("/SQLNCLI11.aspx")
        MarkLogs()
        AssertRedirect(Visit(ErrorPage), "/help/sqlclient.aspx")
        Assert.Empty(NewEventLogEntries())
        Assert.Empty(NewDebugInfoEntries())
        AssertErrorIsCleared()
    End Sub

    <Fact>
    Public Sub DatabaseConnectionFailureStaysOnThePageAndIsLoggedOnce()
        Visit(ConnectionFailure)
        MarkLogs()
        Assert.Equal(HttpStatusCode.OK, Visit(ErrorPage).StatusCode)
        ' Exactly one entry in each store shows the error was logged once.
        Assert.Single(NewEventLogEntries())
        Assert.Single(NewDebugInfoEntries())
        AssertErrorIsCleared()
    End Sub

    <Fact>
    Public Sub CloseClosesThePageOpenedAsAPopup()
        Visit(ConnectionFailure)
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking", "--no-first-run")
        Using driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            ' Opening the page with window.open gives it an opener, which the Close_Window script
            ' uses.
            driver.ExecuteScript("window.open('" & Site & ErrorPage & "')")
            Dim wait As New Support.UI.DefaultWait(Of IWebDriver)(driver) With {.Timeout = TimeSpan.FromSeconds(15)}
            wait.Until(Function(d) d.WindowHandles.Count = 2)
            driver.SwitchTo().Window(driver.WindowHandles(1))
            ' The footer is served with display: none, so the wait polls until the Close button
            ' becomes visible.
            Dim close As IWebElement = wait.Until(Function(d) d.FindElements(By.Id("CloseButton")).FirstOrDefault(Function(e) e.Displayed))
            close.Click()
            ' Success means the popup closed itself, leaving only the first window.
            wait.Until(Function(d) d.WindowHandles.Count = 1)
        End Using
    End Sub

End Class
