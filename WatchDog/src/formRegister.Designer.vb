<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formRegister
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
        Me.groupRegInfo = New System.Windows.Forms.GroupBox
        Me.txtKey = New C1.Win.C1Input.C1TextBox
        Me.lblKey = New System.Windows.Forms.Label
        Me.txtEmail = New C1.Win.C1Input.C1TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.txtRegistrationName = New C1.Win.C1Input.C1TextBox
        Me.lblRegistrationName = New System.Windows.Forms.Label
        Me.buttonCancel = New C1.Win.C1Input.C1Button
        Me.buttonOk = New C1.Win.C1Input.C1Button
        Me.buttonOrderOnline = New C1.Win.C1Input.C1Button
        Me.groupRegInfo.SuspendLayout()
        CType(Me.txtKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRegistrationName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupRegInfo
        '
        Me.groupRegInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupRegInfo.Controls.Add(Me.txtKey)
        Me.groupRegInfo.Controls.Add(Me.lblKey)
        Me.groupRegInfo.Controls.Add(Me.txtEmail)
        Me.groupRegInfo.Controls.Add(Me.lblEmail)
        Me.groupRegInfo.Controls.Add(Me.txtRegistrationName)
        Me.groupRegInfo.Controls.Add(Me.lblRegistrationName)
        Me.groupRegInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.groupRegInfo.Location = New System.Drawing.Point(13, 13)
        Me.groupRegInfo.Name = "groupRegInfo"
        Me.groupRegInfo.Size = New System.Drawing.Size(363, 103)
        Me.groupRegInfo.TabIndex = 0
        Me.groupRegInfo.TabStop = False
        Me.groupRegInfo.Text = "Registration information"
        '
        'txtKey
        '
        Me.txtKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKey.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtKey.Location = New System.Drawing.Point(151, 70)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(191, 19)
        Me.txtKey.TabIndex = 5
        Me.txtKey.Tag = Nothing
        Me.txtKey.TextDetached = True
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(6, 72)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(139, 13)
        Me.lblKey.TabIndex = 4
        Me.lblKey.Text = "Activation Key:"
        Me.lblKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtEmail.Location = New System.Drawing.Point(151, 45)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(191, 19)
        Me.txtEmail.TabIndex = 3
        Me.txtEmail.Tag = Nothing
        Me.txtEmail.TextDetached = True
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(9, 47)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(136, 13)
        Me.lblEmail.TabIndex = 2
        Me.lblEmail.Text = "Registration email:"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRegistrationName
        '
        Me.txtRegistrationName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRegistrationName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtRegistrationName.Location = New System.Drawing.Point(151, 20)
        Me.txtRegistrationName.Name = "txtRegistrationName"
        Me.txtRegistrationName.Size = New System.Drawing.Size(191, 19)
        Me.txtRegistrationName.TabIndex = 1
        Me.txtRegistrationName.Tag = Nothing
        Me.txtRegistrationName.TextDetached = True
        '
        'lblRegistrationName
        '
        Me.lblRegistrationName.Location = New System.Drawing.Point(9, 22)
        Me.lblRegistrationName.Name = "lblRegistrationName"
        Me.lblRegistrationName.Size = New System.Drawing.Size(136, 13)
        Me.lblRegistrationName.TabIndex = 0
        Me.lblRegistrationName.Text = "Registration name:"
        Me.lblRegistrationName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(300, 122)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 2
        Me.buttonCancel.Text = "Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        Me.buttonCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.System
        '
        'buttonOk
        '
        Me.buttonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonOk.Location = New System.Drawing.Point(219, 122)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(75, 23)
        Me.buttonOk.TabIndex = 1
        Me.buttonOk.Text = "Ok"
        Me.buttonOk.UseVisualStyleBackColor = True
        Me.buttonOk.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.System
        '
        'buttonOrderOnline
        '
        Me.buttonOrderOnline.Location = New System.Drawing.Point(50, 122)
        Me.buttonOrderOnline.Name = "buttonOrderOnline"
        Me.buttonOrderOnline.Size = New System.Drawing.Size(108, 23)
        Me.buttonOrderOnline.TabIndex = 3
        Me.buttonOrderOnline.Text = "Order online..."
        Me.buttonOrderOnline.UseVisualStyleBackColor = True
        Me.buttonOrderOnline.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.System
        '
        'formRegister
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(388, 157)
        Me.Controls.Add(Me.buttonOrderOnline)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.groupRegInfo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formRegister"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Register"
        Me.groupRegInfo.ResumeLayout(False)
        CType(Me.txtKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRegistrationName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupRegInfo As System.Windows.Forms.GroupBox
    Friend WithEvents buttonCancel As C1.Win.C1Input.C1Button
    Friend WithEvents buttonOk As C1.Win.C1Input.C1Button
    Friend WithEvents txtRegistrationName As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblRegistrationName As System.Windows.Forms.Label
    Friend WithEvents txtKey As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents txtEmail As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents buttonOrderOnline As C1.Win.C1Input.C1Button
End Class
