''' <summary>Shows the debug text that a sensor scrolls.</summary>
Public Class DebugScrolling
    Inherits Form

    Private ReadOnly DebugText As TextBox

    Public Sub New()
        Text = "Sensor Debug Data"
        ClientSize = New Size(480, 300)
        DebugText = Place(Me, New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}, 0, 0, 480, 300)
        DebugText.Dock = DockStyle.Fill
    End Sub

    Public Sub UpdateText(ByVal newText As String)
        ' Line ends are made uniform before appending: CRLF and lone CR first become LF, then
        ' every LF becomes CRLF, so "a\rb\r\n" is shown as "a\r\nb\r\n".
        DebugText.AppendText(newText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf))
    End Sub
End Class
