Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports WatchDog
Imports ZALTETIX.Common

''' <summary>Email, SMS and popup alerts, the alerts log, and the email and SMS settings.</summary>
Public Class AlertTests
    ''' <summary>
    ''' Combined flags for all three ways, so one alert goes by email, SMS and the tray balloon
    ''' together.
    ''' </summary>
    Private Const ALL_WAYS As Integer = NotificationType.EMAIL Or NotificationType.SMS Or NotificationType.POPUP_WINDOW

    <Fact>
    Public Sub DownAlertGoesByEmailSmsAndBalloonAndEachIsLogged()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1:9/", 0, 80)
        ' The gateway and the SMSKeys row start with 5 credits on the same key; after one SMS the
        ' stored count must fall to 4.
        TestDb.Exec(db, "INSERT INTO SMSKeys (Key, Credits) VALUES (?, ?)", "ABCD-1234", 5)
        ' End Using disposes both servers, which stops the SMTP listener and kills the gateway
        ' process.
        Using smtp As New SmtpListener(False), gw As New Gateway("ABCD-1234:5")
            UseSmtp("127.0.0.1", smtp.Port)
            Dim f = TestDb.OpenMainForm(db)
            Try
                ' SendAlert returns the error text of the alerts, and the empty string means none
                ' failed. A SEND_ALERT_ERROR status selects the down texts: subject Site down, SMS
                ' text sms down and balloon popup down.
                Assert.Equal("", f.SendAlert(NewItem(f, id, ALL_WAYS, StatusCode.SEND_ALERT_ERROR)))
                Assert.Contains("Subject: Site down", smtp.Messages(0))
                Assert.Contains("http://127.0.0.1:9/ is down: refused", smtp.Messages(0))
                ' The gateway writes each SMS it receives to its messages file as tab-separated
                ' fields, so the phone, sender, key and text are checked there.
                Assert.Contains("to=+15550123" & vbTab & "from=BRAREREL" & vbTab & "key=ABCD-1234" & vbTab & "text=sms down", File.ReadAllText(gw.Messages))
                Assert.Equal(4, CInt(TestDb.Exec(db, "SELECT Credits FROM SMSKeys")))
                Assert.Equal("popup down", f.notifyIcon.BalloonTipText)
                ' Three AlertsLog rows are expected, one per alert type, each with AlertError OK;
                ' the inner ORDER BY fixes the order of the concatenation.
                Assert.Equal("1:OK 2:OK 8:OK", TestDb.Exec(db, "SELECT group_concat(AlertType || ':' || AlertError, ' ') FROM (SELECT * FROM AlertsLog ORDER BY AlertType)"))
            Finally
                ' CloseMainForm runs in Finally, so a failed assertion still closes the window.
                TestDb.CloseMainForm(f)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AlertsLogListsOnlyTheMonitorsAlertsWithTheirStatusAndClearEmptiesIt()
        Dim db = TestDb.Create()
        Dim other = TestDb.AddMonitor(db, "other", "http://127.0.0.1:8/", 0, 80)
        Dim id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1:9/", 0, 80)
        ' A log row of another monitor is inserted first, so the log window must filter by
        ' MonitorID and the clear must leave that row alone.
        TestDb.Exec(db, "INSERT INTO AlertsLog (FK_RequestID, FK_ResponseID, AlertType, AlertError) VALUES (?, 0, 1, 'OK')", other)
        Dim f = TestDb.OpenMainForm(db)
        Try
            Dim item = NewItem(f, id, NotificationType.POPUP_WINDOW, StatusCode.SERVICE_RESTORED)
            f.SendAlert(item)
            ' SaveResponseMethod is also called so the response is stored before the log window
            ' loads its data.
            f.SaveResponseMethod(item)
            Dim log As New formAlertsLog With {.Connection = f.cnn, .MonitorID = id}
            log.LoadData()
            ' Row 0 is the grid's header, so two rows means exactly one alert for this monitor.
            Assert.Equal(2, log.gridAlerts.Rows.Count)
            With log.gridAlerts.Rows(1)
                ' Type and Status hold numeric codes, and each column's DataMap turns them into
                ' the text shown.
                Assert.Equal("Popup", log.gridAlerts.Cols("Type").DataMap(CInt(.Item("Type"))))
                Assert.IsType(Of DateTime)(.Item("Date"))
                Assert.Equal("local web", .Item("Monitor"))
                Assert.Equal("SERVICE_RESTORED", log.gridAlerts.Cols("Status").DataMap(CInt(.Item("Status"))))
                Assert.Equal("OK", .Item("Description"))
            End With
            ' Selects this monitor's row in the main grid so the clear acts on it; the Yes answer
            ' is queued before the handler asks for confirmation.
            f.gridMonitors.Row = f.gridMonitors.FindRow(id, 1, 0, False, True, False)
            TestDb.AnswerMessageBox(DialogResult.Yes)
            ' The click handler is private, so it is called by reflection with the arguments of a
            ' real click.
            CallPrivate(f, "buttonClearAlerts_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, CInt(TestDb.Exec(db, "SELECT count(*) FROM AlertsLog WHERE FK_RequestID = ?", id)))
            ' The other monitor's row survives, so clearing works per monitor.
            Assert.Equal(1, CInt(TestDb.Exec(db, "SELECT count(*) FROM AlertsLog WHERE FK_RequestID = ?", other)))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub EmailAlertWithoutServerIsLoggedAsInvalidSettings()
        Dim db = TestDb.Create()
        Dim id = TestDb.AddMonitor(db, "local web", "http://127.0.0.1:9/", 0, 80)
        ' An empty host makes the email settings invalid, and SendAlert logs that text in place of
        ' sending.
        UseSmtp("", 25)
        Dim f = TestDb.OpenMainForm(db)
        Try
            f.SendAlert(NewItem(f, id, NotificationType.EMAIL, StatusCode.SERVICE_RESTORED))
            Assert.Equal("email settings are not valid", TestDb.Exec(db, "SELECT AlertError FROM AlertsLog WHERE FK_RequestID = ?", id))
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    <Fact>
    Public Sub SendEmailAlertReturnsTheServersRefusalAndAMalformedAddress()
        Using smtp As New SmtpListener(True)
            ' The listener answers 550 to RCPT, and SendEmailAlert returns the exception's type
            ' name and message rather than throwing.
            Dim result = CAlerter.SendEmailAlert("wd@example.com", "nobody@example.com", "s", "m", "127.0.0.1", smtp.Port, Nothing, Nothing)
            Assert.StartsWith("SmtpException: ", result)
            ' An unparseable recipient gives a FormatException result in the same way.
            Assert.StartsWith("FormatException: ", CAlerter.SendEmailAlert("wd@example.com", "no address", "s", "m", "127.0.0.1", smtp.Port, Nothing, Nothing))
            ' Neither call reaches DATA, so the server keeps no message text.
            Assert.Empty(smtp.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SmsAlertReportsAGatewayCodeItDoesNotKnowAsAnError()
        ' The HttpListener prefix must name this exact port, taken just before from the system.
        Dim port = FreePort()
        Using http As New HttpListener()
            http.Prefixes.Add("http://127.0.0.1:" & port & "/")
            http.Start()
            ' Only one request is served: the answer body is 9 followed by CRLF, a code
            ' SendSMSAlert does not know.
            http.BeginGetContext(Sub(ar)
                                     Dim c = http.EndGetContext(ar)
                                     Dim body = Text.Encoding.ASCII.GetBytes("9" & vbCrLf)
                                     c.Response.OutputStream.Write(body, 0, body.Length)
                                     c.Response.Close()
                                 End Sub, Nothing)
            ' SendSMSAlert reads the gateway URL from the shared settings, so it is pointed at
            ' this listener.
            WatchDog.My.MySettings.Default.SMSAPIUrl = "http://127.0.0.1:" & port & "/"
            Assert.Equal("Unknown error", CAlerter.SendSMSAlert("+15550123", "hi", {New SMSAPI.SMSKey("ABCD-1234", 5)}))
        End Using
    End Sub

    <Fact>
    Public Sub GatewayChecksKeysSendsWithCreditsAndRefusesABadPhone()
        Using gw As New Gateway("ABCD-1234:3")
            ' CheckKey takes the key ByRef: given ABCD1234 it returns the gateway's 3 credits and
            ' rewrites the variable to the dashed form ABCD-1234.
            Dim key = "ABCD1234"
            Assert.Equal(3, SMSAPI.CheckKey(key))
            Assert.Equal("ABCD-1234", key)
            ' A key the gateway does not know has 0 credits.
            Assert.Equal(0, SMSAPI.CheckKey("ZZZZ-0000"))
            Dim keys As SMSAPI.SMSKey() = {New SMSAPI.SMSKey(key, 3)}
            Dim sent As Integer
            ' The phone 12 is refused with InvalidPhoneNumber; the following send to a full number
            ' returns OK, sets sent to 1 and takes the key from 3 credits to 2.
            Assert.Equal(SMSAPI.SMSResponseCode.InvalidPhoneNumber, SMSAPI.SendSMS("12", "hi", "WD", SMSAPI.ApplicationID.ZALTETIX_Win32_Client_1_0, keys, sent))
            Assert.Equal(SMSAPI.SMSResponseCode.OK, SMSAPI.SendSMS("+15550123", "hi", "WD", SMSAPI.ApplicationID.ZALTETIX_Win32_Client_1_0, keys, sent))
            Assert.Equal(1, sent)
            Assert.Equal(2, keys(0).Credits)
        End Using
    End Sub

    <Fact>
    Public Sub AddKeyTakesAKeyWithCreditsRefusesAnUnknownOneAndBuyAddsNone()
        Using gw As New Gateway("ABCD-1234:7")
            ' The buy URL is set to a path on the gateway, and the key count checked after Buy
            ' shows that it added no key.
            WatchDog.My.MySettings.Default.BuySMSURL = WatchDog.My.MySettings.Default.SMSAPIUrl & "buy"
            ' A key the gateway does not know makes OK show a message box, answered OK, and leaves
            ' DialogResult at None, so the form stays open.
            Dim add As New formAddSMSKey With {.Key = "ZZZZ-0000"}
            add.Show()
            TestDb.AnswerMessageBox(DialogResult.OK)
            add.buttonOk.PerformClick()
            Assert.Equal(DialogResult.None, add.DialogResult)
            ' The undashed key is accepted with DialogResult.OK; add.Key and add.Credits then
            ' carry ABCD-1234 and the gateway's 7 credits, as the settings grid shows below.
            add.Key = "ABCD1234"
            add.buttonOk.PerformClick()
            Assert.Equal(DialogResult.OK, add.DialogResult)
            Dim s As New formSMSSettings()
            s.Show()
            s.AddKey(New formSMSSettings.SMSKey(add.Key, add.Credits))
            s.buttonBuy.PerformClick()
            Assert.Equal(1, s.KeysCount)
            Assert.Equal("ABCD-1234", s(0).Key)
            Assert.Equal(7, s(0).Credits)
            ' Row 0 is the header, so row 1 selects the only key before Delete.
            s.gridKeys.Row = 1
            s.buttonDelete.PerformClick()
            Assert.Equal(0, s.KeysCount)
            s.Close()
            add.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EmailSettingsRefuseEmptyFieldsBadPortAndMissingLoginThenSendATestMessage()
        Using smtp As New SmtpListener(False)
            ' Starts with four faulty fields: an empty sender, port 0, login required with no user
            ' name, and an empty up text. The password is filled, so it must show no error.
            Dim e As New formEmailSettings With {.FromAddress = "", .ServerHost = "127.0.0.1", .ServerPort = 0, .AuthRequired = True, .UserName = "", .Password = "pw", .MessageServerDown = "d", .MessageServerUp = ""}
            e.Show()
            e.buttonOk.PerformClick()
            Assert.Equal(DialogResult.None, e.DialogResult)
            ' ErrorProvider marks each faulty field; c.Name is passed as the assertion message so
            ' a failure names the field.
            For Each c As Control In {e.txtFromAddress, e.txtServerPort, e.txtUserName, e.txtTextUp}
                Assert.False(String.IsNullOrEmpty(e.ErrorProvider.GetError(c)), c.Name)
            Next
            Assert.True(String.IsNullOrEmpty(e.ErrorProvider.GetError(e.txtPassword)))
            ' Fixing the four fields and turning login off lets OK close with DialogResult.OK.
            e.FromAddress = "wd@example.com" : e.ServerPort = smtp.Port : e.AuthRequired = False : e.MessageServerUp = "u"
            e.buttonOk.PerformClick()
            Assert.Equal(DialogResult.OK, e.DialogResult)
            WatchDog.My.MySettings.Default.TestEmailAddress = "admin@example.org"
            ' Send test shows frmTestAddress modally, so its OK is clicked from a timer; the
            ' message box that follows is answered OK, and the mail goes to the TestEmailAddress
            ' setting.
            WhenShown("frmTestAddress", Sub(t) CType(t, frmTestAddress).buttonOk.PerformClick())
            TestDb.AnswerMessageBox(DialogResult.OK)
            e.buttonSendTest.PerformClick()
            Assert.Contains("To: admin@example.org", smtp.Messages(0))
            e.Close()
        End Using
    End Sub

    Private Shared Function NewItem(ByVal f As mainForm, ByVal id As Integer, ByVal alertType As Integer, ByVal status As StatusCode) As MonitoredRequestEx
        ' Fills every alert field of the item; the six texts come as down and up pairs for the
        ' email subject, the SMS and the balloon.
        Dim item As New MonitoredRequestEx(f, id, MonitorProtocol.HTTP, "http://127.0.0.1:9/", 80, "", "", False, "", False, False, 1, 0, TimeSpan.Zero, New TimeSpan(23, 59, 0), 127, 1, 1,
                                          alertType, "admin@example.org", "+15550123", "Site down", "Site up", "sms down", "sms up", "popup down", "popup up")
        item.Response.RequestID = id
        ' Only the response's status and description change from test to test; the description
        ' fills {STATUS} in the email body.
        item.Response.StatusCode = status
        item.Response.StatusDescription = "refused"
        Return item
    End Function

    Private Shared Sub UseSmtp(ByVal host As String, ByVal port As Integer)
        With WatchDog.My.MySettings.Default
            ' These are the application's shared settings, which keep their values between tests
            ' in the process, so each test that sends email sets them itself.
            .FromAddress = "wd@example.com" : .SMTPServerName = host : .SMTPServerPort = CUInt(port) : .SMTPAuth = False
            .EmailServerDown = "{URL} is down: {STATUS}"
        End With
    End Sub

    Private Shared Sub CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object)
        ' Finds a non-public instance method by name; if the name is absent, GetMethod returns
        ' Nothing and the Invoke call throws.
        target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, args)
    End Sub

    ''' <summary>Acts on the next form of the given type once it is shown (e.g. a modal dialog).</summary>
    Private Shared Sub WhenShown(ByVal typeName As String, ByVal act As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, also while a modal dialog runs its own
        ' message loop, so the act can reach a dialog that blocks the caller.
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim frm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType().Name = typeName AndAlso x.Visible)
                               ' Until a visible form with that type name appears the timer keeps
                               ' polling every 50 ms; it stops before act runs, so act is applied
                               ' once.
                               If frm IsNot Nothing Then t.Stop() : act(frm)
                           End Sub
        t.Start()
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 lets the system choose a free port, and the listener is stopped at
        ' once so the caller can bind that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>A scripted SMTP server on loopback that keeps each message's text (or refuses every recipient).</summary>
    Private Class SmtpListener
        Implements IDisposable
        ''' <summary>
        ''' Each entry is the raw text between DATA and the closing dot, headers included; the
        ''' server thread adds to it under a lock.
        ''' </summary>
        Public ReadOnly Messages As New List(Of String)
        Public ReadOnly Port As Integer
        Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly refuse As Boolean

        Public Sub New(ByVal refuseRecipients As Boolean)
            refuse = refuseRecipients
            listener.Start()
            ' The port is known only after Start, because the listener binds to port 0.
            Port = CType(listener.LocalEndpoint, IPEndPoint).Port
            ' A background thread, so a Serve loop that never ends does not keep the test process
            ' alive.
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub Serve()
            ' Stopping the listener in Dispose makes AcceptTcpClient throw, and the empty Catch
            ' then ends the thread quietly.
            Try
                Do
                    ' Serves one client at a time: a 220 greeting, a reply to each command until
                    ' QUIT, then 221.
                    Using c = listener.AcceptTcpClient(), s = c.GetStream(), r As New StreamReader(s), w As New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                        w.WriteLine("220 test")
                        Dim line = r.ReadLine()
                        Do While line IsNot Nothing AndAlso Not line.StartsWith("QUIT")
                            If line.StartsWith("DATA") Then
                                w.WriteLine("354 go on")
                                Dim text As New Text.StringBuilder
                                line = r.ReadLine()
                                ' Collects lines up to the lone dot that ends the DATA section.
                                Do While line IsNot Nothing AndAlso line <> "."
                                    text.AppendLine(line) : line = r.ReadLine()
                                Loop
                                SyncLock Messages : Messages.Add(text.ToString()) : End SyncLock
                            End If
                            ' After DATA the current line is the dot, so this 250 accepts the
                            ' message; otherwise it answers the command, with 550 for RCPT when
                            ' refusing.
                            w.WriteLine(If(refuse AndAlso line.StartsWith("RCPT"), "550 no such user", "250 ok"))
                            line = r.ReadLine()
                        Loop
                        w.WriteLine("221 bye")
                    End Using
                Loop
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Stop()
        End Sub
    End Class

    ''' <summary>The SMS gateway stand-in on a free loopback port, with SMSAPIUrl pointed at it.</summary>
    Private Class Gateway
        Implements IDisposable
        ''' <summary>
        ''' The temporary file the gateway process writes each received SMS to; the tests read it
        ''' with File.ReadAllText.
        ''' </summary>
        Public ReadOnly Messages As String = Path.GetTempFileName()
        Private ReadOnly proc As Process

        ''' <summary>
        ''' Each key argument, such as ABCD-1234:5, becomes one --key option of the script.
        ''' </summary>
        Public Sub New(ParamArray keys() As String)
            Dim dir = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            ' Walks up from the test assembly's folder until it finds the folder holding the
            ' gateway script.
            Do Until File.Exists(Path.Combine(dir, "stubs/SMSGateway/sms_gateway.py"))
                dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
            Loop
            Dim port = FreePort()
            Dim args = String.Format("""{0}"" --port {1} --messages ""{2}""", Path.Combine(dir, "stubs/SMSGateway/sms_gateway.py"), port, Messages) & String.Concat(keys.Select(Function(k) " --key " & k))
            proc = Process.Start(New ProcessStartInfo("python3", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Standard error is read asynchronously so a full pipe cannot block the process.
            proc.BeginErrorReadLine()
            ' Blocks until the script prints its first line, so no request is sent before that
            ' point.
            proc.StandardOutput.ReadLine()
            ' Setting the shared URL is what makes the SMS code under test talk to this process.
            WatchDog.My.MySettings.Default.SMSAPIUrl = "http://127.0.0.1:" & port & "/"
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The process is killed and waited for, so it has ended before the next test starts.
            proc.Kill()
            proc.WaitForExit()
        End Sub
    End Class
End Class
