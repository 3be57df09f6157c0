' Manages monitors and their alert rules for the main form, with ribbon buttons that open the add,
' edit and delete dialogs or switch monitors on and off. Monitor rows live in dbMonitors, and rule
' rows live in dbRules, keyed by RequestID. Saving and loading rules both reset dbRules.FillFilter
' before filling, so the rules table only ever holds one monitor's rows at a time. The
' OperationSet members run their work on the grid's UI thread through Invoke.
' GetMonitoredRequestsMethod turns each row of the getRequests stored procedure into a
' MonitoredRequestEx and flags the matching monitor row as Loaded.
Imports System.Web
Imports Xceed.Chart.Core
Imports Xceed.Chart.Utilities
Imports System.Data
Imports C1.Win.C1Ribbon
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports WatchDog.ZALTETIX.Common
Imports WatchDog.ZALTETIX.Application
Imports BlackHen.Threading
Imports System.Net.Mail

Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements Global.ZALTETIX.Common.OperationSet

#Region " Monitoring rules "
    ''' <summary>
    ''' Replaces a monitor's whole rule set. It loads that monitor's rules, deletes them and
    ''' commits, then adds one row per rule and commits again. An empty list therefore leaves the
    ''' monitor with no rules.
    ''' </summary>
    Public Sub saveMonitoringRules(ByVal id As Integer, ByVal rules As List(Of MonitorRuleEx))
        ' The filter must be set before Fill so the delete loop only sees this monitor's rows; a
        ' stale filter from another monitor would delete that monitor's rules instead.
        dbRules.FillFilter = "RequestID = " & id
        dbRules.ConnectionComponent.Fill()

        If dbRules.DataTable.Rows.Count > 0 Then

            Dim row As C1.Data.C1DataRow
            For Each row In dbRules.DataTable.Rows
                row.Delete()
            Next
            ' The deletions are committed before the new rows are added, so the old and new rule
            ' sets never coexist in one update.
            dbRules.ConnectionComponent.Update()
        End If

        Dim rule As MonitorRuleEx
        For Each rule In rules
            ' AddNew puts the row into the filtered table, and EndEdit closes the edit so the
            ' single Update after the loop writes every new row.
            Dim nrow As C1.Data.C1DataRow = dbRules.DataTable.AddNew
            nrow("RequestID") = id
            ' Times are stored as DateTime values; loadMonitoringRules converts them back with
            ' CTools.TimeSpanFromDateTime, and getRequests results are read back through
            ' TimeOfDay.
            nrow("StartTime") = CTools.DateTimeFromTimeSpan(rule.StartTime)
            nrow("EndTime") = CTools.DateTimeFromTimeSpan(rule.EndTime)
            nrow("WeekDays") = rule.WeekDays
            nrow("CheckPeriod") = rule.CheckPeriod
            nrow("SendAfter") = rule.SendAfter
            nrow("AlertType") = rule.AlertType
            nrow("Email") = rule.Email
            ' The one Phone value is written to both SMS and PhoneCallNumber; on load, SMS is read
            ' first and PhoneCallNumber is used when SMS is empty.
            nrow("SMS") = rule.Phone
            nrow("Name") = rule.Name
            nrow("PhoneCallNumber") = rule.Phone
            nrow("IsActive") = rule.Enabled
            nrow("dtNextCheck") = rule.dtNextCheck

            nrow("EmailTextDown") = rule.EmailTextDown
            nrow("EmailTextUp") = rule.EmailTextUp
            nrow("SMSTextDown") = rule.SMSTextDown
            nrow("SMSTextUp") = rule.SMSTextUp
            nrow("PopupTextDown") = rule.PopupTextDown
            nrow("PopupTextUp") = rule.PopupTextUp

            nrow.EndEdit()
        Next
        dbRules.ConnectionComponent.Update()
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty list when the monitor has no rule rows, and EditMonitor
    ''' passes that straight to the dialog.
    ''' </summary>
    Public Function loadMonitoringRules(ByVal id As Integer) As List(Of MonitorRuleEx)
        Dim res As List(Of MonitorRuleEx) = Nothing

        ' Same filter-then-fill step as saveMonitoringRules, so after this call dbRules holds only
        ' this monitor's rules.
        dbRules.FillFilter = "RequestID = " & id
        dbRules.ConnectionComponent.Fill()

        Dim rule As MonitorRuleEx = Nothing
        If dbRules.DataTable.Rows.Count > 0 Then
            res = New List(Of MonitorRuleEx)

            Dim drow As C1.Data.C1DataRow
            For Each drow In dbRules.DataTable.Rows
                rule = New MonitorRuleEx()
                With rule
                    .Enabled = CBool(drow("IsActive"))
                    .Name = CStr(drow("Name"))
                    .StartTime = CTools.TimeSpanFromDateTime(CDate(drow("StartTime")))
                    .EndTime = CTools.TimeSpanFromDateTime(CDate(drow("EndTime")))
                    .WeekDays = CInt(drow("WeekDays"))
                    .CheckPeriod = CInt(drow("CheckPeriod"))
                    .SendAfter = CInt(drow("SendAfter"))

                    ' The text columns go through NullToString so that database nulls load; the
                    ' numeric and time columns are cast directly and must hold values.
                    .EmailTextDown = NullToString(drow("EmailTextDown"))
                    .EmailTextUp = NullToString(drow("EmailTextUp"))
                    .SMSTextDown = NullToString(drow("SMSTextDown"))
                    .SMSTextUp = NullToString(drow("SMSTextUp"))
                    .PopupTextDown = NullToString(drow("PopupTextDown"))
                    .PopupTextUp = NullToString(drow("PopupTextUp"))

                    .AlertType = CInt(drow("AlertType"))
                    .Email = NullToString(drow("Email"))
                    .Phone = NullToString(drow("SMS"))
                    ' Example: with SMS stored empty and PhoneCallNumber holding a number, Phone
                    ' ends up as that number.
                    If .Phone Is Nothing Or .Phone.Length = 0 Then
                        .Phone = NullToString(drow("PhoneCallNumber"))
                    End If

                End With
                res.Add(rule)
            Next
        End If

        Return res
    End Function


#End Region

    Private Sub buttonEditMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonEditMonitor.Click
        Me.EditMonitor()
    End Sub

    Private Sub buttonNewMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonNewMonitor.Click
        Me.AddMonitor()
    End Sub

    Private Sub buttonDeleteMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDeleteMonitor.Click
        Me.DeleteMonitor()
    End Sub

    Private Sub buttonStartAllMonitors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStartAllMonitors.Click
        Me.startAllMonitors()
    End Sub

    Private Sub buttonStopAllMonitors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStopAllMonitors.Click
        Me.stopAllMonitors()
    End Sub

    Private Sub buttonStartSelectedMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStartSelectedMonitor.Click
        ' Only a data row, below the fixed rows and inside the row count, has an ID to start.
        If Me.gridMonitors.Row < Me.gridMonitors.Rows.Count And Me.gridMonitors.Row >= Me.gridMonitors.Rows.Fixed Then Me.startMonitor(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")))
    End Sub

    Private Sub buttonStopSelectedMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStopSelectedMonitor.Click
        ' The ID comes from the selected grid row, and stopMonitor looks it up by primary key in
        ' dbMonitors.
        If Me.gridMonitors.Row < Me.gridMonitors.Rows.Count And Me.gridMonitors.Row >= Me.gridMonitors.Rows.Fixed Then Me.stopMonitor(CInt(Me.gridMonitors.Rows(Me.gridMonitors.Row)("ID")))
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with defaults for a new HTTP monitor on port 80 that starts enabled.
    ''' The data is saved only on OK, and the True argument tells SaveMonitorFields to treat it as a
    ''' new monitor.
    ''' </summary>
    Private Sub AddMonitor()
        Dim frm As New formEditMonitor()
        frm.VisualStyle = Me.VisualStyle
        frm.Text = ml_string(226, "Add monitor")
        frm.MonitorName = ml_string(227, "New monitor")
        frm.Protocol = Global.ZALTETIX.Common.MonitorProtocol.HTTP
        frm.URL = "http://"
        frm.Port = 80
        frm.UserName = ""
        frm.Password = ""
        frm.UsePassive = False
        frm.CheckContent = False
        frm.AlertOnChange = False
        frm.MonitorEnabled = True
        frm.Hoster = ""

        If frm.ShowDialog = DialogResult.OK Then
            Me.SaveMonitorFields(frm, True)
        End If
        frm = Nothing
    End Sub

    ''' <summary>
    ''' The grid selection is checked, but the field values come from dbMonitors.CurrentRow, so the
    ''' grid's selected row and the data component's current row must point at the same monitor.
    ''' </summary>
    Private Sub EditMonitor()
        Dim rowId As Integer = Me.gridMonitors.Row
        If rowId < Me.gridMonitors.Rows.Count And rowId >= Me.gridMonitors.Rows.Fixed Then
            Dim frm As New formEditMonitor()
            frm.VisualStyle = Me.VisualStyle
            frm.Text = ml_string(228, "Edit monitor")
            frm.MonitorName = NullToString(Me.dbMonitors.CurrentRow("Name"))
            ' Protocol, URL and Port are cast without null handling, unlike the text fields around
            ' them, so these columns must be filled.
            frm.Protocol = CInt(Me.dbMonitors.CurrentRow("Protocol"))
            frm.URL = CStr(Me.dbMonitors.CurrentRow("URL"))
            frm.Port = CInt(Me.dbMonitors.CurrentRow("Port"))
            frm.UserName = NullToString(Me.dbMonitors.CurrentRow("UserName"))
            frm.Password = NullToString(Me.dbMonitors.CurrentRow("Password"))
            frm.UsePassive = CBool(Me.dbMonitors.CurrentRow("UsePassive"))
            frm.CheckContent = CBool(Me.dbMonitors.CurrentRow("CheckContent"))
            frm.AlertOnChange = CBool(Me.dbMonitors.CurrentRow("AlertOnChange"))
            frm.MonitorEnabled = CBool(Me.dbMonitors.CurrentRow("IsActive"))
            frm.Hoster = NullToString(Me.dbMonitors.CurrentRow("Hoster"))
            ' May pass Nothing when the monitor has no rules yet.
            frm.MonitoringRules = Me.loadMonitoringRules(CInt(Me.dbMonitors.CurrentRow("ID")))

            If frm.ShowDialog = DialogResult.OK Then
                Me.SaveMonitorFields(frm, False)
            End If
            frm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation using the monitor's URL, removes the current monitor row, then deletes
    ''' that monitor's MonitorResponses and Pages rows with direct commands on a separate
    ''' connection.
    ''' </summary>
    Private Sub DeleteMonitor()
        If MsgBox(String.Format(ml_string(234, "Are you sure want to delete the '{0}' monitor?"), Me.dbMonitors.CurrentRow("URL")), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ml_string(235, "Delete monitor")) = MsgBoxResult.Yes Then
            Dim requestID As Integer = CInt(Me.dbMonitors.CurrentRow("ID"))
            Me.dbMonitors.CurrentRow.Delete()
            ' The cleanup commands run only for positive IDs.
            If requestID > 0 Then
                Try
                    Dim cmd As Data.Common.DbCommand
                    ' Picks the OleDb or SqlClient classes to match the data component's
                    ' connection type, the same choice made in GetMonitoredRequestsMethod.
                    If Me.cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                        cmd = New System.Data.OleDb.OleDbCommand()
                        cmd.Connection = New System.Data.OleDb.OleDbConnection(Me.cnn.ConnectionString)
                    Else
                        cmd = New System.Data.SqlClient.SqlCommand()
                        cmd.Connection = New System.Data.SqlClient.SqlConnection(Me.cnn.ConnectionString)
                    End If

                    cmd.CommandType = CommandType.Text
                    ' requestID is an Integer, so the concatenation yields a plain numeric literal
                    ' in the SQL text.
                    cmd.CommandText = "DELETE FROM MonitorResponses WHERE RequestID = " & requestID
                    cmd.Connection.Open()
                    ' The inner Finally closes the connection even when a delete fails. The outer
                    ' Catch discards any error, so the row deletion above stands even if the
                    ' cleanup does not run.
                    Try
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "DELETE FROM Pages WHERE RequestID = " & requestID
                        cmd.ExecuteNonQuery()
                    Finally
                        cmd.Connection.Close()
                    End Try
                    cmd = Nothing

                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets IsActive on the row found by primary key and ignores an unknown ID. Unlike
    ''' startAllMonitors, it does not call Update here, so the change stays in the table until a
    ''' later commit.
    ''' </summary>
    Private Sub startMonitor(ByVal id As Integer)
        Dim row As C1.Data.C1DataRow = Me.dbMonitors.DataTable.Rows.Find(id)
        If Not row Is Nothing Then
            row("IsActive") = True
        End If
    End Sub

    Private Sub stopMonitor(ByVal id As Integer)
        Dim row As C1.Data.C1DataRow = Me.dbMonitors.DataTable.Rows.Find(id)
        If Not row Is Nothing Then
            row("IsActive") = False
        End If
    End Sub

    ''' <summary>
    ''' Activates every loaded monitor row and commits them all with one Update.
    ''' </summary>
    Private Sub startAllMonitors()
        Dim row As C1.Data.C1DataRow
        For Each row In Me.dbMonitors.DataTable.Rows
            row("IsActive") = True
        Next
        Me.dbMonitors.ConnectionComponent.Update()
    End Sub

    Private Sub stopAllMonitors()
        Dim row As C1.Data.C1DataRow
        For Each row In Me.dbMonitors.DataTable.Rows
            row("IsActive") = False
        Next
        Me.dbMonitors.ConnectionComponent.Update()
    End Sub


#Region "OperationSet Members"

    ''' <summary>
    ''' Invoke runs the requests delegate on the grid's UI thread and blocks the caller until it
    ''' returns, then casts the result to the item list.
    ''' </summary>
    Public Function GetMonitoredItems() As System.Collections.Generic.List(Of Global.ZALTETIX.Common.MonitoredItem) Implements Global.ZALTETIX.Common.OperationSet.GetMonitoredItems
        Return CType(Me.gridMonitors.Invoke(requests), Generic.List(Of Global.ZALTETIX.Common.MonitoredItem))
    End Function
    ''' <summary>
    ''' Builds one MonitoredRequestEx per getRequests row, passing this form as the first argument,
    ''' and marks the matching monitor row as Loaded. Any exception is caught, and the items built
    ''' so far are returned, which is an empty list if the failure came first.
    ''' </summary>
    Public Function GetMonitoredRequestsMethod() As System.Collections.Generic.List(Of Global.ZALTETIX.Common.MonitoredItem)
        Dim res As New List(Of Global.ZALTETIX.Common.MonitoredItem)
        Dim req As MonitoredRequestEx
        Dim row As C1.Data.C1DataRow
        Dim reader As Data.Common.DbDataReader = Nothing

        Try
            Dim cmd As Data.Common.DbCommand

            If Me.cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                cmd = New System.Data.OleDb.OleDbCommand()
                cmd.Connection = New System.Data.OleDb.OleDbConnection(Me.cnn.ConnectionString)
            Else
                cmd = New System.Data.SqlClient.SqlCommand()
                cmd.Connection = New System.Data.SqlClient.SqlConnection(Me.cnn.ConnectionString)
            End If


            ' getRequests is a stored procedure, so its result layout, not the SQL here, decides
            ' what each column position means.
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "getRequests"

            cmd.Connection.Open()

            ' Closing the reader closes the connection opened above too.
            reader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If reader.HasRows Then
                ' Columns 1 and 2 are read as date-time values, and only their TimeOfDay becomes
                ' the rule's start and end TimeSpan, matching how saveMonitoringRules stores
                ' times.
                While reader.Read
                    ' Columns are read by position from the getRequests result, so its column
                    ' order must not change. Column 6 is the monitor ID, columns 0 to 5 feed the
                    ' rule fields.
                    req = New MonitoredRequestEx(Me, CInt(reader.GetValue(6)), CInt(reader.GetValue(7)), NullToString(reader.GetValue(8)), CInt(reader.GetValue(9)), NullToString(reader.GetValue(10)), NullToString(reader.GetValue(11)), _
                        CBool(reader.GetValue(12)), NullToString(reader.GetValue(13)), CBool(reader.GetValue(14)), CBool(reader.GetValue(15)), NullToInteger(reader.GetValue(16)),
                        CInt(reader.GetValue(0)), CType(reader.GetValue(1).TimeOfDay, TimeSpan), CType(reader.GetValue(2).TimeOfDay, TimeSpan), CInt(reader.GetValue(3)), CInt(reader.GetValue(4)), CInt(reader.GetValue(5)),
                        CInt(reader.GetValue(17)), NullToString(reader.GetValue(18)), NullToString(reader.GetValue(19)), NullToString(reader.GetValue(20)), NullToString(reader.GetValue(21)), _
                        NullToString(reader.GetValue(22)), NullToString(reader.GetValue(23)), NullToString(reader.GetValue(24)), NullToString(reader.GetValue(25)))


                    res.Add(req)

                    ' The same column 6 value finds the monitor row by primary key; IDs returned
                    ' by getRequests with no loaded row are skipped.
                    row = Me.dbMonitors.DataTable.Rows.Find(reader.GetValue(6))
                    If Not row Is Nothing Then
                        row("Loaded") = True
                        row.EndEdit()
                    End If
                End While
                ' When there are no rows, the reader is closed only in the Finally block and an
                ' empty list is returned.
                reader.Close()
            End If

        Catch ex As Exception
        Finally
            If Not reader Is Nothing Then
                reader.Close()
            End If
            ' Runs even after an error, so the Loaded flags set before the failure are still
            ' committed.
            Me.dbMonitors.ConnectionComponent.Update()
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Marshals the saveResp delegate onto the grid's UI thread with the item as its only argument
    ''' and returns its result as an Integer.
    ''' </summary>
    Public Function SaveResponse(ByVal item As Global.ZALTETIX.Common.MonitoredItem) As Integer Implements Global.ZALTETIX.Common.OperationSet.SaveResponse
        Return CInt(Me.gridMonitors.Invoke(saveResp, New Object() {item}))
    End Function

#End Region


End Class
