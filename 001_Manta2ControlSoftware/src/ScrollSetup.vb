''' <summary>The PC's scroll interval in seconds, kept on OK.</summary>
Public Class ScrollSetup
    Inherits Form

    ''' <summary>
    ''' Callers set Interval before showing the dialog. OnLoad copies it into the box, and it
    ''' changes only when the dialog closes with OK.
    ''' </summary>
    Public Interval As String = "1"
    Private ReadOnly IntervalBox As TextBox

    Public Sub New()
        SetUpDialog(Me, "Scroll Interval", 260, 90)
        Place(Me, New Label, 12, 15, 130, 20, "Interval (seconds):")
        IntervalBox = Place(Me, New TextBox, 150, 12, 90, 20)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 30, 50)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 140, 50)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        IntervalBox.Text = Interval
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' On Cancel the old value stays. On OK the text is trimmed but stored as typed, so " 5 "
        ' becomes "5".
        If DialogResult = DialogResult.OK Then Interval = IntervalBox.Text.Trim()
        MyBase.OnFormClosing(e)
    End Sub
End Class
