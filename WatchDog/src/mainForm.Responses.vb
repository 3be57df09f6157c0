' Handles the outcome of each monitoring check on the form: it stores page content, monitor state,
' the next check time and a response row in the database, restyles the request's grid row, and
' redraws the availability pie and response-time bar charts. SendAlert sends the item to the
' email, SMS and popup senders chosen by the rule's alert flags. Each sender writes its alert-log
' row through gridMonitors.Invoke with the saveAlertToLog delegate, and SMS keys are read and
' their credits saved the same way. Direct SQL commands use OleDb or SqlClient objects to match
' cnn's connection type, and each opens its own connection and closes it in a Finally block.
Imports ZALTETIX.Common
Imports WatchDog.SMSAPI
Imports BlackHen.Threading
Imports C1.Win.C1FlexGrid
Imports C1.Data.SchemaObjects

Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements OperationSet

    ' methods used to save MonitoredItem state changes to database
    ' executed in main thread by invoking

    ' object to save monitor request response to db - invoked in execution thread
    Public Function SaveResponseMethod(ByVal item As MonitoredItem) As Integer
        ' Stays 0 unless a page row is written below; later, 0 means the response should reuse the
        ' monitor's stored LastPageID.
        Dim pageID As Integer = 0
        Dim rowID As Integer
        Dim dr As C1.Data.C1DataRow
        Dim response As MonitorResponse = item.Response
        Dim request As MonitorRequest = item.Request
        Dim rule As MonitorRule = item.Rule

        ' Any exception in the steps below is logged by the Catch and skips every later step, so a
        ' failure in the command, for example, leaves no response row for this check.
        Try
            ' find row index for monitored item
            rowID = gridMonitors.FindRow(request.ID, 1, 0, False, True, False)

            ' set background according to state
            If response.StatusCode = StatusCode.SEND_ALERT_CHANGE Then
                ' FindRow returns -1 when the grid has no row for the request; styling is then
                ' skipped but the database work still runs.
                If rowID > -1 Then
                    gridMonitors.Rows(rowID).Style = gridMonitors.Styles("alert")
                End If

                ' save changed content to db
                If item.Request.CheckContent Then
                    ' A page row is written only when IsChanged equals AlertOnChange, and only for
                    ' responses whose status is SEND_ALERT_CHANGE.
                    If item.Response.IsChanged = item.Request.AlertOnChange Then
                        ' The page row is added, committed with EndEdit and pushed with Update.
                        ' Its key is then read from dbPages.CurrentRow and becomes pageID for the
                        ' monitor and response rows.
                        dr = dbPages.DataTable.AddNew()
                        dr("Data") = item.Response.Content
                        dr("DataType") = item.Response.ContentType
                        dr("DataLength") = item.Response.ContentSize
                        dr("DataHash") = item.Response.HashCode
                        dr("dtCreated") = Date.Now()
                        dr("RequestID") = item.Request.ID
                        dr.EndEdit()
                        dr = Nothing
                        dbPages.ConnectionComponent.Update()
                        pageID = dbPages.CurrentRow("PK_ID")
                    End If
                End If
            ElseIf Not Global.ZALTETIX.Common.Tools.StatusIsOK(response.StatusCode) Then
                ' Statuses that StatusIsOK rejects get the error style. SEND_ALERT_CHANGE is
                ' tested first, so it keeps the alert style whatever StatusIsOK would say about
                ' it.
                If rowID > -1 Then
                    gridMonitors.Rows(rowID).Style = gridMonitors.Styles("error")
                End If

            Else
                If rowID > -1 Then
                    gridMonitors.Rows(rowID).Style = gridMonitors.Styles("Normal")
                End If
            End If

            ' save changes to db
            dr = dbMonitors.DataTable.Rows.Find(request.ID)
            ' Rows.Find looks up the monitor row by its primary key. If no row matches, dr is
            ' Nothing and the next assignment throws, which the Catch logs.
            dr("HashCode") = response.HashCode
            dr("ErrorCount") = request.ErrorCount
            dr("Loaded") = False

            ' Example: a new page stored with PK_ID 57 sets LastPageID to 57 and the response's
            ' PageID to 57. When no page is stored, the response takes whatever LastPageID already
            ' held.
            If pageID = 0 Then
                pageID = dr("LastPageID")
            Else
                dr("LastPageID") = pageID
            End If
            dr.EndEdit()


            Dim Command As System.Data.Common.DbCommand
            ' select appropriate command for update
            If cnn.ConnectionType = ConnectionTypeEnum.OleDb Then
                ' OleDb binds the ? placeholders by position, so the parameters must be added in
                ' the same order as they appear: dtNextCheck first, then ID. Their names only
                ' serve the lookups below.
                Command = New System.Data.OleDb.OleDbCommand
                Command.Connection = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
                Command.CommandText = "UPDATE MonitorRules SET dtNextCheck = ? WHERE ID = ?"
                Command.CommandType = CommandType.Text
                Command.Parameters.Add(New System.Data.OleDb.OleDbParameter("@dtNextCheck", Data.OleDb.OleDbType.DBTimeStamp))
                Command.Parameters.Add(New System.Data.OleDb.OleDbParameter("@ID", Data.OleDb.OleDbType.Integer))

            Else
                ' SqlClient binds @dtNextCheck and @ID by name, so the order of the Add calls does
                ' not matter here.
                Command = New System.Data.SqlClient.SqlCommand
                Command.Connection = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
                Command.CommandText = "UPDATE MonitorRules SET dtNextCheck = @dtNextCheck WHERE ID = @ID"
                Command.CommandType = CommandType.Text
                Command.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dtNextCheck", Data.SqlDbType.DateTime))
                Command.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ID", Data.SqlDbType.Int))
            End If

            ' The rule row to update is chosen by response.RuleID, while its new time comes from
            ' rule.dtNextCheck.
            Command.Parameters("@dtNextCheck").Value = rule.dtNextCheck
            Command.Parameters("@ID").Value = response.RuleID
            ' The connection is opened for this one statement and closed in Finally, even when
            ' ExecuteNonQuery throws.
            Command.Connection.Open()
            Try
                Command.ExecuteNonQuery()
            Finally
                Command.Connection.Close()
            End Try
            Command = Nothing

            dr = dbResponses.DataTable.AddNew
            dr("RequestID") = response.RequestID
            dr("RuleID") = rule.ID
            dr("dtCreated") = response.Created
            dr("ReplyTime") = response.ReplyTime
            dr("LoadTime") = response.LoadTime
            dr("IsChanged") = response.IsChanged
            dr("HashCode") = response.HashCode
            dr("StatusCode") = response.StatusCode
            dr("StatusDescription") = response.StatusDescription
            dr("AlertError") = response.AlertError
            ' Carries either the page written by this call or the monitor's last page (see the
            ' LastPageID step above).
            dr("PageID") = pageID
            dr.EndEdit()

            ' The first Update saves the monitor row edits and the new response row. The loop that
            ' follows reads dr("ID") from this response row, and the second Update saves the alert
            ' rows it relinks.
            cnn.Update()
            ' The alerts of this check were logged before the response had its ID: point them at it.
            For Each alert As C1.Data.C1DataRow In dbAlertsLog.DataTable.Rows
                ' A row matches only when its FK_ResponseID reads as 0 through NullToInteger and
                ' its FK_RequestID is this request, so rows that already point at a response are
                ' left alone. And evaluates both operands.
                If NullToInteger(alert("FK_ResponseID")) = 0 And alert("FK_RequestID") = request.ID Then alert("FK_ResponseID") = dr("ID") : alert.EndEdit()
            Next
            dr = Nothing
            cnn.Update()

            ' SEND_ALERT_CHANGE is logged as a warning, the four failure codes as errors. Anything
            ' else is logged as normal.
            Dim LogType As LogState
            Select Case response.StatusCode
                Case StatusCode.SEND_ALERT_CHANGE : LogType = LogState.lsWarning
                Case StatusCode.ERROR : LogType = LogState.lsError
                Case StatusCode.OK : LogType = LogState.lsNormal
                Case StatusCode.SEND_ERROR : LogType = LogState.lsError
                Case StatusCode.ALERT_ERROR : LogType = LogState.lsError
                Case StatusCode.SEND_ALERT_ERROR : LogType = LogState.lsError
                Case StatusCode.SERVICE_RESTORED : LogType = LogState.lsNormal
                Case Else : LogType = LogState.lsNormal
            End Select

            ' The format string has four placeholders, filled with the URL, status description,
            ' reply time and next check time.
            AddToLog(String.Format(ml_string(236, "URL: {0}, result: {1}, Time: {2}, Next check: {3}"), request.URL, response.StatusDescription, response.ReplyTime, rule.dtNextCheck), LogType)

            ' update pie chart
            If gridMonitors.Rows(gridMonitors.Row)(0) = request.ID Then
                ' The charts are redrawn only when the grid's current row holds this request's ID
                ' in column 0, so they keep showing the selected monitor.
                UpdatePieChart(request.ID)
                UpdateBarChart(request.ID)

            End If

        Catch ex As Exception
            AddToLog(ml_string(237, "Save response error: ") + ex.Message, LogState.lsError)
        End Try
    End Function

    ''' <summary>
    ''' AlertType is tested bit by bit with And, so several channels can fire for one item, always
    ''' in the order email, SMS, popup. Their result strings are appended. Example: EMAIL Or
    ''' POPUP_WINDOW runs two senders, and a sender that returns Nothing adds nothing to resMsg.
    ''' </summary>
    Public Function SendAlert(ByVal item As MonitoredItem) As String Implements OperationSet.SendAlert
        Dim resMsg As String = ""

        Dim rule As ZALTETIX.Common.MonitorRuleEx = item.Rule
        If rule.AlertType And NotificationType.EMAIL Then
            resMsg &= SendEmailAlert(item.Response, item.Request, rule)
        End If

        If rule.AlertType And NotificationType.SMS Then
            resMsg &= SendSMSAlert(item.Response, item.Request, rule)
        End If

        If rule.AlertType And NotificationType.POPUP_WINDOW Then
            resMsg &= SendPopupAlert(item)
        End If

        Return resMsg
    End Function

    ''' <summary>
    ''' Reads the SMTP settings on every call, builds the subject and body from the response status,
    ''' and sends only when the settings pass the check below. Whatever the outcome, the result is
    ''' written to the alert log through the UI thread.
    ''' </summary>
    Private Function SendEmailAlert(ByVal response As Global.ZALTETIX.Common.MonitorResponse, ByVal request As Global.ZALTETIX.Common.MonitorRequest, ByVal rule As WatchDog.ZALTETIX.Common.MonitorRuleEx) As String
        Dim message, emailAddress, subject, fromAddress, smtpAuthUser, smtpAuthPassword As String
        Dim result, smtpServer As String
        Dim smtpPort As Integer
        result = ""

        fromAddress = My.Settings.FromAddress
        smtpServer = My.Settings.SMTPServerName
        smtpPort = My.Settings.SMTPServerPort
        ' With authentication off, user and password are passed on to CAlerter as Nothing.
        If My.Settings.SMTPAuth Then
            smtpAuthUser = My.Settings.SMTPUser
            smtpAuthPassword = My.Settings.SMTPPassword
        Else
            smtpAuthUser = Nothing
            smtpAuthPassword = Nothing
        End If
        ' SERVICE_RESTORED and SEND_ALERT_ERROR use the configured templates. Every other status
        ' sends its own description as both subject and body.
        emailAddress = rule.Email
        If response.StatusCode = StatusCode.SERVICE_RESTORED Then
            subject = rule.EmailTextUp
            message = My.Settings.EmailServerUp

        ElseIf response.StatusCode = StatusCode.SEND_ALERT_ERROR Then
            subject = rule.EmailTextDown
            message = My.Settings.EmailServerDown

        Else
            subject = response.StatusDescription
            message = response.StatusDescription
        End If


        ' replace tagets in subject and message
        message = message.Replace("{URL}", request.URL)
        message = message.Replace("{DATE}", response.Created.ToString)
        message = message.Replace("{STATUS}", response.StatusDescription)

        ' send email if email settings are valid
        If fromAddress.Length > 0 And emailAddress.Length > 0 And message.Length > 0 And _
        smtpServer.Length > 0 And smtpPort > 0 Then
            ' Reached only when the from address, recipient, body and server name are all
            ' non-empty and the port is above 0. And evaluates every one of these checks.
            AddToLog(String.Format(MLString.ml_string(238, "Sending email alert to {0}: {1}"), emailAddress, subject), LogState.lsWarning)
            result = CAlerter.SendEmailAlert(fromAddress, emailAddress, subject, message, smtpServer, smtpPort, smtpAuthUser, smtpAuthPassword)
            ' Nothing from CAlerter.SendEmailAlert is treated as success; any other string is the
            ' failure text that gets logged and returned.
            If result IsNot Nothing Then
                AddToLog(MLString.ml_string(239, "Sending email failed: ") + result, LogState.lsError)

            End If
        Else
            AddToLog(MLString.ml_string(240, "email settings are not valid"), LogState.lsError)
            ' The same localized text is logged and returned, so SendAlert's combined message
            ' shows why no email went out.
            result = MLString.ml_string(240, "email settings are not valid")
        End If


        ' Invoke runs saveAlertToLog on the grid's thread with these four arguments. It is called
        ' on success and on failure alike; a Nothing result is stored as "OK".
        gridMonitors.Invoke(saveAlertToLog, request.ID, response.ID, NotificationType.EMAIL, result)
        Return result
    End Function

    ''' <summary>
    ''' Copies every SMS key row into an SMSKey of Key and Credits, in table order. CStr and CInt
    ''' throw if either column holds DBNull. SendSMSAlert calls it through the getSMSKeysCredits
    ''' delegate on the UI thread.
    ''' </summary>
    Private Function GetSMSKeysMethod() As SMSKey()
        Dim keys As New List(Of SMSKey)
        For Each row As DataRow In dbSMSKeys.DataTable.Rows
            keys.Add(New SMSKey(CStr(row("Key")), CInt(row("Credits"))))
        Next
        Return keys.ToArray()
    End Function

    ''' <summary>
    ''' Each key is matched to its row by primary key, and keys with no matching row are skipped.
    ''' All changed rows are saved with a single cnn.Update after the loop. The array itself is
    ''' never reassigned.
    ''' </summary>
    Private Sub SaveSMSKeysCreditsMethod(ByRef keys As SMSKey())
        Dim row As C1.Data.C1DataRow

        For i As Integer = 0 To keys.Length - 1
            row = dbSMSKeys.DataTable.Rows.Find(keys(i).Key)
            If row IsNot Nothing Then
                row("Credits") = keys(i).Credits
                row.EndEdit()
            End If

        Next i
        cnn.Update()
    End Sub

    ''' <summary>
    ''' Loads the key list on the UI thread and hands it to CAlerter.SendSMSAlert, which gets the
    ''' keys' credits along with them. The keys' credits are then saved back on the UI thread. The
    ''' text is the rule's up text for SERVICE_RESTORED and its down text for every other status,
    ''' with no placeholder replacement.
    ''' </summary>
    Private Function SendSMSAlert(ByVal response As Global.ZALTETIX.Common.MonitorResponse, ByVal request As Global.ZALTETIX.Common.MonitorRequest, ByVal rule As WatchDog.ZALTETIX.Common.MonitorRuleEx) As String
        Dim message As String
        Dim phone As String
        Dim result As String

        ' obtain available smskeys
        Dim keys() As SMSKey = gridMonitors.Invoke(getSMSKeysCredits)
        ' send sms

        phone = rule.Phone
        If response.StatusCode = StatusCode.SERVICE_RESTORED Then
            message = rule.SMSTextUp
        Else
            message = rule.SMSTextDown
        End If

        AddToLog(ml_string(241, "Sending SMS to ") + phone, LogState.lsWarning)
        result = CAlerter.SendSMSAlert(phone, message, keys)

        ' save new credits to database
        gridMonitors.Invoke(saveSMSKeysCredits, New Object() {keys})
        keys = Nothing

        ' Logged whatever CAlerter returned; an empty or Nothing result is stored as "OK".
        gridMonitors.Invoke(saveAlertToLog, request.ID, response.ID, NotificationType.SMS, result)
        Return result
    End Function

    ''' <summary>
    ''' The balloon's title, icon and text are set on the calling thread, and only ShowBalloonTip is
    ''' marshalled to the UI thread. The result stays Nothing unless an exception is caught.
    ''' </summary>
    Private Function SendPopupAlert(ByVal item As MonitoredRequestEx) As String
        Dim result As String = Nothing

        Try
            AddToLog(ml_string(242, "Sending popup alert"), LogState.lsWarning)
            Dim rule As ZALTETIX.Common.MonitorRuleEx = item.Rule

            ' SERVICE_RESTORED shows the info icon with the rule's up text; every other status
            ' shows the error icon with the down text.
            With notifyIcon
                .BalloonTipTitle = ml_string(243, "Service: ") + item.Request.URL
                If item.Response.StatusCode = StatusCode.SERVICE_RESTORED Then
                    .BalloonTipIcon = ToolTipIcon.Info
                    .BalloonTipText = rule.PopupTextUp
                Else
                    .BalloonTipIcon = ToolTipIcon.Error
                    .BalloonTipText = rule.PopupTextDown
                End If
                ' Requests a 30 000 ms (30 s) balloon display time, shown from the UI thread: under
                ' Mono a balloon opened on the worker thread is never drawn.
                gridMonitors.Invoke(New MethodInvoker(Sub() notifyIcon.ShowBalloonTip(30000)))
            End With

        Catch ex As Exception
            ' The same localized prefix plus the exception message is logged and also returned to
            ' SendAlert.
            AddToLog(ml_string(244, "Error while sending popup alert: ") + ex.Message, LogState.lsError)
            result = ml_string(244, "Error while sending popup alert: ") + ex.Message
        End Try

        ' The alert is logged even after a failure, with the error text as its AlertError.
        gridMonitors.Invoke(saveAlertToLog, item.Request.ID, item.Response.ID, NotificationType.POPUP_WINDOW, result)
        Return result
    End Function

    ' save sent alert log to database
    Private Sub SaveAlertToLogMethod(ByVal RequestID As Integer, ByVal ResponseID As Long, ByVal AlertType As Integer, ByVal AlertError As String)
        ' Any exception while adding or saving the row is discarded, so the Invoke that called
        ' this returns normally and the caller's alert flow goes on.
        Try
            Dim dr As C1.Data.C1DataRow
            dr = dbAlertsLog.DataTable.AddNew
            dr("FK_RequestID") = RequestID
            dr("FK_ResponseID") = ResponseID
            dr("AlertType") = AlertType
            dr("dtCreated") = Date.Now()
            ' A Nothing or empty error (SMS reports success as "") is stored as "OK", so successful
            ' alerts are logged too.
            If String.IsNullOrEmpty(AlertError) Then
                dr("AlertError") = "OK"
            Else
                dr("AlertError") = AlertError
            End If
            dr.EndEdit()
            dr = Nothing
            cnn.Update()
        Catch ex As Exception

        End Try
    End Sub


    ' queue status changed
    Private Sub q_ChangedWorkItemState(ByVal sender As Object, ByVal e As ChangedWorkItemStateEventArgs) Handles q.ChangedWorkItemState
        ' The work item is treated as a MonitoredItem so its request ID can locate the grid row;
        ' when there is no row, nothing happens.
        Dim item As MonitoredItem = e.WorkItem
        Dim rowID As Integer = gridMonitors.FindRow(item.Request.ID, 1, 0, False, True, False)
        If rowID > -1 Then

            ' Queued and Running get their own styles. Failing and Completed leave the row's
            ' current style as it is, and other states match no case.
            Select Case item.State
                Case WorkItemState.Failing, WorkItemState.Completed
                    ' set default
                Case WorkItemState.Queued
                    gridMonitors.Rows(rowID).Style = gridMonitors.Styles("queued")
                Case WorkItemState.Running
                    gridMonitors.Rows(rowID).Style = gridMonitors.Styles("running")
                    AddToLog(item.Request.URL + ": starting request", LogState.lsNormal)
            End Select
        End If
    End Sub

    ' Exception in MonitorWorker
    Private Sub q_WorkerException(ByVal sender As Object, ByVal e As ResourceExceptionEventArgs) Handles q.WorkerException
        Dim parameter As MonitoredItem = e.WorkItem
        ' Logs the URL of the failing work item together with the exception message as an error
        ' entry.
        AddToLog(ml_string(245, "Exception during requesting URL: ") + parameter.Request.URL + ": " + e.Exception.Message, LogState.lsError)
    End Sub
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ' Shows the current time in the short time format of the current culture.
        labelTime.Text = DateTime.Now.ToShortTimeString
    End Sub

    Private Sub buttonLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLog.Click
        ' The two buttons act as a pair: pressing one shows its view, and un-pressing it shows the
        ' other, so exactly one of the log grid and the charts is visible.
        If (buttonLog.Pressed) Then ShowLog() Else ShowChart()
    End Sub

    Private Sub buttonChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonChart.Click
        If (buttonChart.Pressed) Then ShowChart() Else ShowLog()
    End Sub

    ''' <summary>
    ''' Sets both buttons, both views and the saved ShowChart setting together, so they cannot
    ''' disagree.
    ''' </summary>
    Private Sub ShowLog()
        buttonChart.Pressed = False
        sizerCharts.Visible = False
        buttonLog.Pressed = True
        gridLog.Visible = True
        My.Settings.ShowChart = False
    End Sub

    Private Sub ShowChart()
        buttonChart.Pressed = True
        sizerCharts.Visible = True
        buttonLog.Pressed = False
        gridLog.Visible = False
        My.Settings.ShowChart = True
    End Sub

    ''' <summary>
    ''' Counts the request's stored responses per status code and folds them into two totals for the
    ''' pie. Example: 90 OK, 6 ERROR and 4 SEND_ALERT_ERROR give statusOk 90 and statusError 10.
    ''' With no rows, both stay 0 and the chart is still rendered.
    ''' </summary>
    Private Sub UpdatePieChart(ByVal ID As Integer)
        Dim Command As System.Data.Common.DbCommand
        Dim Reader As System.Data.Common.DbDataReader
        Dim statusOk As Integer = 0
        Dim statusError As Integer = 0

        ' Call to update pie chart
        If cnn.ConnectionType = ConnectionTypeEnum.OleDb Then
            Command = New System.Data.OleDb.OleDbCommand
            Command.Connection = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
            Command.CommandType = CommandType.Text
            Command.CommandText = "SELECT StatusCode, COUNT(ID) FROM MonitorResponses WHERE RequestID = ? GROUP BY StatusCode"
            Command.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", Data.OleDb.OleDbType.Integer))

        Else
            Command = New System.Data.SqlClient.SqlCommand
            Command.Connection = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
            Command.CommandType = CommandType.Text
            Command.CommandText = "SELECT StatusCode, COUNT(ID) FROM MonitorResponses WHERE RequestID = @RequestID GROUP BY StatusCode"
            Command.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", Data.SqlDbType.Int))
        End If

        Command.Connection.Open()
        Try
            Command.Parameters("@RequestID").Value = ID
            Reader = Command.ExecuteReader()

            If Reader.HasRows Then
                ' show all responses from log for specified response
                While Reader.Read()
                    Select Case CType(Reader.GetValue(0), StatusCode)
                        ' The four failure codes count as unavailable. Every other status, including
                        ' SEND_ALERT_CHANGE and SERVICE_RESTORED, counts as available.
                        Case StatusCode.ALERT_ERROR, StatusCode.ERROR, StatusCode.SEND_ALERT_ERROR, StatusCode.SEND_ERROR
                            ' GetValue(1) is the COUNT for this status, converted implicitly when
                            ' it is added to the Integer total.
                            statusError += Reader.GetValue(1)
                        Case Else
                            statusOk += Reader.GetValue(1)
                    End Select
                End While
            End If
        Finally
            Command.Connection.Close()
        End Try

        Command = Nothing
        ' Rendered after the connection has closed, with totals that may both be 0.
        RenderPieChart(statusOk, statusError)
    End Sub

    ''' <summary>
    ''' Rebuilds the pie from scratch on each call: the series is cleared and two slices are added,
    ''' the available share first and then the failed share. The header label set in InitPieChart is
    ''' rewritten with the percentage.
    ''' </summary>
    Private Sub RenderPieChart(ByVal statusOk As Integer, ByVal statusError As Integer)
        With chartAvailability.Charts(0)


            .Series.Clear()
            Dim pieSeries As Xceed.Chart.Core.PieSeries = CType(.Series.Add(Xceed.Chart.Core.SeriesType.Pie), Xceed.Chart.Core.PieSeries)
            pieSeries.PieBorder.Color = Color.LemonChiffon
            Dim normalColor As New Xceed.Chart.Standard.FillEffect(Color.DarkGreen)
            normalColor.SetTransparencyPercent(50)
            Dim errorColor As New Xceed.Chart.Standard.FillEffect(Color.Red)
            errorColor.SetTransparencyPercent(50)
            pieSeries.AddPie(statusOk, 0, "", normalColor, New Xceed.Chart.Standard.LineProperties())
            pieSeries.AddPie(statusError, 0, "", errorColor, New Xceed.Chart.Standard.LineProperties())
            If statusOk + statusError > 0 Then
                ' Here / produces a Double, so 90 OK and 10 failed give 0.9, which the "p" format
                ' shows as a percentage. A total of 0 skips the division and shows the label
                ' alone.
                chartAvailability.Labels(0).Text = ml_string(191, "Availability ") + (statusOk / (statusOk + statusError)).ToString("p")
            Else
                chartAvailability.Labels(0).Text = ml_string(191, "Availability ")
            End If

            pieSeries.PieStyle = Xceed.Chart.Core.PieStyle.Pie
            pieSeries.LabelMode = Xceed.Chart.Core.PieLabelMode.None
            pieSeries.Appearance.FillMode = Xceed.Chart.Core.AppearanceFillMode.DataPoints

            ' Rotates where the first slice begins by 45 degrees, which shifts the start of both
            ' slices.
            pieSeries.BeginAngle = 45

            pieSeries.Legend.Mode = Xceed.Chart.Core.SeriesLegendMode.DataPoints
        End With
        chartAvailability.Refresh()

    End Sub

    ' inits chartAvailability
    Private Sub InitPieChart()
        ' One-time setup of the availability chart's look. Clearing the labels and then adding the
        ' header makes it Labels(0), the label that RenderPieChart updates.
        chartAvailability.Settings.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.GDIPlus
        chartAvailability.Background.FrameType = Xceed.Chart.GraphicsCore.FrameType.Flat
        chartAvailability.Background.FillEffect.SetPattern(Drawing2D.HatchStyle.DottedGrid, Color.White, Color.FromArgb(230, 240, 255))

        chartAvailability.Labels.Clear()

        With chartAvailability.Labels.AddHeader(ml_string(1, "Availability"))
            .TextProps.Font = New Font("Tahoma", 8)
            With .TextProps.Backplane
                .Visible = True
                .FillEffect.SetSolidColor(Color.White)
                .FillEffect.SetTransparencyPercent(0)
            End With
            .TextProps.FillEffect.Color = Color.Black
            .TextProps.Shadow.Type = Xceed.Chart.GraphicsCore.ShadowType.None
            .TextProps.HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Center
            .TextProps.VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center

            .HorizontalMargin = 2
            .VerticalMargin = 2
        End With

        With chartAvailability.Legends(0)
            .SetPredefinedLegendStyle(Xceed.Chart.Core.PredefinedLegendStyle.RightCompact)
        End With

        With chartAvailability.Charts(0)
            .Depth = 25
            .View.SetPredefinedProjection(Xceed.Chart.GraphicsCore.PredefinedProjection.TopLeftFrontClassic)
            .MarginMode = Xceed.Chart.GraphicsCore.MarginMode.AbsoluteValue
            ' With MarginMode set to AbsoluteValue, the chart area is placed by this rectangle of
            ' x 10, y 10, width 80 and height 80.
            .Margins = New System.Drawing.RectangleF(10, 10, 80, 80)
            .Series.Clear()
        End With

        chartAvailability.Refresh()
    End Sub

    ''' <summary>
    ''' Only forwards to RenderBarChart, which does the query and drawing.
    ''' </summary>
    Private Sub UpdateBarChart(ByVal requestID As Integer)
        RenderBarChart(requestID)
    End Sub

    ''' <summary>
    ''' Loads the 40 newest responses, newest first, and inserts each at position 0, so the oldest
    ''' ends up leftmost. Values and axis labels are cleared first, so a request with no responses
    ''' shows an empty chart.
    ''' </summary>
    Private Sub RenderBarChart(ByVal RequestID As Integer)
        Dim Command As System.Data.Common.DbCommand
        Dim Reader As System.Data.Common.DbDataReader
        Dim index As Integer = 0

        If cnn.ConnectionType = ConnectionTypeEnum.OleDb Then
            Command = New System.Data.OleDb.OleDbCommand
            Command.Connection = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
            Command.CommandType = CommandType.Text
            Command.CommandText = "SELECT TOP 40 LoadTime, ReplyTime, dtCreated FROM MonitorResponses WHERE RequestID = ? ORDER BY dtCreated DESC"
            Command.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", Data.OleDb.OleDbType.Integer))

        Else
            Command = New System.Data.SqlClient.SqlCommand
            Command.Connection = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
            Command.CommandType = CommandType.Text
            Command.CommandText = "SELECT TOP 40 LoadTime, ReplyTime, dtCreated FROM MonitorResponses WHERE RequestID = @RequestID ORDER BY dtCreated DESC"
            Command.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", Data.SqlDbType.Int))
        End If

        Command.Connection.Open()
        Try
            Command.Parameters("@RequestID").Value = RequestID
            Reader = Command.ExecuteReader()
            m_loadTime.Values.Clear()
            m_replyTime.Values.Clear()
            m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX).Labels.Clear()
            If Reader.HasRows Then
                While Reader.Read()
                    m_loadTime.Values.Insert(0, Reader.GetValue(0))
                    m_replyTime.Values.Insert(0, Reader.GetValue(1))
                    ' index counts rows from the newest, so only every fifth bar gets an HH:mm
                    ' label. Example: with 12 rows, the newest, the 6th newest and the 11th newest
                    ' are labelled, and the rest get empty strings so the labels stay aligned with
                    ' the bars.
                    If index Mod 5 = 0 Then
                        m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX).Labels.Insert(0, CDate(Reader.GetValue(2)).ToString("HH:mm"))
                    Else
                        m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX).Labels.Insert(0, "")
                    End If
                    index += 1
                End While
            End If
        Finally
            Command.Connection.Close()
        End Try
        Command = Nothing
        ' Redraws chartReplyTime after the connection is closed.
        chartReplyTime.Refresh()
    End Sub


End Class
