''' <summary>
''' The probe's time and date, typed in (OK) or taken from the PC's clock (Yes).
''' </summary>
Public Class DateTimeSet
    Inherits Form

    ''' <summary>
    ''' The six boxes are Friend so the caller can read the typed values after the dialog closes.
    ''' They hold plain text and are not checked here.
    ''' </summary>
    Friend ReadOnly Hour, Minute, Second, Year, Month, Day As TextBox
    Private WithEvents UsePCClock As Button

    Public Sub New()
        SetUpDialog(Me, "Set Selratec Time and Date", 330, 130)
        Place(Me, New Label, 12, 15, 110, 20, "Time (h m s):")
        Hour = Place(Me, New TextBox, 130, 12, 50, 20)
        Minute = Place(Me, New TextBox, 190, 12, 50, 20)
        Second = Place(Me, New TextBox, 250, 12, 50, 20)
        Place(Me, New Label, 12, 45, 110, 20, "Date (y m d):")
        Year = Place(Me, New TextBox, 130, 42, 50, 20)
        Month = Place(Me, New TextBox, 190, 42, 50, 20)
        Day = Place(Me, New TextBox, 250, 42, 50, 20)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 12, 85)
        ' Use PC Time has no DialogResult of its own. Its click handler sets Yes, which closes the
        ' modal dialog.
        UsePCClock = PlaceButton(Me, "Use PC Time", DialogResult.None, 112, 85)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 212, 85)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Each load fills the boxes from the PC clock, so editing starts from the current time.
        ShowTime(Now)
    End Sub

    Private Sub ShowTime(ByVal t As DateTime)
        Hour.Text = t.Hour.ToString
        Minute.Text = t.Minute.ToString
        Second.Text = t.Second.ToString
        Year.Text = t.Year.ToString
        Month.Text = t.Month.ToString
        Day.Text = t.Day.ToString
    End Sub

    Private Sub UsePCClock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UsePCClock.Click
        ' The boxes are refilled with Now just before closing, so after Yes the caller reads the
        ' PC time at the click, not at load, and any typed edits are lost.
        ShowTime(Now)
        DialogResult = DialogResult.Yes
    End Sub
End Class
