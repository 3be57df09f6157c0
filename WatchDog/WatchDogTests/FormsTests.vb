Imports WatchDog

Public Class FormsTests
    ''' <summary>
    ''' Every dialog and window of the program opens and closes without a missing resource or member,
    ''' the cells of its sizer panels do not cover one another, and About fills in its template.
    ''' </summary>
    <Fact>
    Public Sub EveryFormOpensWithItsControlsLaidOut()
        ' Forms read mainForm.reg, so it is set before any form is created; with this setup the
        ' About text reports not registered.
        mainForm.reg = New cReg
        mainForm.reg.CheckLicenseFile()
        Dim forms() As Type = {GetType(formEditMonitor), GetType(formEditRule), GetType(formEmailSettings),
            GetType(formSMSSettings), GetType(formAlertsLog), GetType(formAvailability), GetType(formPages),
            GetType(formClear), GetType(formAbout), GetType(formRegister), GetType(formAddSMSKey),
            GetType(frmTestAddress), GetType(formBrowser), GetType(formPrint)}
        For Each t In forms
            ' Using disposes each form even when an assertion fails.
            Using f As Form = CType(Activator.CreateInstance(t), Form)
                f.Show()
                ' DoEvents lets Load and layout run, so the bounds are final before they are
                ' compared.
                Application.DoEvents()
                AssertSizersDoNotOverlap(f)
                If TypeOf f Is formAbout Then Assert.Contains("Registered: not registered", CType(f, formAbout).labelInfo.Text)
                f.Close()
            End Using
        Next
    End Sub

    <Fact>
    Public Sub FirstStartWithoutSmtpServerAsksForEmailSettings()
        WatchDog.My.MySettings.Default.DBPath = TestDb.Create()
        WatchDog.My.MySettings.Default.SMTPServerName = ""
        WatchDog.My.MySettings.Default.EmailErrorInformed = False
        ' Each dialog the start brings up is cancelled as it appears; their kinds are noted in order.
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim before As Integer = seen.Count
        ' Each tick cancels at most one new form, so seen keeps the forms in the order they
        ' appeared.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms
                                   If TypeOf frm Is mainForm OrElse seen.Contains(frm) Then Continue For
                                   seen.Add(frm)
                                   ' Setting DialogResult on a modal form closes it and returns
                                   ' from its ShowDialog.
                                   frm.DialogResult = DialogResult.Cancel
                                   Exit For
                               Next
                           End Sub
        t.Start()
        Dim f As New mainForm()
        f.Show()
        Application.DoEvents()
        t.Stop()
        Try
            ' Only forms opened after the snapshot count: a message box first, then the email
            ' settings dialog.
            Assert.Equal({"MessageBoxForm", "formEmailSettings"}, seen.Skip(before).Select(Function(x) x.GetType().Name))
            Assert.True(WatchDog.My.MySettings.Default.EmailErrorInformed)
        Finally
            TestDb.CloseMainForm(f)
        End Try
    End Sub

    Private Sub AssertSizersDoNotOverlap(ByVal parent As Control)
        For Each c As Control In parent.Controls
            ' Each pair of a sizer's direct children is compared both ways; edges that only touch
            ' pass, because IntersectsWith needs a shared area.
            If TypeOf c Is C1.Win.C1Sizer.C1Sizer Then
                For Each a As Control In c.Controls
                    For Each b As Control In c.Controls
                        If a IsNot b Then Assert.False(a.Bounds.IntersectsWith(b.Bounds), parent.FindForm().Name & ": " & a.Name & " covers " & b.Name)
                    Next
                Next
            End If
            ' Recurses into every control, sizers included, so nested sizers are checked too.
            AssertSizersDoNotOverlap(c)
        Next
    End Sub
End Class
