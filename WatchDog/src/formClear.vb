''' <summary>
''' Asks for the date and time range of statistics to clear. The caller sets StartDate and EndDate,
''' shows the dialog, and reads both back after OK; the properties pass straight through to the two
''' pickers. OK is granted only when the range is in order.
''' </summary>
Public Class formClear

    Public Sub New()
        InitializeComponent()
        ' Response times carry seconds, so the pickers show the full date and time.
        With Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            dtStartDate.CustomFormat = .ShortDatePattern & " " & .LongTimePattern
            dtEndDate.CustomFormat = dtStartDate.CustomFormat
        End With
        Me.Text = MLString.ml_string(114, "Clear statistics")
        Me.lblStartDate.Text = MLString.ml_string(7, "Start date:")
        Me.lblEndDate.Text = MLString.ml_string(6, "End date:")
        Me.buttonOk.Text = MLString.ml_string(37, "Ok")
        Me.buttonCancel.Text = MLString.ml_string(38, "Cancel")
    End Sub

    Public Property StartDate() As DateTime
        Get
            Return dtStartDate.Value
        End Get
        Set(ByVal value As DateTime)
            dtStartDate.Value = value
        End Set
    End Property

    Public Property EndDate() As DateTime
        Get
            Return dtEndDate.Value
        End Get
        Set(ByVal value As DateTime)
            dtEndDate.Value = value
        End Set
    End Property

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' An inverted range would delete nothing, so the dialog stays open until it is fixed.
        If StartDate > EndDate Then
            MsgBox(MLString.ml_string(7, "Start date:") & " > " & MLString.ml_string(6, "End date:"), MsgBoxStyle.Exclamation, Me.Text)
        Else
            ' Equal start and end pass because the test is strictly greater, so a single instant
            ' is a valid range.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class
