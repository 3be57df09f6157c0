Imports System.Reflection
Imports WatchDog
Imports WatchDog.ZALTETIX.Common
Imports ZALTETIX.Common

''' <summary>
''' The monitor and rule dialogs, and the main window's add, edit, delete, start and stop,
''' against a database made from the schema. Modal dialogs are answered from timers, as a user would.
''' </summary>
Public Class MonitorEditTests
    ''' <summary>
    ''' Holds the first exception thrown by a dialog action; the action runs on a timer tick, so Run
    ''' throws it again after the modal call returns. xUnit makes a new instance per test, so it
    ''' starts as Nothing.
    ''' </summary>
    Private failure As Exception

    <Fact>
    Public Sub NewMonitorWithItsRulesIsSavedAndListed()
        Dim db = TestDb.Create()
        Dim f = TestDb.OpenMainForm(db)
        Dim defaults As String = Nothing, ftp As String = Nothing, smtp As String = Nothing, days As String = Nothing
        Try
            ' Queued before AddMonitor, which shows the dialog modally; the action then fills it
            ' in while the modal loop runs.
            OnDialog(Of formEditMonitor)(Sub(d)
                                             defaults = String.Join("|", d.Protocol, d.URL, d.Port, d.MonitorEnabled, d.CheckContent, d.chkCheckContent.Enabled)
                                             d.URL = "127.0.0.1/"
                                             d.Protocol = MonitorProtocol.SMTP
                                             smtp = d.URL & "|" & d.Port
                                             d.Protocol = MonitorProtocol.FTP
                                             ftp = d.URL & "|" & d.Port
                                             d.MonitorName = "local ftp"
                                             ' The saved port follows the URL's own port, 2121,
                                             ' not the FTP default.
                                             d.URL = "ftp://127.0.0.1:2121/"
                                             ' Each AddRule queues its own rule-dialog action
                                             ' before clicking Add, nested inside this
                                             ' monitor-dialog action.
                                             AddRule(d, "work", 62, NotificationType.EMAIL Or NotificationType.SMS)
                                             AddRule(d, "weekend", 65, NotificationType.POPUP_WINDOW)
                                             ' Rows(2) is the second rule, weekend, since row 0 is
                                             ' the header; 65 reads back as the current culture's
                                             ' abbreviated day names at index 6 and 0.
                                             days = CStr(d.gridRules.Rows(2)("WeekDays"))
                                             d.buttonOk.PerformClick()
                                         End Sub)
            Run(f, "AddMonitor")
            Assert.Equal("HTTP|http://|80|True|False|False", defaults)
            Assert.Equal("127.0.0.1/|25", smtp)
            Assert.Equal("ftp://127.0.0.1/|21", ftp)
            Dim names = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames
            Assert.Equal(names(6) & "," & names(0), days)
            ' FTP is stored as protocol 2, and the monitor is saved active.
            Assert.Equal("local ftp|2|ftp://127.0.0.1:2121/|2121|1", TestDb.Exec(db, "SELECT Name || '|' || Protocol || '|' || URL || '|' || Port || '|' || IsActive FROM MonitorRequests"))
            ' EMAIL Or SMS is stored as AlertType 3 and POPUP_WINDOW alone as 8, with the rule
            ' dialog's 08:00 to 18:30 and period 10.
            Assert.Equal("work:62:3:10:08:00-18:30:+15550001;weekend:65:8:10:08:00-18:30:+15550001", TestDb.Exec(db,
                "SELECT group_concat(Name || ':' || WeekDays || ':' || AlertType || ':' || CheckPeriod || ':' || strftime('%H:%M', StartTime) || '-' || strftime('%H:%M', EndTime) || ':' || SMS, ';') FROM (SELECT * FROM MonitorRules ORDER BY ID)"))
            Assert.Equal(2, f.gridMonitors.Rows.Count)
            Assert.Equal("local ftp", f.gridMonitors.Rows(1)("Name"))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub MonitorDialogRefusesNoNameNoUrlWrongSchemeAndNoRule()
        ' A new cReg with no license check, so content checking stays unavailable.
        mainForm.reg = New cReg()
        Using d As New formEditMonitor()
            d.Protocol = MonitorProtocol.HTTP
            d.CheckContent = True
            d.Show()
            Application.DoEvents()
            ' Showing the dialog clears CheckContent and disables its box on this copy.
            Assert.False(d.CheckContent Or d.chkCheckContent.Enabled)
            d.MonitorName = ""
            d.URL = "http://127.0.0.1/"
            ' Each Refusal result lists the name, URL and rules errors in that order; an empty
            ' part means no error.
            Assert.Equal("The name can not be empty||Please, specify one or more monitoring rules", Refusal(d))
            d.MonitorName = "web"
            d.URL = ""
            Assert.Equal("|The URL can not be empty|Please, specify one or more monitoring rules", Refusal(d))
            ' One default rule is enough to clear the rules error.
            d.MonitoringRules = New List(Of MonitorRuleEx) From {New MonitorRuleEx()}
            d.URL = "ftp://127.0.0.1/"
            ' A URL whose scheme does not match the HTTP protocol is refused.
            Assert.Equal("|The URL protocol is invalid|", Refusal(d))
            d.URL = "http://127.0.0.1:8080/"
            d.buttonOk.PerformClick()
            Assert.Equal(DialogResult.OK, d.DialogResult)
            ' The port is taken from the URL when OK is clicked.
            Assert.Equal(8080, d.Port)
            ' The https branch enables content checking; an unregistered copy keeps it off.
            d.Protocol = MonitorProtocol.HTTPS
            Assert.False(d.chkCheckContent.Enabled)
            ' Changing the visual style gives the content-check group the form's back color.
            d.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Silver
            Assert.Equal(d.BackColor, d.groupCheckContent.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub EditSavesChangedAndDeletedRulesOnOkAndNothingOnCancel()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "web", "http://127.0.0.1:8000/", 0, 8000)
        ' day has WeekDays 127 and period 5, weekend has 65 and period 30; the 2999 next-check
        ' time keeps both from being due.
        For Each r In {"day", "weekend"}
            TestDb.Exec(db, "INSERT INTO MonitorRules (RequestID, Name, StartTime, EndTime, WeekDays, CheckPeriod, SendAfter, AlertType, dtNextCheck) " &
                        "VALUES (?, ?, '2000-01-01 08:00:00', '2000-01-01 18:00:00', ?, ?, 1, 1, '2999-01-01 00:00:00')", id, r, If(r = "day", 127, 65), If(r = "day", 5, 30))
        Next
        Dim f = TestDb.OpenMainForm(db)
        Dim loaded As String = Nothing
        Try
            f.gridMonitors.Row = 1
            OnDialog(Of formEditMonitor)(Sub(d)
                                             ' Row 2 is the weekend rule; its dialog shows the
                                             ' stored values while the monitor still has 2 rules.
                                             d.gridRules.Row = 2
                                             OnDialog(Of formEditRule)(Sub(r)
                                                                           loaded = r.RuleName & "|" & r.CheckPeriod & "|" & r.Weekdays & "|" & r.StartTime.ToString() & "|" & d.MonitoringRules.Count
                                                                           r.CheckPeriod = 15
                                                                           r.buttonOk.PerformClick()
                                                                       End Sub)
                                             d.buttonEditRule.PerformClick()
                                             ' Row 1 is the day rule, deleted once the queued Yes
                                             ' answers the confirmation.
                                             d.gridRules.Row = 1
                                             TestDb.AnswerMessageBox(DialogResult.Yes)
                                             d.buttonDeleteRule.PerformClick()
                                             d.MonitorName = "web 2"
                                             d.buttonOk.PerformClick()
                                         End Sub)
            Run(f, "EditMonitor")
            Assert.Equal("weekend|30|65|08:00:00|2", loaded)
            ' Gives the monitor's name and the remaining rules with their periods; the database
            ' holds one monitor, so the inner query needs no filter.
            Const saved As String = "SELECT Name || '|' || (SELECT group_concat(Name || ':' || CheckPeriod) FROM MonitorRules) FROM MonitorRequests"
            Assert.Equal("web 2|weekend:15", TestDb.Exec(db, saved))

            ' The second edit renames the monitor and deletes a rule, then cancels, so the
            ' database must still hold web 2 with weekend:15.
            OnDialog(Of formEditMonitor)(Sub(d)
                                             d.MonitorName = "other"
                                             d.gridRules.Row = 1
                                             TestDb.AnswerMessageBox(DialogResult.Yes)
                                             d.buttonDeleteRule.PerformClick()
                                             d.buttonCancel.PerformClick()
                                         End Sub)
            ' A left double-click on the grid opens the same edit dialog.
            Run(f, "gridMonitors_MouseDoubleClick", Nothing, New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0))
            Assert.Equal("web 2|weekend:15", TestDb.Exec(db, saved))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheMonitorWithItsResponsesAndPagesOnlyAfterYes()
        Dim db = TestDb.Create()
        Dim gone = TestDb.AddMonitor(db, "web", "http://127.0.0.1/", 0, 80)
        Dim kept = TestDb.AddMonitor(db, "ftp", "ftp://127.0.0.1/", 2, 21)
        For Each id In {gone, kept}
            TestDb.Exec(db, "INSERT INTO MonitorResponses (RequestID) VALUES (?)", id)
            TestDb.Exec(db, "INSERT INTO Pages (RequestID) VALUES (?)", id)
        Next
        ' Gives the names of all monitors, then the response and page counts for one ID written
        ' side by side, so 11 means one of each.
        Const left As String = "SELECT (SELECT group_concat(Name) FROM MonitorRequests) || '|' || (SELECT count(*) FROM MonitorResponses WHERE RequestID = ?) || (SELECT count(*) FROM Pages WHERE RequestID = ?)"
        Dim f = TestDb.OpenMainForm(db)
        Try
            f.gridMonitors.Row = 1
            ' No must leave everything in place; WaitFor with a false condition just pumps
            ' messages for 300 ms, so a late deletion would show.
            TestDb.AnswerMessageBox(DialogResult.No)
            Run(f, "DeleteMonitor")
            WaitFor(Function() False, 300)
            Assert.Equal("web,ftp|11", TestDb.Exec(db, left, gone, gone))
            TestDb.AnswerMessageBox(DialogResult.Yes)
            Run(f, "DeleteMonitor")
            ' Deletion reaches the database asynchronously, so the test waits until the deleted
            ' monitor has no responses or pages.
            WaitFor(Function() CStr(TestDb.Exec(db, left, gone, gone)) = "ftp|00")
            ' The other monitor keeps its response and page.
            Assert.Equal("ftp|11", TestDb.Exec(db, left, kept, kept))
            Assert.Equal(2, f.gridMonitors.Rows.Count)
            Assert.Equal("ftp", f.gridMonitors.Rows(1)("Name"))
            f.gridMonitors.Row = 1
            TestDb.AnswerMessageBox(DialogResult.Yes)
            Run(f, "DeleteMonitor")
            ' With the last monitor gone only the header row remains, and the per-monitor buttons
            ' are disabled.
            WaitFor(Function() f.gridMonitors.Rows.Count = 1)
            Assert.DoesNotContain({f.buttonEditMonitor, f.buttonDeleteMonitor, f.buttonStartSelectedMonitor, f.buttonStopSelectedMonitor}, Function(b) b.Enabled)
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub StartAndStopAllAndSelectedChangeIsActiveInGridAndDatabase()
        Dim db = TestDb.Create()
        TestDb.AddMonitor(db, "web", "http://127.0.0.1/", 0, 80)
        TestDb.AddMonitor(db, "ftp", "ftp://127.0.0.1/", 2, 21)
        Dim f = TestDb.OpenMainForm(db)
        Dim buttons = {f.buttonEditMonitor, f.buttonDeleteMonitor, f.buttonStartSelectedMonitor, f.buttonStopSelectedMonitor, f.buttonAvailability, f.buttonAlerts}
        ' One character per monitor in ID order, for example 10 when only the first is active.
        Dim states As Func(Of String) = Function() CStr(TestDb.Exec(db, "SELECT group_concat(IsActive, '') FROM (SELECT IsActive FROM MonitorRequests ORDER BY ID)"))
        Try
            ' Row 0 is the header, so no monitor is selected and the buttons are off.
            f.gridMonitors.Row = 0
            Assert.DoesNotContain(buttons, Function(b) b.Enabled)
            f.gridMonitors.Row = 1
            Assert.All(buttons, Sub(b) Assert.True(b.Enabled))

            ' The all-monitors commands have updated the database by the time they return.
            f.mnuStopAll.PerformClick()
            Assert.Equal("00", states())
            Run(f, "buttonStartSelectedMonitor_Click", Nothing, EventArgs.Empty)
            ' Start selected updates the grid at once but the database later, hence the wait.
            Assert.Equal(True, f.gridMonitors.Rows(1)("IsActive"))
            WaitFor(Function() states() = "10")
            ' WaitFor returns silently when time runs out, so the state is asserted again.
            Assert.Equal("10", states())
            f.mnuStartAll.PerformClick()
            Assert.Equal("11", states())
            Run(f, "buttonStopSelectedMonitor_Click", Nothing, EventArgs.Empty)
            WaitFor(Function() states() = "01")
            Assert.Equal("01", states())
            Run(f, "buttonStartAllMonitors_Click", Nothing, EventArgs.Empty)
            Assert.Equal("11", states())
            Run(f, "buttonStopAllMonitors_Click", Nothing, EventArgs.Empty)
            Assert.Equal("00", states())
            Assert.Equal(False, f.gridMonitors.Rows(2)("IsActive"))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    ' Clicks OK on the monitor dialog and gives the error texts of name, URL and rules; the dialog must stay open.
    Private Shared Function Refusal(ByVal d As formEditMonitor) As String
        ' DialogResult is reset first, so None after the click shows the dialog refused OK rather
        ' than keeping an earlier value.
        d.DialogResult = DialogResult.None
        d.buttonOk.PerformClick()
        Assert.Equal(DialogResult.None, d.DialogResult)
        ' An empty string from GetError means the control has no error.
        Return String.Join("|", {d.txtName, d.txtURL, d.gridRules}.Select(Function(c) d.ErrorProvider.GetError(c)))
    End Function

    Private Sub AddRule(ByVal d As formEditMonitor, ByVal name As String, ByVal days As Integer, ByVal alerts As Integer)
        OnDialog(Of formEditRule)(Sub(r)
                                      r.RuleName = name
                                      r.Weekdays = days
                                      r.AlertType = alerts
                                      r.StartTime = New TimeSpan(8, 0, 0)
                                      r.EndTime = New TimeSpan(18, 30, 0)
                                      r.CheckPeriod = 10
                                      r.Phone = "+15550001"
                                      r.buttonOk.PerformClick()
                                  End Sub)
        ' Add shows the rule dialog modally; the action queued above fills it and clicks OK.
        d.buttonAddRule.PerformClick()
    End Sub

    ' Runs act on the dialog of type T once it is shown (by ShowDialog, which blocks the caller); a failure
    ' closes the dialog and is thrown again by Run.
    Private Sub OnDialog(Of T As Form)(ByVal act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Ticks run on the UI thread, also inside ShowDialog's modal loop,
                                ' and take the first visible dialog of type T.
                                Dim d = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If d Is Nothing Then Return
                                ' Stopped before act, so each queued action runs once even when
                                ' act opens further dialogs.
                                tm.Stop()
                                Try
                                    act(d)
                                Catch ex As Exception
                                    ' Only the first failure is kept; cancelling the dialog lets
                                    ' ShowDialog return instead of blocking the test for good.
                                    failure = If(failure, ex)
                                    d.DialogResult = DialogResult.Cancel
                                End Try
                            End Sub
        tm.Start()
    End Sub

    ' Calls a private method of the main window (a menu or button handler, or the method it calls).
    Private Sub Run(ByVal f As mainForm, ByVal name As String, ParamArray args() As Object)
        ' With no arguments Nothing is passed, for a parameterless method; a handler gets its
        ' sender and event arguments.
        GetType(mainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, If(args.Length = 0, Nothing, args))
        ' Rethrows a failure caught inside a dialog action, which would otherwise be lost on the
        ' timer tick.
        If failure IsNot Nothing Then Throw failure
    End Sub

    ' Pumps the message loop (the monitor server's writes come through it) until done or the time is up.
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean), Optional ByVal ms As Integer = 5000)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        ' And evaluates both sides, so done runs on each pass; the loop sleeps 20 ms between
        ' message pumps and ends without error when ms runs out.
        While Not done() And sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Class
