''' <summary>
''' Dialog that collects a registration name, email and activation key and hands them to
''' mainForm.reg.Register for checking. Its text boxes and buttons are kept in the same visual style
''' as the form itself, and that style is re-applied whenever the form's style changes. The group
''' and label text colour is copied from the name box so it matches the active style. Captions come
''' from ml_string lookups, filled at construction and again on every language change. A successful
''' registration closes the dialog with an OK result, while a failed one leaves it open with a
''' warning.
''' </summary>
Public Class formRegister

    Private Sub formRegister_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisualStyleChanged
        SetVisualStyle()
    End Sub

    Private Sub SetVisualStyle()
        Dim foreColor As Drawing.Color

        ' Each of the three form styles is mapped to the input style of the same name. The colour
        ' is read only after the name box has been restyled, so the group and labels take whatever
        ' colour that style gives it. Any other style leaves foreColor at its default value.
        Select Case MyBase.VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007
                txtRegistrationName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtEmail.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                txtKey.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007
                foreColor = txtRegistrationName.ForeColor
            Case C1.Win.C1Ribbon.VisualStyle.System
                txtRegistrationName.VisualStyle = C1.Win.C1Input.VisualStyle.System
                txtEmail.VisualStyle = C1.Win.C1Input.VisualStyle.System
                txtKey.VisualStyle = C1.Win.C1Input.VisualStyle.System
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.System
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.System
                foreColor = txtRegistrationName.ForeColor
            Case C1.Win.C1Ribbon.VisualStyle.Office2003
                txtRegistrationName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtEmail.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                txtKey.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2003
                foreColor = txtRegistrationName.ForeColor
        End Select

        groupRegInfo.ForeColor = foreColor
        lblRegistrationName.ForeColor = foreColor
        lblEmail.ForeColor = foreColor
        lblKey.ForeColor = foreColor
    End Sub

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' Setting DialogResult closes a modally shown form and returns OK to the caller. On
        ' failure it stays unset, so the user can correct the fields and try again.
        If mainForm.reg.Register(txtKey.Text, txtEmail.Text, txtRegistrationName.Text, "-") Then
            MsgBox(ml_string(222, "Thank you for registration!"), MsgBoxStyle.Information, My.Application.Info.ProductName)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            MsgBox(ml_string(223, "Sorry, the registration information is invalid!"), MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
        End If
    End Sub

    ''' <summary>
    ''' Each caption is looked up by its numeric text id, with the literal passed alongside it. Keep
    ''' each id paired with its own caption when editing.
    ''' </summary>
    Private Sub ml_UpdateControls()
        ' Form
        Me.Text = ml_string(164, "Register")

        ' Buttons
        Me.buttonCancel.Text = ml_string(38, "Cancel")
        Me.buttonOk.Text = ml_string(37, "Ok")
        Me.buttonOrderOnline.Text = ml_string(282, "Order online...")

        ' Group
        Me.groupRegInfo.Text = ml_string(165, "Registration information")

        ' Labels
        Me.lblEmail.Text = ml_string(167, "Registration email:")
        Me.lblKey.Text = ml_string(166, "Activation Key:")
        Me.lblRegistrationName.Text = ml_string(168, "Registration name:")
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'multilanguage support
        ml_UpdateControls()
        ' The captions are set after InitializeComponent because the controls only exist from that
        ' point. The LanguageChanged subscription re-runs the same update, so captions switch
        ' while the dialog is open.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub buttonOrderOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOrderOnline.Click
        RegNowAff.OrderOnline()
    End Sub
End Class
