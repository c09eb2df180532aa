''' <summary>Switches the automatic snapshot, Main.captureIsOn, on or off.</summary>
Public Class CaptureForm
    Inherits Form

    Private ReadOnly CaptureBox As CheckBox

    Public Sub New()
        SetUpDialog(Me, "Automatic Snapshot", 320, 90)
        CaptureBox = Place(Me, New CheckBox, 12, 12, 296, 20, "Write every data line to the snapshot file")
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 50)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 50)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Each load starts the box from the current Main.captureIsOn, so a change that was
        ' cancelled earlier does not carry over.
        CaptureBox.Checked = Main.captureIsOn
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Only OK writes the check back. Any other result leaves Main.captureIsOn as it was.
        If DialogResult = DialogResult.OK Then Main.captureIsOn = CaptureBox.Checked
        MyBase.OnFormClosing(e)
    End Sub
End Class
