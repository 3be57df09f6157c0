' Event handlers and helpers for the main monitoring window: chart setup, the email and SMS
' settings dialogs, report windows for the selected monitor, clearing statistics and alerts, tray
' and window-state handling, localized captions, and recovery when the database file is missing.
' Most report actions read the selected monitor from gridMonitors and dbMonitors.CurrentRow and
' act only when the grid row is a data row. The Availability and content-changes windows are kept
' in fields and reused, and those fields are reset to Nothing when the windows go away. Clearing
' statistics first queries the date range with GetMaxMinDates, then deletes with ClearStatistics,
' then reloads through cnn.Fill and redraws the charts. Both query helpers open their own
' short-lived connection from cnn's connection string and pick the OleDb or SqlClient classes to
' match cnn.ConnectionType.
#Region "Imports"
Imports ZALTETIX.Common
Imports BlackHen.Threading
Imports C1.Win.C1FlexGrid
#End Region

Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements OperationSet
#Region "Charts Init"
    ''' <summary>
    ''' Builds the reply-time bar chart once: it styles the background, adds a header label and two
    ''' bar series kept in m_loadTime and m_replyTime, which other code fills with data.
    ''' </summary>
    Private Sub InitBarChart()
        chartReplyTime.Settings.RenderDevice = Xceed.Chart.GraphicsCore.RenderDevice.Gdi
        chartReplyTime.Background.FrameType = Xceed.Chart.GraphicsCore.FrameType.None
        ' The hatch pattern draws the dotted grid in white over a pale blue.
        chartReplyTime.Background.FillEffect.SetPattern( _
            System.Drawing.Drawing2D.HatchStyle.DottedGrid, _
            System.Drawing.Color.White, _
            System.Drawing.Color.FromArgb(230, 240, 255))

        'Create header
        Dim head As Xceed.Chart.Standard.ChartLabel
        ' Clearing first means that calling this again does not stack a second header.
        chartReplyTime.Labels.Clear()
        ' The header starts empty; only its look is set here.
        head = chartReplyTime.Labels.AddHeader("")
        head.TextProps.Backplane.Visible = False
        head.TextProps.FillEffect.Color = Drawing.Color.DarkBlue
        head.TextProps.Shadow.Type = Xceed.Chart.GraphicsCore.ShadowType.None
        head.TextProps.HorzAlign = Xceed.Chart.GraphicsCore.HorzAlign.Center
        head.TextProps.VertAlign = Xceed.Chart.GraphicsCore.VertAlign.Center
        head.HorizontalMargin = 2.0
        head.VerticalMargin = 2.0

        'We will use only the first chart
        m_chartTime = chartReplyTime.Charts(0)

        'Use a flat view and remove the axis of the now flat Z dimension
        m_chartTime.View.SetPredefinedProjection(Xceed.Chart.GraphicsCore.PredefinedProjection.Orthogonal)
        ' With an orthogonal projection the depth axis has nothing to show, so it is hidden.
        m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.Depth).Visible = False

        'Modify layout for this flat view
        m_chartTime.MarginMode = Xceed.Chart.GraphicsCore.MarginMode.Fixed
        ' RectangleF takes x, y, width and height, so the plot spans 10 to 95 across and 15 to 85
        ' down, in the chart's own margin units.
        m_chartTime.Margins = New System.Drawing.RectangleF(10, 15, 85, 70)
        ' A zero-width back wall keeps the flat view from showing a wall edge behind the bars.
        m_chartTime.Wall(Xceed.Chart.Core.ChartWallType.Back).Width = 0

        'Tuning
        m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX).ScaleMode = Xceed.Chart.Core.AxisScaleMode.Dimension
        ' With automatic labels off, the X axis shows no category labels unless they are supplied
        ' elsewhere.
        m_chartTime.Axis(Xceed.Chart.Core.StandardAxis.PrimaryX).DimensionScale.AutoLabels = False

        ' Clearing the series before adding keeps exactly two series, load time first and reply
        ' time second.
        m_chartTime.Series.Clear()
        m_loadTime = m_chartTime.Series.Add(Xceed.Chart.Core.SeriesType.Bar)
        ' Each ml_string call passes a string-table number plus the English text used as a
        ' fallback.
        m_loadTime.Name = MLString.ml_string(190, "Load time")
        m_loadTime.MultiBarMode = Xceed.Chart.Core.MultiBarMode.Series
        m_loadTime.DataLabels.Mode = Xceed.Chart.Core.DataLabelsMode.None

        m_replyTime = m_chartTime.Series.Add(Xceed.Chart.Core.SeriesType.Bar)
        m_replyTime.Name = MLString.ml_string(189, "Reply time")
        ' The reply series is Clustered, so its bars are grouped with the series before it in each
        ' category instead of sharing one bar.
        m_replyTime.MultiBarMode = Xceed.Chart.Core.MultiBarMode.Clustered
        m_replyTime.DataLabels.Mode = Xceed.Chart.Core.DataLabelsMode.None

        'Apply some series styling 
        m_loadTime.BarFillEffect.SetSolidColor(System.Drawing.Color.DarkOrange)
        ' At 50 percent transparency, bars that overlap still show through each other.
        m_loadTime.BarFillEffect.SetTransparencyPercent(50)
        With m_loadTime.Shadow
            .Type = Xceed.Chart.GraphicsCore.ShadowType.Drop
            .Offset = New System.Drawing.PointF(2, 2)
            ' An alpha of 30 out of 255 gives a black shadow that is only about 12 percent opaque.
            .Color = System.Drawing.Color.FromArgb(30, 0, 0, 0)
        End With

        m_replyTime.BarFillEffect.SetSolidColor(System.Drawing.Color.CornflowerBlue)
        m_replyTime.BarFillEffect.SetTransparencyPercent(50)
        With m_replyTime.Shadow
            .Type = Xceed.Chart.GraphicsCore.ShadowType.Drop
            .Offset = New System.Drawing.PointF(2, 2)
            .Color = System.Drawing.Color.FromArgb(30, 0, 0, 0)
        End With

        ' The borders use the same colours as the fills, so each bar reads as one solid shape.
        m_loadTime.BarBorder.Color = Color.DarkOrange
        m_replyTime.BarBorder.Color = Color.CornflowerBlue

        'Refresh chart to show\hide series
        chartReplyTime.Refresh()
    End Sub
#End Region
#Region "Options"
#Region "Email"
    Private Sub buttonEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonEmail.Click
        ShowEmailSettings()
    End Sub
    ''' <summary>
    ''' Copies the stored SMTP and alert-message settings into the dialog and writes them back only
    ''' on OK; Cancel leaves every setting unchanged.
    ''' </summary>
    Private Sub ShowEmailSettings()
        Dim frmEmail As New formEmailSettings()
        frmEmail.VisualStyle = Me.VisualStyle

        frmEmail.FromAddress = My.Settings.FromAddress
        frmEmail.ServerHost = My.Settings.SMTPServerName
        frmEmail.ServerPort = My.Settings.SMTPServerPort
        frmEmail.AuthRequired = My.Settings.SMTPAuth
        frmEmail.UserName = My.Settings.SMTPUser
        frmEmail.Password = My.Settings.SMTPPassword
        frmEmail.MessageServerDown = My.Settings.EmailServerDown
        frmEmail.MessageServerUp = My.Settings.EmailServerUp

        If frmEmail.ShowDialog() = DialogResult.OK Then

            My.Settings.FromAddress = frmEmail.FromAddress
            My.Settings.SMTPServerName = frmEmail.ServerHost
            ' The port is stored as UInt32, so the dialog's value is converted before saving.
            My.Settings.SMTPServerPort = CType(frmEmail.ServerPort, UInt32)
            My.Settings.SMTPAuth = frmEmail.AuthRequired
            My.Settings.SMTPUser = frmEmail.UserName
            My.Settings.SMTPPassword = frmEmail.Password
            My.Settings.EmailServerDown = frmEmail.MessageServerDown
            My.Settings.EmailServerUp = frmEmail.MessageServerUp
        End If
        ' The dialog is disposed straight away because ShowDialog does not dispose a form when it
        ' closes.
        frmEmail.Dispose()
        frmEmail = Nothing

    End Sub
#End Region
    Private Sub mainForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Nothing is stored before the window exists: New reads the stored place after
        ' InitializeComponent has moved and sized the form.
        If Me.WindowState = FormWindowState.Normal And Me.Created Then
            ' Only the position is stored here; size and window state are stored in the Resize
            ' handler.
            My.Settings.MainFormLeft = Me.Left
            My.Settings.MainFormTop = Me.Top
        End If
    End Sub

#Region "SMS"
    ''' <summary>
    ''' Loads every key row and its credits into the dialog; on OK, replaces all rows with the
    ''' dialog's list and saves the change in one Update.
    ''' </summary>
    Private Sub ShowSMSSettings()
        Dim frmSMS As New formSMSSettings()
        frmSMS.VisualStyle = Me.VisualStyle
        Dim i As Integer, numRows As Integer
        Dim row As C1.Data.C1DataRow
        ' Each row must hold a String Key and an Integer Credits, or the CType conversions throw.
        For Each row In dbSMSKeys.DataTable.Rows
            frmSMS.AddKey(New formSMSSettings.SMSKey( _
                CType(row("Key"), String), _
                CType(row("Credits"), Integer)))
        Next
        If frmSMS.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Clear
            For Each row In dbSMSKeys.DataTable.Rows
                row.Delete()
            Next

            'Save
            Dim sKey As formSMSSettings.SMSKey
            numRows = frmSMS.KeysCount
            For i = 0 To numRows - 1
                sKey = frmSMS(i)
                ' New rows come from the dialog's list by index, from 0 to KeysCount - 1; with
                ' zero keys the table ends up empty.
                row = dbSMSKeys.DataTable.AddNew
                row("Key") = sKey.Key
                row("Credits") = sKey.Credits
                row.EndEdit()
            Next
            ' One Update writes the deletions and the new rows together; nothing reaches the
            ' database on Cancel.
            cnn.Update()
        End If

        frmSMS = Nothing
    End Sub
    Private Sub buttonSMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSMS.Click
        ShowSMSSettings()
    End Sub
#End Region
#End Region
#Region "Availability"
    Private Sub buttonAvailability_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAvailability.Click
        ShowAvailability()
    End Sub
    ''' <summary>
    ''' Reuses one Availability window; the connection is passed only when the window is first
    ''' created, because the Disposed handler resets the field and the next call makes a new window.
    ''' </summary>
    Private Sub ShowAvailability()
        If m_Availability Is Nothing Then
            m_Availability = New formAvailability()
            m_Availability.Connection = cnn
        End If
        m_Availability.VisualStyle = Me.VisualStyle

        Dim nRow As Integer
        nRow = gridMonitors.Row
        ' A data row lies between Rows.Fixed and Rows.Count - 1; any other position, such as no
        ' selection, shows the window with MonitorID 0.
        If nRow < gridMonitors.Rows.Count And nRow >= gridMonitors.Rows.Fixed Then
            m_Availability.Text = dbMonitors.CurrentRow("Name")
            m_Availability.MonitorID = dbMonitors.CurrentRow("ID")
        Else
            m_Availability.MonitorID = 0
        End If

        ' Show comes before RefreshData, so the window is visible while it loads its data.
        m_Availability.Show()
        m_Availability.RefreshData()
    End Sub
#End Region
    ''' <summary>
    ''' Called when the selected monitor changes; if no Availability window is open, nothing
    ''' happens.
    ''' </summary>
    Private Sub UpdateReportsForm(ByVal id As Integer, ByVal name As String)
        If Not m_Availability Is Nothing Then
            m_Availability.MonitorID = id
            m_Availability.Text = name
            m_Availability.RefreshData()
        End If
    End Sub
    Private Sub notifyIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles notifyIcon.Click
        ' Show is needed as well as Normal, because minimising hides the form (see Resize).
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub
#Region "Content Changes"
    ''' <summary>
    ''' The ribbon button works as a toggle: pressing it opens the pages window, releasing it closes
    ''' that window.
    ''' </summary>
    Private Sub buttonContentChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonContentChanges.Click
        If buttonContentChanges.Pressed = True Then
            ShowContentChanges()
        Else
            CloseContentChanges(False)
        End If
    End Sub
    ''' <summary>
    ''' The pages window is created once and given a reference back to this form; it is loaded only
    ''' when a grid row above row 0 is selected.
    ''' </summary>
    Private Sub ShowContentChanges()
        Dim nRow As Integer = 0
        If m_formPages Is Nothing Then
            m_formPages = New formPages
            m_formPages.MainForm = Me
            m_formPages.VisualStyle = Me.VisualStyle
        End If
        If gridMonitors.Row > 0 Then
            ' The value passed is the selected row's column-0 cell, used as the request number for
            ' LoadData.
            UpdatePagesForm(gridMonitors.Rows(gridMonitors.Row)(0))
        End If

        m_formPages.Show()

    End Sub
    Private Sub UpdatePagesForm(ByVal request As Integer)
        If Not m_formPages Is Nothing Then
            m_formPages.LoadData(cnn, request)
        End If
    End Sub
    ''' <summary>
    ''' A caller whose pages window has already closed passes True so that Close is not called
    ''' twice; in every case the button is released and the field cleared, so the next show builds a
    ''' new window.
    ''' </summary>
    Public Sub CloseContentChanges(ByVal AlreadyClosed As Boolean)
        If Not m_formPages Is Nothing And Not AlreadyClosed Then
            m_formPages.Close()
        End If
        buttonContentChanges.Pressed = False
        m_formPages = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' Opens the alerts log for the selected monitor as a modal dialog; with no data row selected,
    ''' nothing opens.
    ''' </summary>
    Private Sub buttonAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAlerts.Click
        Dim nRow As Integer
        Dim f As formAlertsLog
        nRow = gridMonitors.Row
        If nRow < gridMonitors.Rows.Count And nRow >= gridMonitors.Rows.Fixed Then
            f = New formAlertsLog
            f.Connection = cnn
            f.MonitorID = dbMonitors.CurrentRow("ID")
            f.LoadData()

            f.ShowDialog()
            f = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Without this reset, ShowAvailability would keep using the disposed form.
    ''' </summary>
    Private Sub m_Availability_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Availability.Disposed
        m_Availability = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the full recorded date range of the selected monitor, lets the user narrow it, then
    ''' deletes responses in that range and reloads the data and charts.
    ''' </summary>
    Private Sub buttonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClear.Click
        Dim nRow As Integer
        Dim FromDate As DateTime
        Dim ToDate As DateTime
        nRow = gridMonitors.Row
        If nRow < gridMonitors.Rows.Count And nRow >= gridMonitors.Rows.Fixed Then
            ' The ByRef order is max then min, so ToDate receives the latest response time and
            ' FromDate the earliest.
            GetMaxMinDates(dbMonitors.CurrentRow.Item("ID"), ToDate, FromDate)
            Dim frmClear As New formClear()
            frmClear.VisualStyle = Me.VisualStyle
            frmClear.StartDate = FromDate
            frmClear.EndDate = ToDate
            frmClear.Text = String.Format(MLString.ml_string(246, "Clear statistics for {0}"), dbMonitors.CurrentRow.Item("Name"))
            If frmClear.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Both dates are read back from the dialog, so the range the user edited is the
                ' one deleted.
                FromDate = frmClear.StartDate : ToDate = frmClear.EndDate
                Me.Cursor = Cursors.WaitCursor

                ClearStatistics(dbMonitors.CurrentRow.Item("ID"), FromDate, ToDate)
                ' Fill reloads the data sets so that the charts drawn next leave out the deleted
                ' responses.
                cnn.Fill()
                UpdateCharts()
                Me.Cursor = Cursors.Default
            End If
            frmClear = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns through maxDate and minDate the latest and earliest dtCreated of one monitor's
    ''' responses; each stays at the current time when there are no rows, the value is NULL, or any
    ''' step throws.
    ''' </summary>
    Private Sub GetMaxMinDates(ByVal id As Integer, ByRef maxDate As DateTime, ByRef minDate As DateTime)
        Dim oConnection As Data.Common.DbConnection = Nothing
        Dim oCommand As Data.Common.DbCommand = Nothing
        Dim dbReader As Data.Common.DbDataReader = Nothing
        Try
            ' Both outputs are set before anything else, so even a failure inside the Try leaves
            ' them with a value.
            maxDate = Date.Now
            minDate = Date.Now
            If cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                oConnection = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
                oCommand = New System.Data.OleDb.OleDbCommand
                oCommand.Connection = oConnection
                oCommand.CommandType = CommandType.Text
                ' OleDb uses positional ? markers; the name "@ID" serves only to look the
                ' parameter up in the Parameters collection below.
                oCommand.CommandText = "SELECT Max(dtCreated), Min(dtCreated) FROM MonitorResponses WHERE RequestID = ?"
                oCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@ID", Data.OleDb.OleDbType.Integer))
            ElseIf cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.SqlServer Then
                oConnection = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
                oCommand = New System.Data.SqlClient.SqlCommand
                oCommand.Connection = oConnection
                oCommand.CommandType = CommandType.Text
                ' SqlClient binds by name, so the marker must match the "@ID" parameter name
                ' exactly.
                oCommand.CommandText = "SELECT Max(dtCreated), Min(dtCreated) FROM MonitorResponses WHERE RequestID = @ID"
                oCommand.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ID", SqlDbType.Int))
            End If
            oCommand.Connection.Open()
            oCommand.Parameters("@ID").Value = id
            dbReader = oCommand.ExecuteReader()
            ' The aggregate query returns one row; when no response matches, that row holds NULL
            ' in both columns, which the IsDBNull checks skip.
            If dbReader.HasRows Then
                Do While (dbReader.Read())
                    If Not IsDBNull(dbReader.GetValue(0)) Then
                        maxDate = CType(dbReader.GetValue(0), DateTime)
                    End If
                    If Not IsDBNull(dbReader.GetValue(1)) Then
                        minDate = CType(dbReader.GetValue(1), DateTime)
                    End If
                Loop
            End If

        Catch x As Exception
        Finally
            ' The reader is closed before the connection that it reads from.
            If Not dbReader Is Nothing Then
                dbReader.Close()
                dbReader = Nothing
            End If
            If Not oCommand Is Nothing Then
                oCommand = Nothing
            End If
            If Not oConnection Is Nothing Then
                oConnection.Close()
                oConnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one monitor's responses whose dtCreated lies between startDate and endDate, both
    ''' ends included; any failure is shown in a message box instead of being raised.
    ''' </summary>
    Private Sub ClearStatistics(ByVal id As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime)
        Dim oConnection As Data.Common.DbConnection = Nothing
        Dim oCommand As Data.Common.DbCommand = Nothing
        Try
            If cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                oConnection = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
                oCommand = New System.Data.OleDb.OleDbCommand
                oCommand.Connection = oConnection
                oCommand.CommandType = CommandType.Text
                ' For OleDb the parameters bind in the order they are added, so start date, end
                ' date and ID must be added in the same order as the three ? markers.
                oCommand.CommandText = "DELETE FROM MonitorResponses WHERE dtCreated >= ? AND dtCreated <= ? AND RequestID = ? "
                oCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@StartDate", Data.OleDb.OleDbType.Date))
                oCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@EndDate", Data.OleDb.OleDbType.Date))
                oCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@ID", Data.OleDb.OleDbType.Integer))
            ElseIf cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.SqlServer Then
                oConnection = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
                oCommand = New System.Data.SqlClient.SqlCommand
                oCommand.Connection = oConnection
                oCommand.CommandType = CommandType.Text
                oCommand.CommandText = "DELETE FROM MonitorResponses WHERE dtCreated >= @StartDate AND dtCreated <= @EndDate AND RequestID = @ID "
                oCommand.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StartDate", SqlDbType.DateTime))
                oCommand.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EndDate", SqlDbType.DateTime))
                oCommand.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ID", SqlDbType.Int))
            End If
            ' Values are set by parameter name after opening; this works for both providers
            ' because each name is found in the collection.
            oCommand.Connection.Open()
            oCommand.Parameters("@StartDate").Value = startDate
            oCommand.Parameters("@EndDate").Value = endDate
            oCommand.Parameters("@ID").Value = id
            oCommand.ExecuteNonQuery()
        Catch x As Exception
            MsgBox(x.Message, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
        Finally
            If Not oCommand Is Nothing Then
                oCommand = Nothing
            End If
            If Not oConnection Is Nothing Then
                oConnection.Close()
                oConnection = Nothing
            End If
        End Try
    End Sub
#Region "Menu"
    ''' <summary>
    ''' As with the tray click, Show is needed because a minimised form is hidden.
    ''' </summary>
    Private Sub mnuRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestore.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub mnuStartAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartAll.Click
        startAllMonitors()
    End Sub
    Private Sub mnuStopAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStopAll.Click
        stopAllMonitors()
    End Sub
    ''' <summary>
    ''' Unlike Move, this also stores size and position when the window is maximised, because any
    ''' state other than Minimized takes the Else branch.
    ''' </summary>
    Private Sub mainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimising hides the form so the app lives in the tray only. The window state is still
        ' stored, including Minimized. Nothing is stored before the window exists (see Move).
        If Not Me.Created Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        Else
            ' Under Mono, Restore's Show raises Resize while still minimised and so hides the form
            ' again; the Normal state that follows shows it for good.
            If Not Me.Visible Then Me.Show()
            My.Settings.MainFormLeft = Me.Left
            My.Settings.MainFormTop = Me.Top
            My.Settings.MainFormHeight = Me.Height
            My.Settings.MainFormWidth = Me.Width
        End If
        ' The state is stored in every case, so a window that was minimised is remembered as
        ' Minimized.
        My.Settings.MainFormState = Me.WindowState
    End Sub
    Private Sub notifyIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles notifyIcon.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
#End Region

    Private Sub mainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every close path goes through this prompt, including the Exit button and the tray menu,
        ' except a Windows shutdown or logoff. Answering No cancels the close.
        If e.CloseReason = CloseReason.WindowsShutDown OrElse MsgBox(MLString.ml_string(247, "Do you really want to exit WatchDog?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.ProductName) = MsgBoxResult.Yes Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub
#Region "Footer"
    ''' <summary>
    ''' Goes through FormClosing, so the user is still asked to confirm.
    ''' </summary>
    Private Sub buttonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonExit.Click
        Me.Close()
    End Sub
    Private Sub buttonAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAbout.Click
        Dim frmAbout As New formAbout()
        frmAbout.VisualStyle = Me.VisualStyle
        frmAbout.ShowDialog()
        ' The dialog is not disposed here, only its reference dropped.
        frmAbout = Nothing
    End Sub
    Private Sub buttonRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRegister.Click
        Dim frmRegister As New formRegister()
        frmRegister.VisualStyle = Me.VisualStyle
        frmRegister.ShowDialog()
        frmRegister = Nothing
    End Sub
    Private Sub buttonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonHelp.Click
        ' The help opened is the one named in the help provider's HelpNamespace (an address, or a
        ' file beside the program), in the program's own viewer: Mono's Help.ShowHelp shows nothing.
        Dim frmHelp As New formBrowser()
        frmHelp.VisualStyle = Me.VisualStyle
        frmHelp.Show()
        ' The help namespace is resolved against the assembly's own file location: a relative name
        ' lands in the program's folder, and an absolute address replaces the base completely. The
        ' URL is set after Show so the viewer window already exists.
        frmHelp.URL = New Uri(New Uri(Reflection.Assembly.GetExecutingAssembly().Location), appHelp.HelpNamespace).ToString()
    End Sub
#End Region
    ''' <summary>
    ''' When no SMTP server is set, the first start warns and opens the email settings; later starts
    ''' only write an error to the log. The flag is set even if the dialog is cancelled, so the
    ''' warning box appears once.
    ''' </summary>
    Private Sub mainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If My.Settings.SMTPServerName.Length = 0 Then
            If Not My.Settings.EmailErrorInformed Then
                MsgBox(MLString.ml_string(248, "Please, define email settings."), MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                ShowEmailSettings()
                My.Settings.EmailErrorInformed = True
            Else
                AddToLog(MLString.ml_string(248, "Please, define email settings."), mainForm.LogState.lsError)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets every ribbon, group and tray-menu caption from the string table, with the English text
    ''' as fallback; the same number is reused where the text is the same, such as 82 for Start All
    ''' on both the ribbon and the tray menu.
    ''' </summary>
    Private Sub ml_UpdateControls()
        Me.buttonHelp.Text = MLString.ml_string(171, "Help")
        Me.buttonRegister.Text = MLString.ml_string(172, "Register...")
        Me.buttonAbout.Text = MLString.ml_string(173, "About...")
        Me.buttonExit.Text = MLString.ml_string(94, "Exit")

        Me.chartAvailability.Text = MLString.ml_string(1, "Availability")

        Me.OfficeBlue.Text = MLString.ml_string(95, "Blue")
        Me.OfficeSilver.Text = MLString.ml_string(96, "Silver")
        Me.OfficeBlack.Text = MLString.ml_string(97, "Black")
        Me.ribbonConfigMenu.Text = MLString.ml_string(98, "Style")
        Me.rubbonLanguageMenu.Text = MLString.ml_string(249, "Language")

        Me.buttonStartAllMonitors.Text = MLString.ml_string(82, "Start All")
        Me.buttonStopAllMonitors.Text = MLString.ml_string(83, "Stop All")

        Me.buttonStartSelectedMonitor.Text = MLString.ml_string(84, "Start")
        Me.buttonStopSelectedMonitor.Text = MLString.ml_string(85, "Stop")
        Me.groupStart.Text = MLString.ml_string(86, "Action")

        Me.buttonNewMonitor.Text = MLString.ml_string(87, "New")
        Me.buttonEditMonitor.Text = MLString.ml_string(34, "Edit")
        Me.buttonDeleteMonitor.Text = MLString.ml_string(33, "Delete")
        Me.groupEditMonitors.Text = MLString.ml_string(34, "Edit")

        Me.buttonChart.Text = MLString.ml_string(88, "Charts")
        Me.buttonLog.Text = MLString.ml_string(89, "Log")
        Me.buttonContentChanges.Text = MLString.ml_string(116, "Content changes")

        Me.groupView.Text = MLString.ml_string(90, "View")

        Me.buttonEmail.Text = MLString.ml_string(57, "Email")
        Me.buttonSMS.Text = MLString.ml_string(61, "SMS")
        Me.ribbonSettings.Text = MLString.ml_string(91, "Settings")

        Me.RibbonTab1.Text = MLString.ml_string(81, "Monitors")
        Me.buttonAvailability.Text = MLString.ml_string(1, "Availability")
        Me.buttonAlerts.Text = MLString.ml_string(93, "Alerts")
        Me.groupReports.Text = MLString.ml_string(311, "Reports")

        Me.buttonClear.Text = MLString.ml_string(114, "Clear statistics")
        Me.buttonClearAlerts.Text = MLString.ml_string(169, "Clear Alerts Log")

        Me.groupUtils.Text = MLString.ml_string(170, "Utils")

        Me.tabReports.Text = MLString.ml_string(92, "Reports")

        Me.RibbonQat1.ToolTip = MLString.ml_string(99, "Customize Quick Access Toolbar")

        Me.mnuRestore.Text = MLString.ml_string(107, "Restore")
        Me.mnuStartAll.Text = MLString.ml_string(82, "Start All")
        Me.mnuStopAll.Text = MLString.ml_string(83, "Stop All")
        Me.mnuExit.Text = MLString.ml_string(94, "Exit")
    End Sub
    ''' <summary>
    ''' Columns are looked up by name, so the grids must already hold these columns when this runs.
    ''' </summary>
    Private Sub InitGridsHeader()
        With Me.gridMonitors
            .Cols("Name").Caption = MLString.ml_string(265, "Name")
            .Cols("URL").Caption = MLString.ml_string(194, "URL")
            .Cols("Protocol").Caption = MLString.ml_string(266, "Protocol")
            .Cols("ErrorCount").Caption = MLString.ml_string(267, "Errors")
            .Cols("Hoster").Caption = MLString.ml_string(196, "Hoster")
        End With
        With Me.gridLog
            .Cols("Time").Caption = MLString.ml_string(45, "Time")
            .Cols("Message").Caption = MLString.ml_string(268, "Message")
        End With
    End Sub
    ''' <summary>
    ''' Handles only InvalidOperationException from the data connection: it makes sure the database
    ''' file exists, asking the user until one is picked, then points cnn at it and marks the error
    ''' as recovering.
    ''' </summary>
    Private Sub cnn_Error(ByVal sender As Object, ByVal e As C1.Data.DataSetEventArgs) Handles cnn.Error
        If TypeOf (e.Error) Is InvalidOperationException Then
            ' With no stored path, the default is watchdog.mdb in the deployment data folder when
            ' network-deployed, otherwise in a folder named after the product under local
            ' application data.
            If My.Settings.DBPath.Length = 0 Then
                Dim sAppName As String
                If (Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
                    sAppName = Deployment.Application.ApplicationDeployment.CurrentDeployment.DataDirectory
                Else
                    sAppName = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + Application.ProductName
                End If
                My.Settings.DBPath = sAppName + "\watchdog.mdb"
            End If
            Dim dlg As System.Windows.Forms.OpenFileDialog

            ' The loop repeats until the file exists; CheckFileExists stops a missing file from
            ' being picked, and Cancel ends the whole process through End.
            While Not System.IO.File.Exists(My.Settings.DBPath)
                MsgBox("Can't find database file. Please, select database file or click Cancel to terminate application.", MsgBoxStyle.Critical, My.Application.Info.ProductName)
                dlg = Me.dlgOpenFile
                dlg.CheckFileExists = True
                dlg.FileName = "watchdog.mdb"

                ' The dialog opens in the folder of the last path tried, so a default that is not
                ' found still starts the search where the file was expected.
                dlg.InitialDirectory = System.IO.Path.GetDirectoryName(My.Settings.DBPath)
                dlg.Multiselect = False
                If dlgOpenFile.ShowDialog() = DialogResult.OK Then
                    My.Settings.DBPath = dlgOpenFile.FileName
                Else
                    End
                End If
                dlg = Nothing
            End While
            ' The connection string is rebuilt for the Jet OLE DB provider, so a chosen file is
            ' always opened through OleDb.
            cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Persist Security Info=False; Data Source=" + My.Settings.DBPath
            e.Status = C1.Data.DataSetEventStatusEnum.Recovering
        End If
    End Sub

    ''' <summary>
    ''' Clears the alerts log of the selected monitor only after the user confirms by name; with no
    ''' data row selected, nothing happens.
    ''' </summary>
    Private Sub buttonClearAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClearAlerts.Click
        Dim nRow As Integer
        nRow = gridMonitors.Row
        If nRow < gridMonitors.Rows.Count And nRow >= gridMonitors.Rows.Fixed Then
            If MsgBox( _
                String.Format(MLString.ml_string(309, "Are you sure clear alerts log for {0}?"), _
                    dbMonitors.CurrentRow("Name")), _
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then


                ClearAlerts(dbMonitors.CurrentRow("ID"))
            End If
        End If
    End Sub
End Class
