''' <summary>
''' The probe's logging set-up: file, interval, and whether the interval is in seconds or minutes.
''' The fields are edited in the dialog and kept only on OK.
''' </summary>
Public Class LoggingSetup
    Inherits Form

    Public LogFile As String = ""
    Public Interval As String = "1"
    Public LogIntervalIsSeconds As Boolean = False
    Private ReadOnly FileBox As TextBox
    Private ReadOnly IntervalBox As TextBox
    Private ReadOnly SecondsButton As RadioButton
    Private ReadOnly MinutesButton As RadioButton

    Public Sub New()
        SetUpDialog(Me, "Logging Set-Up", 320, 150)
        Place(Me, New Label, 12, 15, 90, 20, "Log file:")
        FileBox = Place(Me, New TextBox, 110, 12, 190, 20)
        Place(Me, New Label, 12, 45, 90, 20, "Interval:")
        IntervalBox = Place(Me, New TextBox, 110, 42, 60, 20)
        MinutesButton = Place(Me, New RadioButton, 180, 42, 70, 20, "minutes")
        SecondsButton = Place(Me, New RadioButton, 250, 42, 70, 20, "seconds")
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 105)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 105)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        FileBox.Text = LogFile
        IntervalBox.Text = Interval
        ' Only probes that can log in seconds offer the choice.
        SecondsButton.Enabled = Main.canLogInSeconds
        SecondsButton.Checked = LogIntervalIsSeconds
        MinutesButton.Checked = Not LogIntervalIsSeconds
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If DialogResult = DialogResult.OK Then
            LogFile = FileBox.Text.Trim()
            Interval = IntervalBox.Text.Trim()
            LogIntervalIsSeconds = SecondsButton.Checked
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
