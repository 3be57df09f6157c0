''' <summary>
''' A modal dialog for editing outgoing SMTP settings (sender, host, port, optional credentials) and
''' the texts of the server down and server up messages. Callers set the public properties before
''' showing it and read them back after it closes with OK. Each property reads or writes its control
''' directly, so nothing is held apart from the controls. Each field has a check function that sets
''' an error marker. Leaving a field runs its check, OK runs all of them, and the dialog sets its
''' DialogResult only when every check passes. The Test button sends a real message using whatever
''' the controls hold at that moment. Captions are translated in the constructor and again whenever
''' the language changes.
''' </summary>
Public Class formEmailSettings
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "Public properties"

    ''' <summary>
    ''' Each property is a thin wrapper over one control, so a value set before ShowDialog appears
    ''' in the field, and a value read afterwards reflects the user's edits, including on Cancel.
    ''' </summary>
    Public Property FromAddress() As String
        Get
            Return txtFromAddress.Text
        End Get
        Set(ByVal Value As String)
            txtFromAddress.Text = Value
        End Set
    End Property

    Public Property ServerHost() As String
        Get
            Return txtServerName.Text
        End Get
        Set(ByVal Value As String)
            txtServerName.Text = Value
        End Set
    End Property

    Public Property ServerPort() As Integer
        Get
            ' CInt rounds any fractional part to the nearest integer, and halves go to the even
            ' neighbour, so 24.5 would give 24 and 25.5 would give 26.
            Return CInt(txtServerPort.Value)
        End Get
        Set(ByVal Value As Integer)
            txtServerPort.Value = Value
        End Set
    End Property

    Public Property AuthRequired() As Boolean
        Get
            Return chkReqAuth.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkReqAuth.Checked = Value
            ' Setting Checked to its current value may not raise CheckedChanged. This explicit
            ' call keeps the enabled state of the user name and password fields in step either
            ' way.
            AuthReqChanged()
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return txtUserName.Text
        End Get
        Set(ByVal Value As String)
            txtUserName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The password is returned exactly as typed, and no encoding or masking is applied by this
    ''' property.
    ''' </summary>
    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property

    Public Property MessageServerDown() As String
        Get
            Return txtTextDown.Text
        End Get
        Set(ByVal Value As String)
            txtTextDown.Text = Value
        End Set
    End Property

    Public Property MessageServerUp() As String
        Get
            Return txtTextUp.Text
        End Get
        Set(ByVal Value As String)
            txtTextUp.Text = Value
        End Set
    End Property

#End Region

#Region "ButtonOk click handler"
    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' The plain And, not AndAlso, runs every check, so each bad field gets its error marker in
        ' one pass. Because CheckTextUp runs after CheckTextDown, the Server Up tab ends up selected
        ' when both templates are empty. The template checks run first: selecting a tab moves the
        ' focus under Mono, and the left field's Validated handler would clear its new error. The
        ' dialog stays open unless every check passes, since buttonOk has no DialogResult of its own.
        If (CheckTextDown() And CheckTextUp() And CheckFromAddress() And CheckServerName() And _
            CheckServerPort() And CheckUserName() And CheckPassword()) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region

#Region "RequiresAuthentication change processing"
    ''' <summary>
    ''' Runs when the user toggles the box, and also when the AuthRequired setter changes it. In
    ''' that case AuthReqChanged simply runs twice with the same result.
    ''' </summary>
    Private Sub chkReqAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReqAuth.CheckedChanged
        AuthReqChanged()
    End Sub

    ''' <summary>
    ''' Only the Enabled state follows the checkbox. The text is kept, so UserName and Password
    ''' still return the old values while authentication is off.
    ''' </summary>
    Private Sub AuthReqChanged()
        If chkReqAuth.Checked Then
            txtUserName.Enabled = True
            txtPassword.Enabled = True
        Else
            txtUserName.Enabled = False
            txtPassword.Enabled = False
        End If
    End Sub

#End Region

#Region "Value validation"

    ''' <summary>
    ''' Each field has a Validating/Validated pair. Validating runs the field's check, which places
    ''' an error marker on failure, and Validated clears that marker. The check's result is
    ''' discarded and e.Cancel is never set, so focus is never held on a bad field.
    ''' </summary>
    Private Sub txtFromAddress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFromAddress.Validated
        ErrorProvider.SetError(txtFromAddress, "")
    End Sub

    Private Sub txtFromAddress_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFromAddress.Validating
        CheckFromAddress()
    End Sub

    Private Sub txtServerName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerName.Validated
        ErrorProvider.SetError(txtServerName, "")
    End Sub

    Private Sub txtServerName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtServerName.Validating
        CheckServerName()
    End Sub

    Private Sub txtServerPort_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerPort.Validated
        ErrorProvider.SetError(txtServerPort, "")
    End Sub

    Private Sub txtServerPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtServerPort.Validating
        CheckServerPort()
    End Sub

    Private Sub txtUserName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.Validated
        ErrorProvider.SetError(txtUserName, "")
    End Sub

    Private Sub txtUserName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserName.Validating
        CheckUserName()
    End Sub

    Private Sub txtPassword_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Validated
        ErrorProvider.SetError(txtPassword, "")
    End Sub

    Private Sub txtPassword_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPassword.Validating
        CheckPassword()
    End Sub

    Private Sub txtTextDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextDown.Validated
        ErrorProvider.SetError(txtTextDown, "")
    End Sub

    Private Sub txtTextDown_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTextDown.Validating
        CheckTextDown()
    End Sub

    Private Sub txtTextUp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextUp.Validated
        ErrorProvider.SetError(txtTextUp, "")
    End Sub

    Private Sub txtTextUp_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTextUp.Validating
        CheckTextUp()
    End Sub

    ''' <summary>
    ''' There is no As clause, so the function returns Object holding a Boolean, which the As
    ''' Boolean callers convert. Only a zero-length text fails, so a single space passes. The
    ''' function only sets markers; clearing them is left to the Validated handlers.
    ''' </summary>
    Private Function CheckEmptyText(ByVal ctl As C1.Win.C1Input.C1TextBox)
        If ctl.Text.Length = 0 Then
            ErrorProvider.SetError(ctl, MLString.ml_string(216, "Value can not be empty"))
            Return False
        End If
        Return True
    End Function

    Private Function CheckFromAddress() As Boolean
        Return CheckEmptyText(txtFromAddress)
    End Function

    Private Function CheckServerName() As Boolean
        Return CheckEmptyText(txtServerName)
    End Function

    ''' <summary>
    ''' Any value above zero passes, and 0 or a negative value fails. There is no upper bound here,
    ''' so 70000 is accepted by this check.
    ''' </summary>
    Private Function CheckServerPort() As Boolean
        If txtServerPort.Value > 0 Then
            Return True
        End If
        ErrorProvider.SetError(txtServerPort, MLString.ml_string(217, "Please, enter positive number"))
        Return False
    End Function

    ''' <summary>
    ''' When authentication is off, the check passes without looking at the field, so an empty user
    ''' name is accepted. Any marker set while the box was checked stays until the field's Validated
    ''' handler runs.
    ''' </summary>
    Private Function CheckUserName() As Boolean
        If chkReqAuth.Checked = False Then
            Return True
        End If
        Return CheckEmptyText(txtUserName)
    End Function

    Private Function CheckPassword() As Boolean
        If chkReqAuth.Checked = False Then
            Return True
        End If
        Return CheckEmptyText(txtPassword)
    End Function

    ''' <summary>
    ''' On failure, the tab holding this template is brought to the front so its marker is visible.
    ''' On success, the selected tab is left alone.
    ''' </summary>
    Private Function CheckTextDown() As Boolean
        Dim bCheckResult As Boolean = CheckEmptyText(txtTextDown)

        If Not bCheckResult Then
            tabTemplates.SelectedTab = tbServerDownTemplate
        End If

        Return bCheckResult
    End Function

    ''' <summary>
    ''' This is the same as CheckTextDown, but it switches to the Server Up tab when its template is
    ''' empty.
    ''' </summary>
    Private Function CheckTextUp() As Boolean
        Dim bCheckResult As Boolean = CheckEmptyText(txtTextUp)

        If Not bCheckResult Then
            tabTemplates.SelectedTab = tbServerUpTemplate
        End If

        Return bCheckResult
    End Function

#End Region

#Region "Visual style change processing"
    ''' <summary>
    ''' SetVisualStyle is only reached through this event, so the styles are applied only when the
    ''' ribbon form reports a style change.
    ''' </summary>
    Private Sub formEmailSettings_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisualStyleChanged
        SetVisualStyle()
    End Sub

    ''' <summary>
    ''' The form's ribbon style is mapped onto the matching input style for the seven text boxes and
    ''' three buttons. A label colour is then taken from txtFromAddress, read only after its new
    ''' style has been assigned. Office2003 uses its BackColor, while Office2007 and Office2010Blue
    ''' use its ForeColor.
    ''' </summary>
    Private Sub SetVisualStyle()
        Dim c As Color
        ' For any other style no case matches. The controls keep their current style, and c stays
        ' the default Color, which is Color.Empty, before it is applied below.
        Select Case VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2003
                txtFromAddress.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtServerName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtServerPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtUserName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtTextDown.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtTextUp.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                buttonSendTest.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003

                c = txtFromAddress.BackColor
            Case C1.Win.C1Ribbon.VisualStyle.Office2007

                txtFromAddress.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtServerName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtServerPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtUserName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtTextDown.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtTextUp.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                buttonSendTest.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007

                c = txtFromAddress.ForeColor
            Case C1.Win.C1Ribbon.VisualStyle.Office2010Blue
                txtFromAddress.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtServerName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtServerPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtUserName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtTextDown.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                txtTextUp.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
                buttonSendTest.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue

                c = txtFromAddress.ForeColor
        End Select

        ' The group box, the labels and the checkbox all share the single colour chosen above.
        groupEmail.ForeColor = c

        lblFrom.ForeColor = c
        lblServerHost.ForeColor = c
        lblServerPort.ForeColor = c
        chkReqAuth.ForeColor = c
        lblUserName.ForeColor = c
        lblPassword.ForeColor = c
    End Sub

#End Region

#Region "Multilanguage strings"
    ''' <summary>
    ''' Each caption is fetched from MLString by a numeric id together with its English text.
    ''' Because the event below runs this again, an open dialog is retranslated whenever the
    ''' language changes.
    ''' </summary>
    Private Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(67, "Email Settings")
        buttonCancel.Text = MLString.ml_string(38, "Cancel")
        buttonOk.Text = MLString.ml_string(37, "Ok")
        buttonSendTest.Text = MLString.ml_string(251, "Test")

        chkReqAuth.Text = MLString.ml_string(70, "My outgoing server (SMTP) requires authentication")
        groupEmail.Text = MLString.ml_string(68, "Outgoing server settings")
        lblFrom.Text = MLString.ml_string(74, "From address:")
        lblPassword.Text = MLString.ml_string(24, "Password:")
        lblServerHost.Text = MLString.ml_string(73, "Outgoing mail server (SMTP):")
        lblServerPort.Text = MLString.ml_string(72, "Outgoing server port (SMTP):")
        lblUserName.Text = MLString.ml_string(71, "User Name:")
        tbServerDownTemplate.Text = MLString.ml_string(75, "Server down message template")
        tbServerUpTemplate.Text = MLString.ml_string(76, "Server Up message template")
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent must run first, because ml_UpdateControls writes to controls that it
    ''' creates.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ml_UpdateControls()
        ' The handler is attached to a shared event, and no RemoveHandler appears in this class.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

#Region "Test email send"
    Private Sub buttonSendTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSendTest.Click
        SendTestMessage()
    End Sub

    ''' <summary>
    ''' A second dialog asks for the recipient, and nothing is sent unless it returns OK. The values
    ''' used are the current control contents, not the checked ones. For example, port 70000 passes
    ''' CheckServerPort, but the SmtpClient constructor rejects ports above 65535. client then stays
    ''' Nothing, the Catch shows the failure box, and Finally skips Dispose.
    ''' </summary>
    Private Sub SendTestMessage()
        Dim client As Net.Mail.SmtpClient = Nothing
        Dim frmGetAddress As New frmTestAddress()

        If frmGetAddress.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' This is the same form Cursor property that Finally restores through Me.Cursor,
                ' so the wait cursor is undone on success and on failure.
                Cursor = Cursors.WaitCursor

                client = New Net.Mail.SmtpClient(txtServerName.Text, CInt(txtServerPort.Value))
                client.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
                If chkReqAuth.Checked Then
                    ' Without this, no credentials are assigned, and the client sends without
                    ' authenticating.
                    client.Credentials = New Net.NetworkCredential(txtUserName.Text, txtPassword.Text)
                End If
                ' Both the subject and the body put the product name into {0}. The recipient from
                ' frmTestAddress is not checked here, so a malformed address fails inside Send and
                ' ends up in the Catch.
                client.Send(txtFromAddress.Text, _
                            frmGetAddress.TestAddress, _
                            String.Format(MLString.ml_string(254, "Test message from {0}"), My.Application.Info.ProductName), _
                            String.Format(MLString.ml_string(255, "This is test message from {0}"), My.Application.Info.ProductName))

                MsgBox(MLString.ml_string(256, "Test message is sent successfully"), MsgBoxStyle.Information, My.Application.Info.ProductName)
            Catch ex As Exception
                ' Every exception leads to the same generic message. The exception's own details
                ' are not shown.
                MsgBox(MLString.ml_string(257, "Can't send test message"), MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
            Finally
                Me.Cursor = Cursors.Default
                If client IsNot Nothing Then client.Dispose()
            End Try
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' whether or not the user pressed OK.
        frmGetAddress.Dispose()
    End Sub

#End Region

End Class
