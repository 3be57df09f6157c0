' Edits one monitor's settings in a modal dialog: the caller fills the public properties, shows
' the form, and reads the same properties back after an OK result. Most properties read and write
' the controls directly, but MonitoringRules is held in the _rules list and copied into gridRules
' by UpdateRulesGrid after every add, edit, delete or replacement. Choosing a protocol rewrites
' the URL scheme, picks a default port and enables only the fields that protocol uses, and
' registration state can further limit content checking. The OK button closes the dialog only when
' the name, URL and rule checks all pass, and each check leaves its message on the ErrorProvider.
Imports WatchDog.ZALTETIX.Common
Imports C1.Win.C1FlexGrid
Imports WatchDog.ZALTETIX.Application

Public Class formEditMonitor


    ''' <summary>
    ''' The working list of rules behind gridRules. Grid row i+1 shows _rules(i), so the grid must
    ''' be rebuilt after every change to this list.
    ''' </summary>
    Private _rules As List(Of MonitorRuleEx)

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        Me.cbProtocol.VisualStyle = VisualStyle

        'Build combo with protocol list
        BuildListFromDataMap(Me.cbProtocol, getProtocolDataMap())

        ' The list must exist before UpdateRulesGrid, which reads its Count to size the grid.
        _rules = New List(Of MonitorRuleEx)
        UpdateRulesGrid()

        'Subscribe for language changed
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

        ' Any in-cell edit is overwritten by a redraw from _rules, so the grid stays read-only in
        ' effect.
        AddHandler gridRules.AfterEdit, AddressOf gridRules_AfterEdit
    End Sub

#Region "Minitor properties"

    Public Property MonitorName() As String
        Get
            Return Me.txtName.Text
        End Get
        Set(ByVal value As String)
            Me.txtName.Text = value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return Me.txtURL.Text
        End Get
        Set(ByVal value As String)
            Me.txtURL.Text = value
        End Set
    End Property

    Public Property Protocol() As Global.ZALTETIX.Common.MonitorProtocol
        Get
            ' Casts the value behind the selected combo row to the protocol enum. The combo was
            ' filled from getProtocolDataMap in the constructor.
            Return CType(GetSelectedComboValue(cbProtocol), Global.ZALTETIX.Common.MonitorProtocol)
        End Get
        Set(ByVal value As Global.ZALTETIX.Common.MonitorProtocol)
            SelectValueInCombo(cbProtocol, value)
        End Set
    End Property

    Public Property Port() As Integer
        Get
            Return CInt(Me.txtPort.Value)
        End Get
        Set(ByVal value As Integer)
            Me.txtPort.Value = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me.txtLogin.Text
        End Get
        Set(ByVal value As String)
            Me.txtLogin.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me.txtPassword.Text
        End Get
        Set(ByVal value As String)
            Me.txtPassword.Text = value
        End Set
    End Property

    Public Property UsePassive() As Boolean
        Get
            Return Me.chkUsePassive.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkUsePassive.Checked = value
        End Set
    End Property

    Public Property CheckContent() As Boolean
        Get
            Return Me.chkCheckContent.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkCheckContent.Checked = value
            ' Keeps the two alert-mode radios usable only while content checking is on, the same
            ' way the CheckedChanged handler does.
            Me.radioIfChanged.Enabled = value
            Me.radioIfNoChanged.Enabled = value

        End Set
    End Property

    Public Property AlertOnChange() As Boolean
        Get
            ' Only radioIfChanged is read, so False means the "alert if no changes" mode.
            Return Me.radioIfChanged.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Both radios are set explicitly so exactly one is checked whichever way the value
            ' goes.
            If value = True Then
                Me.radioIfChanged.Checked = True
                Me.radioIfNoChanged.Checked = False
            Else
                Me.radioIfChanged.Checked = False
                Me.radioIfNoChanged.Checked = True
            End If
        End Set
    End Property

    Public Property MonitoringRules() As List(Of MonitorRuleEx)
        Get
            Return _rules
        End Get
        Set(ByVal value As List(Of MonitorRuleEx))
            ' A Nothing value is ignored and the current rules are kept. Otherwise the caller's
            ' list object itself becomes _rules, so later adds, edits and deletes in this dialog
            ' change that same list.
            If value Is Nothing = False Then
                _rules = Nothing
                _rules = value
                UpdateRulesGrid()
            End If
        End Set
    End Property

    Public Property Hoster() As String
        Get
            Return Me.txtHoster.Text
        End Get
        Set(ByVal value As String)
            Me.txtHoster.Text = value
        End Set
    End Property

    Public Property MonitorEnabled() As Boolean
        Get
            Return Me.chkEnabled.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkEnabled.Checked = value
        End Set
    End Property

#End Region

#Region "Controls events"

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' And, not AndAlso, so all three checks run and each one sets or clears its error marker.
        ' If any check fails, DialogResult stays unset and the dialog remains open.
        If (CheckName() And CheckURL() And CheckRules()) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#Region "Connection params"
    ''' <summary>
    ''' A protocol change first fixes the URL scheme and then derives the port from that updated
    ''' URL. This order matters because SetDefaultPort parses txtURL.Text.
    ''' </summary>
    Private Sub cbService_RowChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbProtocol.RowChange
        UpdateSchema()
        SetDefaultPort()
    End Sub

    Private Sub UpdateSchema()
        Select Case Me.cbProtocol.Text.ToLower
            Case "http", "https", "ftp"
                If Me.txtURL.Text.Length > 0 And Me.txtURL.Text.Contains("://") Then
                    Me.txtURL.Text = Me.txtURL.Text.Substring(Me.txtURL.Text.IndexOf("://") + 3)
                End If
                Me.txtURL.Text = Me.cbProtocol.Text.ToLower & "://" & Me.txtURL.Text
            Case Else
                If Me.txtURL.Text.Length > 0 And Me.txtURL.Text.Contains("://") Then
                    Me.txtURL.Text = Me.txtURL.Text.Substring(Me.txtURL.Text.IndexOf("://") + 3)
                End If
        End Select
    End Sub

    Private Sub SetDefaultPort()
        ' A URL that Uri rejects leaves uri as Nothing, and the protocol's fixed default port is
        ' used instead.
        Dim uri As Uri = Nothing
        Try
            uri = New Uri(Me.txtURL.Text)
        Catch ex As Exception
            uri = Nothing
        End Try

        ' Passive mode is reset here and turned back on only in the ftp branch.
        Me.chkUsePassive.Enabled = False
        Select Case Me.cbProtocol.Text.ToLower
            Case "http", "https"
                If uri Is Nothing Then
                    Me.txtPort.Value = 80
                Else
                    Me.txtPort.Value = uri.Port
                End If
                Me.txtPort.Enabled = False
                Me.txtLogin.Enabled = True
                Me.txtPassword.Enabled = True
                Me.chkCheckContent.Enabled = True
            Case "ftp"
                If uri Is Nothing Then
                    Me.txtPort.Value = 21
                Else
                    Me.txtPort.Value = uri.Port
                End If
                Me.txtPort.Enabled = False
                Me.txtLogin.Enabled = True
                Me.txtPassword.Enabled = True
                Me.chkUsePassive.Enabled = True
                Me.chkCheckContent.Enabled = True

            Case "smtp"
                Me.txtPort.Value = 25
                Me.txtPort.Enabled = True
                Me.txtLogin.Enabled = True
                Me.txtPassword.Enabled = True
                Me.chkCheckContent.Enabled = False
            Case "pop3"
                Me.txtPort.Value = 110
                Me.txtPort.Enabled = True
                Me.txtLogin.Enabled = True
                Me.txtPassword.Enabled = True
                Me.chkCheckContent.Enabled = False
            Case "dns"
                Me.txtPort.Value = 53
                Me.txtPort.Enabled = False
                Me.txtLogin.Enabled = False
                Me.txtPassword.Enabled = False
                Me.chkCheckContent.Enabled = False
            ' Ping leaves the port value as it was and only disables the port box.
            Case "ping"
                Me.txtPort.Enabled = False
                Me.txtLogin.Enabled = False
                Me.txtPassword.Enabled = False
                Me.chkCheckContent.Enabled = False
            ' Unknown protocols keep the current login and password enablement and let the user
            ' type a port.
            Case Else
                Me.txtPort.Enabled = True
                Me.chkCheckContent.Enabled = False
        End Select

        ' Must come after the Select, because several branches above enable content checking
        ' again.
        RestrictContentChecking()

    End Sub

#End Region

#Region "Rules"

    Private Sub UpdateRulesGrid()
        ' Row 0 is the header row. With 3 rules the grid gets 4 rows, and rules go in rows 1 to 3.
        Dim crow As Int32 = 1
        Me.gridRules.Rows.Count = _rules.Count + 1
        For Each rule In _rules
            With Me.gridRules.Rows(crow)
                .Item("StartTime") = rule.StartTime.ToString
                .Item("EndTime") = rule.EndTime.ToString
                .Item("Period") = rule.CheckPeriod
                ' Cells are addressed by column key, so these keys must match the column names
                ' that InitGridHeader captions.
                .Item("WeekDays") = WeekdaysToString(rule.WeekDays)
            End With
            crow += 1
        Next
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of abbreviated day names for each flag set in days, in
    ''' Monday-to-Sunday order. WeekdayName(1, True, X) returns the abbreviated name of day X
    ''' itself, because day 1 of a week that starts on X is X. For example, Monday Or Friday gives
    ''' "Mon,Fri" in an English culture, and no flags give an empty string.
    ''' </summary>
    Private Function WeekdaysToString(ByVal days As Global.ZALTETIX.Common.WeekDays) As String
        Dim dinfo As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim sbDays As New System.Text.StringBuilder
        If (days And Global.ZALTETIX.Common.WeekDays.Monday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Monday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Tuesday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Tuesday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Wednesday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Wednesday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Thursday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Thursday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Friday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Friday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Saturday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Saturday)) : sbDays.Append(","c)
        If (days And Global.ZALTETIX.Common.WeekDays.Sunday) <> 0 Then sbDays.Append(WeekdayName(1, True, FirstDayOfWeek.Sunday)) : sbDays.Append(","c)
        ' Drops the trailing comma left by the last appended day.
        If sbDays.Length > 1 Then
            sbDays.Length -= 1
        End If
        Return sbDays.ToString
    End Function

    Private Sub gridRules_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' Rules are changed through the rule dialog; the grid keeps showing what they hold.
        UpdateRulesGrid()
    End Sub

    Private Sub gridRules_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRules.DoubleClick
        EditRule()
    End Sub

    Private Sub gridRules_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRules.RowColChange
        Dim enable As Boolean = False
        ' Edit and Delete work only while a data row is current, meaning a row below the fixed
        ' header and inside the row count.
        If Me.gridRules.Row >= Me.gridRules.Rows.Fixed And Me.gridRules.Row < Me.gridRules.Rows.Count Then
            enable = True
        Else
            enable = False
        End If
        Me.buttonEditRule.Enabled = enable
        Me.buttonDeleteRule.Enabled = enable
    End Sub

    ''' <summary>
    ''' Copies every rule field into the rule dialog. Together with StoreRule, which copies them
    ''' back, this is the full set of fields the dialog edits, so a new rule field needs a line in
    ''' both methods.
    ''' </summary>
    Private Sub LoadRule(ByVal f As formEditRule, ByVal rule As MonitorRuleEx)
        f.RuleEnabled = rule.Enabled
        f.RuleName = rule.Name
        f.StartTime = rule.StartTime
        f.EndTime = rule.EndTime
        f.CheckPeriod = rule.CheckPeriod
        f.Weekdays = rule.WeekDays
        f.SendAfter = rule.SendAfter
        f.AlertType = rule.AlertType

        f.Email = rule.Email
        f.Phone = rule.Phone

        f.EmailTextDown = rule.EmailTextDown
        f.EmailTextUp = rule.EmailTextUp
        f.SMSTextDown = rule.SMSTextDown
        f.SMSTextUp = rule.SMSTextUp
        f.PopupTextDown = rule.PopupTextDown
        f.PopupTextUp = rule.PopupTextUp

    End Sub

    ''' <summary>
    ''' Writes the dialog's values onto an existing rule object. This is used both for editing a
    ''' rule in place and for filling a newly created rule.
    ''' </summary>
    Private Sub StoreRule(ByVal f As formEditRule, ByVal rule As MonitorRuleEx)
        rule.Enabled = f.RuleEnabled
        rule.Name = f.RuleName
        rule.StartTime = f.StartTime
        rule.EndTime = f.EndTime
        rule.CheckPeriod = f.CheckPeriod
        rule.WeekDays = f.Weekdays
        rule.SendAfter = f.SendAfter
        rule.AlertType = f.AlertType

        rule.Email = f.Email
        rule.Phone = f.Phone

        rule.EmailTextDown = f.EmailTextDown
        rule.EmailTextUp = f.EmailTextUp
        rule.SMSTextDown = f.SMSTextDown
        rule.SMSTextUp = f.SMSTextUp
        rule.PopupTextDown = f.PopupTextDown
        rule.PopupTextUp = f.PopupTextUp
    End Sub

    Private Sub EditRule()
        Dim crow As Int32 = Me.gridRules.Row
        Dim f As formEditRule


        ' Grid row crow maps to _rules(crow - 1) because of the single header row. For example,
        ' selecting grid row 2 edits the second rule.
        If Me.gridRules.Row < Me.gridRules.Rows.Count And Me.gridRules.Row >= Me.gridRules.Rows.Fixed Then
            Dim rule As MonitorRuleEx = _rules.Item(crow - 1)
            f = New formEditRule
            f.VisualStyle = VisualStyle
            f.Text = MLString.ml_string(233, "Edit rule")
            LoadRule(f, rule)

            ' The rule is changed only on OK. A cancelled dialog leaves it untouched, because
            ' LoadRule only copied values out of it.
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                StoreRule(f, rule)
                UpdateRulesGrid()
            End If
            f.Dispose()
        End If

    End Sub

    Private Sub AddRule()
        Dim f As New formEditRule
        f.VisualStyle = VisualStyle
        ' The rule object is created and added only when the dialog returns OK, so cancelling adds
        ' nothing.
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim rule As New MonitorRuleEx
            StoreRule(f, rule)
            _rules.Add(rule)
            UpdateRulesGrid()
        End If
    End Sub

    Private Sub DeleteRule()
        Dim crow As Int32 = Me.gridRules.Row
        ' Applies the same data-row range test as EditRule, then asks for confirmation before
        ' removing the rule at the mapped index crow - 1.
        If Me.gridRules.Row < Me.gridRules.Rows.Count And Me.gridRules.Row >= Me.gridRules.Rows.Fixed Then
            If MsgBox(MLString.ml_string(209, "Are you sure to delete selected rule?"), MsgBoxStyle.YesNo, MLString.ml_string(210, "Delete monitoring rule")) = MsgBoxResult.Yes Then
                _rules.RemoveAt(crow - 1)
                UpdateRulesGrid()
            End If
        End If
    End Sub

    Private Sub buttonAddRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAddRule.Click
        AddRule()
    End Sub

    Private Sub buttonEditRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonEditRule.Click
        EditRule()
    End Sub

    Private Sub buttonDeleteRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDeleteRule.Click
        DeleteRule()
    End Sub

#End Region

#End Region

#Region "Controls validation"

    Private Sub chkCheckContent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCheckContent.CheckedChanged
        Me.radioIfChanged.Enabled = Me.chkCheckContent.Checked
        Me.radioIfNoChanged.Enabled = Me.chkCheckContent.Checked
    End Sub

    ''' <summary>
    ''' Validated handlers show the error marker as soon as the user leaves a field, without waiting
    ''' for OK.
    ''' </summary>
    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        CheckName()
    End Sub

    Private Sub txtURL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtURL.Validated
        CheckURL()
    End Sub

    Private Sub gridRules_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRules.Validated
        CheckRules()
    End Sub

    Private Function CheckName() As Boolean
        ' Only an empty name fails. A name made of spaces has a length above zero and passes.
        Dim bResult As Boolean = Me.txtName.Text.Length > 0

        If bResult = False Then
            ErrorProvider.SetError(Me.txtName, MLString.ml_string(211, "The name can not be empty"))
        Else
            ErrorProvider.SetError(Me.txtName, "")
        End If

        Return bResult

    End Function

    Private Function CheckURL() As Boolean
        Dim bResult As Boolean

        Dim uri As Uri = Nothing

        If Me.txtURL.Text.Length > 0 Then
            Try
                ' Only http, https and ftp URLs are parsed. Any other protocol accepts any
                ' non-empty text, such as a bare host name.
                Select Case Me.cbProtocol.Text.ToLower
                    Case "http", "https", "ftp"
                        Try
                            uri = New Uri(Me.txtURL.Text)
                        Catch ex As Exception
                            If Me.txtURL.Text.ToLower.StartsWith(Me.cbProtocol.Text.ToLower) = False Then
                                Me.txtURL.Text = Me.cbProtocol.Text.ToLower & "://" & Me.txtURL.Text
                            End If
                        End Try

                        If Not uri Is Nothing And uri.Scheme.ToLower = Me.cbProtocol.Text.ToLower Then
                            Me.txtPort.Value = uri.Port
                            ErrorProvider.SetError(Me.txtURL, "")
                            Return True
                        Else
                            ErrorProvider.SetError(Me.txtURL, MLString.ml_string(212, "The URL protocol is invalid"))
                            Return False
                        End If

                    Case Else
                        ErrorProvider.SetError(Me.txtURL, "")
                        Return True
                End Select

            Catch ex As Exception
                ErrorProvider.SetError(Me.txtURL, MLString.ml_string(213, "The URL is not properly formated"))
                Return False
            End Try
        Else
            ErrorProvider.SetError(Me.txtURL, MLString.ml_string(214, "The URL can not be empty"))
            Return False
        End If

    End Function

    Private Function CheckRules() As Boolean
        ' At least one rule is required before the monitor can be saved.
        Dim bResult As Boolean = _rules.Count > 0

        If bResult = False Then
            ErrorProvider.SetError(Me.gridRules, MLString.ml_string(215, "Please, specify one or more monitoring rules"))
        Else
            ErrorProvider.SetError(Me.gridRules, "")
        End If

        Return bResult
    End Function

#End Region

#Region "Form initialization"

    Private Sub formEditMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitGridHeader()

        ' Unregistered copies cannot use content checking: the box is cleared and locked as the
        ' form loads, whatever value CheckContent was given earlier.
        If mainForm.reg.IsRegistered() Then
            chkCheckContent.Enabled = True
        Else
            chkCheckContent.Checked = False
            chkCheckContent.Enabled = False
        End If
    End Sub

    Private Sub RestrictContentChecking()
        ' This acts only when the box is currently enabled, so it undoes the enabling done by
        ' SetDefaultPort for unregistered copies and otherwise changes nothing.
        If (mainForm.reg.IsRegistered() = False And chkCheckContent.Enabled = True) Then
            chkCheckContent.Checked = False
            chkCheckContent.Enabled = False
        End If
    End Sub

    Private Sub formEditMonitor_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisualStyleChanged
        Me.SetVisualStyle()
    End Sub

    ''' <summary>
    ''' Maps the form's ribbon style to the matching style enum of each control library, then
    ''' recolors the plain labels and group boxes to fit it. With a style other than the three
    ''' listed, clrText and clrBackground keep their default empty Color values.
    ''' </summary>
    Private Sub SetVisualStyle()
        Dim clrText As System.Drawing.Color
        Dim clrBackground As System.Drawing.Color
        Select Case Me.VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                Me.txtName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.txtURL.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.cbProtocol.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Black
                Me.txtPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.txtLogin.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.txtHoster.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.buttonAddRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.buttonEditRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.buttonDeleteRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.gridRules.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
                Me.buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black
                Me.buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Black

                ' The Black style takes the label text color from the text box background, so
                ' labels stay light on the dark theme. Blue and Silver use the text box foreground
                ' instead.
                clrText = Me.txtName.BackColor
                clrBackground = Me.BackColor
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                Me.txtName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.txtURL.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.cbProtocol.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Blue
                Me.txtPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.txtLogin.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.txtHoster.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.buttonAddRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.buttonEditRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.buttonDeleteRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.gridRules.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                Me.buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
                Me.buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue

                clrText = Me.txtName.ForeColor
                clrBackground = Me.BackColor
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                Me.txtName.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.txtURL.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.cbProtocol.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Silver
                Me.txtPort.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.txtLogin.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.txtPassword.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.txtHoster.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver

                Me.buttonAddRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.buttonEditRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.buttonDeleteRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.gridRules.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
                Me.buttonOk.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                Me.buttonCancel.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Silver
                clrText = Me.txtName.ForeColor
                clrBackground = Me.BackColor
        End Select
        lblName.ForeColor = clrText
        lblHost.ForeColor = clrText
        lblProtocol.ForeColor = clrText
        lblPort.ForeColor = clrText
        lblLogin.ForeColor = clrText
        lblPassword.ForeColor = clrText
        chkUsePassive.ForeColor = clrText
        chkCheckContent.ForeColor = clrText
        radioIfChanged.ForeColor = clrText
        radioIfNoChanged.ForeColor = clrText
        lblHoster.ForeColor = clrText
        chkEnabled.ForeColor = clrText
        ' The connection group caption always uses the text box background color, whatever the
        ' style.
        groupConnection.ForeColor = Me.txtName.BackColor
        groupCheckContent.ForeColor = clrText
        groupCheckContent.BackColor = clrBackground
        groupRules.ForeColor = clrText
    End Sub

    ''' <summary>
    ''' Each string is looked up by numeric id, and the second argument is the text used when no
    ''' translation is found. This is also the LanguageChanged handler, so every localized control
    ''' text set here is refreshed on a language switch.
    ''' </summary>
    Private Sub ml_UpdateControls()
        Me.buttonAddRule.Text = MLString.ml_string(35, "Add")
        Me.tooltip.SetToolTip(Me.buttonAddRule, MLString.ml_string(289, "<table><tr>"))
        Me.buttonCancel.Text = MLString.ml_string(38, "Cancel")
        Me.tooltip.SetToolTip(Me.buttonCancel, MLString.ml_string(292, "<table><tr>"))
        Me.buttonDeleteRule.Text = MLString.ml_string(33, "Delete")
        Me.tooltip.SetToolTip(Me.buttonDeleteRule, MLString.ml_string(287, "<table><tr>"))
        Me.buttonEditRule.Text = MLString.ml_string(34, "Edit")
        Me.tooltip.SetToolTip(Me.buttonEditRule, MLString.ml_string(288, "<table><tr>"))
        Me.buttonOk.Text = MLString.ml_string(37, "Ok")
        Me.tooltip.SetToolTip(Me.buttonOk, MLString.ml_string(291, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.cbProtocol, MLString.ml_string(31, "<table><tr>"))
        Me.chkCheckContent.Text = MLString.ml_string(17, "Check content")
        Me.tooltip.SetToolTip(Me.chkCheckContent, MLString.ml_string(283, "<table><tr>"))
        Me.chkEnabled.Text = MLString.ml_string(21, "Enabled")
        Me.tooltip.SetToolTip(Me.chkEnabled, MLString.ml_string(285, "<table><tr>"))
        Me.chkUsePassive.Text = MLString.ml_string(20, "Use passive")
        Me.tooltip.SetToolTip(Me.gridRules, MLString.ml_string(290, "<table><tr>"))
        Me.groupConnection.Text = MLString.ml_string(16, "Monitor")
        Me.groupRules.Text = MLString.ml_string(32, "Monitoring rules and alerts")
        Me.lblHost.Text = MLString.ml_string(30, "URL:")
        Me.lblHoster.Text = MLString.ml_string(15, "Hoster:")
        Me.lblLogin.Text = MLString.ml_string(14, "Username:")
        Me.lblName.Text = MLString.ml_string(22, "Name:")
        Me.lblPassword.Text = MLString.ml_string(24, "Password:")
        Me.lblPort.Text = MLString.ml_string(13, "Port:")
        Me.lblProtocol.Text = MLString.ml_string(12, "Protocol:")
        Me.radioIfChanged.Text = MLString.ml_string(19, "alert if changed")
        Me.radioIfNoChanged.Text = MLString.ml_string(18, "alert if no changes")
        Me.tooltip.SetToolTip(Me.txtHoster, MLString.ml_string(284, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.txtLogin, MLString.ml_string(25, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.txtName, MLString.ml_string(286, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.txtPassword, MLString.ml_string(23, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.txtPort, MLString.ml_string(26, "<table><tr>"))
        Me.tooltip.SetToolTip(Me.txtURL, MLString.ml_string(29, "<table><tr>"))

    End Sub

    ''' <summary>
    ''' Captions are set by column key at load time, using the same keys that UpdateRulesGrid writes
    ''' into.
    ''' </summary>
    Private Sub InitGridHeader()
        With Me.gridRules
            .Cols("StartTime").Caption = MLString.ml_string(273, "Start Time")
            .Cols("EndTime").Caption = MLString.ml_string(274, "End Time")
            .Cols("Period").Caption = MLString.ml_string(275, "Period")
            .Cols("WeekDays").Caption = MLString.ml_string(276, "Week Days")
        End With
    End Sub

#End Region

End Class
