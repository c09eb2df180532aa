Imports System.Reflection
Imports ObbeRa

''' <summary>
''' Each test gets a fresh instance with its own ProbeStandIn, created by the field initializer
''' before any test code runs.
''' </summary>
Public Class ObbeRaTests
    Implements IDisposable

    Private ReadOnly probe As New ProbeStandIn()
    Private app As Ui
    Private form As Form1

    ''' <summary>Starts PCI.exe as its users do, answering its connect prompt.</summary>
    Sub Start()
        app = New Ui(Sub() ObbeRa.My.MyApplication.Main(New String() {}))
        form = app.FormOf(Of Form1)()
        ' Start returns only after the connect prompt has appeared and the combo box shows the
        ' probe's serial path.
        Ui.WaitFor(Function() app.Said("Please connect your Selratec"))
        Ui.WaitOnUi(form, Function() form.ComboBox1.Text = probe.SerialPath)
    End Sub

    Sub Connect()
        Ui.OnUi(form, Sub() form.Button1.PerformClick())
        ' Button1 toggles between connecting and disconnecting. Its caption reading Disconnect is
        ' the sign that the connection finished.
        Ui.WaitOnUi(form, Function() form.Button1.Text = "Disconnect")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then
            ' The port is closed on the form's thread first; the check skips this if the form
            ' already closed.
            If Not form.IsDisposed Then Ui.OnUi(form, Sub() form.mantaPort.Close())
            app.Close(form)
        End If
        probe.Dispose()
    End Sub

    ''' <summary>coefStorage as a download leaves it (the download itself is behind the licence).</summary>
    Sub StoreSets(ParamArray sets As String())
        ' Reads the private coefStorage field by reflection. It is nested as type → set name →
        ' coefficient name → CoefPair and is filled in place, so the form sees the same
        ' dictionaries.
        Dim storage = CType(GetType(Form1).GetField("coefStorage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Form1.CoefPair))))
        For Each definition In sets
            ' "Type#Set:name=value@regid,..."
            Dim parts = definition.Split(":"c)
            Dim names = parts(0).Split("#"c)
            If Not storage.ContainsKey(names(0)) Then storage(names(0)) = New Dictionary(Of String, Dictionary(Of String, Form1.CoefPair))
            ' Example: "Turbidity#Standard:offset=0.15@12,slope=1.042@13" stores
            ' storage("Turbidity")("Standard") = {offset: value 0.15 regid 12, slope: value 1.042
            ' regid 13}. A repeated set name replaces that set. A repeated coefficient name makes
            ' ToDictionary throw. Values cannot contain ":", ",", "=" or "@".
            storage(names(0))(names(1)) = parts(1).Split(","c).ToDictionary(Function(c) c.Split("="c)(0), Function(c) New Form1.CoefPair With {.value = c.Split("="c)(1).Split("@"c)(0), .regid = c.Split("@"c)(1)})
        Next
        ' Rebuilds the coefficient lists on the form's thread. With no sets this still runs, which
        ' O5 relies on for its empty check.
        Ui.OnUi(form, Sub() form.BuildCoefListUI())
    End Sub

    <Fact>
    Public Sub O1_StartListsTheRegisteredPort()
        Start()
        ' Exactly one port is expected, the one registered by this test's probe.
        Assert.Equal({probe.SerialPath}, Ui.OnUi(form, Function() form.ComboBox1.Items.Cast(Of String).ToArray()))
    End Sub

    <Fact>
    Public Sub O2_RefreshListsThePortsAgain()
        Start()
        Using other As New ProbeStandIn()
            Ui.OnUi(form, Sub() form.Button4.PerformClick())
            ' After refresh the list must hold exactly the port of the probe created after start.
            Assert.Equal({other.SerialPath}, Ui.OnUi(form, Function() form.ComboBox1.Items.Cast(Of String).ToArray()))
        End Using
    End Sub

    <Fact>
    Public Sub O3_ConnectReadsTheSerialNumberAndDisconnects()
        Start()
        Connect()
        Assert.Equal("20231187", Ui.OnUi(form, Function() form.SNEdit.Text))
        ' Blank lines are dropped; the connect exchange must be exit, scr -off, then sn, in that
        ' order.
        Assert.Equal({"exit", "scr -off", "sn"}, probe.Received().Where(Function(l) l <> "").ToArray())
        Ui.OnUi(form, Sub() form.Button1.PerformClick())
        Assert.Equal("Connect", Ui.OnUi(form, Function() form.Button1.Text))
        Assert.False(Ui.OnUi(form, Function() form.mantaPort.IsOpen))
    End Sub

    <Fact>
    Public Sub O3_ConnectWithNoPortChosenAsksForOne()
        Start()
        Ui.OnUi(form, Sub()
                          ' Emptying the text leaves no port chosen, so the click must ask for one
                          ' and stay disconnected.
                          form.ComboBox1.Text = ""
                          form.Button1.PerformClick()
                      End Sub)
        Ui.WaitFor(Function() app.Said("Select a Manta Port first"))
        Assert.Equal("Connect", Ui.OnUi(form, Function() form.Button1.Text))
    End Sub

    <Fact>
    Public Sub O4_DownloadIsRefusedByTheLicenceCheck()
        Using web As New WebStandIn()
            ' RecordsURL points at WebStandIn. LastKey is set to a known key so the test can check
            ' that a refused download does not replace it; the old key is put back and saved at
            ' the end.
            ObbeRa.My.MySettings.Default("RecordsURL") = web.Url & "dashboard/selratec_url/get_records/index/"
            Dim saved = ObbeRa.My.MySettings.Default.LastKey
            ObbeRa.My.MySettings.Default.LastKey = "AAAAA-BBBBB"
            Start()
            Assert.Equal("AAAAA-BBBBB", Ui.OnUi(form, Function() form.LicenceEdit.Text))
            Ui.OnUi(form, Sub()
                              form.SNEdit.Text = "20231187"
                              form.LicenceEdit.Text = "CCCCC-DDDDD"
                              form.OnlineUpdateBtn.PerformClick()
                          End Sub)
            Ui.WaitFor(Function() app.Said("FAILED to download algorithms"))
            ' The request path carries the serial number and then the licence, each encrypted with
            ' the form's myKey and myIV and joined by "/".
            Assert.Equal("GET /dashboard/selratec_url/get_records/index/" & Crypto.AES_Encrypt("20231187", form.myKey, form.myIV) & "/" & Crypto.AES_Encrypt("CCCCC-DDDDD", form.myKey, form.myIV), web.Received().Last())
            Assert.Equal("AAAAA-BBBBB", ObbeRa.My.MySettings.Default.LastKey)
            ObbeRa.My.MySettings.Default.LastKey = saved
            ObbeRa.My.MySettings.Default.Save()
        End Using
    End Sub

    <Fact>
    Public Sub O5_TypeFillsTheSetsAndChoosingOneEnablesUpload()
        Start()
        Connect()
        ' A download with no sets leaves the lists empty.
        StoreSets()
        ' A download with no sets must leave the type combo empty.
        Assert.Equal(0, Ui.OnUi(form, Function() form.CoefCatCombo.Items.Count))
        ' Three sets in two types. Turbidity has two sets and is inserted first, so the test
        ' expects it at index 0 and Chlorophyll at index 1.
        StoreSets("Turbidity#Standard:offset=0.15@12,slope=1.042@13", "Turbidity#High Range:offset=0.4@12", "Chlorophyll#Standard:gain=2.5@20")
        Ui.OnUi(form, Sub() form.CoefCatCombo.SelectedIndex = 0)
        ' Choosing a type lists its sets in insertion order. The first set's coefficients appear
        ' in Response, it is named in CurCoefSetLbl, and upload is enabled.
        Assert.Equal({"Standard", "High Range"}, Ui.OnUi(form, Function() form.CoefSubCatList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()))
        Assert.Contains("offset: value: 0.15 regid: 12", Ui.OnUi(form, Function() form.Response.Text))
        Assert.Equal("Turbidity : Standard", Ui.OnUi(form, Function() form.CurCoefSetLbl.Text))
        Assert.True(Ui.OnUi(form, Function() form.UploadBtn.Enabled))
        Ui.OnUi(form, Sub() form.CoefCatCombo.SelectedIndex = 1)
        Assert.Equal("Chlorophyll : Standard", Ui.OnUi(form, Function() form.CurCoefSetLbl.Text))
    End Sub

    <Fact>
    Public Sub O6_UploadWritesTheCoefficientsIntoTheProbe()
        Start()
        Connect()
        StoreSets("Turbidity#Standard:offset=0.15@12,slope=1.042@13")
        Ui.OnUi(form, Sub() form.UploadBtn.PerformClick())
        Ui.WaitFor(Function() app.Said("Succesfully uploaded algorithms"))
        ' SkipWhile drops the connect exchange. Upload is expected to send pt 3 and se 4, one "cf
        ' <regid> <value>" per coefficient (regid 12 with 0.15 gives "cf 12 0.15"), then cf w and
        ' exit.
        Assert.Equal({"pt 3", "se 4", "cf 12 0.15", "cf 13 1.042", "cf w", "exit"}, probe.Received().SkipWhile(Function(l) l <> "pt 3").ToArray())
        ' Reads register 13 back from the probe after the upload to confirm 1.042 was kept.
        Assert.Equal("Response: 1.042" & vbCrLf & "P3>", probe.Ask("pt 3", "cf 13"))
    End Sub

    <Fact>
    Public Sub O6_RegidThatIsNotANumberIsReported()
        Start()
        Connect()
        ' A regid that is not a number must produce the connection error and no cf command for
        ' that coefficient.
        StoreSets("Turbidity#Standard:offset=0.15@twelve")
        Ui.OnUi(form, Sub() form.UploadBtn.PerformClick())
        Ui.WaitFor(Function() app.Said("Error occurred, check connection to probe"))
        Assert.DoesNotContain(probe.Received(), Function(l) l.StartsWith("cf 12"))
    End Sub

    <Fact>
    Public Sub O7_SignInClosesTheDialogOrShowsTheRefusal()
        Using web As New WebStandIn()
            Start()
            ' Set after Start but before MaybeLogin runs, so sign-in goes to WebStandIn.
            form.loginURL = web.Url & "prod/login"
            Dim refusal As String = Nothing
            ' The first click has only the email, so the refusal text is captured. The second
            ' click adds the password and must sign in and close the dialog.
            app.Answer(Of LoginDlg)(Sub(dlg)
                                        dlg.emailBox.Text = "ann@example.org"
                                        dlg.LoginBtn.PerformClick()
                                        refusal = dlg.ProgressLabel.Text
                                        dlg.passBox.Text = "secret"
                                        dlg.LoginBtn.PerformClick()
                                    End Sub)
            ' Queued on the form's thread with BeginInvoke, leaving the test thread free to poll
            ' while the sign-in dialog is open.
            form.BeginInvoke(New Action(AddressOf form.MaybeLogin))
            Ui.WaitOnUi(form, Function() form.accessToken IsNot Nothing AndAlso Not Application.OpenForms.OfType(Of LoginDlg).Any(Function(d) d.Visible))
            Assert.Contains("User name and password are both required.", refusal)
            Assert.Equal("ann@example.org", form.accessUserName)
            Assert.Equal(form.accessToken, Ui.OnUi(form, Function() form.TokenText.Text))
        End Using
    End Sub

    <Fact>
    Public Sub O8_GetCoefsReadsTheSignedInUsersSets()
        Using web As New WebStandIn()
            Start()
            form.loginURL = web.Url & "prod/login"
            form.coefListURL1 = web.Url & "prod/users/"
            ' A password containing a double quote and a backslash must also return Success. The
            ' second call signs in with the plain password.
            Assert.Equal("Success", Ui.OnUi(form, Function() form.GetAuthToken("ann@example.org", "say ""when"" \ now")))
            Assert.Equal("Success", Ui.OnUi(form, Function() form.GetAuthToken("ann@example.org", "secret")))
            ' mySN is set directly; no probe is connected in this test.
            form.mySN = "20231187"
            Assert.Equal("Success", Ui.OnUi(form, Function() form.GetCoefs()))
            Assert.Contains("Turbidity#High Range", Ui.OnUi(form, Function() form.Response.Text))
            ' The coefficient request path is built from the accessUID set by sign-in and the
            ' serial number.
            Assert.Equal("GET /prod/users/" & form.accessUID & "/serialNumbers/20231187/globalCoefficients", web.Received().Last())
        End Using
    End Sub
End Class
