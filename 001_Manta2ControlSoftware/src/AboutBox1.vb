''' <summary>The control program's name and version.</summary>
Public Class AboutBox1
    Inherits Form

    Private ReadOnly AboutLabel As Label

    Public Sub New()
        SetUpDialog(Me, "About", 300, 100)
        AboutLabel = Place(Me, New Label, 12, 12, 276, 40)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 105, 60)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The text is filled in when the form loads rather than when it is built, so it shows
        ' Main.ProdVer as it stands at that moment.
        AboutLabel.Text = "Selratec Control Software" & vbCrLf & "Version " & Main.ProdVer
    End Sub
End Class
