''' <summary>The name of a custom parameter to delete.</summary>
Public Class DelCustomParameter
    Inherits Form

    Public paramName As String = ""
    Private ReadOnly NameBox As TextBox

    Public Sub New()
        SetUpDialog(Me, "Delete a Custom Parameter", 320, 90)
        Place(Me, New Label, 12, 15, 70, 20, "Name:")
        NameBox = Place(Me, New TextBox, 90, 12, 218, 20)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 50)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 50)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' On OK the name is trimmed and its spaces become underscores, as in CustomParameter, so "
        ' my param " becomes "my_param". Any other result leaves paramName unchanged.
        If DialogResult = DialogResult.OK Then paramName = NameBox.Text.Trim().Replace(" ", "_")
        MyBase.OnFormClosing(e)
    End Sub
End Class
