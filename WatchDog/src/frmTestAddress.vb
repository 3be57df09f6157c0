''' <summary>
''' A dialog that asks for an e-mail address for a test message, checks it when the user leaves the
''' box and again on OK, and saves an accepted address to the application settings. The constructor
''' sets localized captions, and Load fills an empty box from the saved setting.
''' </summary>
Public Class frmTestAddress

    Public Property TestAddress() As String
        Get
            Return txtAddress.Text
        End Get
        Set(ByVal value As String)
            txtAddress.Text = value
        End Set
    End Property

    Private Sub txtAddress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddress.Validated
        errProvider.SetError(txtAddress, "")
    End Sub

    Private Sub txtAddress_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAddress.Validating
        ValidateEmail()
    End Sub

    ''' <summary>
    ''' Shared by the Validating handler and the OK button. On failure it selects the whole text and
    ''' shows the message beside the box.
    ''' </summary>
    Private Function ValidateEmail() As Boolean
        Dim msg As String = String.Empty
        If Not ValidEmailAddress(txtAddress.Text, msg) Then
            txtAddress.Select(0, txtAddress.Text.Length)
            errProvider.SetError(txtAddress, msg)
            Return False
        End If
        Return True
    End Function

    Private Function ValidEmailAddress(ByVal emailAddress As String, ByRef errorMessage As String) As Boolean

        ' This checks the box text rather than the parameter, but every call here passes the box
        ' text.
        If txtAddress.Text.Length = 0 Then
            errorMessage = MLString.ml_string(261, "E-mail address is required.")
            Return False
        End If

        If emailAddress.IndexOf("@") > -1 Then
            If emailAddress.IndexOf(".", emailAddress.IndexOf("@")) > emailAddress.IndexOf("@") Then
                errorMessage = ""
                Return True
            End If
        End If

        'Email address is not valid
        errorMessage = MLString.ml_string(263, "E-mail address must be valid e-mail address format.") + Chr(13) + _
                       MLString.ml_string(264, "For example 'someone@example.com' ")
        Return False
    End Function

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        If Not ValidateEmail() Then
            ' Setting None keeps the dialog open so the address can be corrected.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            txtAddress.Focus()
        Else
            ' The setting is saved before closing so that a later Load can reuse it.
            My.Settings.TestEmailAddress = txtAddress.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub frmTestAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs when the form is first shown; the saved address fills the box only when no
        ' value was set through TestAddress before then.
        If txtAddress.Text.Length = 0 Then txtAddress.Text = My.Settings.TestEmailAddress
    End Sub

    Private Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(252, "Send test message")
        Me.buttonCancel.Text = MLString.ml_string(38, "Cancel")
        Me.buttonOk.Text = MLString.ml_string(37, "Ok")
        Me.lblAddress.Text = MLString.ml_string(253, "Enter email to send test message:")
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()

    End Sub

End Class
