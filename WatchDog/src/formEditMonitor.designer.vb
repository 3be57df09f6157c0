Imports C1.Win.C1Input
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditMonitor
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents buttonOk As C1.Win.C1Input.C1Button
    Friend WithEvents buttonCancel As C1.Win.C1Input.C1Button
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formEditMonitor))
        Me.lblProtocol = New System.Windows.Forms.Label
        Me.lblPort = New System.Windows.Forms.Label
        Me.lblLogin = New System.Windows.Forms.Label
        Me.lblHoster = New System.Windows.Forms.Label
        Me.groupConnection = New System.Windows.Forms.GroupBox
        Me.groupCheckContent = New System.Windows.Forms.GroupBox
        Me.chkCheckContent = New System.Windows.Forms.CheckBox
        Me.radioIfNoChanged = New System.Windows.Forms.RadioButton
        Me.radioIfChanged = New System.Windows.Forms.RadioButton
        Me.txtHoster = New C1.Win.C1Input.C1TextBox
        Me.chkUsePassive = New System.Windows.Forms.CheckBox
        Me.chkEnabled = New System.Windows.Forms.CheckBox
        Me.txtName = New C1.Win.C1Input.C1TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtPassword = New C1.Win.C1Input.C1TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtLogin = New C1.Win.C1Input.C1TextBox
        Me.txtPort = New C1.Win.C1Input.C1NumericEdit
        Me.txtURL = New C1.Win.C1Input.C1TextBox
        Me.lblHost = New System.Windows.Forms.Label
        Me.cbProtocol = New C1.Win.C1List.C1Combo
        Me.groupRules = New System.Windows.Forms.GroupBox
        Me.buttonDeleteRule = New C1.Win.C1Input.C1Button
        Me.buttonEditRule = New C1.Win.C1Input.C1Button
        Me.buttonAddRule = New C1.Win.C1Input.C1Button
        Me.gridRules = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.buttonOk = New C1.Win.C1Input.C1Button
        Me.buttonCancel = New C1.Win.C1Input.C1Button
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.tooltip = New C1.Win.C1SuperTooltip.C1SuperTooltip(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.groupConnection.SuspendLayout()
        Me.groupCheckContent.SuspendLayout()
        CType(Me.txtHoster, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtURL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbProtocol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupRules.SuspendLayout()
        CType(Me.gridRules, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProtocol
        '
        Me.lblProtocol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblProtocol.Location = New System.Drawing.Point(6, 46)
        Me.lblProtocol.Name = "lblProtocol"
        Me.lblProtocol.Size = New System.Drawing.Size(70, 13)
        Me.lblProtocol.TabIndex = 3
        Me.lblProtocol.Text = "Protocol:"
        Me.lblProtocol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPort
        '
        Me.lblPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblPort.Location = New System.Drawing.Point(6, 95)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(70, 13)
        Me.lblPort.TabIndex = 8
        Me.lblPort.Text = "Port:"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLogin
        '
        Me.lblLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblLogin.Location = New System.Drawing.Point(8, 119)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(68, 13)
        Me.lblLogin.TabIndex = 10
        Me.lblLogin.Text = "Username:"
        Me.lblLogin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHoster
        '
        Me.lblHoster.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblHoster.Location = New System.Drawing.Point(7, 222)
        Me.lblHoster.Name = "lblHoster"
        Me.lblHoster.Size = New System.Drawing.Size(69, 13)
        Me.lblHoster.TabIndex = 28
        Me.lblHoster.Text = "Hoster:"
        Me.lblHoster.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'groupConnection
        '
        Me.groupConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupConnection.Controls.Add(Me.groupCheckContent)
        Me.groupConnection.Controls.Add(Me.lblHoster)
        Me.groupConnection.Controls.Add(Me.txtHoster)
        Me.groupConnection.Controls.Add(Me.chkUsePassive)
        Me.groupConnection.Controls.Add(Me.chkEnabled)
        Me.groupConnection.Controls.Add(Me.txtName)
        Me.groupConnection.Controls.Add(Me.lblName)
        Me.groupConnection.Controls.Add(Me.txtPassword)
        Me.groupConnection.Controls.Add(Me.txtLogin)
        Me.groupConnection.Controls.Add(Me.lblPassword)
        Me.groupConnection.Controls.Add(Me.lblLogin)
        Me.groupConnection.Controls.Add(Me.txtPort)
        Me.groupConnection.Controls.Add(Me.lblPort)
        Me.groupConnection.Controls.Add(Me.txtURL)
        Me.groupConnection.Controls.Add(Me.lblHost)
        Me.groupConnection.Controls.Add(Me.lblProtocol)
        Me.groupConnection.Controls.Add(Me.cbProtocol)
        Me.groupConnection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.groupConnection.ForeColor = System.Drawing.Color.Black
        Me.groupConnection.Location = New System.Drawing.Point(5, 3)
        Me.groupConnection.Name = "groupConnection"
        Me.groupConnection.Size = New System.Drawing.Size(486, 267)
        Me.groupConnection.TabIndex = 0
        Me.groupConnection.TabStop = False
        Me.groupConnection.Text = "Monitor"
        '
        'groupCheckContent
        '
        Me.groupCheckContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.groupCheckContent.Controls.Add(Me.chkCheckContent)
        Me.groupCheckContent.Controls.Add(Me.radioIfNoChanged)
        Me.groupCheckContent.Controls.Add(Me.radioIfChanged)
        Me.groupCheckContent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.groupCheckContent.Location = New System.Drawing.Point(79, 167)
        Me.groupCheckContent.Name = "groupCheckContent"
        Me.groupCheckContent.Size = New System.Drawing.Size(379, 47)
        Me.groupCheckContent.TabIndex = 14
        Me.groupCheckContent.TabStop = False
        '
        'chkCheckContent
        '
        Me.chkCheckContent.AutoSize = True
        Me.chkCheckContent.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkCheckContent.Location = New System.Drawing.Point(11, 0)
        Me.chkCheckContent.Name = "chkCheckContent"
        Me.chkCheckContent.Size = New System.Drawing.Size(107, 17)
        Me.chkCheckContent.TabIndex = 15
        Me.chkCheckContent.Text = "Check content"
        Me.tooltip.SetToolTip(Me.chkCheckContent, resources.GetString("chkCheckContent.ToolTip"))
        Me.chkCheckContent.UseVisualStyleBackColor = True
        '
        'radioIfNoChanged
        '
        Me.radioIfNoChanged.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.radioIfNoChanged.Location = New System.Drawing.Point(196, 20)
        Me.radioIfNoChanged.Name = "radioIfNoChanged"
        Me.radioIfNoChanged.Size = New System.Drawing.Size(177, 17)
        Me.radioIfNoChanged.TabIndex = 17
        Me.radioIfNoChanged.TabStop = True
        Me.radioIfNoChanged.Text = "alert if no changes"
        Me.radioIfNoChanged.UseVisualStyleBackColor = True
        '
        'radioIfChanged
        '
        Me.radioIfChanged.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.radioIfChanged.Location = New System.Drawing.Point(21, 20)
        Me.radioIfChanged.Name = "radioIfChanged"
        Me.radioIfChanged.Size = New System.Drawing.Size(169, 17)
        Me.radioIfChanged.TabIndex = 16
        Me.radioIfChanged.TabStop = True
        Me.radioIfChanged.Text = "alert if changed"
        Me.radioIfChanged.UseVisualStyleBackColor = True
        '
        'txtHoster
        '
        Me.txtHoster.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHoster.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtHoster.Location = New System.Drawing.Point(79, 220)
        Me.txtHoster.Name = "txtHoster"
        Me.txtHoster.Size = New System.Drawing.Size(379, 19)
        Me.txtHoster.TabIndex = 19
        Me.txtHoster.Tag = Nothing
        Me.txtHoster.TextDetached = True
        Me.tooltip.SetToolTip(Me.txtHoster, resources.GetString("txtHoster.ToolTip"))
        Me.txtHoster.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtHoster.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'chkUsePassive
        '
        Me.chkUsePassive.AutoSize = True
        Me.chkUsePassive.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkUsePassive.Location = New System.Drawing.Point(228, 45)
        Me.chkUsePassive.Name = "chkUsePassive"
        Me.chkUsePassive.Size = New System.Drawing.Size(93, 17)
        Me.chkUsePassive.TabIndex = 5
        Me.chkUsePassive.Text = "Use passive"
        Me.chkUsePassive.UseVisualStyleBackColor = True
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkEnabled.Location = New System.Drawing.Point(79, 245)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(70, 17)
        Me.chkEnabled.TabIndex = 20
        Me.chkEnabled.Text = "Enabled"
        Me.tooltip.SetToolTip(Me.chkEnabled, resources.GetString("chkEnabled.ToolTip"))
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtName.Location = New System.Drawing.Point(79, 17)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(379, 19)
        Me.txtName.TabIndex = 2
        Me.txtName.Tag = Nothing
        Me.txtName.TextDetached = True
        Me.tooltip.SetToolTip(Me.txtName, resources.GetString("txtName.ToolTip"))
        Me.txtName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtName.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblName.Location = New System.Drawing.Point(8, 19)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(68, 13)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtPassword.Label = Me.lblPassword
        Me.txtPassword.Location = New System.Drawing.Point(79, 141)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(134, 19)
        Me.txtPassword.TabIndex = 13
        Me.txtPassword.Tag = Nothing
        Me.txtPassword.TextDetached = True
        Me.tooltip.SetToolTip(Me.txtPassword, resources.GetString("txtPassword.ToolTip"))
        Me.txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtPassword.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblPassword.Location = New System.Drawing.Point(6, 143)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(70, 13)
        Me.lblPassword.TabIndex = 12
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLogin
        '
        Me.txtLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogin.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtLogin.Label = Me.lblLogin
        Me.txtLogin.Location = New System.Drawing.Point(79, 117)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(134, 19)
        Me.txtLogin.TabIndex = 11
        Me.txtLogin.Tag = Nothing
        Me.txtLogin.TextDetached = True
        Me.tooltip.SetToolTip(Me.txtLogin, resources.GetString("txtLogin.ToolTip"))
        Me.txtLogin.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtLogin.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'txtPort
        '
        Me.txtPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPort.DataType = GetType(Integer)
        Me.txtPort.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtPort.FormatType = C1.Win.C1Input.FormatTypeEnum.[Integer]
        Me.txtPort.Label = Me.lblPort
        Me.txtPort.Location = New System.Drawing.Point(79, 93)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.PostValidation.AllowDbNull = False
        Me.txtPort.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {New C1.Win.C1Input.ValueInterval(CType(1, Long), CType(65535, Long), True, True)})
        Me.txtPort.Size = New System.Drawing.Size(134, 19)
        Me.txtPort.TabIndex = 9
        Me.txtPort.Tag = Nothing
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tooltip.SetToolTip(Me.txtPort, resources.GetString("txtPort.ToolTip"))
        Me.txtPort.Value = 0
        Me.txtPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtPort.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'txtURL
        '
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtURL.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtURL.Label = Me.lblHost
        Me.txtURL.Location = New System.Drawing.Point(79, 68)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(379, 19)
        Me.txtURL.TabIndex = 7
        Me.txtURL.Tag = Nothing
        Me.txtURL.TextDetached = True
        Me.tooltip.SetToolTip(Me.txtURL, resources.GetString("txtURL.ToolTip"))
        Me.txtURL.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtURL.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblHost
        '
        Me.lblHost.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblHost.Location = New System.Drawing.Point(6, 70)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(70, 13)
        Me.lblHost.TabIndex = 6
        Me.lblHost.Text = "URL:"
        Me.lblHost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbProtocol
        '
        Me.cbProtocol.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbProtocol.AllowColMove = False
        Me.cbProtocol.AllowSort = False
        Me.cbProtocol.Caption = ""
        Me.cbProtocol.CaptionHeight = 17
        Me.cbProtocol.CaptionVisible = False
        Me.cbProtocol.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbProtocol.ColumnCaptionHeight = 17
        Me.cbProtocol.ColumnFooterHeight = 17
        Me.cbProtocol.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me.cbProtocol.ContentHeight = 16
        Me.cbProtocol.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.cbProtocol.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbProtocol.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbProtocol.EditorFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cbProtocol.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbProtocol.EditorHeight = 16
        Me.cbProtocol.ExtendRightColumn = True
        Me.cbProtocol.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cbProtocol.Images.Add(CType(resources.GetObject("cbProtocol.Images"), System.Drawing.Image))
        Me.cbProtocol.ItemHeight = 15
        Me.cbProtocol.LimitToList = True
        Me.cbProtocol.Location = New System.Drawing.Point(79, 41)
        Me.cbProtocol.MatchEntryTimeout = CType(2000, Long)
        Me.cbProtocol.MaxDropDownItems = CType(5, Short)
        Me.cbProtocol.MaxLength = 32767
        Me.cbProtocol.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbProtocol.Name = "cbProtocol"
        Me.cbProtocol.RowDivider.Color = System.Drawing.Color.DarkGray
        Me.cbProtocol.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.cbProtocol.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbProtocol.Size = New System.Drawing.Size(134, 22)
        Me.cbProtocol.TabIndex = 4
        Me.cbProtocol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tooltip.SetToolTip(Me.cbProtocol, resources.GetString("cbProtocol.ToolTip"))
        Me.cbProtocol.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Blue
        Me.cbProtocol.PropBag = resources.GetString("cbProtocol.PropBag")
        '
        'groupRules
        '
        Me.groupRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupRules.Controls.Add(Me.buttonDeleteRule)
        Me.groupRules.Controls.Add(Me.buttonEditRule)
        Me.groupRules.Controls.Add(Me.buttonAddRule)
        Me.groupRules.Controls.Add(Me.gridRules)
        Me.groupRules.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.groupRules.Location = New System.Drawing.Point(5, 276)
        Me.groupRules.Name = "groupRules"
        Me.groupRules.Size = New System.Drawing.Size(485, 191)
        Me.groupRules.TabIndex = 1
        Me.groupRules.TabStop = False
        Me.groupRules.Text = "Monitoring rules and alerts"
        '
        'buttonDeleteRule
        '
        Me.buttonDeleteRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.buttonDeleteRule.Location = New System.Drawing.Point(172, 20)
        Me.buttonDeleteRule.Name = "buttonDeleteRule"
        Me.buttonDeleteRule.Size = New System.Drawing.Size(75, 23)
        Me.buttonDeleteRule.TabIndex = 3
        Me.buttonDeleteRule.Text = "Delete"
        Me.tooltip.SetToolTip(Me.buttonDeleteRule, resources.GetString("buttonDeleteRule.ToolTip"))
        Me.buttonDeleteRule.UseVisualStyleBackColor = True
        Me.buttonDeleteRule.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonEditRule
        '
        Me.buttonEditRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.buttonEditRule.Location = New System.Drawing.Point(90, 20)
        Me.buttonEditRule.Name = "buttonEditRule"
        Me.buttonEditRule.Size = New System.Drawing.Size(75, 23)
        Me.buttonEditRule.TabIndex = 2
        Me.buttonEditRule.Text = "Edit"
        Me.tooltip.SetToolTip(Me.buttonEditRule, resources.GetString("buttonEditRule.ToolTip"))
        Me.buttonEditRule.UseVisualStyleBackColor = True
        Me.buttonEditRule.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonAddRule
        '
        Me.buttonAddRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.buttonAddRule.Location = New System.Drawing.Point(8, 20)
        Me.buttonAddRule.Name = "buttonAddRule"
        Me.buttonAddRule.Size = New System.Drawing.Size(75, 23)
        Me.buttonAddRule.TabIndex = 1
        Me.buttonAddRule.Text = "Add"
        Me.tooltip.SetToolTip(Me.buttonAddRule, resources.GetString("buttonAddRule.ToolTip"))
        Me.buttonAddRule.UseVisualStyleBackColor = True
        Me.buttonAddRule.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'gridRules
        '
        Me.gridRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridRules.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridRules.ColumnInfo = resources.GetString("gridRules.ColumnInfo")
        Me.gridRules.ExtendLastCol = True
        Me.gridRules.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gridRules.Location = New System.Drawing.Point(7, 48)
        Me.gridRules.Name = "gridRules"
        Me.gridRules.Rows.Count = 2
        Me.gridRules.Rows.DefaultSize = 18
        Me.gridRules.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridRules.Size = New System.Drawing.Size(451, 137)
        Me.gridRules.StyleInfo = resources.GetString("gridRules.StyleInfo")
        Me.gridRules.TabIndex = 4
        Me.tooltip.SetToolTip(Me.gridRules, resources.GetString("gridRules.ToolTip"))
        Me.gridRules.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'buttonOk
        '
        Me.buttonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonOk.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.buttonOk.Location = New System.Drawing.Point(310, 480)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(80, 23)
        Me.buttonOk.TabIndex = 2
        Me.buttonOk.Text = "Ok"
        Me.tooltip.SetToolTip(Me.buttonOk, resources.GetString("buttonOk.ToolTip"))
        Me.buttonOk.UseVisualStyleBackColor = True
        Me.buttonOk.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.buttonCancel.Location = New System.Drawing.Point(396, 480)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(82, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "Cancel"
        Me.tooltip.SetToolTip(Me.buttonCancel, resources.GetString("buttonCancel.ToolTip"))
        Me.buttonCancel.UseVisualStyleBackColor = True
        Me.buttonCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'tooltip
        '
        Me.tooltip.AutomaticDelay = 1000
        Me.tooltip.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("website.ico", CType(resources.GetObject("tooltip.Images"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("settings.ico", CType(resources.GetObject("tooltip.Images1"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("log.ico", CType(resources.GetObject("tooltip.Images2"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("messengers.ico", CType(resources.GetObject("tooltip.Images3"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("hide_pass.ico", CType(resources.GetObject("tooltip.Images4"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("autoinfo.ico", CType(resources.GetObject("tooltip.Images5"), System.Drawing.Image)))
        Me.tooltip.Images.Add(New C1.Win.C1SuperTooltip.ImageEntry("alarm.ico", CType(resources.GetObject("tooltip.Images6"), System.Drawing.Image)))
        Me.tooltip.IsBalloon = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'formEditMonitor
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(496, 518)
        Me.Controls.Add(Me.groupRules)
        Me.Controls.Add(Me.groupConnection)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOk)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formEditMonitor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "formEditMonitor"
        Me.groupConnection.ResumeLayout(False)
        Me.groupConnection.PerformLayout()
        Me.groupCheckContent.ResumeLayout(False)
        Me.groupCheckContent.PerformLayout()
        CType(Me.txtHoster, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLogin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtURL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProtocol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupRules.ResumeLayout(False)
        CType(Me.gridRules, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbProtocol As C1.Win.C1List.C1Combo
    Friend WithEvents txtURL As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents txtPort As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents txtLogin As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As C1.Win.C1Input.C1TextBox
    Friend WithEvents tooltip As C1.Win.C1SuperTooltip.C1SuperTooltip
    Friend WithEvents gridRules As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents buttonDeleteRule As C1.Win.C1Input.C1Button
    Friend WithEvents buttonEditRule As C1.Win.C1Input.C1Button
    Friend WithEvents buttonAddRule As C1.Win.C1Input.C1Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkCheckContent As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents txtHoster As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkUsePassive As System.Windows.Forms.CheckBox
    Friend WithEvents radioIfNoChanged As System.Windows.Forms.RadioButton
    Friend WithEvents radioIfChanged As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblProtocol As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents lblHoster As System.Windows.Forms.Label
    Friend WithEvents groupCheckContent As System.Windows.Forms.GroupBox
    Friend WithEvents groupRules As System.Windows.Forms.GroupBox
    Friend WithEvents groupConnection As System.Windows.Forms.GroupBox
End Class
