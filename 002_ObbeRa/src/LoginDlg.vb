Option Compare Text

Public Class LoginDlg
    Private Sub LoginBtn_Click(sender As Object, e As EventArgs) Handles LoginBtn.Click
        LoginBtn.Enabled = False
        CancelBtn.Enabled = False
        ProgressLabel.Text = "Logging in..."
        ' DoEvents lets the disabled buttons and the status text repaint before the blocking
        ' GetAuthToken call.
        Application.DoEvents()

        Try
            Dim msg As String = Form1.GetAuthToken(emailBox.Text, passBox.Text)
            ProgressLabel.Text = msg
            ' Option Compare Text makes this comparison case-insensitive. Any other message stays
            ' in the label and the dialog remains open.
            If (msg = "Success") Then
                DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ProgressLabel.Text = ex.Message
        Finally
            ' This runs on success, failure and exception alike.
            LoginBtn.Enabled = True
            CancelBtn.Enabled = True
        End Try
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the credentials and status so the dialog reopens blank.
    ''' </summary>
    Public Sub Cleanup()
        emailBox.Text = ""
        passBox.Text = ""
        ProgressLabel.Text = ""
    End Sub
End Class
