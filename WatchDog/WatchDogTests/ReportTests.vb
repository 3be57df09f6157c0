Imports System.Reflection
Imports WatchDog

''' <summary>
''' Reports and the rest of the window: availability statistics and print preview, clearing
''' statistics for a date range, About / Register, visual style, window place, Help.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Gives the moment a span before now in the same text form the tests write literally into
    ''' dtCreated. Because it is relative to Date.Now, the statistics rows fall inside the last
    ''' month on whatever day the test runs.
    ''' </summary>
    Private Shared Function Ago(ByVal span As TimeSpan) As String
        Return (Date.Now - span).ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>
    ''' Stores one response row with its load time set to twice the reply time. The status number
    ''' goes straight into StatusCode, and the comments at each call say what it stands for.
    ''' </summary>
    Private Shared Sub AddResponse(ByVal db As String, ByVal id As Integer, ByVal created As String, ByVal reply As Integer, ByVal status As Integer)
        TestDb.Exec(db, "INSERT INTO MonitorResponses (RequestID, dtCreated, ReplyTime, LoadTime, StatusCode) VALUES (?, ?, ?, ?, ?)", id, created, reply, reply * 2, status)
    End Sub

    ''' <summary>
    ''' ExecuteScalar hands back the count as an Object, so CLng turns it into a number the
    ''' assertions can compare with 2L or 4L.
    ''' </summary>
    Private Shared Function Count(ByVal db As String, ByVal id As Integer) As Long
        Return CLng(TestDb.Exec(db, "SELECT count(*) FROM MonitorResponses WHERE RequestID = ?", id))
    End Function

    ''' <summary>
    ''' Opens the availability window through the main form's private ShowAvailability and then
    ''' reads the private _m_Availability field. If either is renamed, GetMethod or GetField returns
    ''' Nothing and the test fails with a NullReferenceException rather than an assertion.
    ''' </summary>
    Private Shared Function OpenReport(ByVal f As mainForm) As formAvailability
        Invoke(f, "ShowAvailability")
        Return CType(f.GetType().GetField("_m_Availability", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), formAvailability)
    End Function

    ''' <summary>
    ''' ToList copies the open reports first, so that closing them, which takes forms out of
    ''' OpenForms, does not change the collection being looped over.
    ''' </summary>
    Private Shared Sub CloseReports()
        For Each r In Application.OpenForms.OfType(Of formAvailability)().ToList()
            r.Close()
        Next
    End Sub

    ''' <summary>
    ''' Finds only non-public instance methods, so public members cannot be reached this way. Click
    ''' handlers are called with a Nothing sender and EventArgs.Empty.
    ''' </summary>
    Private Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>Runs check on the first open form of type T once it shows, then closes it.</summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal check As Action(Of T))
        ' A Windows Forms timer ticks on the UI thread whenever a message loop runs, including the
        ' loop of a modal dialog. This lets the check run while the call that showed the dialog
        ' has not yet returned.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   ' A form can be in OpenForms before it is visible, so the tick
                                   ' waits until the dialog is actually on screen.
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   ' The timer is stopped before the check so that a check which
                                   ' pumps messages, for example through a message box, cannot run
                                   ' a second time.
                                   timer.Stop()
                                   check(f)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Disposes the dialogs that the program leaves to the finalizer, which fails under Mono.</summary>
    Private Shared Sub DisposeDialogs(Of T As Form)(ByVal dialogs As List(Of T))
        dialogs.ForEach(Sub(d) d.Dispose())
    End Sub

    ''' <summary>A monitor with four responses in the last month, one older and one of another monitor.</summary>
    Private Shared Function StatisticsDb(ByRef id As Integer) As String
        Dim db = TestDb.Create()
        ' The id comes back through ByRef so that the caller knows which monitor the four recent
        ' responses belong to.
        id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1/", 0, 80)
        Dim other = TestDb.AddMonitor(db, "other", "http://127.0.0.1:81/", 0, 81)
        AddResponse(db, id, Ago(TimeSpan.FromDays(3)), 100, 0)          ' OK
        AddResponse(db, id, Ago(TimeSpan.FromDays(2)), 0, 2)            ' ERROR: failed, no reply time
        AddResponse(db, id, Ago(TimeSpan.FromDays(1)), 300, 6)          ' SERVICE_RESTORED
        AddResponse(db, id, Ago(TimeSpan.FromHours(1)), 200, 3)         ' SEND_ALERT_CHANGE
        ' At 40 days old this row is outside the last month. If it were counted, 999 would become
        ' the largest reply time instead of 300.
        AddResponse(db, id, Ago(TimeSpan.FromDays(40)), 999, 1)         ' before the last month
        AddResponse(db, other, Ago(TimeSpan.FromDays(1)), 5, 4)
        Return db
    End Function

    <Fact>
    Public Sub AvailabilityShowsTheStatisticsOfTheSelectedMonitorForTheLastMonth()
        Dim id As Integer
        Dim f = TestDb.OpenMainForm(StatisticsDb(id))
        Try
            Dim report = OpenReport(f)
            ' Reads column 1 of the statistics grid by row index.
            Dim value = Function(row As Integer) Convert.ToString(report.gridValues.Rows(row)(1))
            Assert.Equal("local web", value(0))
            Assert.Equal("200", value(8))
            ' The four recent reply times are 100, 0, 300 and 200. (100+0+300+200)/4 = 150, so the
            ' failed response's zero is part of the average. The expected text is formatted in the
            ' current culture, like the grid.
            Assert.Equal((150.0).ToString("#,##0.00"), value(9))
            ' 100 and 300 are the smallest non-zero and the largest reply time. The expected 4, 1
            ' and 3 mean that statuses 0, 6 and 3 count as available and status 2 does not.
            Assert.Equal({"100", "300", "4", "1", "3"}, {value(10), value(11), value(12), value(13), value(14)})
            ' 3 available responses out of 4 give 0.75, shown in the culture's percent format.
            Assert.Equal((0.75).ToString("p"), value(15))
            ' The availability chart holds the same split as the grid: 3 available and 1 failed.
            Assert.Equal({3.0, 1.0}, report.chartAvailability.Charts(0).Series(0).Values.Select(Function(v) CDbl(v)).ToArray())
            ' One point per response in the last month. The old row and the other monitor's row
            ' are left out.
            Assert.Equal(4, report.chartTime.Charts(0).Series(0).Values.Count)
        Finally
            CloseReports()
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrintPreviewGetsTheTableAndTheSeriesInTimeOrder()
        Dim id As Integer
        ' Collects the preview so it can be disposed in Finally even when an assertion fails.
        Dim shown As New List(Of formPrint)
        Dim f = TestDb.OpenMainForm(StatisticsDb(id))
        Try
            Dim report = OpenReport(f)
            Dim rows As Integer = 0, dates() As Date = Nothing, replies() As Integer = Nothing
            WhenShown(Of formPrint)(Sub(p)
                                        shown.Add(p)
                                        ' The preview's private fields are read before it is
                                        ' closed. The table is expected to have 16 rows, one for
                                        ' each grid row 0 to 15 read in the test above.
                                        rows = CType(GetType(formPrint).GetField("_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p), DataTable).Rows.Count
                                        dates = CType(GetType(formPrint).GetField("_dates", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p), Date())
                                        replies = CType(GetType(formPrint).GetField("_replyTimes", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p), Integer())
                                        p.Close()
                                    End Sub)
            ' The assertions that follow rely on the preview having been shown and checked while
            ' this click handler was still running.
            Invoke(report, "buttonPrint_Click", Nothing, EventArgs.Empty)
            Assert.Equal(16, rows)
            ' Comparing the dates with their sorted copy checks that they are in ascending time
            ' order.
            Assert.Equal(dates.OrderBy(Function(d) d), dates)
            ' Creation order is 3 days, 2 days, 1 day and 1 hour ago, which gives 100, 0, 300 and
            ' 200.
            Assert.Equal({100, 0, 300, 200}, replies)
        Finally
            CloseReports()
            DisposeDialogs(shown)
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub ClearStatisticsOffersTheFirstAndLastDatesAndDeletesTheChosenRange()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1/", 0, 80)
        Dim other = TestDb.AddMonitor(db, "other", "http://127.0.0.1:81/", 0, 81)
        ' Both monitors get a response at 10:00 on each of four days, so a deletion that ignored
        ' the monitor would show up in the other monitor's count.
        For Each created In {"2024-01-01 10:00:00", "2024-01-02 10:00:00", "2024-01-03 10:00:00", "2024-01-04 10:00:00"}
            AddResponse(db, id, created, 100, 0)
            AddResponse(db, other, created, 100, 0)
        Next
        Dim shown As New List(Of formClear)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim offered As Date() = Nothing
            WhenShown(Of formClear)(Sub(c)
                                        shown.Add(c)
                                        ' The dates the dialog offers are captured before the test
                                        ' changes them.
                                        offered = {c.StartDate, c.EndDate}
                                        ' The chosen ends fall exactly on stored timestamps, so a
                                        ' strict comparison at either end would leave a row that
                                        ' the test expects gone.
                                        c.StartDate = #1/2/2024 10:00:00 AM#
                                        c.EndDate = #1/3/2024 10:00:00 AM#
                                        c.buttonOk.PerformClick()
                                    End Sub)
            Invoke(f, "buttonClear_Click", Nothing, EventArgs.Empty)
            Assert.Equal({#1/1/2024 10:00:00 AM#, #1/4/2024 10:00:00 AM#}, offered)
            ' Both ends are inclusive; the other monitor keeps its responses.
            Assert.Equal({"2024-01-01 10:00:00", "2024-01-04 10:00:00"}, {CStr(TestDb.Exec(db, "SELECT min(dtCreated) FROM MonitorResponses WHERE RequestID = ?", id)), CStr(TestDb.Exec(db, "SELECT max(dtCreated) FROM MonitorResponses WHERE RequestID = ?", id))})
            ' Four rows minus the 2 Jan and 3 Jan rows leaves 2.
            Assert.Equal(2L, Count(db, id))
            Assert.Equal(4L, Count(db, other))
        Finally
            DisposeDialogs(shown)
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub ClearStatisticsKeepsResponsesWhenTheRangeIsInverted()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1/", 0, 80)
        AddResponse(db, id, "2024-01-02 10:00:00", 100, 0)
        Dim shown As New List(Of formClear)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim stayed As Boolean
            WhenShown(Of formClear)(Sub(c)
                                        shown.Add(c)
                                        ' The start is later than the end, which makes an inverted
                                        ' range.
                                        c.StartDate = #1/3/2024#
                                        c.EndDate = #1/1/2024#
                                        ' The answer is armed before the click because the message
                                        ' box is modal and would block PerformClick until someone
                                        ' answers it.
                                        TestDb.AnswerMessageBox(DialogResult.OK)
                                        c.buttonOk.PerformClick()
                                        ' A DialogResult still at None means the OK click did not
                                        ' close the dialog, so the test closes it itself.
                                        stayed = c.DialogResult = DialogResult.None
                                        c.Close()
                                    End Sub)
            Invoke(f, "buttonClear_Click", Nothing, EventArgs.Empty)
            Assert.True(stayed)
            ' The single response survives the refused range.
            Assert.Equal(1L, Count(db, id))
        Finally
            DisposeDialogs(shown)
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub AboutSaysNotRegisteredAndRegisterRefusesTheKey()
        Dim f = TestDb.OpenMainForm(TestDb.Create())
        Try
            Using about As New formAbout()
                ' Showing the form runs its Load handler, which fills {regname} and {options} from
                ' mainForm.reg. cReg always answers unregistered.
                about.Show()
                Assert.Contains("Registered: not registered", about.labelInfo.Text)
                Assert.Contains("some options are disabled", about.labelInfo.Text)
            End Using
            Using register As New formRegister()
                register.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007
                ' With the Office2007 style set, the key label is expected to use the same colour
                ' as the name box.
                Assert.Equal(register.txtRegistrationName.ForeColor, register.lblKey.ForeColor)
                register.txtRegistrationName.Text = "Tester"
                register.txtKey.Text = "ABCD-1234-EFGH"
                ' cReg.Register always returns False. The test expects the refusal to arrive as a
                ' message box, which is answered OK here, and the dialog to stay open.
                TestDb.AnswerMessageBox(DialogResult.OK)
                Invoke(register, "buttonOk_Click", Nothing, EventArgs.Empty)
                Assert.Equal(DialogResult.None, register.DialogResult)
            End Using
            Assert.False(mainForm.reg.IsRegistered())
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub StyleFollowsToOpenWindowsAndIsKeptForTheNextStart()
        Dim db = TestDb.Create()
        TestDb.AddMonitor(db, "local web", "http://127.0.0.1/", 0, 80)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim report = OpenReport(f)
            ' Choosing the black style while a report is open must also restyle that report and
            ' store the style in the settings.
            Invoke(f, "OfficeBlack_Click", Nothing, EventArgs.Empty)
            Assert.Equal(C1.Win.C1Ribbon.VisualStyle.Office2007Black, report.VisualStyle)
            Assert.Equal(C1.Win.C1Ribbon.VisualStyle.Office2007Black, WatchDog.My.MySettings.Default.VisualStyle)
        Finally
            CloseReports()
            TestDb.CloseMainForm(f)
        End Try
        ' A new main form on the same database has to pick up the stored style and show its ribbon
        ' button as pressed.
        Dim again = TestDb.OpenMainForm(db)
        Try
            Assert.Equal(C1.Win.C1Ribbon.VisualStyle.Office2007Black, again.VisualStyle)
            Assert.True(again.OfficeBlack.Pressed)
        Finally
            ' The default blue style is put back even if an assertion failed, so later tests start
            ' from it.
            WatchDog.My.MySettings.Default.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
            TestDb.CloseMainForm(again)
        End Try
    End Sub

    <Fact>
    Public Sub WindowOpensAtTheStoredPlaceAndSize()
        With WatchDog.My.MySettings.Default
            ' The stored place and size are set before the form is created, which is when they are
            ' expected to be read.
            .MainFormLeft = 60 : .MainFormTop = 40 : .MainFormWidth = 900 : .MainFormHeight = 640
        End With
        Dim f = TestDb.OpenMainForm(TestDb.Create())
        Try
            Assert.Equal(New Drawing.Point(60, 40), f.Location)
            Assert.Equal(New Drawing.Size(900, 640), f.Size)
        Finally
            TestDb.CloseMainForm(f)
            WatchDog.My.MySettings.Default.MainFormLeft = 0
        End Try
    End Sub

    <Fact>
    Public Sub HelpOpensThePageNamedByHelpURL()
        Dim f = TestDb.OpenMainForm(TestDb.Create())
        Try
            Invoke(f, "buttonHelp_Click", Nothing, EventArgs.Empty)
            ' Single also requires that exactly one browser window is open.
            Dim help = Application.OpenForms.OfType(Of formBrowser)().Single()
            Assert.EndsWith("/README.md", help.URL)
            ' The loaded content is passed as the failure message, so a failing run shows what was
            ' actually loaded.
            Assert.True(help.Content.StartsWith("# WatchDog"), help.Content)
            help.Close()
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub
End Class
