' Dialog that takes an SMS key, asks SMSAPI how many credits it holds, and accepts the key only
' when that count is positive. A caller can preset the text box through Key, then read the trimmed
' key and the credits after an OK result.
Partial Public Class formAddSMSKey

    Private _key As String
    Private _credits As Integer
    Private _languageChanged As EventHandler = AddressOf ml_UpdateControls

    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            ' The setter writes only the text box, and the getter returns the field set by
            ' CheckKey, so Key keeps its old value until a check has run.
            txtNewKey.Text = value
        End Set
    End Property

    Public ReadOnly Property Credits() As Integer
        Get
            Return _credits
        End Get
    End Property

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        If CheckKey() = True Then
            ' This is set only after a successful check, so an invalid key leaves the dialog open
            ' for another try.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Function CheckKey() As Boolean
        Dim result As Boolean
        If txtNewKey.Text.Length > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' The text is sent to the check as typed, while the stored key is trimmed. Both fields
            ' are updated even when the key proves invalid.
            _credits = SMSAPI.CheckKey(txtNewKey.Text)
            _key = Trim(txtNewKey.Text)
            result = IIf(_credits > 0, True, False)
            Me.Cursor = Cursors.Default
        Else
            result = False
        End If
        If result = False Then
            MsgBox(MLString.ml_string(188, "The key is invalid"), MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
        End If
        Return result
    End Function

    Private Sub ml_UpdateControls()
        Me.Text = MLString.ml_string(102, "Add SMS Key")
        Me.buttonCancel.Text = MLString.ml_string(38, "Cancel")
        Me.buttonOk.Text = MLString.ml_string(37, "Ok")
        Me.lblNewKey.Text = MLString.ml_string(105, "Please, enter new key:")
    End Sub 'ml_UpdateControls
    
    Public Sub New()
        'add code here if needed
        InitializeComponent()
        ml_UpdateControls()
        AddHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
    End Sub

    Private Sub formAddSMSKey_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
    End Sub

End Class
