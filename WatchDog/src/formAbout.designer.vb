<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formAbout))
        Me.groupBox = New System.Windows.Forms.GroupBox
        Me.labelInfo = New C1.Win.C1SuperTooltip.C1SuperLabel
        Me.buttonClose = New C1.Win.C1Input.C1Button
        Me.groupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox
        '
        Me.groupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.groupBox.Controls.Add(Me.labelInfo)
        Me.groupBox.Location = New System.Drawing.Point(3, 1)
        Me.groupBox.Name = "groupBox"
        Me.groupBox.Size = New System.Drawing.Size(440, 318)
        Me.groupBox.TabIndex = 0
        Me.groupBox.TabStop = False
        '
        'labelInfo
        '
        Me.labelInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.labelInfo.Location = New System.Drawing.Point(10, 21)
        Me.labelInfo.Name = "labelInfo"
        Me.labelInfo.Size = New System.Drawing.Size(421, 291)
        Me.labelInfo.TabIndex = 0
        Me.labelInfo.Text = "<style>" & Global.Microsoft.VisualBasic.ChrW(10) & "h1 {color: #002288; font-s" & _
            "ize: 16px; text-align: center;}" & Global.Microsoft.VisualBasic.ChrW(10) & "/style>" & Global.Microsoft.VisualBasic.ChrW(10) & "<h1>WatchDog" & _
            "4.Biz</h1>" & Global.Microsoft.VisualBasic.ChrW(10) & "<br>" & Global.Microsoft.VisualBasic.ChrW(10) & "Version: {version}<br>" & Global.Microsoft.VisualBasic.ChrW(10) & "Registered: {regname}<br" & _
            ">" & Global.Microsoft.VisualBasic.ChrW(10) & "Options: {options}"
        Me.labelInfo.UseMnemonic = True
        '
        'buttonClose
        '
        Me.buttonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.buttonClose.Location = New System.Drawing.Point(359, 335)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 23)
        Me.buttonClose.TabIndex = 1
        Me.buttonClose.Text = "Close"
        Me.buttonClose.UseVisualStyleBackColor = True
        Me.buttonClose.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'formAbout
        '
        Me.AcceptButton = Me.buttonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonClose
        Me.ClientSize = New System.Drawing.Size(446, 370)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.groupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.groupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupBox As System.Windows.Forms.GroupBox
    Friend WithEvents buttonClose As C1.Win.C1Input.C1Button
    Friend WithEvents labelInfo As C1.Win.C1SuperTooltip.C1SuperLabel
End Class
