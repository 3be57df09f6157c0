<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPages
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formPages))
        Me.gridPages = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.gridPages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridPages
        '
        Me.gridPages.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridPages.AllowEditing = False
        Me.gridPages.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridPages.ColumnInfo = resources.GetString("gridPages.ColumnInfo")
        Me.gridPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPages.ExtendLastCol = True
        Me.gridPages.Location = New System.Drawing.Point(0, 0)
        Me.gridPages.Name = "gridPages"
        Me.gridPages.Rows.Count = 1
        Me.gridPages.Rows.DefaultSize = 18
        Me.gridPages.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridPages.Size = New System.Drawing.Size(677, 534)
        Me.gridPages.StyleInfo = resources.GetString("gridPages.StyleInfo")
        Me.gridPages.TabIndex = 0
        '
        'formPages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 534)
        Me.Controls.Add(Me.gridPages)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formPages"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Content changes"
        CType(Me.gridPages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gridPages As C1.Win.C1FlexGrid.C1FlexGrid
End Class
