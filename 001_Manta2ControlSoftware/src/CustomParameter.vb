''' <summary>A custom parameter to create: its name and equation.</summary>
Public Class CustomParameter
    Inherits Form

    Public paramName As String = ""
    Public paramEquation As String = ""
    Private ReadOnly NameBox As TextBox
    Private ReadOnly EquationBox As TextBox

    Public Sub New()
        SetUpDialog(Me, "Create a Custom Parameter", 320, 120)
        Place(Me, New Label, 12, 15, 70, 20, "Name:")
        NameBox = Place(Me, New TextBox, 90, 12, 218, 20)
        Place(Me, New Label, 12, 45, 70, 20, "Equation:")
        EquationBox = Place(Me, New TextBox, 90, 42, 218, 20)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 80)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 80)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If DialogResult = DialogResult.OK Then
            ' The name is one token of the command, so its spaces become underscores.
            paramName = NameBox.Text.Trim().Replace(" ", "_")
            paramEquation = EquationBox.Text.Trim()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
