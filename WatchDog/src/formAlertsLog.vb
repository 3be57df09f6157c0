' Shows the alert log of one monitor in a grid. A caller sets MonitorID and Connection, which
' opens an OleDb or SQL Server connection and prepares one reusable command. The caller then calls
' LoadData, which runs a parameterized join query and adds one grid row per alert. Form text and
' column captions come from MLString.ml_string lookups, and the form text is refreshed by a
' LanguageChanged handler that is added in New and removed in FormClosed, where the connection is
' also closed.
#Region " Imports "

Imports System.Data.SqlClient
Imports MlRuntime
Imports WatchDog.ZALTETIX.Application

#End Region

Public Class formAlertsLog

#Region " Variables "

    ' The Monitor ID
    Private _id As Integer

    Private _cnn As Data.Common.DbConnection
    Private _cmd As Data.Common.DbCommand
    ''' <summary>
    ''' Kept in a field so the same delegate is passed to both AddHandler in New and RemoveHandler
    ''' in FormClosed.
    ''' </summary>
    Private _languageChanged As EventHandler = AddressOf ml_UpdateControls

#End Region

#Region " Properties "

    Public Property MonitorID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the connection string into a new ADO.NET connection and command of the matching
    ''' provider and opens the connection at once, so it stays open until the form closes.
    ''' </summary>
    Public WriteOnly Property Connection() As C1.Data.Express.C1ExpressConnection
        Set(ByVal value As C1.Data.Express.C1ExpressConnection)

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
        End Set
    End Property

#End Region

#Region " Functions "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Call ml_UpdateControls()

        ' Map "Alert Type" to a datamap so the grid shows a custom string
        gridAlerts.Cols("Type").DataMap = CTools.getAlertDataMap

        ' Map "Alert Status" to a datamap so the grid shows a custom string
        gridAlerts.Cols("Status").DataMap = CTools.getStatusDataMap

        AddHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
    End Sub

    Public Sub LoadData()

        Try

            ' Cuts the grid back to its header row so that each call replaces the rows instead of
            ' appending to them, and suspends painting during the bulk add.
            gridAlerts.Rows.Count = 1
            gridAlerts.Redraw = False
            Me.Cursor = Cursors.WaitCursor

            Dim _reader As Data.Common.DbDataReader

            ' If Connection was never set, no query runs; the grid stays empty, and the Finally
            ' block still resizes and repaints it.
            If Not _cmd Is Nothing And Not _cnn Is Nothing Then

                ' Set command text
                If TypeOf (_cmd) Is OleDb.OleDbCommand Then
                    ' OleDb binds the unnamed parameter to the ? placeholder by position.
                    ' Parameters are cleared first because the same command object is reused on
                    ' every LoadData call.
                    _cmd.CommandText = "SELECT AlertsLog.dtCreated, AlertsLog.AlertType, MonitorRequests.Name, MonitorResponses.StatusCode, AlertsLog.AlertError FROM MonitorRequests, MonitorResponses INNER JOIN AlertsLog ON MonitorResponses.ID = AlertsLog.FK_ResponseID WHERE MonitorRequests.ID = AlertsLog.FK_RequestID AND MonitorRequests.ID = ?"
                    _cmd.Parameters.Clear()
                    Dim _param As Data.Common.DbParameter = _cmd.CreateParameter()
                    _param.Value = _id
                    _cmd.Parameters.Add(_param)
                Else
                    ' SqlClient needs the named @ID placeholder, so it gets its own query text and
                    ' a typed Int parameter.
                    Dim _cmdSrv As SqlClient.SqlCommand = TryCast(_cmd, SqlClient.SqlCommand)
                    _cmdSrv.CommandText = "SELECT AlertsLog.dtCreated, AlertsLog.AlertType, MonitorRequests.Name, MonitorResponses.StatusCode, AlertsLog.AlertError FROM MonitorRequests, MonitorResponses INNER JOIN AlertsLog ON MonitorResponses.ID = AlertsLog.FK_ResponseID WHERE MonitorRequests.ID = AlertsLog.FK_RequestID AND MonitorRequests.ID = @ID"
                    _cmdSrv.Parameters.Clear()
                    _cmdSrv.Parameters.Add(New SqlClient.SqlParameter("@ID", SqlDbType.Int))
                    _cmdSrv.Parameters("@ID").Value = _id
                End If

                ' The GetValue indexes below follow the SELECT list order: 0 dtCreated, 1
                ' AlertType, 2 Name, 3 StatusCode, 4 AlertError.
                _reader = _cmd.ExecuteReader
                If _reader.HasRows = True Then

                    ' Loop through results and add them to the grid
                    Do While _reader.Read

                        With gridAlerts.Rows.Add

                            .Item("Date") = _reader.GetValue(0)
                            ' The raw AlertType and StatusCode values are shown as text through
                            ' the DataMaps assigned in New.
                            .Item("Type") = _reader.GetValue(1)
                            .Item("Monitor") = _reader.GetValue(2)
                            .Item("Status") = _reader.GetValue(3)
                            .Item("Description") = _reader.GetValue(4)

                        End With

                    Loop
                End If
                ' The connection stays open between calls, so the reader must be closed before the
                ' command can execute again.
                _reader.Close()

            End If

        Catch ex As Exception
            ' Errors are shown with the form caption as the title and are not rethrown. Either
            ' way, Finally restores painting and the cursor.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            gridAlerts.AutoSizeCols()
            gridAlerts.AutoSizeRows()
            gridAlerts.Redraw = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub formAlertsLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column captions are set once, when the form loads.
        Call InitGridHeader()
    End Sub

    Private Sub formAlertsLog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
        If _cnn IsNot Nothing Then
            _cnn.Close()
        End If
    End Sub

    Private Sub formAlertsLog_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisualStyleChanged
        Call SetVisualStyle()
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Maps the form's ribbon style to the matching grid and button styles; any other style leaves
    ''' both controls as they are.
    ''' </summary>
    Private Sub SetVisualStyle()

        Select Case Me.VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                gridAlerts.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
                buttonClose.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                gridAlerts.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                buttonClose.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                gridAlerts.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
                buttonClose.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        End Select
    End Sub

    ''' <summary>
    ''' Runs from New and again on every LanguageChanged event, so the form text and button text
    ''' follow the current language.
    ''' </summary>
    Private Sub ml_UpdateControls()
        ' Get Resource
        Me.Text = MLString.ml_string(111, "Alerts Log")
        buttonClose.Text = MLString.ml_string(110, "Close")
    End Sub

    Private Sub InitGridHeader()

        ' Update Header
        With gridAlerts

            .Cols("Date").Caption = MLString.ml_string(269, "Date")
            .Cols("Type").Caption = MLString.ml_string(193, "Type")
            .Cols("Monitor").Caption = MLString.ml_string(16, "Monitor")
            .Cols("Status").Caption = MLString.ml_string(270, "Status")
            .Cols("Description").Caption = MLString.ml_string(271, "Description")

        End With

    End Sub

#End Region

End Class
