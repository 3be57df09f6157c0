<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formAvailability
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formAvailability))
        Me.sizer = New C1.Win.C1Sizer.C1Sizer
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.buttonPrint = New C1.Win.C1Input.C1Button
        Me.buttonShow = New C1.Win.C1Input.C1Button
        Me.txtEndDate = New C1.Win.C1Input.C1DateEdit
        Me.txtStartDate = New C1.Win.C1Input.C1DateEdit
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer
        Me.chartAvailability = New Xceed.Chart.ChartControl
        Me.gridValues = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chartTime = New Xceed.Chart.ChartControl
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sizer.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.txtEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.gridValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sizer
        '
        Me.sizer.BorderWidth = 0
        Me.sizer.Controls.Add(Me.pnlButtons)
        Me.sizer.Controls.Add(Me.C1Sizer1)
        Me.sizer.Controls.Add(Me.chartTime)
        Me.sizer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sizer.GridDefinition = "5.15021459227468:False:True;40.7725321888412:True:True;52.3605150214592:False:Fal" & _
            "se;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.sizer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.sizer.Location = New System.Drawing.Point(0, 0)
        Me.sizer.Name = "sizer"
        Me.sizer.Size = New System.Drawing.Size(642, 466)
        Me.sizer.TabIndex = 0
        Me.sizer.TabStop = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.buttonPrint)
        Me.pnlButtons.Controls.Add(Me.buttonShow)
        Me.pnlButtons.Controls.Add(Me.txtEndDate)
        Me.pnlButtons.Controls.Add(Me.txtStartDate)
        Me.pnlButtons.Controls.Add(Me.lblEndDate)
        Me.pnlButtons.Controls.Add(Me.lblStartDate)
        Me.pnlButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(642, 24)
        Me.pnlButtons.TabIndex = 3
        '
        'buttonPrint
        '
        Me.buttonPrint.Location = New System.Drawing.Point(564, 0)
        Me.buttonPrint.Name = "buttonPrint"
        Me.buttonPrint.Size = New System.Drawing.Size(75, 23)
        Me.buttonPrint.TabIndex = 5
        Me.buttonPrint.Text = "Print"
        Me.buttonPrint.UseVisualStyleBackColor = True
        Me.buttonPrint.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'buttonShow
        '
        Me.buttonShow.Location = New System.Drawing.Point(483, 0)
        Me.buttonShow.Name = "buttonShow"
        Me.buttonShow.Size = New System.Drawing.Size(75, 23)
        Me.buttonShow.TabIndex = 4
        Me.buttonShow.Text = "Show"
        Me.buttonShow.UseVisualStyleBackColor = True
        Me.buttonShow.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'txtEndDate
        '
        Me.txtEndDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndDate.Calendar.AnnuallyBoldedDates = New Date(-1) {}
        Me.txtEndDate.Calendar.BoldedDates = New Date(-1) {}
        Me.txtEndDate.Calendar.ClearText = "&Clear"
        Me.txtEndDate.Calendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtEndDate.Calendar.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndDate.Calendar.MonthlyBoldedDates = New Date(-1) {}
        Me.txtEndDate.Calendar.SelectedDate = New Date(2007, 12, 21, 0, 0, 0, 0)
        Me.txtEndDate.Calendar.TodayText = "&Today"
        Me.txtEndDate.Calendar.VisualStyle = C1.Win.C1Input.VisualStyle.System
        Me.txtEndDate.Calendar.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.System
        Me.txtEndDate.Location = New System.Drawing.Point(348, 2)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.Size = New System.Drawing.Size(129, 19)
        Me.txtEndDate.TabIndex = 3
        Me.txtEndDate.Tag = Nothing
        '
        'txtStartDate
        '
        Me.txtStartDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStartDate.Calendar.AnnuallyBoldedDates = New Date(-1) {}
        Me.txtStartDate.Calendar.BoldedDates = New Date(-1) {}
        Me.txtStartDate.Calendar.ClearText = "&Clear"
        Me.txtStartDate.Calendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtStartDate.Calendar.Margin = New System.Windows.Forms.Padding(0)
        Me.txtStartDate.Calendar.MonthlyBoldedDates = New Date(-1) {}
        Me.txtStartDate.Calendar.SelectedDate = New Date(2007, 12, 21, 0, 0, 0, 0)
        Me.txtStartDate.Calendar.TodayText = "&Today"
        Me.txtStartDate.Calendar.VisualStyle = C1.Win.C1Input.VisualStyle.System
        Me.txtStartDate.Calendar.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.System
        Me.txtStartDate.Location = New System.Drawing.Point(109, 3)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.Size = New System.Drawing.Size(127, 19)
        Me.txtStartDate.TabIndex = 2
        Me.txtStartDate.Tag = Nothing
        '
        'lblEndDate
        '
        Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(242, 5)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(100, 13)
        Me.lblEndDate.TabIndex = 1
        Me.lblEndDate.Text = "End date:"
        Me.lblEndDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStartDate
        '
        Me.lblStartDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(3, 5)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(100, 13)
        Me.lblStartDate.TabIndex = 0
        Me.lblStartDate.Text = "Start date:"
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'C1Sizer1
        '
        Me.C1Sizer1.BorderWidth = 0
        Me.C1Sizer1.Controls.Add(Me.chartAvailability)
        Me.C1Sizer1.Controls.Add(Me.gridValues)
        Me.C1Sizer1.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "60.4361370716511:True:False;38.9408099688474:False:True;"
        Me.C1Sizer1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 28)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Size = New System.Drawing.Size(642, 190)
        Me.C1Sizer1.TabIndex = 1
        Me.C1Sizer1.TabStop = False
        '
        'chartAvailability
        '
        Me.chartAvailability.BackColor = System.Drawing.SystemColors.Control
        Me.chartAvailability.Background = CType(resources.GetObject("chartAvailability.Background"), Xceed.Chart.Standard.Background)
        Me.chartAvailability.Charts = CType(resources.GetObject("chartAvailability.Charts"), Xceed.Chart.Core.ChartCollection)
        Me.chartAvailability.InteractivityOperations = CType(resources.GetObject("chartAvailability.InteractivityOperations"), Xceed.Chart.Core.InteractivityOperationsCollection)
        Me.chartAvailability.Labels = CType(resources.GetObject("chartAvailability.Labels"), Xceed.Chart.Standard.ChartLabelCollection)
        Me.chartAvailability.Legends = CType(resources.GetObject("chartAvailability.Legends"), Xceed.Chart.Core.LegendCollection)
        Me.chartAvailability.Location = New System.Drawing.Point(392, 0)
        Me.chartAvailability.Name = "chartAvailability"
        Me.chartAvailability.Settings = CType(resources.GetObject("chartAvailability.Settings"), Xceed.Chart.Core.Settings)
        Me.chartAvailability.Size = New System.Drawing.Size(250, 190)
        Me.chartAvailability.TabIndex = 1
        Me.chartAvailability.Text = "chartAvialability"
        Me.chartAvailability.Watermarks = CType(resources.GetObject("chartAvailability.Watermarks"), Xceed.Chart.Standard.WatermarkCollection)
        '
        'gridValues
        '
        Me.gridValues.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.gridValues.AllowEditing = False
        Me.gridValues.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.gridValues.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.gridValues.ColumnInfo = "2,0,0,0,0,90,Columns:0{AllowSorting:False;AllowDraggi" & _
            "ng:False;AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Style:""TextAlign:LeftCenter;"";}" & _
            Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.gridValues.ExtendLastCol = True
        Me.gridValues.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.gridValues.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.gridValues.Location = New System.Drawing.Point(0, 0)
        Me.gridValues.Name = "gridValues"
        Me.gridValues.Rows.Count = 5
        Me.gridValues.Rows.DefaultSize = 18
        Me.gridValues.Rows.Fixed = 0
        Me.gridValues.Size = New System.Drawing.Size(388, 190)
        Me.gridValues.StyleInfo = resources.GetString("gridValues.StyleInfo")
        Me.gridValues.TabIndex = 0
        '
        'chartTime
        '
        Me.chartTime.BackColor = System.Drawing.SystemColors.Control
        Me.chartTime.Background = CType(resources.GetObject("chartTime.Background"), Xceed.Chart.Standard.Background)
        Me.chartTime.Charts = CType(resources.GetObject("chartTime.Charts"), Xceed.Chart.Core.ChartCollection)
        Me.chartTime.InteractivityOperations = CType(resources.GetObject("chartTime.InteractivityOperations"), Xceed.Chart.Core.InteractivityOperationsCollection)
        Me.chartTime.Labels = CType(resources.GetObject("chartTime.Labels"), Xceed.Chart.Standard.ChartLabelCollection)
        Me.chartTime.Legends = CType(resources.GetObject("chartTime.Legends"), Xceed.Chart.Core.LegendCollection)
        Me.chartTime.Location = New System.Drawing.Point(0, 222)
        Me.chartTime.Name = "chartTime"
        Me.chartTime.Settings = CType(resources.GetObject("chartTime.Settings"), Xceed.Chart.Core.Settings)
        Me.chartTime.Size = New System.Drawing.Size(642, 244)
        Me.chartTime.TabIndex = 2
        Me.chartTime.Text = "ChartControl1"
        Me.chartTime.Watermarks = CType(resources.GetObject("chartTime.Watermarks"), Xceed.Chart.Standard.WatermarkCollection)
        '
        'formAvailability
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(642, 466)
        Me.Controls.Add(Me.sizer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(650, 500)
        Me.Name = "formAvailability"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Availability"
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sizer.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.txtEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.gridValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sizer As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents chartTime As Xceed.Chart.ChartControl
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents chartAvailability As Xceed.Chart.ChartControl
    Friend WithEvents gridValues As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents buttonShow As C1.Win.C1Input.C1Button
    Friend WithEvents txtEndDate As C1.Win.C1Input.C1DateEdit
    Friend WithEvents txtStartDate As C1.Win.C1Input.C1DateEdit
    Friend WithEvents buttonPrint As C1.Win.C1Input.C1Button
End Class
