''' <summary>
''' Edits one monitoring rule in a dialog. The caller sets the public properties, shows the form and
''' reads them back after OK, and each property reads or writes its control directly. Weekday and
''' alert choices are bit flags carried in the check box Tags. GetFlags and SetFlags convert between
''' flags and box states, and alert bits with no box are held in _otherAlerts so that a load and
''' save keeps them. The Weekdays and AlertType setters and ml_UpdateControls all walk the box
''' arrays, so the constructor must fill both arrays first.
''' </summary>
Public Class formEditRule

    Private _weekdayBoxes() As CheckBox
    Private _alertBoxes() As CheckBox
    ' AlertType bits this dialog has no box for (phone call, messengers) are kept as loaded.
    Private _otherAlerts As Integer

    Public Sub New()
        InitializeComponent()
        ' Array order does not matter for the flags, because each box carries its own flag in Tag;
        ' it only sets the order in which boxes are visited.
        _weekdayBoxes = New CheckBox() {chkMonday, chkTuesday, chkWednesday, chkThursday, chkFriday, chkSaturday, chkSunday}
        _alertBoxes = New CheckBox() {chkAlertEmail, chkAlertSMS, chkAlertPopup}
        ' A new rule covers the whole day: 00:00 to 23:59.
        StartTime = TimeSpan.Zero
        EndTime = New TimeSpan(23, 59, 0)
        ' Captions come last because the weekday captions need _weekdayBoxes.
        ml_UpdateControls()
    End Sub

#Region "Rule properties"

    Public Property RuleEnabled() As Boolean
        Get
            Return chkEnabled.Checked
        End Get
        Set(ByVal value As Boolean)
            chkEnabled.Checked = value
        End Set
    End Property

    Public Property RuleName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Times of day to the minute; seconds are dropped.
    ''' </summary>
    Public Property StartTime() As TimeSpan
        Get
            ' The picker's date part and seconds are ignored, so a picker showing 08:30:45 reads
            ' back as 08:30:00.
            Return New TimeSpan(dtStartTime.Value.Hour, dtStartTime.Value.Minute, 0)
        End Get
        Set(ByVal value As TimeSpan)
            ' Only Hours and Minutes are kept, so a whole day is dropped: 1.02:30:00 becomes 02:30
            ' today.
            dtStartTime.Value = Date.Today.Add(New TimeSpan(value.Hours, value.Minutes, 0))
        End Set
    End Property

    Public Property EndTime() As TimeSpan
        Get
            Return New TimeSpan(dtEndTime.Value.Hour, dtEndTime.Value.Minute, 0)
        End Get
        Set(ByVal value As TimeSpan)
            dtEndTime.Value = Date.Today.Add(New TimeSpan(value.Hours, value.Minutes, 0))
        End Set
    End Property

    ''' <summary>
    ''' Minutes between checks; values outside the box's range are clamped to it.
    ''' </summary>
    Public Property CheckPeriod() As Integer
        Get
            Return CInt(numPeriod.Value)
        End Get
        Set(ByVal value As Integer)
            ' A NumericUpDown throws when Value is set outside Minimum..Maximum, so the value is
            ' clamped first.
            numPeriod.Value = Math.Min(Math.Max(value, numPeriod.Minimum), numPeriod.Maximum)
        End Set
    End Property

    ''' <summary>
    ''' WeekDays flags: Sunday = 1 ... Saturday = 64, each box's Tag holds its flag.
    ''' </summary>
    Public Property Weekdays() As Integer
        Get
            Return GetFlags(_weekdayBoxes)
        End Get
        Set(ByVal value As Integer)
            SetFlags(_weekdayBoxes, value)
        End Set
    End Property

    Public Property SendAfter() As Integer
        Get
            Return CInt(numSendAfter.Value)
        End Get
        Set(ByVal value As Integer)
            numSendAfter.Value = Math.Min(Math.Max(value, numSendAfter.Minimum), numSendAfter.Maximum)
        End Set
    End Property

    ''' <summary>
    ''' NotificationType flags: EMAIL = 1, SMS = 2, POPUP_WINDOW = 8.
    ''' </summary>
    Public Property AlertType() As Integer
        Get
            Return GetFlags(_alertBoxes) Or _otherAlerts
        End Get
        Set(ByVal value As Integer)
            SetFlags(_alertBoxes, value)
            ' All box flags are taken whether checked or not. With box Tags 1, 2 and 8, loading 5
            ' checks Email and keeps 5 And Not 11 = 4 here. Unchecking Email then reads back 0 Or
            ' 4 = 4.
            _otherAlerts = value And Not GetFlags(_alertBoxes, True)
        End Set
    End Property

    Public Property Email() As String
        Get
            Return txtEmail.Text
        End Get
        Set(ByVal value As String)
            txtEmail.Text = value
        End Set
    End Property

    Public Property Phone() As String
        Get
            Return txtPhone.Text
        End Get
        Set(ByVal value As String)
            txtPhone.Text = value
        End Set
    End Property

    Public Property EmailTextDown() As String
        Get
            Return txtEmailTextDown.Text
        End Get
        Set(ByVal value As String)
            txtEmailTextDown.Text = value
        End Set
    End Property

    Public Property EmailTextUp() As String
        Get
            Return txtEmailTextUp.Text
        End Get
        Set(ByVal value As String)
            txtEmailTextUp.Text = value
        End Set
    End Property

    Public Property SMSTextDown() As String
        Get
            Return txtSMSTextDown.Text
        End Get
        Set(ByVal value As String)
            txtSMSTextDown.Text = value
        End Set
    End Property

    Public Property SMSTextUp() As String
        Get
            Return txtSMSTextUp.Text
        End Get
        Set(ByVal value As String)
            txtSMSTextUp.Text = value
        End Set
    End Property

    Public Property PopupTextDown() As String
        Get
            Return txtPopupTextDown.Text
        End Get
        Set(ByVal value As String)
            txtPopupTextDown.Text = value
        End Set
    End Property

    Public Property PopupTextUp() As String
        Get
            Return txtPopupTextUp.Text
        End Get
        Set(ByVal value As String)
            txtPopupTextUp.Text = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sums the Tag flags of the checked boxes (of all boxes when all is True).
    ''' </summary>
    Private Shared Function GetFlags(ByVal boxes() As CheckBox, Optional ByVal all As Boolean = False) As Integer
        Dim flags As Integer = 0
        For Each box As CheckBox In boxes
            ' Flags are combined with Or, so boxes sharing a Tag count once. A box whose Tag is
            ' Nothing adds 0, because CInt(Nothing) is 0.
            If all Or box.Checked Then flags = flags Or CInt(box.Tag)
        Next
        Return flags
    End Function

    Private Shared Sub SetFlags(ByVal boxes() As CheckBox, ByVal flags As Integer)
        For Each box As CheckBox In boxes
            ' A box is checked when any bit of its Tag is set in flags.
            box.Checked = (flags And CInt(box.Tag)) <> 0
        Next
    End Sub

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' No checks are made here; an end time before the start time is returned as entered.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ml_UpdateControls()
        Me.chkEnabled.Text = MLString.ml_string(21, "Enabled")
        Me.lblName.Text = MLString.ml_string(22, "Name:")
        Me.lblStartTime.Text = MLString.ml_string(273, "Start Time")
        Me.lblEndTime.Text = MLString.ml_string(274, "End Time")
        Me.groupDays.Text = MLString.ml_string(276, "Week Days")
        Me.groupAlert.Text = MLString.ml_string(93, "Alerts")
        Me.chkAlertEmail.Text = MLString.ml_string(57, "Email")
        Me.chkAlertSMS.Text = MLString.ml_string(61, "SMS")
        Me.buttonOk.Text = MLString.ml_string(37, "Ok")
        Me.buttonCancel.Text = MLString.ml_string(38, "Cancel")
        For Each box As CheckBox In _weekdayBoxes
            ' The Tag's bit position picks the day name. Sunday = 1 gives index 0 and Saturday =
            ' 64 gives index 6, which matches AbbreviatedDayNames starting at Sunday. CInt rounds
            ' any floating error in the logarithm.
            box.Text = Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(Math.Log(CInt(box.Tag), 2)))
        Next
    End Sub

End Class
