''' <summary>The annotation typed for a snapshot row.</summary>
Public Class AnnotateForm
    Inherits Form

    Public annotation As String = ""
    Private ReadOnly AnnotationBox As TextBox

    Public Sub New()
        SetUpDialog(Me, "Annotate Snapshot", 320, 90)
        AnnotationBox = Place(Me, New TextBox, 12, 12, 296, 20)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 50)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 50)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        AnnotationBox.Text = ""
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Commas would split the annotation over several columns of the CSV row.
        If DialogResult = DialogResult.OK Then annotation = AnnotationBox.Text.Replace(",", ";")
        MyBase.OnFormClosing(e)
    End Sub
End Class
