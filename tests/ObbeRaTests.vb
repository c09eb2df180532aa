Imports Microsoft.Win32
Imports ObbeRa

Public Class ObbeRaTests
    Shared Sub RegisterPort(name As String)
        Using key = Registry.LocalMachine.CreateSubKey("HARDWARE\DEVICEMAP\SERIALCOMM")
            key.SetValue("\Device\Serial_test", name)
            key.Flush()
        End Using
    End Sub

    <Fact>
    Public Sub O1_StartListsTheRegisteredPort()
        RegisterPort("COM_TEST1")
        Dim app As New Ui(Sub() ObbeRa.My.MyApplication.Main(New String() {}))
        Dim form = app.FormOf(Of Form1)()
        Ui.WaitFor(Function() app.Said("Please connect your Selratec"))
        Ui.WaitFor(Function() Ui.OnUi(form, Function() form.ComboBox1.Text) = "COM_TEST1")
        Assert.Contains("COM_TEST1", Ui.OnUi(form, Function() form.ComboBox1.Items.Cast(Of String).ToList()))
        app.Close(form)
    End Sub
End Class
