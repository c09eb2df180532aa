''' <summary>Sends a typed line to the probe; its replies are listed newest first.</summary>
Public Class CommandPrompt
    Inherits Form

    ''' <summary>
    ''' ListBox2 is Friend, not Private, so code outside the form can reach the reply list.
    ''' </summary>
    Friend ReadOnly ListBox2 As ListBox
    Private ReadOnly CommandBox As TextBox
    Private WithEvents SendButton As Button

    Public Sub New()
        SetUpDialog(Me, "Command Prompt", 420, 300)
        CommandBox = Place(Me, New TextBox, 12, 12, 296, 20)
        SendButton = PlaceButton(Me, "Send", DialogResult.None, 318, 8)
        ' Send is the AcceptButton but its DialogResult is None, so pressing Enter sends the typed
        ' line without closing the prompt.
        AcceptButton = SendButton
        ListBox2 = Place(Me, New ListBox, 12, 44, 396, 210)
        CancelButton = PlaceButton(Me, "Close", DialogResult.Cancel, 165, 262)
    End Sub

    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendButton.Click
        Main.SendSerialData(CommandBox.Text)
        CommandBox.Clear()
    End Sub
End Class
