Imports Microsoft.Win32
Imports ObbeRa

Public Class ObbeRaTests
    <Fact>
    Public Sub O1_StartListsTheRegisteredPort()
        Using probe As New ProbeStandIn()
            Dim app As New Ui(Sub() ObbeRa.My.MyApplication.Main(New String() {}))
            Dim form = app.FormOf(Of Form1)()
            Ui.WaitFor(Function() app.Said("Please connect your Selratec"))
            Ui.WaitOnUi(form, Function() form.ComboBox1.Text = probe.SerialPath)
            app.Close(form)
        End Using
    End Sub
End Class
