Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports WatchDog
Imports ZALTETIX.Common

''' <summary>
''' Monitoring in the main window: checks of loopback servers saved through
''' SaveResponseMethod, the due rules that getRequests gives, charts and stored pages.
''' </summary>
Public Class MonitoringTests
    ''' <summary>
    ''' A next-check time far ahead keeps a rule from being due, so the window's background server
    ''' leaves it alone.
    ''' </summary>
    Private Const FUTURE As String = "2999-01-01 00:00:00"
    ''' <summary>
    ''' A next-check time long past makes a rule due.
    ''' </summary>
    Private Const PAST As String = "2000-01-01 00:00:00"

    <Fact>
    Public Sub AFailedCheckIsSavedWithItsRowStyleLogLineAndNextCheck()
        Dim db = TestDb.Create()
        ' Nothing listens on this port, so the check fails.
        Dim port = FreePort()
        Dim id = TestDb.AddMonitor(db, "down", "http://127.0.0.1:" & port & "/", 0, port)
        Dim rule = AddRule(db, id, FUTURE)
        Dim f = TestDb.OpenMainForm(db)
        Try
            ' Exactly one item is due: the single rule of the single monitor.
            Dim item = DueItems(f, db).Single()
            ' Perform runs the check and saves its result before returning, as the assertions
            ' straight after rely on.
            item.Perform()

            ' The failed check is stored as ALERT_ERROR against both the monitor and the rule.
            Assert.Equal(CLng(StatusCode.ALERT_ERROR), TestDb.Exec(db, "SELECT StatusCode FROM MonitorResponses WHERE RequestID = ? AND RuleID = ?", id, rule))
            ' ErrorCount becomes 1 and Loaded is cleared, so the monitor can be taken again.
            Assert.Equal(1L, TestDb.Exec(db, "SELECT ErrorCount FROM MonitorRequests WHERE ID = ? AND NOT Loaded", id))
            ' The rule's next check is moved past the current local time.
            Assert.Equal(1L, TestDb.Exec(db, "SELECT dtNextCheck > datetime('now', 'localtime') FROM MonitorRules WHERE ID = ?", rule))
            Assert.Equal("error", f.gridMonitors.Rows(1).Style.Name)
            Dim log = f.gridLog.Rows(f.gridLog.Rows.Count - 1)
            ' The last log line names the URL and then starts its result part; what follows
            ' depends on how the connection failed.
            Assert.StartsWith("URL: http://127.0.0.1:" & port & "/, result: ", CStr(log(1)))
            Assert.Equal("error", log.Style.Name)
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Theory>
    <InlineData(StatusCode.ALERT_ERROR, "error", "error")>
    <InlineData(StatusCode.ERROR, "error", "error")>
    <InlineData(StatusCode.SEND_ALERT_ERROR, "error", "error")>
    <InlineData(StatusCode.SEND_ERROR, "error", "error")>
    <InlineData(StatusCode.SEND_ALERT_CHANGE, "alert", "warning")>
    <InlineData(StatusCode.OK, "Normal", "Normal")>
    <InlineData(StatusCode.SERVICE_RESTORED, "Normal", "Normal")>
    Public Sub EachStatusGivesItsRowStyleAndLogLevel(ByVal code As StatusCode, ByVal rowStyle As String, ByVal logStyle As String)
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "web", "http://127.0.0.1:9/", 0, 9)
        Dim rule = AddRule(db, id, FUTURE)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim item = NewItem(f, id, rule)
            item.Response.StatusCode = code
            f.SaveResponseMethod(item)

            ' Row 1 is the monitor, and the last gridLog row is the line just written.
            Assert.Equal(rowStyle, f.gridMonitors.Rows(1).Style.Name)
            Assert.Equal(logStyle, f.gridLog.Rows(f.gridLog.Rows.Count - 1).Style.Name)
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub GetRequestsGivesOnlyTheDueRulesOfActiveMonitorsNotLoaded()
        Dim db = TestDb.Create()
        Dim due = TestDb.AddMonitor(db, "due", "http://127.0.0.1:9/", 0, 9)
        Dim dueRule = AddRule(db, due, FUTURE)
        Dim later = TestDb.AddMonitor(db, "later", "http://127.0.0.1:9/", 0, 9)
        AddRule(db, later, FUTURE)
        Dim inactive = TestDb.AddMonitor(db, "inactive", "http://127.0.0.1:9/", 0, 9)
        AddRule(db, inactive, FUTURE)
        Dim loaded = TestDb.AddMonitor(db, "loaded", "http://127.0.0.1:9/", 0, 9)
        AddRule(db, loaded, FUTURE)
        Dim f = TestDb.OpenMainForm(db)
        Try
            ' Made due after the window has started, so its background server takes none of them.
            TestDb.Exec(db, "UPDATE MonitorRules SET dtNextCheck = ? WHERE RequestID <> ?", PAST, later)
            ' The inactive monitor is due too but must be skipped for its IsActive flag alone.
            TestDb.Exec(db, "UPDATE MonitorRequests SET IsActive = 0 WHERE ID = ?", inactive)
            TestDb.Exec(db, "UPDATE MonitorRequests SET Loaded = 1 WHERE ID = ?", loaded)
            ' An inactive rule of the due monitor, also due, must not be given.
            TestDb.Exec(db, "INSERT INTO MonitorRules (RequestID, IsActive, StartTime, EndTime, dtNextCheck) VALUES (?, 0, ?, ?, ?)", due, PAST, PAST, PAST)

            ' Should give only monitors that are active and not Loaded and that have an active
            ' rule whose next check has passed.
            Dim items = f.GetMonitoredRequestsMethod()

            Assert.Equal({due}, items.Select(Function(i) i.Request.ID))
            Assert.Equal(dueRule, items(0).Rule.ID)
            ' Taking the item marks its monitor Loaded, so it is not given out twice.
            Assert.Equal(True, TestDb.Exec(db, "SELECT Loaded FROM MonitorRequests WHERE ID = ?", due))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub ChartsShowTheSelectedMonitorAndFollowEachNewResult()
        Dim db = TestDb.Create()
        Dim up = TestDb.AddMonitor(db, "up", "http://127.0.0.1:9/", 0, 9)
        Dim down = TestDb.AddMonitor(db, "down", "http://127.0.0.1:9/", 0, 9)
        ' up gets one response with status code 0 and reply time 30, down one with status code 1
        ' and reply time 0.
        TestDb.Exec(db, "INSERT INTO MonitorResponses (RequestID, StatusCode, ReplyTime) VALUES (?, 0, 30)", up)
        TestDb.Exec(db, "INSERT INTO MonitorResponses (RequestID, StatusCode, ReplyTime) VALUES (?, 1, 0)", down)
        Dim f = TestDb.OpenMainForm(db)
        Try
            ' The first monitor is selected on opening and shows 100%; ToString("p") formats the
            ' expected value under the current culture.
            Assert.EndsWith((1.0).ToString("p"), f.chartAvailability.Labels(0).Text)
            f.gridMonitors.Row = 2
            Assert.EndsWith((0.0).ToString("p"), f.chartAvailability.Labels(0).Text)

            Dim item = NewItem(f, down, AddRule(db, down, FUTURE))
            item.Response.ReplyTime = 20
            item.Response.StatusCode = StatusCode.OK
            f.SaveResponseMethod(item)
            ' After one OK result the down monitor has one available response out of two: 50%.
            Assert.EndsWith((0.5).ToString("p"), f.chartAvailability.Labels(0).Text)
            ' The reply-time series is a private field, read by reflection; it holds the selected
            ' monitor's reply times in order, 0 and then 20.
            Dim bars = CType(GetType(mainForm).GetField("m_replyTime", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Xceed.Chart.Core.BarSeries)
            Assert.Equal({0, 20}, bars.Values.Select(Function(v) CInt(v)))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub AChangedPageIsStoredAndListedInContentChanges()
        ' Answers every request on a loopback port with the text new page.
        Dim server = ServeText("new page")
        Dim port = CType(server.LocalEndpoint, IPEndPoint).Port
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "page", "http://127.0.0.1:" & port & "/", 0, port)
        ' Content checking is on with a stored hash of old, which the fetched page does not match,
        ' so the page counts as changed.
        TestDb.Exec(db, "UPDATE MonitorRequests SET CheckContent = 1, AlertOnChange = 1, HashCode = 'old' WHERE ID = ?", id)
        AddRule(db, id, FUTURE)
        Dim f = TestDb.OpenMainForm(db)
        Try
            DueItems(f, db).Single().Perform()

            Dim page = TestDb.Exec(db, "SELECT LastPageID FROM MonitorRequests WHERE ID = ?", id)
            ' The fetched body is stored in Pages under LastPageID with a text content type.
            Assert.Equal("new page", TestDb.Exec(db, "SELECT CAST(Data AS TEXT) FROM Pages WHERE PK_ID = ? AND DataType LIKE 'text/%'", page))
            Assert.Equal(page, TestDb.Exec(db, "SELECT PageID FROM MonitorResponses WHERE RequestID = ?", id))
            ' A changed page gives the alert row style.
            Assert.Equal("alert", f.gridMonitors.Rows(1).Style.Name)

            Dim pages = OpenContentChanges(f)
            ' The header plus the one stored page.
            Assert.Equal(2, pages.gridPages.Rows.Count)
            pages.Close()
            ' Closing the pages window releases the toggle.
            Assert.False(f.buttonContentChanges.Pressed)
        Finally
            TestDb.CloseMainForm(f)
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AResultIsSavedWhileAStoredPageIsViewed()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "page", "http://127.0.0.1:9/", 0, 9)
        TestDb.Exec(db, "INSERT INTO Pages (RequestID, DataType, DataLength, Data) VALUES (?, 'text/html', 4, ?)", id, Text.Encoding.ASCII.GetBytes("page"))
        Dim rule = AddRule(db, id, FUTURE)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim pages = OpenContentChanges(f)
            Dim shown As String = Nothing
            ' While the page is shown (a modal window), a check's result comes in and is saved.
            Dim t As New Windows.Forms.Timer With {.Interval = 50}
            ' The double-click below shows formBrowser modally and returns only when it closes, so
            ' the save and the close are done from this tick.
            AddHandler t.Tick, Sub()
                                   Dim browser = Application.OpenForms.OfType(Of formBrowser)().FirstOrDefault()
                                   If browser Is Nothing Then Return
                                   t.Stop()
                                   shown = browser.Content
                                   f.SaveResponseMethod(NewItem(f, id, rule))
                                   browser.Close()
                               End Sub
            t.Start()
            pages.gridPages.Row = 1
            ' The handler is private and is called with Nothing for sender and event arguments.
            GetType(formPages).GetMethod("gridPages_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pages, {Nothing, Nothing})

            Assert.Equal("page", shown)
            ' Exactly one response was stored while the browser was open.
            Assert.Equal(1L, TestDb.Exec(db, "SELECT count(*) FROM MonitorResponses WHERE RequestID = ?", id))
            pages.Close()
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub APageWithoutAContentTypeIsNotViewable()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "ftp listing", "ftp://127.0.0.1:9/", 2, 9)
        ' A page with an empty DataType and no data.
        TestDb.Exec(db, "INSERT INTO Pages (RequestID, DataType, DataLength, Data) VALUES (?, '', 0, ?)", id, New Byte() {})
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim pages = OpenContentChanges(f)
            pages.gridPages.Row = 1
            ' The double-click shows a message box in place of the browser; the OK answer is
            ' queued beforehand.
            TestDb.AnswerMessageBox(DialogResult.OK)
            GetType(formPages).GetMethod("gridPages_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pages, {Nothing, Nothing})
            Assert.Empty(Application.OpenForms.OfType(Of formBrowser)())
            pages.Close()
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    ''' <summary>Presses the Content changes toggle.</summary>
    Private Shared Function OpenContentChanges(ByVal f As mainForm) As formPages
        ' Pressed is set first, as a real click would leave it, before the private handler is
        ' invoked.
        f.buttonContentChanges.Pressed = True
        GetType(mainForm).GetMethod("buttonContentChanges_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
        ' Single fails unless exactly one pages window belongs to f.
        Return Application.OpenForms.OfType(Of formPages)().Single(Function(p) p.MainForm Is f)
    End Function

    ''' <summary>Makes the monitors' rules due and takes them as the background server does.</summary>
    Private Shared Function DueItems(ByVal f As mainForm, ByVal db As String) As List(Of MonitoredItem)
        ' Every rule in the database is made due, not only one monitor's.
        TestDb.Exec(db, "UPDATE MonitorRules SET dtNextCheck = ?", PAST)
        Return f.GetMonitoredRequestsMethod()
    End Function

    Private Shared Function AddRule(ByVal db As String, ByVal requestID As Integer, ByVal nextCheck As String) As Integer
        ' An active all-day rule, 00:00:00 to 23:59:59, with WeekDays 127, CheckPeriod 5 and
        ' SendAfter 2; the caller decides when it is next due.
        TestDb.Exec(db, "INSERT INTO MonitorRules (RequestID, Name, IsActive, StartTime, EndTime, WeekDays, CheckPeriod, SendAfter, dtNextCheck) VALUES (?, 'r', 1, '2000-01-01 00:00:00', '2000-01-01 23:59:59', 127, 5, 2, ?)", requestID, nextCheck)
        ' The new rule's ID is read back as the largest ID in the table.
        Return CInt(TestDb.Exec(db, "SELECT max(ID) FROM MonitorRules"))
    End Function

    Private Shared Function NewItem(ByVal f As mainForm, ByVal id As Integer, ByVal rule As Integer) As MonitoredRequestEx
        Dim item As New MonitoredRequestEx(f, id, MonitorProtocol.HTTP, "http://127.0.0.1:9/", 9, "", "", False, "", False, False, 0, rule, TimeSpan.Zero, New TimeSpan(23, 59, 59), 127, 5, 2, 0, "", "", "", "", "", "", "", "")
        item.Response.RequestID = id
        ' RequestID and RuleID tie the saved response to the monitor and to the rule.
        item.Response.RuleID = rule
        ' The rule's next check is set 5 minutes after now.
        item.Rule.dtNextCheck = Date.Now.AddMinutes(5)
        Return item
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 gets a free port from the system, and the listener is stopped so the caller can
        ' use that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>A loopback HTTP server answering every request with the text.</summary>
    Private Shared Function ServeText(ByVal body As String) As TcpListener
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim t As New Thread(Sub()
                                Try
                                    ' Serves one client at a time until the listener is stopped;
                                    ' AcceptTcpClient then throws and the empty Catch ends the
                                    ' thread.
                                    While True
                                        Using c = l.AcceptTcpClient(), s = c.GetStream(), r As New StreamReader(s), w As New StreamWriter(s)
                                            ' Skips the request headers up to the blank line; a
                                            ' closed stream gives Nothing, which VB compares equal
                                            ' to the empty string, so that also ends the loop.
                                            While r.ReadLine() <> "" : End While
                                            ' Content-Length uses body.Length, the character
                                            ' count, which equals the byte count for ASCII text
                                            ' such as new page (8); disposing the writer and
                                            ' client sends and ends the answer.
                                            w.Write("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf & body)
                                        End Using
                                    End While
                                Catch ex As Exception
                                End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
        Return l
    End Function
End Class
