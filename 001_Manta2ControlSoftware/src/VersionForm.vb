''' <summary>The probe's firmware version and serial number.</summary>
Public Class VersionForm
    Inherits Form

    ''' <summary>
    ''' OnLoad reads both strings only once, so set them before showing the form.
    ''' </summary>
    Public versionString As String = ""
    Public serialNumberString As String = ""
    Private ReadOnly VersionLabel As Label

    Public Sub New()
        SetUpDialog(Me, "Selratec Version", 260, 100)
        VersionLabel = Place(Me, New Label, 12, 12, 236, 40)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 85, 60)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' vbCrLf puts the serial number on a second line, which the label's 40-pixel height leaves
        ' room for.
        VersionLabel.Text = "Firmware version: " & versionString & vbCrLf & "Serial number: " & serialNumberString
    End Sub
End Class
