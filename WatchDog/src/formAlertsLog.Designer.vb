<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formAlertsLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formAlertsLog))
        Me.buttonClose = New C1.Win.C1Input.C1Button
        Me.gridAlerts = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.gridAlerts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonClose
        '
        Me.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonClose.Location = New System.Drawing.Point(362, 381)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 23)
        Me.buttonClose.TabIndex = 1
        Me.buttonClose.Text = "Close"
        Me.buttonClose.UseVisualStyleBackColor = True
        Me.buttonClose.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'gridAlerts
        '
        Me.gridAlerts.AllowEditing = False
        Me.gridAlerts.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridAlerts.ColumnInfo = resources.GetString("gridAlerts.ColumnInfo")
        Me.gridAlerts.ExtendLastCol = True
        Me.gridAlerts.Location = New System.Drawing.Point(0, 2)
        Me.gridAlerts.Name = "gridAlerts"
        Me.gridAlerts.Rows.Count = 1
        Me.gridAlerts.Rows.DefaultSize = 18
        Me.gridAlerts.Size = New System.Drawing.Size(448, 373)
        Me.gridAlerts.StyleInfo = resources.GetString("gridAlerts.StyleInfo")
        Me.gridAlerts.TabIndex = 2
        '
        'formAlertsLog
        '
        Me.AcceptButton = Me.buttonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonClose
        Me.ClientSize = New System.Drawing.Size(449, 416)
        Me.Controls.Add(Me.gridAlerts)
        Me.Controls.Add(Me.buttonClose)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formAlertsLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alerts Log"
        CType(Me.gridAlerts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents buttonClose As C1.Win.C1Input.C1Button
    Friend WithEvents gridAlerts As C1.Win.C1FlexGrid.C1FlexGrid
End Class
