<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEmailSettings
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


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formEmailSettings))
        Me.groupEmail = New System.Windows.Forms.GroupBox
        Me.buttonSendTest = New C1.Win.C1Input.C1Button
        Me.txtPassword = New C1.Win.C1Input.C1TextBox
        Me.txtUserName = New C1.Win.C1Input.C1TextBox
        Me.txtServerPort = New C1.Win.C1Input.C1NumericEdit
        Me.txtServerName = New C1.Win.C1Input.C1TextBox
        Me.txtFromAddress = New C1.Win.C1Input.C1TextBox
        Me.chkReqAuth = New System.Windows.Forms.CheckBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblServerPort = New System.Windows.Forms.Label
        Me.lblServerHost = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.sizer = New C1.Win.C1Sizer.C1Sizer
        Me.tabTemplates = New System.Windows.Forms.TabControl
        Me.tbServerDownTemplate = New System.Windows.Forms.TabPage
        Me.txtTextDown = New C1.Win.C1Input.C1TextBox
        Me.tbServerUpTemplate = New System.Windows.Forms.TabPage
        Me.txtTextUp = New C1.Win.C1Input.C1TextBox
        Me.sizerButtons = New C1.Win.C1Sizer.C1Sizer
        Me.buttonOk = New C1.Win.C1Input.C1Button
        Me.buttonCancel = New C1.Win.C1Input.C1Button
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.groupEmail.SuspendLayout()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtServerPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtServerName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFromAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizer.SuspendLayout()
        Me.tabTemplates.SuspendLayout()
        Me.tbServerDownTemplate.SuspendLayout()
        CType(Me.txtTextDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbServerUpTemplate.SuspendLayout()
        CType(Me.txtTextUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sizerButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizerButtons.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupEmail
        '
        Me.groupEmail.Controls.Add(Me.buttonSendTest)
        Me.groupEmail.Controls.Add(Me.txtPassword)
        Me.groupEmail.Controls.Add(Me.txtUserName)
        Me.groupEmail.Controls.Add(Me.txtServerPort)
        Me.groupEmail.Controls.Add(Me.txtServerName)
        Me.groupEmail.Controls.Add(Me.txtFromAddress)
        Me.groupEmail.Controls.Add(Me.chkReqAuth)
        Me.groupEmail.Controls.Add(Me.lblPassword)
        Me.groupEmail.Controls.Add(Me.lblUserName)
        Me.groupEmail.Controls.Add(Me.lblServerPort)
        Me.groupEmail.Controls.Add(Me.lblServerHost)
        Me.groupEmail.Controls.Add(Me.lblFrom)
        Me.groupEmail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.groupEmail.Location = New System.Drawing.Point(4, 4)
        Me.groupEmail.Name = "groupEmail"
        Me.groupEmail.Size = New System.Drawing.Size(454, 173)
        Me.groupEmail.TabIndex = 0
        Me.groupEmail.TabStop = False
        Me.groupEmail.Text = "Outgoing server settings"
        '
        'buttonSendTest
        '
        Me.buttonSendTest.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.buttonSendTest.Location = New System.Drawing.Point(350, 138)
        Me.buttonSendTest.Name = "buttonSendTest"
        Me.buttonSendTest.Size = New System.Drawing.Size(96, 23)
        Me.buttonSendTest.TabIndex = 11
        Me.buttonSendTest.Text = "Test"
        Me.buttonSendTest.UseVisualStyleBackColor = True
        Me.buttonSendTest.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtPassword.Location = New System.Drawing.Point(187, 141)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(157, 19)
        Me.txtPassword.TabIndex = 10
        Me.txtPassword.Tag = Nothing
        Me.txtPassword.TextDetached = True
        '
        'txtUserName
        '
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtUserName.Location = New System.Drawing.Point(187, 116)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(157, 19)
        Me.txtUserName.TabIndex = 8
        Me.txtUserName.Tag = Nothing
        Me.txtUserName.TextDetached = True
        '
        'txtServerPort
        '
        Me.txtServerPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServerPort.DataType = GetType(Integer)
        Me.txtServerPort.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtServerPort.FormatType = C1.Win.C1Input.FormatTypeEnum.Integer
        Me.txtServerPort.Location = New System.Drawing.Point(187, 68)
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {New C1.Win.C1Input.ValueInterval(CType(1, Long), CType(65535, Long), True, True)})
        Me.txtServerPort.Size = New System.Drawing.Size(87, 19)
        Me.txtServerPort.TabIndex = 5
        Me.txtServerPort.Tag = Nothing
        Me.txtServerPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtServerPort.Value = 25
        '
        'txtServerName
        '
        Me.txtServerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServerName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtServerName.Location = New System.Drawing.Point(187, 44)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(243, 19)
        Me.txtServerName.TabIndex = 3
        Me.txtServerName.Tag = Nothing
        Me.txtServerName.TextDetached = True
        '
        'txtFromAddress
        '
        Me.txtFromAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFromAddress.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFromAddress.Location = New System.Drawing.Point(187, 19)
        Me.txtFromAddress.Name = "txtFromAddress"
        Me.txtFromAddress.Size = New System.Drawing.Size(243, 19)
        Me.txtFromAddress.TabIndex = 1
        Me.txtFromAddress.Tag = Nothing
        Me.txtFromAddress.TextDetached = True
        '
        'chkReqAuth
        '
        Me.chkReqAuth.AutoSize = True
        Me.chkReqAuth.Location = New System.Drawing.Point(12, 93)
        Me.chkReqAuth.Name = "chkReqAuth"
        Me.chkReqAuth.Size = New System.Drawing.Size(316, 17)
        Me.chkReqAuth.TabIndex = 6
        Me.chkReqAuth.Text = "My outgoing server (SMTP) requires authentication"
        Me.chkReqAuth.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(7, 143)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(174, 13)
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(12, 118)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(169, 13)
        Me.lblUserName.TabIndex = 7
        Me.lblUserName.Text = "User Name:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblServerPort
        '
        Me.lblServerPort.Location = New System.Drawing.Point(9, 70)
        Me.lblServerPort.Name = "lblServerPort"
        Me.lblServerPort.Size = New System.Drawing.Size(172, 13)
        Me.lblServerPort.TabIndex = 4
        Me.lblServerPort.Text = "Outgoing server port (SMTP):"
        Me.lblServerPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblServerHost
        '
        Me.lblServerHost.Location = New System.Drawing.Point(9, 46)
        Me.lblServerHost.Name = "lblServerHost"
        Me.lblServerHost.Size = New System.Drawing.Size(172, 13)
        Me.lblServerHost.TabIndex = 2
        Me.lblServerHost.Text = "Outgoing mail server (SMTP):"
        Me.lblServerHost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(12, 21)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(169, 13)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "From address:"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sizer
        '
        Me.sizer.Controls.Add(Me.groupEmail)
        Me.sizer.Controls.Add(Me.tabTemplates)
        Me.sizer.Controls.Add(Me.sizerButtons)
        Me.sizer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sizer.GridDefinition = "42.5061425061425:False:True;45.4545454545455:False:False;8.10810810810811:False:T" & _
            "rue;" & vbTab & "98.2683982683983:False:False;"
        Me.sizer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizer.Location = New System.Drawing.Point(0, 0)
        Me.sizer.Name = "sizer"
        Me.sizer.Size = New System.Drawing.Size(462, 407)
        Me.sizer.TabIndex = 0
        Me.sizer.TabStop = False
        '
        'tabTemplates
        '
        Me.tabTemplates.Controls.Add(Me.tbServerDownTemplate)
        Me.tabTemplates.Controls.Add(Me.tbServerUpTemplate)
        Me.tabTemplates.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tabTemplates.Location = New System.Drawing.Point(4, 181)
        Me.tabTemplates.Name = "tabTemplates"
        Me.tabTemplates.SelectedIndex = 0
        Me.tabTemplates.Size = New System.Drawing.Size(454, 185)
        Me.tabTemplates.TabIndex = 1
        '
        'tbServerDownTemplate
        '
        Me.tbServerDownTemplate.Controls.Add(Me.txtTextDown)
        Me.tbServerDownTemplate.Location = New System.Drawing.Point(4, 22)
        Me.tbServerDownTemplate.Name = "tbServerDownTemplate"
        Me.tbServerDownTemplate.Padding = New System.Windows.Forms.Padding(3)
        Me.tbServerDownTemplate.Size = New System.Drawing.Size(446, 159)
        Me.tbServerDownTemplate.TabIndex = 0
        Me.tbServerDownTemplate.Text = "Server down message template"
        Me.tbServerDownTemplate.UseVisualStyleBackColor = True
        '
        'txtTextDown
        '
        Me.txtTextDown.AcceptsReturn = True
        Me.txtTextDown.AcceptsTab = True
        Me.txtTextDown.AllowDrop = True
        Me.txtTextDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtTextDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextDown.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtTextDown.Location = New System.Drawing.Point(3, 3)
        Me.txtTextDown.Multiline = True
        Me.txtTextDown.Name = "txtTextDown"
        Me.txtTextDown.Size = New System.Drawing.Size(423, 154)
        Me.txtTextDown.TabIndex = 0
        Me.txtTextDown.Tag = Nothing
        Me.txtTextDown.TextDetached = True
        '
        'tbServerUpTemplate
        '
        Me.tbServerUpTemplate.Controls.Add(Me.txtTextUp)
        Me.tbServerUpTemplate.Location = New System.Drawing.Point(4, 22)
        Me.tbServerUpTemplate.Name = "tbServerUpTemplate"
        Me.tbServerUpTemplate.Padding = New System.Windows.Forms.Padding(3)
        Me.tbServerUpTemplate.Size = New System.Drawing.Size(446, 159)
        Me.tbServerUpTemplate.TabIndex = 1
        Me.tbServerUpTemplate.Text = "Server Up message template"
        Me.tbServerUpTemplate.UseVisualStyleBackColor = True
        '
        'txtTextUp
        '
        Me.txtTextUp.AcceptsReturn = True
        Me.txtTextUp.AcceptsTab = True
        Me.txtTextUp.AllowDrop = True
        Me.txtTextUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtTextUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTextUp.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtTextUp.Location = New System.Drawing.Point(3, 3)
        Me.txtTextUp.Multiline = True
        Me.txtTextUp.Name = "txtTextUp"
        Me.txtTextUp.Size = New System.Drawing.Size(423, 150)
        Me.txtTextUp.TabIndex = 0
        Me.txtTextUp.Tag = Nothing
        Me.txtTextUp.TextDetached = True
        '
        'sizerButtons
        '
        Me.sizerButtons.BorderWidth = 5
        Me.sizerButtons.Controls.Add(Me.buttonOk)
        Me.sizerButtons.Controls.Add(Me.buttonCancel)
        Me.sizerButtons.GridDefinition = "69.6969696969697:False:False;" & vbTab & "62.9955947136564:False:False;16.5198237885463:False:T" & _
            "rue;16.5198237885463:False:True;"
        Me.sizerButtons.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizerButtons.Location = New System.Drawing.Point(4, 370)
        Me.sizerButtons.Name = "sizerButtons"
        Me.sizerButtons.Size = New System.Drawing.Size(454, 33)
        Me.sizerButtons.TabIndex = 0
        Me.sizerButtons.TabStop = False
        '
        'buttonOk
        '
        Me.buttonOk.Location = New System.Drawing.Point(295, 5)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(75, 23)
        Me.buttonOk.TabIndex = 2
        Me.buttonOk.Text = "Ok"
        Me.buttonOk.UseVisualStyleBackColor = True
        Me.buttonOk.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007
        '
        'buttonCancel
        '
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(374, 5)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        Me.buttonCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'formEmailSettings
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(462, 407)
        Me.Controls.Add(Me.sizer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(470, 400)
        Me.Name = "formEmailSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Email Settings"
        Me.groupEmail.ResumeLayout(False)
        Me.groupEmail.PerformLayout()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtServerPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtServerName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFromAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizer.ResumeLayout(False)
        Me.tabTemplates.ResumeLayout(False)
        Me.tbServerDownTemplate.ResumeLayout(False)
        CType(Me.txtTextDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbServerUpTemplate.ResumeLayout(False)
        CType(Me.txtTextUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sizerButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizerButtons.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sizer As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents sizerButtons As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents tabTemplates As System.Windows.Forms.TabControl
    Friend WithEvents tbServerDownTemplate As System.Windows.Forms.TabPage
    Friend WithEvents txtTextDown As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbServerUpTemplate As System.Windows.Forms.TabPage
    Friend WithEvents buttonOk As C1.Win.C1Input.C1Button
    Friend WithEvents buttonCancel As C1.Win.C1Input.C1Button
    Friend WithEvents txtTextUp As C1.Win.C1Input.C1TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents txtServerPort As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents txtServerName As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtFromAddress As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkReqAuth As System.Windows.Forms.CheckBox
    Friend WithEvents txtPassword As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtUserName As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblServerPort As System.Windows.Forms.Label
    Friend WithEvents lblServerHost As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents groupEmail As System.Windows.Forms.GroupBox
    Friend WithEvents buttonSendTest As C1.Win.C1Input.C1Button
End Class
