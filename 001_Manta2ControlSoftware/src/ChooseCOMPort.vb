''' <summary>Lists the serial ports found, with the port in use selected.</summary>
Public Class ChooseCOMPort
    Inherits Form

    Public selectedComPort As String = ""
    Friend ReadOnly ListBox1 As ListBox

    Public Sub New()
        SetUpDialog(Me, "COM Ports", 240, 220)
        ListBox1 = Place(Me, New ListBox, 12, 12, 216, 160)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 12, 180)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 138, 180)
    End Sub

    ''' <summary>Fills the list with these ports and selects selectedComPort among them.</summary>
    Public WriteOnly Property ListBoxString As String()
        Set(ByVal value As String())
            ListBox1.Items.Clear()
            For Each port As String In value
                If Not String.IsNullOrEmpty(port) Then ListBox1.Items.Add(port)
            Next
            ListBox1.SelectedIndex = Math.Max(ListBox1.Items.IndexOf(selectedComPort), If(ListBox1.Items.Count > 0, 0, -1))
        End Set
    End Property
End Class
