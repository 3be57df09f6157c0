' Shows a window that reports one monitor's history between two chosen dates. It draws an area
' chart of the newest reply and load times, a 3D pie of successful versus failed checks, and a
' grid of monitor details and summary figures; the print button passes the same data to formPrint.
' Assigning Connection builds a provider-specific connection and command, opens the connection and
' runs RefreshData, which fills the time chart, the pie and the grid in that order. Every query
' reuses the one shared command, so each loader clears its parameters, sets its own SQL and closes
' its reader before the next query runs. MonitorID must be set before Connection, because the
' first refresh reads it immediately.
Imports C1.Data
Imports C1.Data.Express
Imports C1.Win.C1FlexGrid.Util.BaseControls

Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities

Imports ZALTETIX.Common
Imports WatchDog.ZALTETIX.Application


Public Class formAvailability

    '======================================================================
    Private _id As Integer
    ''' <summary>
    ''' One connection and one command are shared by all three loaders. Both stay Nothing until
    ''' Connection is assigned, and while they are Nothing the loaders skip their queries.
    ''' </summary>
    Private _cnn As Common.DbConnection
    Private _cmd As Common.DbCommand

    '======================================================================
    Public Property MonitorID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal aValue As Integer)
            _id = aValue
        End Set
    End Property
    ''' <summary>
    ''' Copies the connection string from the C1 connection into a new OleDb or SqlClient connection
    ''' that matches its type, pairs it with a command of the same provider and opens it. The
    ''' connection stays open so later refreshes reuse it, and the setter refreshes at once using
    ''' the current MonitorID and date range.
    ''' </summary>
    Public WriteOnly Property Connection() As C1ExpressConnection
        Set(ByVal value As C1ExpressConnection)
            If value.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                _cnn = New OleDb.OleDbConnection
                _cnn.ConnectionString = value.ConnectionString
                _cmd = New OleDb.OleDbCommand
            ElseIf value.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.SqlServer Then
                _cnn = New SqlClient.SqlConnection
                _cnn.ConnectionString = value.ConnectionString
                _cmd = New SqlClient.SqlCommand
            End If
            _cmd.CommandType = CommandType.Text
            _cmd.Connection = _cnn
            _cmd.Connection.Open()
            RefreshData()
        End Set
    End Property
    '----------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()

        ' The default report range is the month up to the moment the form is built, so the first
        ' refresh triggered by Connection has a range to query.
        txtStartDate.Value = Date.Now.AddMonths(-1)
        txtEndDate.Value = Date.Now
        ' Captions are reapplied whenever the application language changes, not only at
        ' construction.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    '======================================================================
    Private Sub formAvailability_VisualStyleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisualStyleChanged
        SetVisualStyle()
    End Sub
    ''' <summary>
    ''' Maps the ribbon style to the C1Input and FlexGrid styles of the same name, colors the date
    ''' labels to match, and re-tints both chart backgrounds from the form's current BackColor.
    ''' </summary>
    Private Sub SetVisualStyle()
        Dim c As Color

        Select Case VisualStyle
            Case [C1].Win.C1Ribbon.VisualStyle.Office2007Black
                txtStartDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Black
                txtEndDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Black
                buttonShow.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Black
                Me.gridValues.VisualStyle = [C1].Win.C1FlexGrid.VisualStyle.Office2007Black
                ' The Black style takes the label color from the text box BackColor, while Blue
                ' and Silver take its ForeColor. For any other style, c keeps its default empty
                ' Color when the labels are set.
                c = txtStartDate.BackColor
            Case [C1].Win.C1Ribbon.VisualStyle.Office2007Blue
                txtStartDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Blue
                txtEndDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Blue
                buttonShow.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Blue
                Me.gridValues.VisualStyle = [C1].Win.C1FlexGrid.VisualStyle.Office2007Blue
                c = txtStartDate.ForeColor
            Case [C1].Win.C1Ribbon.VisualStyle.Office2007Silver
                txtStartDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Silver
                txtEndDate.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Silver
                buttonShow.VisualStyle = [C1].Win.C1Input.VisualStyle.Office2007Silver
                Me.gridValues.VisualStyle = [C1].Win.C1FlexGrid.VisualStyle.Office2007Silver
                c = txtStartDate.ForeColor
        End Select

        Me.lblStartDate.ForeColor = c
        Me.lblEndDate.ForeColor = c

        'chart visual style
        c = ShiftColor(Me.BackColor, 1.1)

        chartTime.Background.FillEffect.SetGradient(GradientStyle.Horizontal, GradientVariant.Variant2, Me.BackColor, c)
        chartTime.Background.StandardFrame.Border.Color = ShiftColor(Me.BackColor, 0.8)
        chartTime.Refresh()

        chartAvailability.Background.FillEffect.SetGradient(GradientStyle.Horizontal, GradientVariant.Variant2, Me.BackColor, c)
        chartAvailability.Background.StandardFrame.Border.Color = ShiftColor(Me.BackColor, 0.8)
        chartAvailability.Refresh()
    End Sub
    ''' <summary>
    ''' Scales each RGB channel by k and caps it at 255. For example, with k = 1.1, R = 200 becomes
    ''' 220 and R = 240 becomes 264, which is capped to 255; with k = 0.8, R = 200 becomes 160.
    ''' </summary>
    Private Function ShiftColor(ByVal clr As Color, ByVal k As Double) As Color
        Dim rr, gg, bb As Double

        ' If anything here throws, the catch returns any channel not yet computed as 0.
        Try
            rr = clr.R * k
            If rr > 255 Then rr = 255
            gg = clr.G * k
            If gg > 255 Then gg = 255
            bb = clr.B * k
            If bb > 255 Then bb = 255
        Catch ex As Exception
        End Try
        ' The three-argument FromArgb gives a fully opaque color. CInt rounds to the nearest
        ' integer, so 201 * 0.8 = 160.8 becomes 161.
        Return Color.FromArgb(CInt(rr), CInt(gg), CInt(bb))
    End Function

    '======================================================================
    Private Sub buttonShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonShow.Click
        RefreshData()
    End Sub
    '----------------------------------------------------------------------
    Public Sub RefreshData()
        Try

            Me.Cursor = Cursors.WaitCursor

            RenderReplyChart()
            RenderPieChart()
            LoadTextItems()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the time chart from scratch on each call: it clears all charts, adds one chart with
    ''' 10% margins, and sets a DateTime X axis with at most five ticks. Tick rounding is off, so
    ''' the axis ends at the first and last readings instead of widening to whole ticks.
    ''' </summary>
    Private Sub RenderReplyChart()
        Dim line1, line2 As AreaSeries
        Dim myAxis As Axis
        Dim myChart As Chart

        chartTime.Settings.RenderDevice = RenderDevice.GDI
        chartTime.Background.FillEffect.SetGradient(GradientStyle.Horizontal, GradientVariant.Variant2, Me.BackColor, ShiftColor(Me.BackColor, 1.1))

        chartTime.Charts.Clear()
        myChart = chartTime.Charts.Add()
        myChart.MarginMode = MarginMode.PercentOfChart
        myChart.Margins = New RectangleF(10, 10, 80, 80)

        'grid, etc...
        myAxis = myChart.Axis(StandardAxis.PrimaryX)
        myAxis.ScaleMode = AxisScaleMode.DateTime
        myAxis.DateTimeScale.MaxTickCount = 5
        myAxis.DateTimeScale.RoundToTickMax = False
        myAxis.DateTimeScale.RoundToTickMin = False

        myAxis.ValueFormatting.Format = ValueFormat.Custom
        ' Format "g" shows each tick as a short date with a short time.
        myAxis.ValueFormatting.CustomFormat = "g"
        myAxis = Nothing

        ' The reply series is added first, so it is Series(0) and the load series is Series(1);
        ' buttonPrint_Click reads them back by those indexes. Both areas are 50% transparent so
        ' overlapping areas stay visible.
        line2 = CType(myChart.Series.Add(SeriesType.Area), AreaSeries)
        line2.DataLabels.Mode = DataLabelsMode.None
        line2.MultiAreaMode = MultiAreaMode.Series
        line2.AreaFillEffect.SetSolidColor(Color.CornflowerBlue)
        line2.AreaFillEffect.SetTransparencyPercent(50)
        line2.Name = ml_string(189, "Reply time")
        line2.UseXValues = True

        line1 = CType(myChart.Series.Add(SeriesType.Area), AreaSeries)
        line1.MultiAreaMode = MultiAreaMode.Series
        line1.DataLabels.Mode = DataLabelsMode.None
        line1.AreaFillEffect.SetSolidColor(Color.DarkOrange)
        line1.AreaFillEffect.SetTransparencyPercent(50)
        line1.Name = ml_string(190, "Load time")
        line1.UseXValues = True


        ' Arguments go reply first and load second, matching LoadChartTimeData's signature, not
        ' the variable numbering.
        LoadChartTimeData(line2, line1)

        chartTime.Refresh()
    End Sub
    ''' <summary>
    ''' Fills the two area series from the same query, one point per row. Each value is paired with
    ''' an X value equal to the row's dtCreated converted to an OLE Automation date. Both series are
    ''' cleared first, so with no command or no rows they end up empty.
    ''' </summary>
    Private Sub LoadChartTimeData(ByVal replyTime As AreaSeries, ByVal loadTime As AreaSeries)
        Dim r As System.Data.Common.DbDataReader

        replyTime.Values.Clear()
        loadTime.Values.Clear()
        If _cmd Is Nothing Or _cnn Is Nothing Then Exit Sub
        _cmd.Parameters.Clear()
        ' OleDb binds "?" placeholders by position, so the three Adds must stay in the same order
        ' as the placeholders. The names only serve the lookups below, which work for both
        ' providers.
        If TypeOf (_cmd) Is System.Data.OleDb.OleDbCommand Then
            ' TOP 40 with descending order keeps the 40 newest readings inside the range. Because
            ' each point carries its time as its X value, the chart still plots them in time
            ' order.
            _cmd.CommandText = "SELECT TOP 40 LoadTime, ReplyTime, dtCreated FROM MonitorResponses WHERE RequestID = ? " & _
                 "AND dtCreated >= ? AND dtCreated <= ? ORDER BY dtCreated DESC"
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", System.Data.OleDb.OleDbType.Integer))
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@StartDate", System.Data.OleDb.OleDbType.Date))
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@EndDate", System.Data.OleDb.OleDbType.Date))
        ElseIf TypeOf (_cmd) Is System.Data.SqlClient.SqlCommand Then
            _cmd.CommandText = "SELECT TOP 40 LoadTime, ReplyTime, dtCreated FROM MonitorResponses WHERE RequestID = @RequestID " & _
                 "AND dtCreated >= @StartDate AND dtCreated <= @EndDate ORDER BY dtCreated DESC"
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", SqlDbType.Int))
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StartDate", SqlDbType.DateTime))
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EndDate", SqlDbType.DateTime))
        End If
        _cmd.Parameters("@RequestID").Value = _id
        _cmd.Parameters("@StartDate").Value = txtStartDate.Value
        _cmd.Parameters("@EndDate").Value = txtEndDate.Value
        r = _cmd.ExecuteReader()
        If r.HasRows Then
            While r.Read()
                ' A reading of zero is replaced by DBNull right after it is added, so the point
                ' keeps its X time but holds an empty value instead of 0. The same is done for
                ' reply time below.
                loadTime.AddXY(CDbl(r.GetValue(0)), CDate(r.GetValue(2)).ToOADate())
                If r.GetValue(0) = 0 Then
                    loadTime.Values(loadTime.Values.Count - 1) = DBNull.Value
                End If
                replyTime.AddXY(CDbl(r.GetValue(1)), CDate(r.GetValue(2)).ToOADate())
                If r.GetValue(1) = 0 Then
                    replyTime.Values(replyTime.Values.Count - 1) = DBNull.Value
                End If
            End While
        End If
        ' Closing the reader releases the shared command and connection for the next loader.
        r.Close()
    End Sub
    ''' <summary>
    ''' Sets up the availability pie on the chart control's first chart and first legend, which this
    ''' code takes as already present. It renders through OpenGL with an isometric 3D view. The
    ''' header label is created only on the first call, and later calls change only its text,
    ''' through LoadAvailabilityData.
    ''' </summary>
    Private Sub RenderPieChart()
        Dim availablePie As PieSeries
        Dim availableLegend As Legend
        Dim availableLabel As ChartLabel
        Dim availableBackplane As Backplane
        Dim availableChart As Chart


        chartAvailability.Settings.RenderDevice = RenderDevice.OpenGL
        chartAvailability.Background.FillEffect.SetGradient(GradientStyle.Horizontal, GradientVariant.Variant2, Me.BackColor, ShiftColor(Me.BackColor, 1.1))

        ' The label must exist before LoadAvailabilityData runs, because that method writes
        ' Labels(0).Text unconditionally.
        If chartAvailability.Labels.Count = 0 Then
            availableLabel = chartAvailability.Labels.AddHeader(ml_string(1, "Availability"))
            availableLabel.TextProps.Font = New Font("Tahoma", 8)
            availableBackplane = availableLabel.TextProps.Backplane
            availableBackplane.Visible = True
            availableBackplane.FillEffect.SetSolidColor(Color.White)
            availableBackplane.FillEffect.SetTransparencyPercent(0)
            availableBackplane = Nothing
            availableLabel.TextProps.FillEffect.Color = Color.Black
            availableLabel.TextProps.Shadow.Type = ShadowType.None
            availableLabel.TextProps.HorzAlign = GraphicsCore.HorzAlign.Center
            availableLabel.TextProps.VertAlign = GraphicsCore.VertAlign.Center
            availableLabel.HorizontalMargin = 2
            availableLabel.VerticalMargin = 2
        End If

        availableLegend = chartAvailability.Legends(0)
        availableLegend.SetPredefinedLegendStyle(PredefinedLegendStyle.Legend1)

        availableChart = chartAvailability.Charts(0)
        availableChart.Depth = 25
        availableChart.View.SetPredefinedProjection(PredefinedProjection.IsometricLeft)
        availableChart.MarginMode = MarginMode.PercentOfChart
        availableChart.Margins = New RectangleF(10, 10, 80, 80)
        ' Series are cleared so each refresh holds exactly one pie series.
        availableChart.Series.Clear()

        availableChart = chartAvailability.Charts(0)
        availableChart.Series.Clear()

        ' The pie has no slice labels and no legend entries, starts at 45 degrees, and takes its
        ' slice colors from the fill effects passed to AddPie.
        availablePie = CType(availableChart.Series.Add(SeriesType.Pie), PieSeries)
        availablePie.PieBorder.Color = Color.LemonChiffon
        availablePie.PieStyle = PieStyle.NoEdge
        availablePie.LabelMode = PieLabelMode.None
        availablePie.Appearance.FillMode = AppearanceFillMode.Manual
        availablePie.BeginAngle = 45
        availablePie.Legend.Mode = SeriesLegendMode.None

        LoadAvailabilityData(availablePie)

        chartAvailability.Refresh()

    End Sub
    ''' <summary>
    ''' Counts checks in the date range by status code and adds two slices, success then failure. It
    ''' returns before adding any slice when there is no command.
    ''' </summary>
    Private Sub LoadAvailabilityData(ByVal pie As Xceed.Chart.Core.PieSeries)
        Dim mRes As System.Data.Common.DbDataReader
        Dim failed, success As Integer

        success = 0
        failed = 0
        If _cmd Is Nothing Or _cnn Is Nothing Then Exit Sub
        _cmd.Parameters.Clear()
        If TypeOf (_cmd) Is System.Data.OleDb.OleDbCommand Then
            _cmd.CommandText = "SELECT StatusCode, COUNT(ID) FROM MonitorResponses WHERE RequestID = ? " & _
                    "AND dtCreated >= ? AND dtCreated <= ? GROUP BY StatusCode"
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", System.Data.OleDb.OleDbType.Integer))
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@StartDate", System.Data.OleDb.OleDbType.Date))
            _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@EndDate", System.Data.OleDb.OleDbType.Date))
        ElseIf TypeOf (_cmd) Is System.Data.SqlClient.SqlCommand Then
            _cmd.CommandText = "SELECT StatusCode, COUNT(ID) FROM MonitorResponses WHERE RequestID = @RequestID " & _
                    "AND dtCreated >= @StartDate AND dtCreated <= @EndDate GROUP BY StatusCode"
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", SqlDbType.Int))
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StartDate", SqlDbType.DateTime))
            _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EndDate", SqlDbType.DateTime))
        End If
        _cmd.Parameters("@RequestID").Value = _id
        _cmd.Parameters("@StartDate").Value = txtStartDate.Value
        _cmd.Parameters("@EndDate").Value = txtEndDate.Value
        mRes = _cmd.ExecuteReader()
        If mRes.HasRows Then
            While mRes.Read()
                ' Counts come grouped per status code, and the four error codes are summed as
                ' failed. For example, rows (OK, 30), (ERROR, 3) and (SEND_ERROR, 1) give success
                ' 30 and failed 4.
                Select Case CType(mRes.GetValue(0), StatusCode)
                    Case StatusCode.ALERT_ERROR, StatusCode.ERROR, _
                         StatusCode.SEND_ALERT_ERROR, StatusCode.SEND_ERROR
                        failed += mRes.GetValue(1)
                    Case Else
                        success += mRes.GetValue(1)
                End Select
            End While
        End If
        mRes.Close()

        Dim sFillEffect As Standard.FillEffect
        Dim failedFillEffect As Standard.FillEffect

        sFillEffect = New Standard.FillEffect(Color.DarkGreen)
        sFillEffect.SetTransparencyPercent(50)
        failedFillEffect = New Standard.FillEffect(Color.Red)
        failedFillEffect.SetTransparencyPercent(50)
        ' Both slices are always added, even with a zero count. Success is drawn dark green and
        ' failed red, both 50% transparent.
        pie.AddPie(success, 0, "", sFillEffect, New Standard.LineProperties)
        pie.AddPie(failed, 0, "", failedFillEffect, New Standard.LineProperties)

        ' With 30 successes and 4 failures this is 30 / 34 ≈ 0.882, formatted by "p" as about
        ' 88.24 % in the current culture. With no rows, VB's "/" computes 0 / 0 as a Double, which
        ' gives NaN.
        chartAvailability.Labels(0).Text = ml_string(191, "Availability ") & (success / (success + failed)).ToString("p")
    End Sub

    ''' <summary>
    ''' Fills a fixed 16-row key/value grid. Rows 0–4 show the monitor's definition and rows 5–15
    ''' show statistics for the date range. Any exception is swallowed, and whatever rows were
    ''' written before it stay visible.
    ''' </summary>
    Private Sub LoadTextItems()
        Dim i, g, min, max As Integer
        Dim failed, success As Integer
        Dim replyTime As Long
        Dim myDR As Common.DbDataReader
        Dim stCode As StatusCode

        i = 0
        g = 0
        max = Integer.MinValue
        min = Integer.MaxValue
        replyTime = 0
        failed = 0
        success = 0

        Try
            With Me.gridValues
                .Redraw = False
                .Rows.Count = 16
                ' Without a command, rows 0–4 keep their earlier content, and the statistics below
                ' are computed from zero counts.
                If Not _cmd Is Nothing And Not _cnn Is Nothing Then
                    _cmd.Parameters.Clear()
                    If TypeOf (_cmd) Is System.Data.OleDb.OleDbCommand Then
                        _cmd.CommandText = "SELECT Name, Protocol, URL, Port, Hoster " & _
                            "FROM MonitorRequests WHERE ID = ?"
                        _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", System.Data.OleDb.OleDbType.Integer))
                    ElseIf TypeOf (_cmd) Is System.Data.SqlClient.SqlCommand Then
                        _cmd.CommandText = "SELECT Name, Protocol, URL, Port, Hoster " & _
                            "FROM MonitorRequests WHERE ID = @RequestID"
                        _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", SqlDbType.Int))
                    End If
                    _cmd.Parameters("@RequestID").Value = _id
                    myDR = _cmd.ExecuteReader
                    If myDR.HasRows Then
                        myDR.Read()
                        .Rows(0).Item(0) = ml_string(192, "Name")
                        .Rows(0).Item(1) = myDR.GetValue(0)
                        .Rows(1).Item(0) = ml_string(193, "Type")
                        .Rows(1).Item(1) = getProtocolName(CType(myDR.GetValue(1), MonitorProtocol))
                        .Rows(2).Item(0) = ml_string(194, "URL")
                        .Rows(2).Item(1) = myDR.GetValue(2)
                        .Rows(3).Item(0) = ml_string(195, "Port")
                        ' A port that is not positive is shown as a blank.
                        .Rows(3).Item(1) = IIf(myDR.GetValue(3) > 0, myDR.GetValue(3), " ")
                        .Rows(4).Item(0) = ml_string(196, "Hoster")
                        .Rows(4).Item(1) = myDR.GetValue(4)
                    End If
                    myDR.Close()
                    myDR = Nothing

                    _cmd.Parameters.Clear()
                    If TypeOf (_cmd) Is System.Data.OleDb.OleDbCommand Then
                        ' Ascending order means g holds the newest row's reply time after the
                        ' loop, which is shown as "last".
                        _cmd.CommandText = "SELECT StatusCode, ReplyTime FROM MonitorResponses" & _
                             " WHERE RequestID = ? AND dtCreated >= ? AND dtCreated <= ? ORDER BY dtCreated"
                        _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@RequestID", System.Data.OleDb.OleDbType.Integer))
                        _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@StartDate", System.Data.OleDb.OleDbType.Date))
                        _cmd.Parameters.Add(New System.Data.OleDb.OleDbParameter("@EndDate", System.Data.OleDb.OleDbType.Date))
                    ElseIf TypeOf (_cmd) Is System.Data.SqlClient.SqlCommand Then
                        _cmd.CommandText = "SELECT StatusCode, ReplyTime FROM MonitorResponses" & _
                             " WHERE RequestID = @RequestID AND dtCreated >= @StartDate AND dtCreated <= @EndDate ORDER BY dtCreated"
                        _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RequestID", SqlDbType.Int))
                        _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StartDate", SqlDbType.DateTime))
                        _cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EndDate", SqlDbType.DateTime))
                    End If
                    _cmd.Parameters("@RequestID").Value = _id
                    _cmd.Parameters("@StartDate").Value = txtStartDate.Value
                    _cmd.Parameters("@EndDate").Value = txtEndDate.Value
                    myDR = _cmd.ExecuteReader()

                    If myDR.HasRows Then
                        While myDR.Read()

                            stCode = myDR.GetValue(0)
                            i += 1
                            g = myDR.GetValue(1)

                            ' Only positive reply times feed min, max and the sum, but i counts
                            ' every row. For example, replies 100, 0 and 200 give i = 3, sum =
                            ' 300, average 100.00, min 100, max 200 and last 200.
                            If g > 0 Then
                                If g > max Then max = g
                                If g < min Then min = g
                                replyTime += g
                            End If


                            ' Uses the same four error codes as LoadAvailabilityData, so the
                            ' grid's counts match the pie.
                            Select Case stCode
                                Case StatusCode.ALERT_ERROR, StatusCode.ERROR, StatusCode.SEND_ALERT_ERROR, StatusCode.SEND_ERROR
                                    failed += 1
                                Case Else
                                    success += 1
                            End Select

                        End While
                    End If
                    myDR.Close()
                End If

                .Rows(5).Item(0) = ml_string(197, "Report start date")
                .Rows(5).Item(1) = txtStartDate.Value

                .Rows(6).Item(0) = ml_string(198, "Report end date")
                .Rows(6).Item(1) = txtEndDate.Value

                .Rows(7).Item(0) = ml_string(199, "Elapsed time")
                ' Subtracting the two dates yields a TimeSpan, which the grid shows as days and
                ' time.
                .Rows(7).Item(1) = CDate(txtEndDate.Value) - CDate(txtStartDate.Value)

                .Rows(8).Item(0) = ml_string(200, "Reply time last (ms)")
                .Rows(8).Item(1) = g

                .Rows(9).Item(0) = ml_string(201, "Reply time average (ms)")
                .Rows(9).Item(1) = (replyTime / i).ToString("#,##0.00")

                .Rows(10).Item(0) = ml_string(202, "Reply time minimum (ms)")
                ' With no positive reply time, min and max keep their starting values,
                ' Integer.MaxValue and Integer.MinValue.
                .Rows(10).Item(1) = min

                .Rows(11).Item(0) = ml_string(203, "Reply time maximum (ms)")
                .Rows(11).Item(1) = max

                .Rows(12).Item(0) = ml_string(204, "Monitored times")
                .Rows(12).Item(1) = success + failed

                .Rows(13).Item(0) = ml_string(205, "Failed times")
                .Rows(13).Item(1) = failed

                .Rows(14).Item(0) = ml_string(206, "Success times")
                .Rows(14).Item(1) = success

                .Rows(15).Item(0) = ml_string(1, "Availability")
                .Rows(15).Item(1) = (success / (success + failed)).ToString("p")

            End With

        Catch ex As Exception
        Finally
            ' The Finally block resizes the grid and turns drawing back on even after a swallowed
            ' error, so the grid never stays frozen with Redraw off.
            Me.gridValues.Row = -1
            Me.gridValues.AutoSizeCols()
            Me.gridValues.AutoSizeRows()
            Me.gridValues.Redraw = True
        End Try
    End Sub
    '----------------------------------------------------------------------
    Private Sub buttonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonPrint.Click
        Dim i As Integer
        Dim myDT As New Data.DataTable
        Dim serie1, serie2 As AreaSeries
        Dim myDR As Data.DataRow
        Dim myForm As formPrint
        Dim serieIntValues1, serieIntValues2 As Integer()
        Dim serieDateValues As Date()

        myDT.Columns.Add("Key", GetType(System.String))
        myDT.Columns.Add("Value", GetType(System.String))

        ' Series(0) is reply time and Series(1) is load time, because of the order
        ' RenderReplyChart adds them.
        serie1 = CType(chartTime.Charts(0).Series(0), AreaSeries)
        serie2 = CType(chartTime.Charts(0).Series(1), AreaSeries)

        ' Array lengths come from the series counts. LoadChartTimeData adds one point to each
        ' series per row, so the counts match.
        serieIntValues1 = CType(Array.CreateInstance(Type.GetType("System.Int32"), serie1.Values.Count), Integer())
        serieIntValues2 = CType(Array.CreateInstance(Type.GetType("System.Int32"), serie2.Values.Count), Integer())
        serieDateValues = CType(Array.CreateInstance(Type.GetType("System.DateTime"), serie2.Values.Count), Date())

        Try
            Me.Cursor = Cursors.WaitCursor
            For i = 0 To Me.gridValues.Rows.Count - 1
                myDR = myDT.NewRow()
                myDR.Item("Key") = Me.gridValues.Rows(i).Item(0)
                myDR.Item("Value") = Me.gridValues.Rows(i).Item(1)
                myDT.Rows.Add(myDR)
            Next

            For i = 0 To serie1.Values.Count - 1
                ' Readings of zero were stored as DBNull in LoadChartTimeData, so each value goes
                ' through NullToInteger before it is stored as an Integer.
                serieIntValues1(i) = NullToInteger(serie1.Values(i))
                serieIntValues2(i) = NullToInteger(serie2.Values(i))
                ' X values are OLE Automation dates, converted back to Date. Both series share the
                ' same X per row, so reading serie1 covers both.
                serieDateValues(i) = DateTime.FromOADate(CType(serie1.XValues(i), Double))
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try

        myForm = New formPrint
        myForm.SetData(myDT, serieIntValues1, serieIntValues2, serieDateValues)
        myForm.ShowDialog()
        myForm = Nothing
    End Sub
    '----------------------------------------------------------------------
    Private Sub ml_UpdateControls()
        Me.Text = ml_string(1, "Availability")

        Me.buttonPrint.Text = ml_string(113, "Print")
        Me.buttonShow.Text = ml_string(2, "Show")
        Me.lblEndDate.Text = ml_string(6, "End date:")
        Me.lblStartDate.Text = ml_string(7, "Start date:")
    End Sub
    '----------------------------------------------------------------------
End Class
