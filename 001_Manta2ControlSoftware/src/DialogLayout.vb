''' <summary>
''' Lays out the controls of the small dialogs that have no designer file: each call places one
''' control on the form and returns it.
''' </summary>
Module DialogLayout
    Public Function Place(Of T As Control)(ByVal owner As Form, ByVal ctrl As T, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal text As String = Nothing) As T
        ctrl.Location = New Point(x, y)
        ctrl.Size = New Size(width, height)
        If text IsNot Nothing Then ctrl.Text = text
        owner.Controls.Add(ctrl)
        Return ctrl
    End Function

    ''' <summary>A button that closes the dialog with the given result.</summary>
    Public Function PlaceButton(ByVal owner As Form, ByVal text As String, ByVal result As DialogResult, ByVal x As Integer, ByVal y As Integer) As Button
        Dim b As Button = Place(owner, New Button, x, y, 90, 28, text)
        b.DialogResult = result
        Return b
    End Function

    ''' <summary>Sizes the form as a fixed dialog with its title.</summary>
    Public Sub SetUpDialog(ByVal owner As Form, ByVal title As String, ByVal width As Integer, ByVal height As Integer)
        owner.Text = title
        owner.ClientSize = New Size(width, height)
        owner.FormBorderStyle = FormBorderStyle.FixedDialog
        owner.MaximizeBox = False
        owner.MinimizeBox = False
        owner.StartPosition = FormStartPosition.CenterParent
    End Sub
End Module
