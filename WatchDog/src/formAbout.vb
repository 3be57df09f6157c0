' Fills the About dialog with localized captions, then puts the version, the registered name and
' the option status into the info label's template. The constructor loads that template before
' Load reads it back. The language-change handler is removed on close.
Imports System

Partial Public Class formAbout
	''' <summary>
	''' Kept in a field so that AddHandler and RemoveHandler receive the same delegate instance.
	''' </summary>
	Private _languageChanged As EventHandler = AddressOf ml_UpdateControls

	Private Sub formAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim l_Text As String = labelInfo.Text
		l_Text = l_Text.Replace("{version}", My.Application.Info.Version.ToString)
		l_Text = l_Text.Replace("{regname}", IIf(mainForm.reg.IsRegistered(), mainForm.reg.RegisteredName, "not registered"))
		l_Text = l_Text.Replace("{options}", IIf(mainForm.reg.IsRegistered(), MLString.ml_string(230, "all options are enabled"), MLString.ml_string(231, "some options are disabled")))

		labelInfo.Text = l_Text
	End Sub

	Private Sub ml_UpdateControls()
		Me.Text = MLString.ml_string(108, "About")
		Me.buttonClose.Text = MLString.ml_string(110, "Close")
		Me.labelInfo.Text = MLString.ml_string(109, "<style>")
	End Sub 'ml_UpdateControls

	Public Sub New()
		'add code here if needed
		InitializeComponent()
		ml_UpdateControls()
		AddHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
	End Sub

	Private Sub formAbout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		RemoveHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
	End Sub
End Class
