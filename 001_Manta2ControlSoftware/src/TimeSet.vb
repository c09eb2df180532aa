''' <summary>Asks for a time, starting from Main.timeToDisplay.</summary>
Public Class TimeSet
    Inherits Form

    Friend ReadOnly DateTimePicker1 As DateTimePicker

    Public Sub New()
        SetUpDialog(Me, "Set Time", 260, 90)
        DateTimePicker1 = Place(Me, New DateTimePicker, 12, 12, 236, 20)
        DateTimePicker1.Format = DateTimePickerFormat.Time
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 30, 50)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 140, 50)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The guard skips an unset time (Date's default, year 1, is below MinDate), because
        ' setting Value below MinDate throws. The picker then keeps its default.
        If Main.timeToDisplay > DateTimePicker1.MinDate Then DateTimePicker1.Value = Main.timeToDisplay
    End Sub
End Class
