<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPrint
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
        Me.printDocument = New System.Drawing.Printing.PrintDocument()
        Me.previewBox = New System.Windows.Forms.PictureBox()
        Me.panelButtons = New System.Windows.Forms.Panel()
        Me.buttonPrint = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        CType(Me.previewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelButtons.SuspendLayout()
        Me.SuspendLayout()
        Me.printDocument.DocumentName = "WatchDog report"
        Me.previewBox.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.previewBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.previewBox.Name = "previewBox"
        Me.previewBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.panelButtons.Controls.Add(Me.buttonPrint)
        Me.panelButtons.Controls.Add(Me.buttonClose)
        Me.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelButtons.Name = "panelButtons"
        Me.panelButtons.Size = New System.Drawing.Size(600, 36)
        Me.buttonPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonPrint.Location = New System.Drawing.Point(432, 7)
        Me.buttonPrint.Name = "buttonPrint"
        Me.buttonPrint.Size = New System.Drawing.Size(75, 23)
        Me.buttonPrint.Text = "Print"
        Me.buttonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonClose.Location = New System.Drawing.Point(513, 7)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(75, 23)
        Me.buttonClose.Text = "Close"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonClose
        Me.ClientSize = New System.Drawing.Size(600, 700)
        Me.Controls.Add(Me.previewBox)
        Me.Controls.Add(Me.panelButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.MinimizeBox = False
        Me.Name = "formPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        CType(Me.previewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents printDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents previewBox As System.Windows.Forms.PictureBox
    Friend WithEvents panelButtons As System.Windows.Forms.Panel
    Friend WithEvents buttonPrint As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
End Class
