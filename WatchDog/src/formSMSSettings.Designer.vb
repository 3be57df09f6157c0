<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSMSSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formSMSSettings))
        Me.sizer = New C1.Win.C1Sizer.C1Sizer()
        Me.sizerKeys = New C1.Win.C1Sizer.C1Sizer()
        Me.sizerKeysButtons = New C1.Win.C1Sizer.C1Sizer()
        Me.buttonBuy = New C1.Win.C1Input.C1Button()
        Me.buttonDelete = New C1.Win.C1Input.C1Button()
        Me.buttonAdd = New C1.Win.C1Input.C1Button()
        Me.gridKeys = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.sizerButtons = New C1.Win.C1Sizer.C1Sizer()
        Me.buttonOk = New C1.Win.C1Input.C1Button()
        Me.buttonCancel = New C1.Win.C1Input.C1Button()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizer.SuspendLayout()
        CType(Me.sizerKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizerKeys.SuspendLayout()
        CType(Me.sizerKeysButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizerKeysButtons.SuspendLayout()
        CType(Me.gridKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sizerButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizerButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'sizer
        '
        Me.sizer.Controls.Add(Me.sizerKeys)
        Me.sizer.Controls.Add(Me.sizerButtons)
        Me.sizer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sizer.GridDefinition = "83.0827067669173:False:False;12.406015037594:False:True;" & Global.Microsoft.VisualBasic.ChrW(9) & "97.2602739726027:False:False;"
        Me.sizer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizer.Location = New System.Drawing.Point(0, 0)
        Me.sizer.Name = "sizer"
        Me.sizer.Size = New System.Drawing.Size(292, 266)
        Me.sizer.TabIndex = 0
        Me.sizer.TabStop = False
        '
        'sizerKeys
        '
        Me.sizerKeys.BorderWidth = 0
        Me.sizerKeys.Controls.Add(Me.sizerKeysButtons)
        Me.sizerKeys.Controls.Add(Me.gridKeys)
        Me.sizerKeys.GridDefinition = "14.9321266968326:False:True;83.2579185520362:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.sizerKeys.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizerKeys.Location = New System.Drawing.Point(4, 4)
        Me.sizerKeys.Name = "sizerKeys"
        Me.sizerKeys.Size = New System.Drawing.Size(284, 221)
        Me.sizerKeys.TabIndex = 2
        Me.sizerKeys.TabStop = False
        '
        'sizerKeysButtons
        '
        Me.sizerKeysButtons.BorderWidth = 5
        Me.sizerKeysButtons.Controls.Add(Me.buttonBuy)
        Me.sizerKeysButtons.Controls.Add(Me.buttonDelete)
        Me.sizerKeysButtons.Controls.Add(Me.buttonAdd)
        Me.sizerKeysButtons.GridDefinition = "69.6969696969697:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "26.4084507042254:False:True;26.4084507042254:False:True;13.0281690140845:Fal" & _
            "se:False;26.4084507042254:False:True;"
        Me.sizerKeysButtons.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizerKeysButtons.Location = New System.Drawing.Point(0, 0)
        Me.sizerKeysButtons.Name = "sizerKeysButtons"
        Me.sizerKeysButtons.Size = New System.Drawing.Size(284, 33)
        Me.sizerKeysButtons.TabIndex = 1
        Me.sizerKeysButtons.TabStop = False
        '
        'buttonBuy
        '
        Me.buttonBuy.Location = New System.Drawing.Point(204, 5)
        Me.buttonBuy.Name = "buttonBuy"
        Me.buttonBuy.Size = New System.Drawing.Size(75, 23)
        Me.buttonBuy.TabIndex = 2
        Me.buttonBuy.Text = "Buy"
        Me.buttonBuy.UseVisualStyleBackColor = True
        Me.buttonBuy.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonDelete
        '
        Me.buttonDelete.Enabled = False
        Me.buttonDelete.Location = New System.Drawing.Point(84, 5)
        Me.buttonDelete.Name = "buttonDelete"
        Me.buttonDelete.Size = New System.Drawing.Size(75, 23)
        Me.buttonDelete.TabIndex = 1
        Me.buttonDelete.Text = "Delete"
        Me.buttonDelete.UseVisualStyleBackColor = True
        Me.buttonDelete.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonAdd
        '
        Me.buttonAdd.Location = New System.Drawing.Point(5, 5)
        Me.buttonAdd.Name = "buttonAdd"
        Me.buttonAdd.Size = New System.Drawing.Size(75, 23)
        Me.buttonAdd.TabIndex = 0
        Me.buttonAdd.Text = "Add"
        Me.buttonAdd.UseVisualStyleBackColor = True
        Me.buttonAdd.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'gridKeys
        '
        Me.gridKeys.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridKeys.AllowEditing = False
        Me.gridKeys.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.gridKeys.ColumnInfo = resources.GetString("gridKeys.ColumnInfo")
        Me.gridKeys.ExtendLastCol = True
        Me.gridKeys.Location = New System.Drawing.Point(0, 37)
        Me.gridKeys.Name = "gridKeys"
        Me.gridKeys.Rows.Count = 1
        Me.gridKeys.Rows.DefaultSize = 18
        Me.gridKeys.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.gridKeys.Size = New System.Drawing.Size(284, 184)
        Me.gridKeys.StyleInfo = resources.GetString("gridKeys.StyleInfo")
        Me.gridKeys.TabIndex = 0
        '
        'sizerButtons
        '
        Me.sizerButtons.BorderWidth = 5
        Me.sizerButtons.Controls.Add(Me.buttonOk)
        Me.sizerButtons.Controls.Add(Me.buttonCancel)
        Me.sizerButtons.GridDefinition = "69.6969696969697:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "40.8450704225352:False:False;26.4084507042254:False:True;26.4084507042254:Fals" & _
            "e:True;"
        Me.sizerButtons.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizerButtons.Location = New System.Drawing.Point(4, 229)
        Me.sizerButtons.Name = "sizerButtons"
        Me.sizerButtons.Size = New System.Drawing.Size(284, 33)
        Me.sizerButtons.TabIndex = 1
        Me.sizerButtons.TabStop = False
        '
        'buttonOk
        '
        Me.buttonOk.Location = New System.Drawing.Point(125, 5)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(75, 23)
        Me.buttonOk.TabIndex = 2
        Me.buttonOk.Text = "Ok"
        Me.buttonOk.UseVisualStyleBackColor = True
        Me.buttonOk.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonCancel
        '
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(204, 5)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        Me.buttonCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'formSMSSettings
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.sizer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "formSMSSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SMS Settings"
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizer.ResumeLayout(False)
        CType(Me.sizerKeys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizerKeys.ResumeLayout(False)
        CType(Me.sizerKeysButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizerKeysButtons.ResumeLayout(False)
        CType(Me.gridKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sizerButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizerButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sizer As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents sizerKeys As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents sizerButtons As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents buttonOk As C1.Win.C1Input.C1Button
    Friend WithEvents buttonCancel As C1.Win.C1Input.C1Button
    Friend WithEvents sizerKeysButtons As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents buttonDelete As C1.Win.C1Input.C1Button
    Friend WithEvents buttonAdd As C1.Win.C1Input.C1Button
    Friend WithEvents gridKeys As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents buttonBuy As C1.Win.C1Input.C1Button
End Class
