<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditRule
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.lblEndTime = New System.Windows.Forms.Label()
        Me.dtEndTime = New System.Windows.Forms.DateTimePicker()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.numPeriod = New System.Windows.Forms.NumericUpDown()
        Me.lblSendAfter = New System.Windows.Forms.Label()
        Me.numSendAfter = New System.Windows.Forms.NumericUpDown()
        Me.groupDays = New System.Windows.Forms.GroupBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkFriday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.groupAlert = New System.Windows.Forms.GroupBox()
        Me.chkAlertEmail = New System.Windows.Forms.CheckBox()
        Me.chkAlertSMS = New System.Windows.Forms.CheckBox()
        Me.chkAlertPopup = New System.Windows.Forms.CheckBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.lblEmailTextDown = New System.Windows.Forms.Label()
        Me.txtEmailTextDown = New System.Windows.Forms.TextBox()
        Me.lblEmailTextUp = New System.Windows.Forms.Label()
        Me.txtEmailTextUp = New System.Windows.Forms.TextBox()
        Me.lblSMSTextDown = New System.Windows.Forms.Label()
        Me.txtSMSTextDown = New System.Windows.Forms.TextBox()
        Me.lblSMSTextUp = New System.Windows.Forms.Label()
        Me.txtSMSTextUp = New System.Windows.Forms.TextBox()
        Me.lblPopupTextDown = New System.Windows.Forms.Label()
        Me.txtPopupTextDown = New System.Windows.Forms.TextBox()
        Me.lblPopupTextUp = New System.Windows.Forms.Label()
        Me.txtPopupTextUp = New System.Windows.Forms.TextBox()
        Me.buttonOk = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.groupDays.SuspendLayout()
        Me.groupAlert.SuspendLayout()
        Me.SuspendLayout()
        Me.chkEnabled.Checked = True
        Me.chkEnabled.Location = New System.Drawing.Point(12, 10)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(200, 20)
        Me.chkEnabled.Text = "Enabled"
        Me.lblName.Location = New System.Drawing.Point(12, 38)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(110, 16)
        Me.lblName.Text = "Name:"
        Me.txtName.Location = New System.Drawing.Point(128, 35)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(314, 21)
        Me.lblStartTime.Location = New System.Drawing.Point(12, 64)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(110, 16)
        Me.lblStartTime.Text = "Start Time"
        Me.dtStartTime.CustomFormat = "HH:mm"
        Me.dtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStartTime.ShowUpDown = True
        Me.dtStartTime.Location = New System.Drawing.Point(128, 61)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.Size = New System.Drawing.Size(80, 21)
        Me.lblEndTime.Location = New System.Drawing.Point(236, 64)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(110, 16)
        Me.lblEndTime.Text = "End Time"
        Me.dtEndTime.CustomFormat = "HH:mm"
        Me.dtEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEndTime.ShowUpDown = True
        Me.dtEndTime.Location = New System.Drawing.Point(362, 61)
        Me.dtEndTime.Name = "dtEndTime"
        Me.dtEndTime.Size = New System.Drawing.Size(80, 21)
        Me.lblPeriod.Location = New System.Drawing.Point(12, 90)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(110, 16)
        Me.lblPeriod.Text = "Period (minutes):"
        Me.numPeriod.Maximum = New Decimal(New Integer() {10080, 0, 0, 0})
        Me.numPeriod.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPeriod.Value = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numPeriod.Location = New System.Drawing.Point(128, 87)
        Me.numPeriod.Name = "numPeriod"
        Me.numPeriod.Size = New System.Drawing.Size(80, 21)
        Me.lblSendAfter.Location = New System.Drawing.Point(236, 90)
        Me.lblSendAfter.Name = "lblSendAfter"
        Me.lblSendAfter.Size = New System.Drawing.Size(120, 16)
        Me.lblSendAfter.Text = "Send after (errors):"
        Me.numSendAfter.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numSendAfter.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSendAfter.Location = New System.Drawing.Point(362, 87)
        Me.numSendAfter.Name = "numSendAfter"
        Me.numSendAfter.Size = New System.Drawing.Size(80, 21)
        Me.groupDays.Controls.Add(Me.chkMonday)
        Me.groupDays.Controls.Add(Me.chkTuesday)
        Me.groupDays.Controls.Add(Me.chkWednesday)
        Me.groupDays.Controls.Add(Me.chkThursday)
        Me.groupDays.Controls.Add(Me.chkFriday)
        Me.groupDays.Controls.Add(Me.chkSaturday)
        Me.groupDays.Controls.Add(Me.chkSunday)
        Me.groupDays.Location = New System.Drawing.Point(12, 114)
        Me.groupDays.Name = "groupDays"
        Me.groupDays.Size = New System.Drawing.Size(430, 46)
        Me.groupDays.Text = "Week Days"
        Me.chkMonday.Checked = True
        Me.chkMonday.Location = New System.Drawing.Point(8, 18)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(58, 20)
        Me.chkMonday.Tag = 2
        Me.chkMonday.Text = "Mon"
        Me.chkTuesday.Checked = True
        Me.chkTuesday.Location = New System.Drawing.Point(68, 18)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(58, 20)
        Me.chkTuesday.Tag = 4
        Me.chkTuesday.Text = "Tue"
        Me.chkWednesday.Checked = True
        Me.chkWednesday.Location = New System.Drawing.Point(128, 18)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(58, 20)
        Me.chkWednesday.Tag = 8
        Me.chkWednesday.Text = "Wed"
        Me.chkThursday.Checked = True
        Me.chkThursday.Location = New System.Drawing.Point(188, 18)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(58, 20)
        Me.chkThursday.Tag = 16
        Me.chkThursday.Text = "Thu"
        Me.chkFriday.Checked = True
        Me.chkFriday.Location = New System.Drawing.Point(248, 18)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(58, 20)
        Me.chkFriday.Tag = 32
        Me.chkFriday.Text = "Fri"
        Me.chkSaturday.Checked = True
        Me.chkSaturday.Location = New System.Drawing.Point(308, 18)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(58, 20)
        Me.chkSaturday.Tag = 64
        Me.chkSaturday.Text = "Sat"
        Me.chkSunday.Checked = True
        Me.chkSunday.Location = New System.Drawing.Point(368, 18)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(58, 20)
        Me.chkSunday.Tag = 1
        Me.chkSunday.Text = "Sun"
        Me.groupAlert.Controls.Add(Me.chkAlertEmail)
        Me.groupAlert.Controls.Add(Me.chkAlertSMS)
        Me.groupAlert.Controls.Add(Me.chkAlertPopup)
        Me.groupAlert.Location = New System.Drawing.Point(12, 164)
        Me.groupAlert.Name = "groupAlert"
        Me.groupAlert.Size = New System.Drawing.Size(430, 46)
        Me.groupAlert.Text = "Alerts"
        Me.chkAlertEmail.Checked = True
        Me.chkAlertEmail.Location = New System.Drawing.Point(8, 18)
        Me.chkAlertEmail.Name = "chkAlertEmail"
        Me.chkAlertEmail.Size = New System.Drawing.Size(105, 20)
        Me.chkAlertEmail.Tag = 1
        Me.chkAlertEmail.Text = "Email"
        Me.chkAlertSMS.Checked = False
        Me.chkAlertSMS.Location = New System.Drawing.Point(118, 18)
        Me.chkAlertSMS.Name = "chkAlertSMS"
        Me.chkAlertSMS.Size = New System.Drawing.Size(105, 20)
        Me.chkAlertSMS.Tag = 2
        Me.chkAlertSMS.Text = "SMS"
        Me.chkAlertPopup.Checked = False
        Me.chkAlertPopup.Location = New System.Drawing.Point(228, 18)
        Me.chkAlertPopup.Name = "chkAlertPopup"
        Me.chkAlertPopup.Size = New System.Drawing.Size(105, 20)
        Me.chkAlertPopup.Tag = 8
        Me.chkAlertPopup.Text = "Popup window"
        Me.lblEmail.Location = New System.Drawing.Point(12, 223)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(110, 16)
        Me.lblEmail.Text = "Email:"
        Me.txtEmail.Location = New System.Drawing.Point(128, 220)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(314, 21)
        Me.lblPhone.Location = New System.Drawing.Point(12, 249)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(110, 16)
        Me.lblPhone.Text = "Phone:"
        Me.txtPhone.Location = New System.Drawing.Point(128, 246)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(314, 21)
        Me.lblEmailTextDown.Location = New System.Drawing.Point(12, 275)
        Me.lblEmailTextDown.Name = "lblEmailTextDown"
        Me.lblEmailTextDown.Size = New System.Drawing.Size(110, 16)
        Me.lblEmailTextDown.Text = "Email text (down):"
        Me.txtEmailTextDown.Location = New System.Drawing.Point(128, 272)
        Me.txtEmailTextDown.Name = "txtEmailTextDown"
        Me.txtEmailTextDown.Size = New System.Drawing.Size(314, 21)
        Me.txtEmailTextDown.Text = "Service is down"
        Me.lblEmailTextUp.Location = New System.Drawing.Point(12, 301)
        Me.lblEmailTextUp.Name = "lblEmailTextUp"
        Me.lblEmailTextUp.Size = New System.Drawing.Size(110, 16)
        Me.lblEmailTextUp.Text = "Email text (up):"
        Me.txtEmailTextUp.Location = New System.Drawing.Point(128, 298)
        Me.txtEmailTextUp.Name = "txtEmailTextUp"
        Me.txtEmailTextUp.Size = New System.Drawing.Size(314, 21)
        Me.txtEmailTextUp.Text = "Service is up"
        Me.lblSMSTextDown.Location = New System.Drawing.Point(12, 327)
        Me.lblSMSTextDown.Name = "lblSMSTextDown"
        Me.lblSMSTextDown.Size = New System.Drawing.Size(110, 16)
        Me.lblSMSTextDown.Text = "SMS text (down):"
        Me.txtSMSTextDown.Location = New System.Drawing.Point(128, 324)
        Me.txtSMSTextDown.Name = "txtSMSTextDown"
        Me.txtSMSTextDown.Size = New System.Drawing.Size(314, 21)
        Me.txtSMSTextDown.Text = "Service is down"
        Me.lblSMSTextUp.Location = New System.Drawing.Point(12, 353)
        Me.lblSMSTextUp.Name = "lblSMSTextUp"
        Me.lblSMSTextUp.Size = New System.Drawing.Size(110, 16)
        Me.lblSMSTextUp.Text = "SMS text (up):"
        Me.txtSMSTextUp.Location = New System.Drawing.Point(128, 350)
        Me.txtSMSTextUp.Name = "txtSMSTextUp"
        Me.txtSMSTextUp.Size = New System.Drawing.Size(314, 21)
        Me.txtSMSTextUp.Text = "Service is up"
        Me.lblPopupTextDown.Location = New System.Drawing.Point(12, 379)
        Me.lblPopupTextDown.Name = "lblPopupTextDown"
        Me.lblPopupTextDown.Size = New System.Drawing.Size(110, 16)
        Me.lblPopupTextDown.Text = "Popup text (down):"
        Me.txtPopupTextDown.Location = New System.Drawing.Point(128, 376)
        Me.txtPopupTextDown.Name = "txtPopupTextDown"
        Me.txtPopupTextDown.Size = New System.Drawing.Size(314, 21)
        Me.txtPopupTextDown.Text = "Service is down"
        Me.lblPopupTextUp.Location = New System.Drawing.Point(12, 405)
        Me.lblPopupTextUp.Name = "lblPopupTextUp"
        Me.lblPopupTextUp.Size = New System.Drawing.Size(110, 16)
        Me.lblPopupTextUp.Text = "Popup text (up):"
        Me.txtPopupTextUp.Location = New System.Drawing.Point(128, 402)
        Me.txtPopupTextUp.Name = "txtPopupTextUp"
        Me.txtPopupTextUp.Size = New System.Drawing.Size(314, 21)
        Me.txtPopupTextUp.Text = "Service is up"
        Me.buttonOk.Location = New System.Drawing.Point(286, 436)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(75, 23)
        Me.buttonOk.Text = "Ok"
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(367, 436)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.Text = "Cancel"
        '
        'formEditRule
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(454, 471)
        Me.Controls.Add(Me.chkEnabled)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblStartTime)
        Me.Controls.Add(Me.dtStartTime)
        Me.Controls.Add(Me.lblEndTime)
        Me.Controls.Add(Me.dtEndTime)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me.numPeriod)
        Me.Controls.Add(Me.lblSendAfter)
        Me.Controls.Add(Me.numSendAfter)
        Me.Controls.Add(Me.groupDays)
        Me.Controls.Add(Me.groupAlert)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.lblEmailTextDown)
        Me.Controls.Add(Me.txtEmailTextDown)
        Me.Controls.Add(Me.lblEmailTextUp)
        Me.Controls.Add(Me.txtEmailTextUp)
        Me.Controls.Add(Me.lblSMSTextDown)
        Me.Controls.Add(Me.txtSMSTextDown)
        Me.Controls.Add(Me.lblSMSTextUp)
        Me.Controls.Add(Me.txtSMSTextUp)
        Me.Controls.Add(Me.lblPopupTextDown)
        Me.Controls.Add(Me.txtPopupTextDown)
        Me.Controls.Add(Me.lblPopupTextUp)
        Me.Controls.Add(Me.txtPopupTextUp)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formEditRule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Monitoring rule"
        Me.groupDays.ResumeLayout(False)
        Me.groupAlert.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents dtStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents dtEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents numPeriod As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSendAfter As System.Windows.Forms.Label
    Friend WithEvents numSendAfter As System.Windows.Forms.NumericUpDown
    Friend WithEvents groupDays As System.Windows.Forms.GroupBox
    Friend WithEvents chkMonday As System.Windows.Forms.CheckBox
    Friend WithEvents chkTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkThursday As System.Windows.Forms.CheckBox
    Friend WithEvents chkFriday As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents chkSunday As System.Windows.Forms.CheckBox
    Friend WithEvents groupAlert As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlertEmail As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertSMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertPopup As System.Windows.Forms.CheckBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents lblEmailTextDown As System.Windows.Forms.Label
    Friend WithEvents txtEmailTextDown As System.Windows.Forms.TextBox
    Friend WithEvents lblEmailTextUp As System.Windows.Forms.Label
    Friend WithEvents txtEmailTextUp As System.Windows.Forms.TextBox
    Friend WithEvents lblSMSTextDown As System.Windows.Forms.Label
    Friend WithEvents txtSMSTextDown As System.Windows.Forms.TextBox
    Friend WithEvents lblSMSTextUp As System.Windows.Forms.Label
    Friend WithEvents txtSMSTextUp As System.Windows.Forms.TextBox
    Friend WithEvents lblPopupTextDown As System.Windows.Forms.Label
    Friend WithEvents txtPopupTextDown As System.Windows.Forms.TextBox
    Friend WithEvents lblPopupTextUp As System.Windows.Forms.Label
    Friend WithEvents txtPopupTextUp As System.Windows.Forms.TextBox
    Friend WithEvents buttonOk As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
End Class
