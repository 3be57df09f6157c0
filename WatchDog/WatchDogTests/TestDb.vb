Imports System.IO
Imports Mono.Data.Sqlite
Imports WatchDog

''' <summary>
''' A database made from the program's schema in a temporary file, and the main form opened on it
''' the way the program starts it.
''' </summary>
Module TestDb
    Public Function Create() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "wd" & Guid.NewGuid().ToString("N") & ".mdb")
        Exec(path, File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "watchdog.sql")))
        Return path
    End Function

    Public Function Exec(ByVal db As String, ByVal sql As String, ParamArray values() As Object) As Object
        Using cn As New SqliteConnection("Data Source=" & db)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                For Each v In values
                    cmd.Parameters.Add(New SqliteParameter With {.Value = v})
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function AddMonitor(ByVal db As String, ByVal name As String, ByVal url As String, ByVal protocol As Integer, ByVal port As Integer) As Integer
        Exec(db, "INSERT INTO MonitorRequests (Name, URL, Protocol, Port, IsActive) VALUES (?, ?, ?, ?, 1)", name, url, protocol, port)
        Return CInt(Exec(db, "SELECT max(ID) FROM MonitorRequests"))
    End Function

    Public Function OpenMainForm(ByVal db As String) As mainForm
        WatchDog.My.MySettings.Default.DBPath = db
        WatchDog.My.MySettings.Default.EmailErrorInformed = True
        Dim f As New mainForm()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Answers the next message box the program shows, as a user would click it.</summary>
    Public Sub AnswerMessageBox(ByVal answer As DialogResult)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms
                                   If frm.GetType().Name = "MessageBoxForm" Then
                                       t.Stop()
                                       frm.DialogResult = answer
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Exits the program's window, answering Yes to its exit question.</summary>
    Public Sub CloseMainForm(ByVal f As mainForm)
        AnswerMessageBox(DialogResult.Yes)
        f.Close()
        Application.DoEvents()
    End Sub
End Module
