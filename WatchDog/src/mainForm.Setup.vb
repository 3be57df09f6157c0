' Main ribbon window of the monitoring tool: it sets the form up from saved settings, builds the
' language buttons from culture-named folders, starts the monitor server on load and stops it on
' close, and keeps the monitors grid, the log grid and the charts in step with the selected
' monitor. The constructor binds the delegates (log, requests, responses, SMS credits, alerts)
' before mainForm_Load starts the server that uses them. Visual style and language choices are
' saved to My.Settings and restored at the next start. Monitor edits are written to the row, the
' database and the monitoring rules in that order.
Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements Global.ZALTETIX.Common.OperationSet

    ''' <summary>
    ''' Child form that receives the visual style in mainForm_VisualStyleChanged while it is open.
    ''' </summary>
    Private WithEvents m_Availability As formAvailability

    Private Sub OfficeBlue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfficeBlue.Click
        Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
    End Sub

    Private Sub OfficeBlack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfficeBlack.Click
        Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Black
    End Sub

    Private Sub OfficeSilver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfficeSilver.Click
        Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Silver
    End Sub

    ''' <summary>
    ''' Presses the ribbon button that matches the current style. Styles other than the three Office
    ''' 2007 ones press no button.
    ''' </summary>
    Private Sub UpdateVisualStyleSelector()
        Select Case Me.VisualStyle
            Case VisualStyle.Office2007Black : OfficeBlack.Pressed = True
            Case VisualStyle.Office2007Blue : OfficeBlue.Pressed = True
            Case VisualStyle.Office2007Silver : OfficeSilver.Pressed = True
        End Select
    End Sub

    Private Sub mainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The server is stopped before its reference is released.
        monitorServer.Stop()
        monitorServer = Nothing
    End Sub

    ''' <summary>
    ''' Fires whenever the ribbon style changes, including the restore in the constructor. It maps
    ''' the ribbon style onto the matching grid and tooltip styles, saves it, and passes it to the
    ''' open child forms.
    ''' </summary>
    Private Sub mainForm_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisualStyleChanged
        UpdateVisualStyleSelector()
        Select Case Me.VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                gridMonitors.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
                gridLog.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
                toolTip.BackgroundGradient = C1.Win.C1SuperTooltip.BackgroundGradient.Black
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                gridMonitors.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                gridLog.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                toolTip.BackgroundGradient = C1.Win.C1SuperTooltip.BackgroundGradient.Blue
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                gridMonitors.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
                gridLog.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
                toolTip.BackgroundGradient = C1.Win.C1SuperTooltip.BackgroundGradient.Silver
        End Select

        ' Saving here means every style change, however it happens, is restored at the next start.
        My.Settings.VisualStyle = Me.VisualStyle

        ' Child forms that are not open get no style.
        If Not m_Availability Is Nothing Then m_Availability.VisualStyle = Me.VisualStyle
        If Not m_formPages Is Nothing Then m_formPages.VisualStyle = Me.VisualStyle

    End Sub

    Private WithEvents q As BlackHen.Threading.WorkQueue

    ''' <summary>
    ''' May be called from worker threads, so the grid is updated through Invoke on the UI thread.
    ''' The addMsgToText delegate is bound to AddToLogMethod in the constructor and must be set
    ''' before any call.
    ''' </summary>
    Private Sub AddToLog(ByVal msg As String, ByVal state As LogState)
        gridLog.Invoke(addMsgToText, msg, state)
    End Sub

    Private Sub AddToLogMethod(ByVal msg As String, ByVal state As LogState)
        ' Once the row count exceeds LOG_MAX_LINES, the row at index 1 is dropped. That is the
        ' oldest entry, just under the fixed header row at index 0, so the log works as a rolling
        ' window.
        If gridLog.Rows.Count > LOG_MAX_LINES Then
            gridLog.Rows.Remove(1)
        End If

        ' Each entry is the current time, a tab, and the message. The new row is last, so Count -
        ' 1 is used to style it.
        gridLog.AddItem(CStr(Date.Now) & vbTab & msg)
        Select Case state
            Case LogState.lsError : gridLog.Rows(gridLog.Rows.Count - 1).Style = gridLog.Styles("error")
            Case LogState.lsNormal : gridLog.Rows(gridLog.Rows.Count - 1).Style = gridLog.Styles("Normal")
            Case LogState.lsWarning : gridLog.Rows(gridLog.Rows.Count - 1).Style = gridLog.Styles("warning")
        End Select
        gridLog.AutoSizeCols()
        gridLog.AutoSizeRows()
    End Sub

    Public Sub New()

        ' This is for preventing piracy. Don't delete this line!
        reg = New cReg
        reg.CheckLicenseFile()
        Xceed.Chart.Licenser.LicenseKey = "YOUR-XCEED-CHART-LICENSE-KEY"

        ' Initialize Delegates.

        Me.InitializeComponent()
        ' Runs after InitializeComponent because it works on the controls that call creates.
        Me.ml_UpdateControls()

        appHelp.HelpNamespace = My.Settings.HelpURL

        ' These delegates are bound before mainForm_Load starts the monitor server, which receives
        ' this form.
        requests = AddressOf GetMonitoredRequestsMethod
        saveResp = AddressOf SaveResponseMethod
        addMsgToText = AddressOf AddToLogMethod

        saveSMSKeysCredits = AddressOf SaveSMSKeysCreditsMethod
        getSMSKeysCredits = AddressOf GetSMSKeysMethod

        saveAlertToLog = AddressOf SaveAlertToLogMethod

        UpdateVisualStyleSelector()

        InitPieChart()
        InitBarChart()

        Me.Size = New Size(My.Settings.MainFormWidth, My.Settings.MainFormHeight)
        ' If either saved coordinate is zero, the form is centred on the primary screen. For
        ' example, a 1920-pixel-wide screen and an 800-pixel form give a left edge of (1920 - 800)
        ' / 2 = 560.
        If My.Settings.MainFormLeft = 0 Or My.Settings.MainFormTop = 0 Then
            Me.Location = New Point(CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2), CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2))
        Else
            Me.Location = New Point(My.Settings.MainFormLeft, My.Settings.MainFormTop)
        End If
        ' When the saved style differs from the current one, this runs
        ' mainForm_VisualStyleChanged, which styles the grids and tooltip.
        Me.VisualStyle = My.Settings.VisualStyle
        Me.WindowState = My.Settings.MainFormState
        Me.Text = My.Application.Info.ProductName

        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
        ' Only builds the language buttons. The saved language is applied later, in mainForm_Load,
        ' through LoadUserLanguage.
        LoadAvailLanguages()
    End Sub

    Private Sub LoadAvailLanguages()

        Dim bestMatch As enumCultureMatch = enumCultureMatch.None
        Dim strExePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim strExeFolder As String = IO.Path.GetDirectoryName(strExePath)
        Dim lstSubFolder As New List(Of String)
        Dim itmButton As C1.Win.C1Ribbon.RibbonToggleButton
        Dim foundMatch As enumCultureMatch
        Dim curCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' s: Path to a subfolder or resource containing the language

        lstSubFolder.AddRange(System.IO.Directory.GetDirectories(strExeFolder, "??"))
        ' Folder names of two characters, or of the form "xx-yy…", are taken as candidate culture
        ' names. Together the two patterns pick up folders such as "de" and "en-US".
        lstSubFolder.AddRange(System.IO.Directory.GetDirectories(strExeFolder, "??-??*"))

        For Each s As String In lstSubFolder
            Try
                Dim strCulture As String = System.IO.Path.GetFileName(s)
                ' A folder name that is not a valid culture makes this constructor throw, and the
                ' Catch skips that folder.
                Dim cult As New System.Globalization.CultureInfo(strCulture)

                ' create a button 
                itmButton = New C1.Win.C1Ribbon.RibbonToggleButton
                itmButton.Text = cult.ToString
                itmButton.Pressed = False
                AddHandler itmButton.Click, AddressOf LangButtonClick
                groupLang.Items.Add(itmButton)

                ' match neutral against actual culture 
                ' this allows to display a single "English" entry in the menu but chosing
                ' that entry would select the best matching subculture, 
                ' iff more specific language-regions are provided 
                ' for example, choosing "English" would select "en-US" if resources were 
                ' provided in en-US and en-GB, 
                ' but "en-GB" if that culture is also installed on the user's machine 

                If curCulture.Equals(cult) Then
                    foundMatch = enumCultureMatch.Region
                ElseIf cult.TwoLetterISOLanguageName = curCulture.TwoLetterISOLanguageName Then
                    If cult.IsNeutralCulture Then
                        foundMatch = enumCultureMatch.Neutral
                    Else
                        foundMatch = enumCultureMatch.Language
                    End If
                End If

                Debug.Print("folder name=" & strCulture & "  curCulture=" & curCulture.ToString & ", cult=" & cult.ToString & ", foundMatch=" & foundMatch.ToString)

                ' is it better than our already found best bet? 
                If foundMatch > bestMatch Then
                    bestMatch = foundMatch
                    itmButton.Pressed = True
                End If
            Catch
                Debug.Assert(False)
                ' Directory does not correspond to a valid language culture, skip it 
            End Try
        Next s

    End Sub

    ''' <summary>
    ''' The Click handler of every language button. It applies the culture of each pressed button in
    ''' groupLang, so when more than one is pressed, the last in item order wins. The For Each casts
    ''' every item to RibbonToggleButton.
    ''' </summary>
    Private Sub LangButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As C1.Win.C1Ribbon.RibbonToggleButton

        For Each i In groupLang.Items
            If i.Pressed Then
                Dim uiCulture As System.Globalization.CultureInfo
                uiCulture = New System.Globalization.CultureInfo(i.Text)
                System.Threading.Thread.CurrentThread.CurrentUICulture = uiCulture
                MlRuntime.MlRuntime.BroadcastLanguageChanged()
                ' The button text is saved as the language name, and LoadUserLanguage later
                ' compares it against button texts.
                My.Settings.Language = i.Text
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selects the language saved by LangButtonClick. A button whose text is equal to the saved
    ''' name sets the UI culture, broadcasts the change and is pressed. When no button matches, the
    ''' culture is left unchanged.
    ''' </summary>
    Private Sub LoadUserLanguage()
        ' Read user's language
        ' check from language list
        Dim i As C1.Win.C1Ribbon.RibbonToggleButton

        For Each i In groupLang.Items
            If i.Text.CompareTo(My.Settings.Language) = 0 Then
                Dim uiCulture As System.Globalization.CultureInfo
                uiCulture = New System.Globalization.CultureInfo(i.Text)
                System.Threading.Thread.CurrentThread.CurrentUICulture = uiCulture
                MlRuntime.MlRuntime.BroadcastLanguageChanged()
                i.Pressed = True
            End If
        Next
    End Sub

    Private Sub mainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gridMonitors.Cols("Protocol").DataMap = WatchDog.ZALTETIX.Application.CTools.getProtocolDataMap
        ' Row 0 is the fixed header, so no monitor is selected, and the next call disables the
        ' monitor buttons.
        gridMonitors.Row = 0
        gridMonitors.ExtendLastCol = True

        UpdateMonitorActionsState()

        cnn.Fill()
        ' After loading, every monitor is marked as not loaded and saved, so no row keeps that
        ' flag from an earlier session.
        dropAllLoadedFlag()

        ' This form is passed as the server's operation set, and this depends on the delegates
        ' bound in the constructor.
        monitorServer = New Global.ZALTETIX.Common.MonitorServer(Me, WORK_INTERVAL, THREADS_COUNT, CONCURRENT_COUNT)
        q = monitorServer.Queue
        monitorServer.Start()

        If My.Settings.ShowChart = True Then
            ShowChart()
        Else
            ShowLog()
        End If

        ' Runs after the server start, because the language buttons it searches were built in the
        ' constructor.
        LoadUserLanguage()

    End Sub

    Private Sub dropAllLoadedFlag()
        Dim row As C1.Data.C1DataRow
        For Each row In Me.dbMonitors.DataTable.Rows
            row("Loaded") = False
            row.EndEdit()
        Next
        Me.dbMonitors.ConnectionComponent.Update()
    End Sub

    Private Sub gridMonitors_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridMonitors.MouseDoubleClick
        ' Ignores double clicks on the header row.
        If gridMonitors.Row > 0 Then
            EditMonitor()
        End If
    End Sub

    Private Sub gridMonitors_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridMonitors.RowColChange
        UpdateMonitorActionsState()
        UpdateCharts()
    End Sub

    Private Sub UpdateCharts()
        ' With no data row selected, the charts and forms get ID 0, and the reports form gets a
        ' localized placeholder name.
        If (Me.gridMonitors.Row >= Me.gridMonitors.Rows.Fixed) Then
            UpdatePieChart(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")))
            UpdateBarChart(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")))
            UpdatePagesForm(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")))
            UpdateReportsForm(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")), CStr(Me.gridMonitors.Rows(Me.gridMonitors.Row)("Name")))
        Else
            UpdatePieChart(0)
            UpdateBarChart(0)
            UpdatePagesForm(0)
            UpdateReportsForm(0, MLString.ml_string(224, "No item selected"))
        End If
    End Sub

    Private Sub UpdateMonitorActionsState()
        Dim selected As Boolean = False
        With gridMonitors
            ' A row counts as selected only when it lies between the fixed rows and the last row.
            If (.Row >= .Rows.Fixed And .Row < .Rows.Count) Then
                selected = True
            End If
        End With

        Me.buttonStartSelectedMonitor.Enabled = selected
        Me.buttonStopSelectedMonitor.Enabled = selected

        Me.buttonDeleteMonitor.Enabled = selected
        Me.buttonEditMonitor.Enabled = selected
        Me.buttonAvailability.Enabled = selected
        Me.buttonAlerts.Enabled = selected
        Me.buttonClearAlerts.Enabled = selected
        Me.buttonClear.Enabled = selected


    End Sub

    ''' <summary>
    ''' Copies the edit form's values into the row, clears Loaded, and writes the row to the
    ''' database. The monitoring rules are saved afterwards, keyed by the row's ID.
    ''' </summary>
    Private Sub saveFields(ByVal row As C1.Data.C1DataRow, ByVal f As formEditMonitor)
        With row
            .Item("dtModified") = Date.Now
            .Item("Protocol") = f.Protocol
            .Item("URL") = f.URL
            .Item("Port") = f.Port
            .Item("UserName") = f.UserName
            .Item("Password") = f.Password
            .Item("UsePassive") = f.UsePassive
            .Item("CheckContent") = f.CheckContent
            .Item("AlertOnChange") = f.AlertOnChange
            .Item("IsActive") = f.MonitorEnabled
            .Item("Name") = f.MonitorName
            .Item("Hoster") = f.Hoster
            ' Cleared on every edit, in the same way dropAllLoadedFlag clears it at startup.
            .Item("Loaded") = False
            .EndEdit()
        End With
        Me.dbMonitors.ConnectionComponent.Update()

        Me.saveMonitoringRules(CInt(row("ID")), f.MonitoringRules)
    End Sub

    Private Sub SaveMonitorFields(ByVal f As formEditMonitor, ByVal addnew As Boolean)
        Dim row As C1.Data.C1DataRow

        ' A new row is added when creating a monitor. Otherwise the data source's current row is
        ' edited.
        If addnew Then
            row = Me.dbMonitors.DataTable.AddNew
        Else
            row = Me.dbMonitors.CurrentRow
        End If

        saveFields(row, f)

        ' Ends the edit and updates again after saveFields, which has already done both.
        row.EndEdit()
        dbMonitors.ConnectionComponent.Update()
    End Sub

End Class
