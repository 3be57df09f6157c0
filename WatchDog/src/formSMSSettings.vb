''' <summary>
''' Manages a grid of SMS keys and their credit counts, where grid row 0 is the header, so key index
''' i sits in grid row i+1. Keys come from the add dialog and from a browser form through the key
''' store callback, which hands StoreKeys lines of "key:credits" text. Both paths go through AddKey,
''' which overwrites the credits of a row with the same key or appends a new row. The form keeps a
''' single browser, created when Buy is first clicked and dropped on Detach or on close. The form
''' subscribes to language changes in its constructor and unsubscribes when it closes.
''' </summary>
Public Class formSMSSettings
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    Implements ZALTETIX.Application.KeyStoreCallBack
#Region "Key Info"
    Structure SMSKey
        Public Key As String
        Public Credits As Integer
        Public Sub New(ByVal aKey As String, ByVal aCredits As Integer)
            Key = aKey
            Credits = aCredits
        End Sub
    End Structure
    ''' <summary>
    ''' Leaves out the header row, so a grid with 4 rows reports 3 keys.
    ''' </summary>
    Public ReadOnly Property KeysCount() As Integer
        Get
            Return gridKeys.Rows.Count - 1
        End Get
    End Property
    ''' <summary>
    ''' Index 0 reads grid row 1. An index outside 0..KeysCount-1 skips the Return and yields the
    ''' structure's default value: a Nothing key and 0 credits.
    ''' </summary>
    Default Public ReadOnly Property Key(ByVal Index As Integer) As SMSKey
        Get
            If Index + 1 < gridKeys.Rows.Count And Index >= 0 Then
                Return New SMSKey(CStr(gridKeys.Rows(Index + 1).Item("Key")), CInt(gridKeys.Rows(Index + 1).Item("Credits")))
            End If
        End Get
    End Property

    Public Sub AddKey(ByVal key As SMSKey)
        ' Searches from the first data row for a full, case-insensitive match without wrapping,
        ' and returns a negative value when nothing matches.
        Dim row As Integer = gridKeys.FindRow(key.Key, 1, 0, False, True, False)
        ' A match updates that row in place. Adding "A" with 5 credits when "A" with 3 is listed
        ' leaves a single row holding 5.
        With If(row > 0, gridKeys.Rows(row), gridKeys.Rows.Add())
            .Item("Key") = key.Key
            .Item("Credits") = key.Credits
        End With
        ' Delete is enabled only while a data row, not the header, is current.
        buttonDelete.Enabled = gridKeys.Row > 0
    End Sub

    Private Sub buttonBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonBuy.Click
        ' The browser is created once and reused. It is given this form as the key store callback
        ' it reports to.
        If _navigation Is Nothing Then
            _navigation = New formBrowser()
            _navigation.KeyStoreForm = Me
        End If
        _navigation.URL = My.Settings.BuySMSURL
        _navigation.VisualStyle = Me.VisualStyle
        _navigation.Show()
    End Sub

    Public Sub StoreKeys(ByVal keys As String) Implements ZALTETIX.Application.KeyStoreCallBack.StoreKeys
        Try
            Dim tokens(), newToken() As String
            ' Splits the text on CRLF and drops blank lines. "ABC:10" becomes key ABC with 10
            ' credits. A line without a colon is skipped, and text after a second colon is
            ' ignored. A non-numeric credit count makes Integer.Parse throw, which ends the loop;
            ' lines already handled stay added.
            For Each token As String In keys.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                newToken = token.Split(":"c)
                If newToken.Length > 1 Then
                    AddKey(New SMSKey(newToken(0), Integer.Parse(newToken(1))))
                End If
            Next
        Catch ex As Exception
        Finally
            ' Runs whether or not parsing failed, so columns and rows fit whatever was added.
            gridKeys.AutoSizeCols()
            gridKeys.AutoSizeRows()
        End Try
    End Sub

    Public Sub URLChanged(ByVal url As String) Implements ZALTETIX.Application.KeyStoreCallBack.URLChanged

    End Sub
    Dim _navigation As formBrowser
    ''' <summary>
    ''' This one delegate is added in the constructor and removed in FormClosed.
    ''' </summary>
    Private _languageChanged As EventHandler = AddressOf Me.ml_UpdateControls
    ''' <summary>
    ''' With the reference cleared, the next Buy click creates a new browser.
    ''' </summary>
    Public Sub Detach() Implements ZALTETIX.Application.KeyStoreCallBack.Detach
        _navigation = Nothing
    End Sub
#End Region


    Private Sub formSMSSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not _navigation Is Nothing Then
            _navigation.Close()
            _navigation = Nothing
        End If
        ' The event is static. Without this, it would keep the closed form alive and keep calling
        ' ml_UpdateControls on it.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
    End Sub

    Private Sub formSMSSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Column captions are set only here, not in ml_UpdateControls, so a later language change
        ' does not update them.
        InitGridHeader()
    End Sub
    Private Sub formSMSSettings_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisualStyleChanged
        SetVisualStyle()
    End Sub
    ''' <summary>
    ''' Maps the three Office 2007 ribbon styles onto each control's own style enum. Any other style
    ''' leaves the controls unchanged.
    ''' </summary>
    Private Sub SetVisualStyle()
        Select Case Me.VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                buttonAdd.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                buttonDelete.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                buttonBuy.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                gridKeys.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                buttonAdd.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                buttonDelete.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                buttonBuy.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                gridKeys.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                buttonAdd.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                buttonDelete.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                buttonBuy.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                gridKeys.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
                buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
        End Select
    End Sub

    Private Sub buttonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAdd.Click
        Dim dialog As New formAddSMSKey

        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            AddKey(New SMSKey(dialog.Key, dialog.Credits))
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after its values are read.
        dialog.Dispose()
        dialog = Nothing
    End Sub

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' Setting DialogResult closes the form when it is shown modally.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub buttonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDelete.Click
        ' Row is 0 on the header and negative when nothing is selected, and neither may be
        ' removed.
        If gridKeys.Row > 0 Then
            DeleteKey()
        End If
    End Sub
    Private Sub DeleteKey()
        gridKeys.Rows.Remove(gridKeys.Row)
    End Sub
    Private Sub gridKeys_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridKeys.RowColChange
        buttonDelete.Enabled = gridKeys.Row > 0
    End Sub


    ''' <summary>
    ''' Called once from the constructor and again on every LanguageChanged event, to refresh the
    ''' title and button captions.
    ''' </summary>
    Private Sub ml_UpdateControls()
        Text = MLString.ml_string(77, "SMS Settings")

        buttonAdd.Text = MLString.ml_string(35, "Add")
        buttonBuy.Text = MLString.ml_string(78, "Buy")
        buttonCancel.Text = MLString.ml_string(38, "Cancel")
        buttonDelete.Text = MLString.ml_string(33, "Delete")
        buttonOk.Text = MLString.ml_string(37, "Ok")

    End Sub
    Private Sub InitGridHeader()
        With gridKeys
            .Cols("Key").Caption = MLString.ml_string(280, "Key")
            .Cols("Credits").Caption = MLString.ml_string(281, "Credits")
        End With
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        ' Subscribes after the first caption refresh. FormClosed removes this handler.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, _languageChanged
    End Sub
End Class
