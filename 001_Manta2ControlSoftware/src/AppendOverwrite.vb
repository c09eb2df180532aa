''' <summary>For an existing snapshot file: Yes overwrites it, No appends to it.</summary>
Public Class AppendOverwrite
    Inherits Form

    Public Sub New()
        SetUpDialog(Me, "Snapshot File Exists", 260, 90)
        StartPosition = FormStartPosition.Manual
        Place(Me, New Label, 12, 12, 236, 20, "Overwrite the file or append to it?")
        PlaceButton(Me, "Overwrite", DialogResult.Yes, 30, 50)
        AcceptButton = PlaceButton(Me, "Append", DialogResult.No, 140, 50)
    End Sub
End Class
