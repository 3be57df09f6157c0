' Lists the page records stored for one request in a grid and lets the user open text content in a
' browser dialog. LoadData chooses an OleDb or SQL Server connection from the connection type,
' opens it, fills the grid and keeps the connection and command in fields. ShowPage reuses that
' same open command, so a successful LoadData must come before any double-click can show content.
' Closing the form closes the connection and notifies the parent through
' CloseContentChanges(True).
Imports System.IO

Public Class formPages

#Region " Member variables "

    ''' <summary>
    ''' Created in LoadData and left open after it returns; ShowPage runs its query through _cmd,
    ''' and FormClosed closes _conn.
    ''' </summary>
    Private _conn As System.Data.Common.DbConnection
    Private _cmd As System.Data.Common.DbCommand
    Private _parent As mainForm

#End Region

#Region " Properties "

    Public Property MainForm() As mainForm
        Get
            Return _parent
        End Get
        Set(ByVal Value As mainForm)
            _parent = Value
        End Set
    End Property

#End Region

    Public Sub LoadData(ByVal cnn As C1.Data.Express.C1ExpressConnection, ByVal request As Integer)
        Dim _rd As System.Data.Common.DbDataReader = Nothing

        Try
            gridPages.Redraw = False
            Me.Cursor = Cursors.WaitCursor

            ' Setting the count to 1 keeps only the header row and drops the rows of any earlier
            ' load.
            gridPages.Rows.Count = 1

            Dim _sql As String

            ' Both provider branches build the same query and differ only in the connection and
            ' command classes. For any other connection type the Sub exits before querying, and
            ' Finally still restores the cursor and redraw.
            If cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.OleDb Then
                ' create the connection object
                _conn = New System.Data.OleDb.OleDbConnection(cnn.ConnectionString)
                _cmd = New System.Data.OleDb.OleDbCommand

                _cmd.Connection = _conn
                _cmd.CommandType = CommandType.Text

                _sql = "SELECT PK_ID, dtCreated, DataType, DataLength, DataHash FROM Pages"
                ' request is an Integer, so for 42 the text ends in "WHERE RequestID = 42".
                _sql &= " WHERE RequestID = " & request


            ElseIf cnn.ConnectionType = C1.Data.SchemaObjects.ConnectionTypeEnum.SqlServer Then
                ' create the connection object
                _conn = New System.Data.SqlClient.SqlConnection(cnn.ConnectionString)
                _cmd = New System.Data.SqlClient.SqlCommand

                _cmd.Connection = _conn
                _cmd.CommandType = CommandType.Text

                _sql = "SELECT PK_ID, dtCreated, DataType, DataLength, DataHash FROM Pages"
                _sql &= " WHERE RequestID = " & request

            Else
                Exit Sub
            End If

            _cmd.CommandText = _sql

            ' The connection is not closed in this Sub; it stays open for ShowPage until the form
            ' closes.
            _cmd.Connection.Open()
            _rd = _cmd.ExecuteReader()

            If _rd.HasRows Then
                While _rd.Read
                    ' add a row to the grid
                    Dim r As C1.Win.C1FlexGrid.Row = gridPages.Rows.Add

                    ' Reader ordinals follow the SELECT order, so PK_ID lands in column "ID",
                    ' which the double-click handler later reads as column 0.
                    r.Item("ID") = _rd.GetValue(0)
                    r.Item("Date") = _rd.GetValue(1)
                    r.Item("ContentType") = _rd.GetValue(2)
                    r.Item("Size") = _rd.GetValue(3)
                    r.Item("Hash") = _rd.GetValue(4)
                End While
            End If

            gridPages.AutoSizeCols()
            gridPages.AutoSizeRows()

        Catch ex As Exception
            ' Rows added before a failure remain in the grid.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
        Finally
            ' Only the reader is closed, which frees the still-open command so ShowPage can
            ' execute another reader on it.
            If _rd IsNot Nothing Then
                _rd.Close()
                _rd = Nothing
            End If

            Me.Cursor = Cursors.Default
            gridPages.Redraw = True
        End Try
    End Sub

    Private Sub formPages_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _conn IsNot Nothing Then
                _conn.Close()
                _conn = Nothing
            End If

            If _parent IsNot Nothing Then
                _parent.CloseContentChanges(True)
                _parent = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub formPages_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitGridHeader()
    End Sub

    Private Sub formPages_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisualStyleChanged
        ' Any other visual style leaves the grid's style unchanged.
        Select Case Me.VisualStyle

            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                gridPages.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue

            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                gridPages.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black

            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                gridPages.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver

        End Select
    End Sub

    Private Sub ShowPage(ByVal id As Integer)
        Dim _rd As System.Data.Common.DbDataReader = Nothing
        Dim _data() As Byte = Nothing

        Try
            ' build the query
            _cmd.CommandText = "SELECT Data FROM Pages WHERE PK_ID = " & id

            _rd = _cmd.ExecuteReader()

            If _rd.HasRows Then
                _rd.Read()

                ' get the data
                _data = CType(_rd.GetValue(0), Byte())

                ' save the data in a temp file
                Dim tempfile As String = Path.GetTempFileName()
                Dim stream As FileStream

                ' FileMode.Create truncates the empty file that GetTempFileName already created.
                stream = File.Open(tempfile, FileMode.Create, FileAccess.Write, FileShare.None)
                stream.Write(_data, 0, _data.Length)
                stream.Close()

                ' show the browser
                Dim _browser As formBrowser

                _browser = New formBrowser()
                _browser.Text = ml_string(218, "Content")
                _browser.URL = "file://" & tempfile
                _browser.ShowDialog()
                _browser = Nothing

                ' delete the temp file
                Try
                    File.Delete(tempfile)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            MsgBox(ml_string(219, "Sorry, the content is not viewable."), MsgBoxStyle.Information, My.Application.Info.ProductName)
        Finally
            If _rd IsNot Nothing Then
                _rd.Close()
                _rd = Nothing
            End If
        End Try
    End Sub

    Private Sub gridPages_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridPages.MouseDoubleClick
        ' process double clicks
        If gridPages.Row > 0 Then
            Dim _type As String = CStr(gridPages.Rows(gridPages.Row)("ContentType"))

            ' The check is case-insensitive, so "Text/HTML" and "text/plain" both pass; any other
            ' type only gets the message.
            If _type.ToLower.StartsWith("text") Then
                ' text - show it
                ShowPage(CInt(gridPages.Rows(gridPages.Row)(0)))
            Else
                ' no picture for now
                MsgBox(ml_string(219, "Sorry, the content is not viewable."), MsgBoxStyle.Information, My.Application.Info.ProductName)
            End If
        End If
    End Sub

#Region " Localization "

    ''' <summary>
    ''' Called from the constructor and on every LanguageChanged event; the grid captions are set
    ''' separately by InitGridHeader at Load.
    ''' </summary>
    Private Sub ml_UpdateControls()
        ' no controls to translate
    End Sub

    ''' <summary>
    ''' Only four captions are localized; the ID column keeps its designer caption.
    ''' </summary>
    Private Sub InitGridHeader()
        With gridPages
            .Cols("Date").Caption = ml_string(269, "Date")
            .Cols("ContentType").Caption = ml_string(277, "Content Type")
            .Cols("Size").Caption = ml_string(278, "Size")
            .Cols("Hash").Caption = ml_string(279, "Hash")
        End With
    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The LanguageChanged handler is attached here.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()                     '-- Initialize localized controls

        ' handle the language changed event and refresh the translations
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

#End Region

End Class
