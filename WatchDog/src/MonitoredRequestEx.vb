' Builds a monitored request whose rule also carries alert settings. The base MonitoredItem is
' built from the request and schedule arguments. A MonitorRuleEx is then filled from the same
' schedule values plus the alert contacts and the up/down message texts, and installed as Rule.
Imports WatchDog.ZALTETIX.Common
Imports ZALTETIX.Common

Public Class MonitoredRequestEx
    Inherits MonitoredItem

    Public Sub New(ByVal Operation As OperationSet, ByVal RequestID As Integer, ByVal Protocol As MonitorProtocol, ByVal URL As String, ByVal Port As Integer, ByVal UserName As String, ByVal Password As String, ByVal UsePassive As Boolean, ByVal HashCode As String, ByVal CheckContent As Boolean, ByVal AlertOnChanged As Boolean, ByVal errorCount As Integer, ByVal ruleID As Integer, ByVal startTime As TimeSpan, ByVal endTime As TimeSpan, ByVal weekDays As Integer, ByVal checkPeriod As Integer, ByVal sendAfter As Integer, ByVal alertType As Integer, ByVal alertEmail As String, ByVal alertPhone As String, ByVal EmailTextDown As String, ByVal EmailTextUp As String, ByVal SMSTextDown As String, ByVal SMSTextUp As String, ByVal PopupTextDown As String, ByVal PopupTextUp As String)
        ' A literal 0 is passed in the base slot between endTime and weekDays, which this
        ' constructor does not expose to its callers.
        MyBase.New(Operation, RequestID, Protocol, URL, Port, UserName, Password, UsePassive, HashCode, CheckContent, AlertOnChanged, errorCount, ruleID, startTime, endTime, 0, weekDays, checkPeriod, sendAfter)
        Dim newRule As New MonitorRuleEx
        newRule.ID = ruleID
        newRule.StartTime = startTime
        newRule.EndTime = endTime
        newRule.WeekDays = weekDays
        newRule.CheckPeriod = checkPeriod
        newRule.SendAfter = sendAfter

        newRule.AlertType = alertType
        newRule.Email = alertEmail
        newRule.Phone = alertPhone
        newRule.EmailTextDown = EmailTextDown
        newRule.EmailTextUp = EmailTextUp
        newRule.SMSTextDown = SMSTextDown
        newRule.SMSTextUp = SMSTextUp
        newRule.PopupTextDown = PopupTextDown
        newRule.PopupTextUp = PopupTextUp

        ' This is assigned after MyBase.New, so the rule replaces any Rule the base constructor
        ' set; Enabled is never set here and keeps its default False.
        Me.Rule = newRule
    End Sub

End Class
