' Part of the main ribbon form: declares delegate types and enums for the form, plus ClearAlerts,
' which deletes a monitored request's alert-log rows. ClearAlerts picks OleDb or SqlClient from
' the form's cnn settings, builds a parameterized DELETE and runs it. It shows any failure in a
' message box and closes the connection either way. The form implements OperationSet, the type
' that MonitoredRequestEx's constructor takes as its first argument.
Imports ZALTETIX.Common

Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient


Imports C1.Data.Express
Imports C1.Data.SchemaObjects
Imports C1.Win.C1Input
Imports C1.Win.C1List

Imports System.Web.Mail
Imports System.Net.Sockets


Imports WatchDog.ZALTETIX.Common

Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements Global.ZALTETIX.Common.OperationSet

#Region "Vars"

    Private Delegate Function GetRequestsDelegate() As List(Of MonitoredItem)

    Private Delegate Function GetSMSKeysDelegate() As SMSAPI.SMSKey()

    ''' <summary>
    ''' ByRef lets the target replace the whole array the caller passed, not just update its
    ''' elements.
    ''' </summary>
    Private Delegate Sub SaveSMSKeysCreditsDelegate(ByRef keys() As SMSAPI.SMSKey)

    Private Delegate Function SaveResponseDelegate(ByVal item As MonitoredItem) As Integer

    Private Delegate Sub SaveAlertToLogDelegate(ByVal RequestID As Integer, ByVal ResponseID As Long, ByVal AlertType As Integer, ByVal AlertError As String)

    Private Enum LogState
        lsNormal
        lsWarning
        lsError
    End Enum

    Private Delegate Sub AddToLogDelegate(ByVal msg As String, ByVal state As LogState)

#End Region

    ''' <summary>
    ''' The members take the values 0 to 3 in declared order, so each later member compares greater
    ''' than the earlier ones.
    ''' </summary>
    Private Enum enumCultureMatch
        None
        Language
        Neutral
        Region
    End Enum

    Private Sub ClearAlerts(ByVal MonitorID As Integer)
        Dim cn As DbConnection = Nothing
        Dim cmd As DbCommand = Nothing
        Try
            If cnn.ConnectionType = ConnectionTypeEnum.OleDb Then
                cn = New OleDbConnection(cnn.ConnectionString)
                cmd = New OleDbCommand
                cmd.Connection = cn
                cmd.CommandType = CommandType.Text
                ' OleDb binds ? placeholders by position, so the name "@ID" only serves to find
                ' the parameter again below; SqlClient binds @ID by name.
                cmd.CommandText = "DELETE FROM AlertsLog WHERE FK_RequestID = ? "
                cmd.Parameters.Add(New OleDbParameter("@ID", OleDbType.Integer))

            ElseIf cnn.ConnectionType = ConnectionTypeEnum.SqlServer Then
                cn = New SqlConnection(cnn.ConnectionString)
                cmd = New SqlCommand
                cmd.Connection = cn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "DELETE FROM AlertsLog WHERE FK_RequestID = @ID "
                cmd.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int))
            End If
            ' If the connection type matches neither branch, cmd is still Nothing here, and the
            ' resulting exception goes to the Catch block.
            cmd.Connection.Open()
            cmd.Parameters("@ID").Value = MonitorID
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(String.Format(ml_string(310, "Error in ClearAlerts: {0}") & vbNewLine & "{1}", ex.Message, ex.StackTrace), MsgBoxStyle.Critical, My.Application.Info.Title)
        Finally
            If cmd IsNot Nothing Then
                cmd = Nothing
            End If
            If cn IsNot Nothing Then
                cn.Close()
                cn = Nothing
            End If
        End Try
    End Sub

End Class
