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
        Dim ui As New Ui(Sub() ObbeRa.My.MyApplication.Main(New String() {}))
        Dim form = Ui.FormOf(Of Form1)()
        Ui.WaitFor(Function() ui.Said("Please connect your Selratec"))
        Ui.WaitFor(Function() Ui.OnUi(form, Function() form.ComboBox1.Text) = "COM_TEST1")
        Assert.Contains("COM_TEST1", Ui.OnUi(form, Function() form.ComboBox1.Items.Cast(Of String).ToList()))
        ui.Close(form)
    End Sub
End Class
