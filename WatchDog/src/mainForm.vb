' Declares the fields of the main ribbon window that watches monitors. These are the ribbon tabs,
' groups and buttons, the monitor and log grids, two charts, a tray icon with its menu, and a set
' of data tables with one connection. It also holds delegate fields, chart series, a pages form
' reference and sizing constants. Because the controls are declared WithEvents, handler methods
' can attach to their events through Handles clauses. Dispose releases the designer's component
' container and then always hands off to the base form.
Imports System.Drawing
Imports System.ComponentModel
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports BlackHen.Threading
Imports C1.Data.Express
Imports System.Deployment.Application

Imports ZALTETIX.Common

Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports System.Threading
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mainForm
    Inherits C1RibbonForm
    Implements OperationSet

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new instance to one of these fields moves every Handles-bound
    ''' handler from the old object to the new one. Setting a field to Nothing detaches those
    ''' handlers.
    ''' </summary>
    Friend WithEvents ribbon As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents applicationMenu As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents configToolbar As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents statusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents ribbonConfigMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents groupStyle As C1.Win.C1Ribbon.RibbonToggleGroup
    Friend WithEvents OfficeBlue As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents OfficeSilver As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents OfficeBlack As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents groupEditMonitors As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonNewMonitor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonEditMonitor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonDeleteMonitor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents toolTip As C1.Win.C1SuperTooltip.C1SuperTooltip
    ''' <summary>
    ''' The data tables and the connection live on the form, so they share its lifetime and are
    ''' released when the form is disposed through its container.
    ''' </summary>
    Friend WithEvents dbMonitors As C1.Data.Express.C1ExpressTable
    Friend WithEvents sizer As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents gridMonitors As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cnn As C1.Data.Express.C1ExpressConnection
    Friend WithEvents groupStart As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonStartAllMonitors As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonStopAllMonitors As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonStartSelectedMonitor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonStopSelectedMonitor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents dbRules As C1.Data.Express.C1ExpressTable
    Friend WithEvents dbResponses As C1.Data.Express.C1ExpressTable
    Friend WithEvents tabReports As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents groupReports As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonAvailability As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonAlerts As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents dbPages As C1.Data.Express.C1ExpressTable
    Friend WithEvents sizerCharts As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents chartAvailability As Xceed.Chart.ChartControl
    Friend WithEvents chartReplyTime As Xceed.Chart.ChartControl
    Friend WithEvents groupView As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonLog As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents buttonChart As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents labelTime As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Because this is a Windows Forms timer, its Tick event is raised on the UI thread. Tick
    ''' handlers can therefore update the grids, labels and charts without marshalling calls.
    ''' </summary>
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents gridLog As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ribbonSettings As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonEmail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonSMS As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' The tray icon and its context menu stay reachable while the window is hidden. The restore,
    ''' start-all, stop-all and exit items give access to the same actions as the ribbon.
    ''' </summary>
    Friend WithEvents notifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents trayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents buttonContentChanges As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents dbSMSKeys As C1.Data.Express.C1ExpressTable
    Friend WithEvents dbAlertsLog As C1.Data.Express.C1ExpressTable
    Friend WithEvents groupUtils As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents buttonClear As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonClearAlerts As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents mnuStartAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuStopAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents appHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents buttonHelp As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonRegister As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents buttonExit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents buttonAbout As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rubbonLanguageMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents groupLang As C1.Win.C1Ribbon.RibbonToggleGroup
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Being Shared, this single instance belongs to the class rather than to any one form. Every
    ''' mainForm instance and any code that names mainForm.reg sees the same object.
    ''' </summary>
    Public Shared reg As cReg


    'Win32 API calls required for restoring and maximizing an application
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

#Region " Private size constants for thread pool "
    ''' <summary>
    ''' These three values size the thread pool; CONCURRENT_COUNT is twice THREADS_COUNT, 50 against
    ''' 25.
    ''' </summary>
    Private Const WORK_INTERVAL As Integer = 1000
    Private Const CONCURRENT_COUNT As Integer = 50
    Private Const THREADS_COUNT As Integer = 25
#End Region
    Private Const LOG_MAX_LINES As Integer = 10000

    Private monitorServer As MonitorServer

    ''' <summary>
    ''' A class-level Dim is Private, so these delegates are reachable only from within mainForm.
    ''' Each one is Nothing until assigned, and invoking it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim requests As GetRequestsDelegate
    Dim saveResp As SaveResponseDelegate
    Dim addMsgToText As AddToLogDelegate
    Dim saveSMSKeysCredits As SaveSMSKeysCreditsDelegate
    Dim getSMSKeysCredits As GetSMSKeysDelegate
    Dim saveAlertToLog As SaveAlertToLogDelegate

#Region " Charts "

    ''' <summary>
    ''' These chart fields also start as Nothing. They must be assigned before any code reads series
    ''' data or sets chart properties through them.
    ''' </summary>
    Private m_replyTime As BarSeries
    Private m_loadTime As BarSeries
    Private m_chartTime As Xceed.Chart.Core.Chart

#End Region

#Region " Forms "

    Private m_formPages As formPages

#End Region

    ''' <summary>
    ''' This attribute makes the debugger step over Dispose as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block guarantees that the base form's Dispose runs even if disposing the
        ' component container throws.
        Try
            ' When disposing is False, managed objects may already be finalized, so they are not
            ' touched. The Nothing check covers a form whose designer never created a component
            ' container.
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
