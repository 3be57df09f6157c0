Partial Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mainForm))
        Me.ribbon = New C1.Win.C1Ribbon.C1Ribbon
        Me.applicationMenu = New C1.Win.C1Ribbon.RibbonApplicationMenu
        Me.buttonHelp = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonRegister = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonAbout = New C1.Win.C1Ribbon.RibbonButton
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator
        Me.buttonExit = New C1.Win.C1Ribbon.RibbonButton
        Me.configToolbar = New C1.Win.C1Ribbon.RibbonConfigToolBar
        Me.ribbonConfigMenu = New C1.Win.C1Ribbon.RibbonMenu
        Me.groupStyle = New C1.Win.C1Ribbon.RibbonToggleGroup
        Me.OfficeBlue = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.OfficeSilver = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.OfficeBlack = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.rubbonLanguageMenu = New C1.Win.C1Ribbon.RibbonMenu
        Me.groupLang = New C1.Win.C1Ribbon.RibbonToggleGroup
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab
        Me.groupStart = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonStartAllMonitors = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonStopAllMonitors = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonStartSelectedMonitor = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonStopSelectedMonitor = New C1.Win.C1Ribbon.RibbonButton
        Me.groupEditMonitors = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonNewMonitor = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonEditMonitor = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonDeleteMonitor = New C1.Win.C1Ribbon.RibbonButton
        Me.groupView = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonChart = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.buttonLog = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.buttonContentChanges = New C1.Win.C1Ribbon.RibbonToggleButton
        Me.ribbonSettings = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonEmail = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonSMS = New C1.Win.C1Ribbon.RibbonButton
        Me.tabReports = New C1.Win.C1Ribbon.RibbonTab
        Me.groupReports = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonAvailability = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonAlerts = New C1.Win.C1Ribbon.RibbonButton
        Me.groupUtils = New C1.Win.C1Ribbon.RibbonGroup
        Me.buttonClear = New C1.Win.C1Ribbon.RibbonButton
        Me.buttonClearAlerts = New C1.Win.C1Ribbon.RibbonButton
        Me.statusBar = New C1.Win.C1Ribbon.C1StatusBar
        Me.labelTime = New C1.Win.C1Ribbon.RibbonLabel
        Me.toolTip = New C1.Win.C1SuperTooltip.C1SuperTooltip(Me.components)
        Me.dbMonitors = New C1.Data.Express.C1ExpressTable
        Me.cnn = New C1.Data.Express.C1ExpressConnection
        Me.sizer = New C1.Win.C1Sizer.C1Sizer
        Me.gridMonitors = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.sizerCharts = New C1.Win.C1Sizer.C1Sizer
        Me.chartAvailability = New Xceed.Chart.ChartControl
        Me.chartReplyTime = New Xceed.Chart.ChartControl
        Me.gridLog = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.dbRules = New C1.Data.Express.C1ExpressTable
        Me.dbResponses = New C1.Data.Express.C1ExpressTable
        Me.dbPages = New C1.Data.Express.C1ExpressTable
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.notifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.trayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRestore = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuStartAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStopAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.dbSMSKeys = New C1.Data.Express.C1ExpressTable
        Me.dbAlertsLog = New C1.Data.Express.C1ExpressTable
        Me.appHelp = New System.Windows.Forms.HelpProvider
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        CType(Me.ribbon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbMonitors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cnn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizer.SuspendLayout()
        CType(Me.gridMonitors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sizerCharts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizerCharts.SuspendLayout()
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbRules, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbResponses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbPages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.trayMenu.SuspendLayout()
        CType(Me.dbSMSKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbAlertsLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ribbon
        '
        Me.ribbon.ApplicationMenuHolder = Me.applicationMenu
        Me.ribbon.ConfigToolBarHolder = Me.configToolbar
        Me.appHelp.SetHelpNavigator(Me.ribbon, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.ribbon.Location = New System.Drawing.Point(0, 0)
        Me.ribbon.Name = "ribbon"
        Me.ribbon.QatHolder = Me.RibbonQat1
        Me.appHelp.SetShowHelp(Me.ribbon, True)
        Me.ribbon.Size = New System.Drawing.Size(737, 143)
        Me.ribbon.TabIndex = 0
        Me.ribbon.Tabs.Add(Me.RibbonTab1)
        Me.ribbon.Tabs.Add(Me.tabReports)
        '
        'applicationMenu
        '
        Me.applicationMenu.ID = "applicationMenu"
        Me.applicationMenu.LargeImage = CType(resources.GetObject("applicationMenu.LargeImage"), System.Drawing.Image)
        Me.applicationMenu.LeftPaneItems.Add(Me.buttonHelp)
        Me.applicationMenu.LeftPaneItems.Add(Me.buttonRegister)
        Me.applicationMenu.LeftPaneItems.Add(Me.buttonAbout)
        Me.applicationMenu.LeftPaneItems.Add(Me.RibbonSeparator1)
        Me.applicationMenu.LeftPaneItems.Add(Me.buttonExit)
        Me.applicationMenu.SmallImage = CType(resources.GetObject("applicationMenu.SmallImage"), System.Drawing.Image)
        '
        'buttonHelp
        '
        Me.buttonHelp.ID = "buttonHelp"
        Me.buttonHelp.LargeImage = CType(resources.GetObject("buttonHelp.LargeImage"), System.Drawing.Image)
        Me.buttonHelp.Text = "Help"
        '
        'buttonRegister
        '
        Me.buttonRegister.ID = "buttonRegister"
        Me.buttonRegister.LargeImage = CType(resources.GetObject("buttonRegister.LargeImage"), System.Drawing.Image)
        Me.buttonRegister.Text = "Register..."
        '
        'buttonAbout
        '
        Me.buttonAbout.ID = "buttonAbout"
        Me.buttonAbout.LargeImage = CType(resources.GetObject("buttonAbout.LargeImage"), System.Drawing.Image)
        Me.buttonAbout.Text = "About..."
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.ID = "RibbonSeparator1"
        '
        'buttonExit
        '
        Me.buttonExit.ID = "buttonExit"
        Me.buttonExit.LargeImage = CType(resources.GetObject("buttonExit.LargeImage"), System.Drawing.Image)
        Me.buttonExit.Text = "Exit"
        '
        'configToolbar
        '
        Me.configToolbar.ID = "configToolbar"
        Me.configToolbar.Items.Add(Me.ribbonConfigMenu)
        Me.configToolbar.Items.Add(Me.rubbonLanguageMenu)
        '
        'ribbonConfigMenu
        '
        Me.ribbonConfigMenu.ID = "ribbonConfigMenu"
        Me.ribbonConfigMenu.Items.Add(Me.groupStyle)
        Me.ribbonConfigMenu.Text = "Style"
        '
        'groupStyle
        '
        Me.groupStyle.ID = "groupStyle"
        Me.groupStyle.Items.Add(Me.OfficeBlue)
        Me.groupStyle.Items.Add(Me.OfficeSilver)
        Me.groupStyle.Items.Add(Me.OfficeBlack)
        '
        'OfficeBlue
        '
        Me.OfficeBlue.ID = "OfficeBlue"
        Me.OfficeBlue.Text = "Blue"
        '
        'OfficeSilver
        '
        Me.OfficeSilver.ID = "OfficeSilver"
        Me.OfficeSilver.Text = "Silver"
        '
        'OfficeBlack
        '
        Me.OfficeBlack.ID = "OfficeBlack"
        Me.OfficeBlack.Text = "Black"
        '
        'rubbonLanguageMenu
        '
        Me.rubbonLanguageMenu.ID = "rubbonLanguageMenu"
        Me.rubbonLanguageMenu.Items.Add(Me.groupLang)
        Me.rubbonLanguageMenu.Text = "Language"
        '
        'groupLang
        '
        Me.groupLang.ID = "groupLang"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.ID = "RibbonQat1"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.groupStart)
        Me.RibbonTab1.Groups.Add(Me.groupEditMonitors)
        Me.RibbonTab1.Groups.Add(Me.groupView)
        Me.RibbonTab1.Groups.Add(Me.ribbonSettings)
        Me.RibbonTab1.ID = "RibbonTab1"
        Me.RibbonTab1.Image = CType(resources.GetObject("RibbonTab1.Image"), System.Drawing.Image)
        Me.RibbonTab1.Text = "Monitors"
        '
        'groupStart
        '
        Me.groupStart.ID = "groupStart"
        Me.groupStart.Items.Add(Me.buttonStartAllMonitors)
        Me.groupStart.Items.Add(Me.buttonStopAllMonitors)
        Me.groupStart.Items.Add(Me.buttonStartSelectedMonitor)
        Me.groupStart.Items.Add(Me.buttonStopSelectedMonitor)
        Me.groupStart.Text = "Action"
        '
        'buttonStartAllMonitors
        '
        Me.buttonStartAllMonitors.ID = "buttonStartAllMonitors"
        Me.buttonStartAllMonitors.LargeImage = CType(resources.GetObject("buttonStartAllMonitors.LargeImage"), System.Drawing.Image)
        Me.buttonStartAllMonitors.Text = "Start All"
        Me.buttonStartAllMonitors.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonStopAllMonitors
        '
        Me.buttonStopAllMonitors.ID = "buttonStopAllMonitors"
        Me.buttonStopAllMonitors.LargeImage = CType(resources.GetObject("buttonStopAllMonitors.LargeImage"), System.Drawing.Image)
        Me.buttonStopAllMonitors.Text = "Stop All"
        Me.buttonStopAllMonitors.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonStartSelectedMonitor
        '
        Me.buttonStartSelectedMonitor.ID = "buttonStartSelectedMonitor"
        Me.buttonStartSelectedMonitor.LargeImage = CType(resources.GetObject("buttonStartSelectedMonitor.LargeImage"), System.Drawing.Image)
        Me.buttonStartSelectedMonitor.Text = "Start"
        Me.buttonStartSelectedMonitor.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonStopSelectedMonitor
        '
        Me.buttonStopSelectedMonitor.ID = "buttonStopSelectedMonitor"
        Me.buttonStopSelectedMonitor.LargeImage = CType(resources.GetObject("buttonStopSelectedMonitor.LargeImage"), System.Drawing.Image)
        Me.buttonStopSelectedMonitor.Text = "Stop"
        Me.buttonStopSelectedMonitor.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'groupEditMonitors
        '
        Me.groupEditMonitors.ID = "groupEditMonitors"
        Me.groupEditMonitors.Items.Add(Me.buttonNewMonitor)
        Me.groupEditMonitors.Items.Add(Me.buttonEditMonitor)
        Me.groupEditMonitors.Items.Add(Me.buttonDeleteMonitor)
        Me.groupEditMonitors.Text = "Edit"
        '
        'buttonNewMonitor
        '
        Me.buttonNewMonitor.ID = "buttonNewMonitor"
        Me.buttonNewMonitor.LargeImage = CType(resources.GetObject("buttonNewMonitor.LargeImage"), System.Drawing.Image)
        Me.buttonNewMonitor.SmallImage = CType(resources.GetObject("buttonNewMonitor.SmallImage"), System.Drawing.Image)
        Me.buttonNewMonitor.Text = "New"
        Me.buttonNewMonitor.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonEditMonitor
        '
        Me.buttonEditMonitor.ID = "buttonEditMonitor"
        Me.buttonEditMonitor.LargeImage = CType(resources.GetObject("buttonEditMonitor.LargeImage"), System.Drawing.Image)
        Me.buttonEditMonitor.Text = "Edit"
        Me.buttonEditMonitor.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonDeleteMonitor
        '
        Me.buttonDeleteMonitor.ID = "buttonDeleteMonitor"
        Me.buttonDeleteMonitor.LargeImage = CType(resources.GetObject("buttonDeleteMonitor.LargeImage"), System.Drawing.Image)
        Me.buttonDeleteMonitor.Text = "Delete"
        Me.buttonDeleteMonitor.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'groupView
        '
        Me.groupView.ID = "groupView"
        Me.groupView.Items.Add(Me.buttonChart)
        Me.groupView.Items.Add(Me.buttonLog)
        Me.groupView.Items.Add(Me.buttonContentChanges)
        Me.groupView.Text = "View"
        '
        'buttonChart
        '
        Me.buttonChart.ID = "buttonChart"
        Me.buttonChart.LargeImage = CType(resources.GetObject("buttonChart.LargeImage"), System.Drawing.Image)
        Me.buttonChart.Pressed = True
        Me.buttonChart.SmallImage = CType(resources.GetObject("buttonChart.SmallImage"), System.Drawing.Image)
        Me.buttonChart.Text = "Charts"
        Me.buttonChart.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonLog
        '
        Me.buttonLog.ID = "buttonLog"
        Me.buttonLog.LargeImage = CType(resources.GetObject("buttonLog.LargeImage"), System.Drawing.Image)
        Me.buttonLog.Pressed = True
        Me.buttonLog.SmallImage = CType(resources.GetObject("buttonLog.SmallImage"), System.Drawing.Image)
        Me.buttonLog.Text = "Log"
        Me.buttonLog.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonContentChanges
        '
        Me.buttonContentChanges.ID = "buttonContentChanges"
        Me.buttonContentChanges.LargeImage = CType(resources.GetObject("buttonContentChanges.LargeImage"), System.Drawing.Image)
        Me.buttonContentChanges.SmallImage = CType(resources.GetObject("buttonContentChanges.SmallImage"), System.Drawing.Image)
        Me.buttonContentChanges.Text = "Content changes"
        Me.buttonContentChanges.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'ribbonSettings
        '
        Me.ribbonSettings.ID = "ribbonSettings"
        Me.ribbonSettings.Items.Add(Me.buttonEmail)
        Me.ribbonSettings.Items.Add(Me.buttonSMS)
        Me.ribbonSettings.Text = "Settings"
        '
        'buttonEmail
        '
        Me.buttonEmail.ID = "buttonEmail"
        Me.buttonEmail.LargeImage = CType(resources.GetObject("buttonEmail.LargeImage"), System.Drawing.Image)
        Me.buttonEmail.SmallImage = CType(resources.GetObject("buttonEmail.SmallImage"), System.Drawing.Image)
        Me.buttonEmail.Text = "Email"
        Me.buttonEmail.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonSMS
        '
        Me.buttonSMS.ID = "buttonSMS"
        Me.buttonSMS.LargeImage = CType(resources.GetObject("buttonSMS.LargeImage"), System.Drawing.Image)
        Me.buttonSMS.SmallImage = CType(resources.GetObject("buttonSMS.SmallImage"), System.Drawing.Image)
        Me.buttonSMS.Text = "SMS"
        Me.buttonSMS.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'tabReports
        '
        Me.tabReports.Groups.Add(Me.groupReports)
        Me.tabReports.Groups.Add(Me.groupUtils)
        Me.tabReports.ID = "tabReports"
        Me.tabReports.Image = CType(resources.GetObject("tabReports.Image"), System.Drawing.Image)
        Me.tabReports.Text = "Reports"
        '
        'groupReports
        '
        Me.groupReports.ID = "groupReports"
        Me.groupReports.Items.Add(Me.buttonAvailability)
        Me.groupReports.Items.Add(Me.buttonAlerts)
        Me.groupReports.Text = "Reports"
        '
        'buttonAvailability
        '
        Me.buttonAvailability.ID = "buttonAvailability"
        Me.buttonAvailability.LargeImage = CType(resources.GetObject("buttonAvailability.LargeImage"), System.Drawing.Image)
        Me.buttonAvailability.SmallImage = CType(resources.GetObject("buttonAvailability.SmallImage"), System.Drawing.Image)
        Me.buttonAvailability.Text = "Availability"
        Me.buttonAvailability.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonAlerts
        '
        Me.buttonAlerts.ID = "buttonAlerts"
        Me.buttonAlerts.LargeImage = CType(resources.GetObject("buttonAlerts.LargeImage"), System.Drawing.Image)
        Me.buttonAlerts.Text = "Alerts"
        Me.buttonAlerts.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'groupUtils
        '
        Me.groupUtils.ID = "groupUtils"
        Me.groupUtils.Items.Add(Me.buttonClear)
        Me.groupUtils.Items.Add(Me.buttonClearAlerts)
        Me.groupUtils.Text = "Utils"
        '
        'buttonClear
        '
        Me.buttonClear.ID = "buttonClear"
        Me.buttonClear.LargeImage = CType(resources.GetObject("buttonClear.LargeImage"), System.Drawing.Image)
        Me.buttonClear.SmallImage = CType(resources.GetObject("buttonClear.SmallImage"), System.Drawing.Image)
        Me.buttonClear.Text = "Clear statistics"
        Me.buttonClear.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'buttonClearAlerts
        '
        Me.buttonClearAlerts.ID = "buttonClearAlerts"
        Me.buttonClearAlerts.LargeImage = CType(resources.GetObject("buttonClearAlerts.LargeImage"), System.Drawing.Image)
        Me.buttonClearAlerts.SmallImage = CType(resources.GetObject("buttonClearAlerts.SmallImage"), System.Drawing.Image)
        Me.buttonClearAlerts.Text = "Clear Alerts Log"
        Me.buttonClearAlerts.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.Overlay
        '
        'statusBar
        '
        Me.appHelp.SetHelpNavigator(Me.statusBar, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.statusBar.LeftPaneItems.Add(Me.labelTime)
        Me.statusBar.Location = New System.Drawing.Point(0, 473)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.RightPaneWidth = 150
        Me.appHelp.SetShowHelp(Me.statusBar, True)
        Me.statusBar.Size = New System.Drawing.Size(737, 22)
        Me.statusBar.TabIndex = 1
        '
        'labelTime
        '
        Me.labelTime.ID = "labelTime"
        '
        'toolTip
        '
        Me.toolTip.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.toolTip.IsBalloon = True
        '
        'dbMonitors
        '
        Me.dbMonitors.BindingContextCtrl = Me
        Me.dbMonitors.ConnectionComponent = Me.cnn
        Me.dbMonitors.ConnectionString = ""
        Me.dbMonitors.DummyImage = CType(resources.GetObject("dbMonitors.DummyImage"), System.Drawing.Bitmap)
        Me.dbMonitors.FullComponentName = "mainForm.dbMonitors"
        Me.dbMonitors.SchemaTableName = "MonitorRequests"
        Me.dbMonitors.TableViewName = "MonitorRequests"
        Me.dbMonitors.UpdateLeavingRow = True
        Me.dbMonitors.SerializedSchemaXML = Me.dbMonitors.GetSchemaFromResources(resources, "dbMonitors", Me)
        '
        'cnn
        '
        Me.cnn.BindingContextCtrl = Me
        Me.cnn.ConnectionString = ""
        Me.cnn.DummyImage = CType(resources.GetObject("cnn.DummyImage"), System.Drawing.Bitmap)
        Me.cnn.Locale = New System.Globalization.CultureInfo("en-US")
        Me.cnn.SerializedRelations = "<?xml version=""1.0""?>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<SerializedExpressRelations />"
        Me.cnn.SerializedSchemaXML = Me.cnn.GetSchemaFromResources(resources, "cnn", Me)
        '
        'sizer
        '
        Me.sizer.BorderWidth = 2
        Me.sizer.Controls.Add(Me.gridMonitors)
        Me.sizer.Controls.Add(Me.sizerCharts)
        Me.sizer.Controls.Add(Me.gridLog)
        Me.sizer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sizer.GridDefinition = "62.7272727272727:True:True;34.2424242424242:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "99.4572591587517:False:False;"
        Me.sizer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizer.Location = New System.Drawing.Point(0, 143)
        Me.sizer.Margin = New System.Windows.Forms.Padding(0)
        Me.sizer.Name = "sizer"
        Me.sizer.Size = New System.Drawing.Size(737, 330)
        Me.sizer.SplitterWidth = 6
        Me.sizer.TabIndex = 3
        Me.sizer.TabStop = False
        '
        'gridMonitors
        '
        Me.gridMonitors.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridMonitors.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridMonitors.ColumnInfo = resources.GetString("gridMonitors.ColumnInfo")
        Me.gridMonitors.DataSource = Me.dbMonitors
        Me.gridMonitors.ExtendLastCol = True
        Me.gridMonitors.Location = New System.Drawing.Point(2, 2)
        Me.gridMonitors.Name = "gridMonitors"
        Me.gridMonitors.Rows.Count = 1
        Me.gridMonitors.Rows.DefaultSize = 18
        Me.gridMonitors.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.appHelp.SetShowHelp(Me.gridMonitors, True)
        Me.gridMonitors.Size = New System.Drawing.Size(733, 207)
        Me.gridMonitors.StyleInfo = resources.GetString("gridMonitors.StyleInfo")
        Me.gridMonitors.TabIndex = 3
        Me.gridMonitors.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'sizerCharts
        '
        Me.sizerCharts.BorderWidth = 0
        Me.sizerCharts.Controls.Add(Me.chartAvailability)
        Me.sizerCharts.Controls.Add(Me.chartReplyTime)
        Me.sizerCharts.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "67.2578444747613:True:False;32.1964529331514:False:True;"
        Me.sizerCharts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizerCharts.Location = New System.Drawing.Point(2, 215)
        Me.sizerCharts.Name = "sizerCharts"
        Me.sizerCharts.Size = New System.Drawing.Size(733, 113)
        Me.sizerCharts.TabIndex = 5
        Me.sizerCharts.TabStop = False
        Me.sizerCharts.Visible = False
        '
        'chartAvailability
        '
        Me.chartAvailability.BackColor = System.Drawing.SystemColors.Control
        Me.chartAvailability.Background = CType(resources.GetObject("chartAvailability.Background"), Xceed.Chart.Standard.Background)
        Me.chartAvailability.Charts = CType(resources.GetObject("chartAvailability.Charts"), Xceed.Chart.Core.ChartCollection)
        Me.appHelp.SetHelpNavigator(Me.chartAvailability, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.chartAvailability.InteractivityOperations = CType(resources.GetObject("chartAvailability.InteractivityOperations"), Xceed.Chart.Core.InteractivityOperationsCollection)
        Me.chartAvailability.Labels = CType(resources.GetObject("chartAvailability.Labels"), Xceed.Chart.Standard.ChartLabelCollection)
        Me.chartAvailability.Legends = CType(resources.GetObject("chartAvailability.Legends"), Xceed.Chart.Core.LegendCollection)
        Me.chartAvailability.Location = New System.Drawing.Point(497, 0)
        Me.chartAvailability.Name = "chartAvailability"
        Me.chartAvailability.Settings = CType(resources.GetObject("chartAvailability.Settings"), Xceed.Chart.Core.Settings)
        Me.appHelp.SetShowHelp(Me.chartAvailability, True)
        Me.chartAvailability.Size = New System.Drawing.Size(236, 113)
        Me.chartAvailability.TabIndex = 1
        Me.chartAvailability.Text = "Availability"
        Me.chartAvailability.Watermarks = CType(resources.GetObject("chartAvailability.Watermarks"), Xceed.Chart.Standard.WatermarkCollection)
        '
        'chartReplyTime
        '
        Me.chartReplyTime.BackColor = System.Drawing.SystemColors.Control
        Me.chartReplyTime.Background = CType(resources.GetObject("chartReplyTime.Background"), Xceed.Chart.Standard.Background)
        Me.chartReplyTime.Charts = CType(resources.GetObject("chartReplyTime.Charts"), Xceed.Chart.Core.ChartCollection)
        Me.chartReplyTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.appHelp.SetHelpNavigator(Me.chartReplyTime, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.chartReplyTime.InteractivityOperations = CType(resources.GetObject("chartReplyTime.InteractivityOperations"), Xceed.Chart.Core.InteractivityOperationsCollection)
        Me.chartReplyTime.Labels = CType(resources.GetObject("chartReplyTime.Labels"), Xceed.Chart.Standard.ChartLabelCollection)
        Me.chartReplyTime.Legends = CType(resources.GetObject("chartReplyTime.Legends"), Xceed.Chart.Core.LegendCollection)
        Me.chartReplyTime.Location = New System.Drawing.Point(0, 0)
        Me.chartReplyTime.Name = "chartReplyTime"
        Me.chartReplyTime.Settings = CType(resources.GetObject("chartReplyTime.Settings"), Xceed.Chart.Core.Settings)
        Me.appHelp.SetShowHelp(Me.chartReplyTime, True)
        Me.chartReplyTime.Size = New System.Drawing.Size(493, 113)
        Me.chartReplyTime.TabIndex = 0
        Me.chartReplyTime.Text = "ChartControl1"
        Me.chartReplyTime.Watermarks = CType(resources.GetObject("chartReplyTime.Watermarks"), Xceed.Chart.Standard.WatermarkCollection)
        '
        'gridLog
        '
        Me.gridLog.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridLog.AllowEditing = False
        Me.gridLog.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridLog.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridLog.ColumnInfo = "2,0,0,0,0,90,Columns:0{Width:110;Name:""Time"";Caption:""Time"";StyleFixed:""TextAlign:" & _
            "CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""Message"";Caption:""Message"";StyleFixed:""TextAlign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.gridLog.ExtendLastCol = True
        Me.gridLog.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridLog.Location = New System.Drawing.Point(2, 215)
        Me.gridLog.Name = "gridLog"
        Me.gridLog.Rows.Count = 1
        Me.gridLog.Rows.DefaultSize = 18
        Me.gridLog.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridLog.Size = New System.Drawing.Size(733, 113)
        Me.gridLog.StyleInfo = resources.GetString("gridLog.StyleInfo")
        Me.gridLog.TabIndex = 6
        Me.gridLog.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'dbRules
        '
        Me.dbRules.BindingContextCtrl = Me
        Me.dbRules.ConnectionComponent = Me.cnn
        Me.dbRules.ConnectionString = ""
        Me.dbRules.DummyImage = CType(resources.GetObject("dbRules.DummyImage"), System.Drawing.Bitmap)
        Me.dbRules.FullComponentName = "mainForm.dbRules"
        Me.dbRules.SchemaTableName = "MonitorRules"
        Me.dbRules.TableViewName = "MonitorRules"
        Me.dbRules.SerializedSchemaXML = Me.dbRules.GetSchemaFromResources(resources, "dbRules", Me)
        '
        'dbResponses
        '
        Me.dbResponses.BindingContextCtrl = Me
        Me.dbResponses.ConnectionComponent = Me.cnn
        Me.dbResponses.ConnectionString = ""
        Me.dbResponses.DummyImage = CType(resources.GetObject("dbResponses.DummyImage"), System.Drawing.Bitmap)
        Me.dbResponses.FullComponentName = "mainForm.dbResponses"
        Me.dbResponses.SchemaTableName = "MonitorResponses"
        Me.dbResponses.TableViewName = "MonitorResponses"
        Me.dbResponses.SerializedSchemaXML = Me.dbResponses.GetSchemaFromResources(resources, "dbResponses", Me)
        '
        'dbPages
        '
        Me.dbPages.BindingContextCtrl = Me
        Me.dbPages.ConnectionComponent = Me.cnn
        Me.dbPages.ConnectionString = ""
        Me.dbPages.DummyImage = CType(resources.GetObject("dbPages.DummyImage"), System.Drawing.Bitmap)
        Me.dbPages.FullComponentName = "mainForm.dbPages"
        Me.dbPages.SchemaTableName = "Pages"
        Me.dbPages.TableViewName = "Pages"
        Me.dbPages.SerializedSchemaXML = Me.dbPages.GetSchemaFromResources(resources, "dbPages", Me)
        '
        'Timer
        '
        Me.Timer.Enabled = True
        Me.Timer.Interval = WORK_INTERVAL
        '
        'notifyIcon
        '
        Me.notifyIcon.ContextMenuStrip = Me.trayMenu
        Me.notifyIcon.Icon = If(CType(resources.GetObject("notifyIcon.Icon"), System.Drawing.Icon), Me.Icon)
        Me.notifyIcon.Text = "WatchDog"
        Me.notifyIcon.Visible = True
        '
        'trayMenu
        '
        Me.trayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRestore, Me.mnuSeparator1, Me.mnuStartAll, Me.mnuStopAll, Me.mnuSeparator2, Me.mnuExit})
        Me.trayMenu.Name = "contextMenu"
        Me.trayMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.trayMenu.Size = New System.Drawing.Size(131, 104)
        '
        'mnuRestore
        '
        Me.mnuRestore.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.mnuRestore.Name = "mnuRestore"
        Me.mnuRestore.Size = New System.Drawing.Size(130, 22)
        Me.mnuRestore.Text = "Restore"
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Name = "mnuSeparator1"
        Me.mnuSeparator1.Size = New System.Drawing.Size(127, 6)
        '
        'mnuStartAll
        '
        Me.mnuStartAll.Name = "mnuStartAll"
        Me.mnuStartAll.Size = New System.Drawing.Size(130, 22)
        Me.mnuStartAll.Text = "Start All"
        '
        'mnuStopAll
        '
        Me.mnuStopAll.Name = "mnuStopAll"
        Me.mnuStopAll.Size = New System.Drawing.Size(130, 22)
        Me.mnuStopAll.Text = "Stop All"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Name = "mnuSeparator2"
        Me.mnuSeparator2.Size = New System.Drawing.Size(127, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(130, 22)
        Me.mnuExit.Text = "Exit"
        '
        'dbSMSKeys
        '
        Me.dbSMSKeys.BindingContextCtrl = Me
        Me.dbSMSKeys.ConnectionComponent = Me.cnn
        Me.dbSMSKeys.ConnectionString = ""
        Me.dbSMSKeys.DummyImage = CType(resources.GetObject("dbSMSKeys.DummyImage"), System.Drawing.Bitmap)
        Me.dbSMSKeys.FullComponentName = "mainForm.dbSMSKeys"
        Me.dbSMSKeys.SchemaTableName = "SMSKeys"
        Me.dbSMSKeys.TableViewName = "SMSKeys"
        Me.dbSMSKeys.UpdateLeavingRow = True
        Me.dbSMSKeys.SerializedSchemaXML = Me.dbSMSKeys.GetSchemaFromResources(resources, "dbSMSKeys", Me)
        '
        'dbAlertsLog
        '
        Me.dbAlertsLog.BindingContextCtrl = Me
        Me.dbAlertsLog.ConnectionComponent = Me.cnn
        Me.dbAlertsLog.ConnectionString = ""
        Me.dbAlertsLog.DummyImage = CType(resources.GetObject("dbAlertsLog.DummyImage"), System.Drawing.Bitmap)
        Me.dbAlertsLog.FullComponentName = "mainForm.dbAlertsLog"
        Me.dbAlertsLog.SchemaTableName = "AlertsLog"
        Me.dbAlertsLog.TableViewName = "AlertsLog"
        Me.dbAlertsLog.SerializedSchemaXML = Me.dbAlertsLog.GetSchemaFromResources(resources, "dbAlertsLog", Me)
        '
        'appHelp
        '
        Me.appHelp.HelpNamespace = ""
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "OpenFileDialog1"
        '
        'mainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 495)
        Me.Controls.Add(Me.sizer)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.ribbon)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.appHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "mainForm"
        Me.appHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "WatchDog"
        CType(Me.ribbon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbMonitors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cnn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizer.ResumeLayout(False)
        CType(Me.gridMonitors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sizerCharts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizerCharts.ResumeLayout(False)
        CType(Me.gridLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbRules, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbResponses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbPages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.trayMenu.ResumeLayout(False)
        CType(Me.dbSMSKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbAlertsLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
