Imports WatchDog

Public Class MainFormTests
    <Fact>
    Public Sub MainWindowOpensOnTheDatabaseAndListsItsMonitors()
        Dim db = TestDb.Create()
        TestDb.AddMonitor(db, "local web", "http://127.0.0.1/", 0, 80)
        Dim f = TestDb.OpenMainForm(db)
        Try
            ' Row 0 is the grid's header, so two rows means the one added monitor; the
            ' registration check shows an unregistered copy.
            Assert.Equal(2, f.gridMonitors.Rows.Count)
            Assert.Equal("local web", f.gridMonitors.Rows(1)("Name"))
            Assert.False(mainForm.reg.IsRegistered())
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub
End Class
