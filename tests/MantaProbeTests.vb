Imports System.IO
Imports Manta2_Control_Software

' The control program's jobs against the probe's stand-in, over its serial line.
Partial Public Class MantaTests
    ''' <summary>
    ''' The snapshot file each test gives the program in its settings; M8 checks the rows written to
    ''' it.
    ''' </summary>
    ReadOnly Property snapshotPath As String
        Get
            Return Path.Combine(work, "snap.csv")
        End Get
    End Property

    ''' <summary>Starts the probe and the program, and waits until the program is connected.</summary>
    Sub StartConnected(Optional culture As String = "")
        probe = New ProbeStandIn()
        Start(Settings(1, snapshotPath, probe.SerialPath), culture)
        ' Connected means initialized, with the command queue drained and at least one data row in
        ' ListView2; 60 is a longer wait limit than the default, to cover the setup exchange.
        Ui.WaitOnUi(main, Function() main.mantaInitialized AndAlso main.commandsToExecute = "" AndAlso main.ListView2.Items.Count > 0, 60)
    End Sub

    Function OnMain(Of R)(work As Func(Of R)) As R
        Return Ui.OnUi(main, work)
    End Function

    ''' <summary>Clicks a menu item without waiting, since the window it opens may be modal.</summary>
    Sub Click(item As ToolStripItem)
        ' Because the click is only queued, a handler for the window it opens is registered with
        ' app.Answer before this is called, as the tests below do.
        main.BeginInvoke(Sub() item.PerformClick())
    End Sub

    Function Shown(Of T As Form)() As T
        Dim found As T = Nothing
        ' Polls until a visible form of type T is open and keeps the first one; a hidden form is
        ' passed over, so after a form hides, this waits until it is shown again.
        Ui.WaitFor(Function()
                       found = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                       Return found IsNot Nothing
                   End Function)
        Return found
    End Function

    <Fact>
    Public Sub M2_ConnectsOverSerialAndSetsUpFromTheProbe()
        StartConnected()
        Assert.Equal("ver scroll -off log -echooff gui -on sn dir p -l si p hdr scroll -on -t 1", String.Join(" ", probe.Received().Where(Function(l) l <> "").Take(11)))
        Assert.Equal("Connected on " & probe.SerialPath, OnMain(Function() main.ToolStripStatusLabel1.Text & main.ToolStripStatusLabel6.Text))
        Assert.Equal("| Log Interval: 15 min", OnMain(Function() main.ToolStripStatusLabel4.Text))
        Assert.Equal("| Log File: LOG001.log", OnMain(Function() main.ToolStripStatusLabel5.Text))
        ' The columns come from the hdr reply, Date,Time,Temp_C,pH,Turb_NTU,Depth_m, with
        ' underscores shown as spaces, plus a last blank column.
        Assert.Equal({"Date", "Time", "Temp C", "pH", "Turb NTU", "Depth m", " "}, OnMain(Function() main.ListView1.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray()))
        ' After the first three items come the calibratable parameters from p -l, the ones flagged
        ' C; BP_mmHg is flagged N and so gets no item.
        Assert.Equal({"Temp C ...", "pH ...", "Turb NTU ...", "Depth m ..."}, OnMain(Function() main.CalibrateToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Skip(3).Select(Function(i) i.Text).ToArray()))
        ' Each item is a sensor line's name and port from si: "Temp,TMP,A1001,1.02,OK,1" gives
        ' "Temp 1".
        Assert.Equal({"Temp 1", "pH 2", "Turb 3", "DPTH 4"}, OnMain(Function() main.DebugScrollMenuItem.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()))
    End Sub

    <Fact>
    Public Sub M3_LiveDataFillsTheListsTheCirculatorAndTheGraphs()
        StartConnected()
        Ui.WaitOnUi(main, Function() main.ListView1.Items.Count >= 2)
        OnMain(Function()
                   Dim latest = main.ListView2.Items(0).SubItems(1).Text
                   ' Times are compared as HH:mm:ss text: ListView2's latest row must be later
                   ' than ListView1's top row, and ListView1 must list the newest row first.
                   Assert.True(String.Compare(latest, main.ListView1.Items(0).SubItems(1).Text) > 0)
                   Assert.True(String.Compare(main.ListView1.Items(0).SubItems(1).Text, main.ListView1.Items(1).SubItems(1).Text) > 0)
                   ' The first graph's newest point, at currentStart - 1, must hold the same value
                   ' as ListView2's first reading column, formatted with two decimals.
                   Assert.Equal(main.ListView2.Items(0).SubItems(2).Text, Manta2_Control_Software.My.MyProject.Forms.Graphs.GraphArray(0).dataSet(Manta2_Control_Software.My.MyProject.Forms.Graphs.currentStart - 1).ToString("0.00"))
                   Return True
               End Function)
        probe.Ask("circ -on")
        Ui.WaitOnUi(main, Function() main.TurnCirculatorOn.Text = "Circulator is ON")
    End Sub

    <Fact>
    Public Sub M4_ClearScreenEmptiesBothLists()
        StartConnected()
        Ui.WaitOnUi(main, Function() main.ListView1.Items.Count > 0)
        Ui.OnUi(main, Sub()
                          ' The clicks and the checks run in one call on the UI thread; an item is
                          ' added first so that ClearScreen has something to remove.
                          main.ClearScreen2.PerformClick()
                          Assert.Equal(0, main.ListView1.Items.Count + main.ListView2.Items.Count)
                          main.ListView1.Items.Add("x")
                          main.ClearScreen.PerformClick()
                          Assert.Equal(0, main.ListView1.Items.Count)
                      End Sub)
    End Sub

    <Fact>
    Public Sub M5_LoggingButtonSwitchesTheProbesLogging()
        StartConnected()
        Ui.OnUi(main, Sub() main.Logging.PerformClick())
        Assert.Equal("Selratec Logging is ON", OnMain(Function() main.Logging.Text))
        probe.WaitForCommand("log -on -f LOG001.log")
        probe.WaitForCommand("wconfig")
        Ui.WaitOnUi(main, Function() main.commandsToExecute = "")
        Assert.StartsWith("on,", probe.Ask("log"))
        Ui.OnUi(main, Sub() main.Logging.PerformClick())
        probe.WaitForCommand("log -off")
        Assert.Equal("Selratec Logging is OFF", OnMain(Function() main.Logging.Text))
    End Sub

    <Fact>
    Public Sub M6_CirculatorButtonSwitchesTheCirculator()
        StartConnected()
        Ui.OnUi(main, Sub() main.TurnCirculatorOn.PerformClick())
        probe.WaitForCommand("circ -on")
        Ui.WaitOnUi(main, Function() main.TurnCirculatorOn.Text = "Circulator is ON")
    End Sub

    <Fact>
    Public Sub M7_WipeOneCycle()
        StartConnected()
        Ui.OnUi(main, Sub() main.WipeOneCycle.PerformClick())
        probe.WaitForCommand("wipe")
    End Sub

    <Fact>
    Public Sub M8_CaptureOneLineWithAndWithoutAnnotation()
        StartConnected()
        Ui.OnUi(main, Sub() main.TakeaSnapshotWithAnnotate.PerformClick())
        ' The test waits for two lines, the header and the first row, before the annotation form
        ' gets its answer.
        Ui.WaitFor(Function() File.Exists(snapshotPath) AndAlso File.ReadAllLines(snapshotPath).Length = 2)
        app.Answer(Of AnnotateForm)(Sub(f)
                                        f.Controls.OfType(Of TextBox).First().Text = "after rain"
                                        f.AcceptButton.PerformClick()
                                    End Sub)
        Ui.OnUi(main, Sub() main.TakeaSnapshot.PerformClick())
        Ui.WaitFor(Function() File.ReadAllLines(snapshotPath).Length = 3)
        ' A cancelled annotation leaves its row whole, and the next row starts a line of its own.
        app.Answer(Of AnnotateForm)(Sub(f) f.CancelButton.PerformClick())
        Ui.OnUi(main, Sub() main.TakeaSnapshot.PerformClick())
        Ui.WaitFor(Function() File.ReadAllText(snapshotPath).EndsWith(vbCrLf) AndAlso File.ReadAllLines(snapshotPath).Length = 4)
        Ui.OnUi(main, Sub() main.TakeaSnapshotWithAnnotate.PerformClick())
        Ui.WaitFor(Function() File.ReadAllLines(snapshotPath).Length = 5)
        Dim lines = File.ReadAllLines(snapshotPath)
        ' Rows are an MM/dd/yy date, a time and four dotted numbers; they differ only in their
        ' endings: two commas, the annotation and a comma, or a single comma.
        Assert.Equal("Date,Time,Temp C,pH,Turb NTU,Depth m,Annotation", lines(0))
        Assert.Matches("^\d\d/\d\d/\d\d,\d\d:\d\d:\d\d,[\d.]+,[\d.]+,[\d.]+,[\d.]+,,$", lines(1))
        Assert.EndsWith(",after rain,", lines(2))
        Assert.Matches("^\d\d/\d\d/\d\d,\d\d:\d\d:\d\d,[\d.]+,[\d.]+,[\d.]+,[\d.]+,$", lines(3))
        Assert.Matches("^\d\d/\d\d/\d\d,\d\d:\d\d:\d\d,[\d.]+,[\d.]+,[\d.]+,[\d.]+,,$", lines(4))
    End Sub

    <Fact>
    Public Sub M12_GraphsShowOneGraphPerParameter()
        ' The probe's dotted numbers are read the same where a comma is the decimal separator.
        StartConnected("de-DE")
        Click(main.GraphingToolStripMenuItem)
        Dim window = Shown(Of Graphs)()
        Ui.OnUi(window, Sub()
                            Dim shownGraphs = window.Controls.OfType(Of Graph).ToList()
                            Assert.Equal({"Temp C", "pH", "Turb NTU", "Depth m"}, shownGraphs.Select(Function(g) g.sensorTitle).ToArray())
                            Assert.InRange(shownGraphs(0).dataSet(window.currentStart - 1), 15D, 21D)
                        End Sub)
        ' Closing the window only hides it, and its graphs stay.
        Ui.OnUi(window, Sub() window.Close())
        Assert.False(Ui.OnUi(window, Function() window.IsDisposed OrElse window.Visible))
        Click(main.GraphingToolStripMenuItem)
        ' Reopening shows the same window, still with four graphs, so none are added.
        Assert.Same(window, Shown(Of Graphs)())
        Assert.Equal(4, Ui.OnUi(window, Function() window.Controls.OfType(Of Graph).Count()))
    End Sub

    <Fact>
    Public Sub M13_ChosenComPortIsSearchedAgain()
        StartConnected()
        Dim listed As String() = Nothing
        app.Answer(Of ChooseCOMPort)(Sub(f)
                                         listed = f.ListBox1.Items.Cast(Of String).ToArray()
                                         f.AcceptButton.PerformClick()
                                     End Sub)
        Click(main.ChangeCOMPortToolStripMenuItem)
        ' A second ver means the program connected again and began its setup over, after the first
        ' ver sent during StartConnected.
        Ui.WaitFor(Function() probe.Received().Where(Function(l) l = "ver").Count = 2)
        Assert.Equal({probe.SerialPath}, listed)
        Ui.WaitOnUi(main, Function() main.mantaInitialized AndAlso main.commandsToExecute = "", 60)
    End Sub

    <Fact>
    Public Sub M16_LoggingSetUpSendsFileAndIntervalInSeconds()
        StartConnected()
        app.Answer(Of LoggingSetup)(Sub(f)
                                        Dim boxes = f.Controls.OfType(Of TextBox).ToList()
                                        boxes(0).Text = "RUN2.log"
                                        boxes(1).Text = "30"
                                        f.Controls.OfType(Of RadioButton).First(Function(r) r.Text = "seconds").Checked = True
                                        f.AcceptButton.PerformClick()
                                    End Sub)
        Click(main.LoggingIntervalToolStripMenuItem)
        ' Choosing seconds puts -sec ahead of the interval and the file name.
        probe.WaitForCommand("log -sec -i 30 -f RUN2.log")
        Ui.WaitOnUi(main, Function() main.ToolStripStatusLabel4.Text = "| Log Interval: 30 sec" AndAlso main.ToolStripStatusLabel5.Text = "| Log File: RUN2.log")
        Ui.WaitOnUi(main, Function() main.commandsToExecute = "")
        app.Answer(Of LoggingSetup)(Sub(f)
                                        f.Controls.OfType(Of TextBox).ElementAt(1).Text = "90"
                                        f.Controls.OfType(Of RadioButton).First(Function(r) r.Text = "minutes").Checked = True
                                        f.AcceptButton.PerformClick()
                                    End Sub)
        Click(main.LoggingIntervalToolStripMenuItem)
        ' Only the interval and its unit change the second time; the file box still holds
        ' RUN2.log, so the command repeats it.
        probe.WaitForCommand("log -min -i 90 -f RUN2.log")
        Ui.WaitOnUi(main, Function() main.commandsToExecute = "")
        ' Main_Paint writes the status, when the window is painted again.
        Assert.Equal("| Log Interval: 1 hr 30 min", OnMain(Function()
                                                               ' 90 minutes are shown as hours and minutes: 1 hr 30
                                                               ' min.
                                                               main.Refresh()
                                                               Return main.ToolStripStatusLabel4.Text
                                                           End Function))
    End Sub

    <Fact>
    Public Sub M18_SensorListWritesTheCheckedParameters()
        StartConnected()
        Dim offered As String() = Nothing
        app.Answer(Of SensorInfo)(Sub(f)
                                      ' The items checked when the form opens are the current
                                      ' parameters; the second one, pH, is unchecked, so
                                      ' writeparameters lists the other three in order.
                                      offered = f.ListView1.Items.Cast(Of ListViewItem).Where(Function(i) i.Checked).Select(Function(i) i.Text).ToArray()
                                      f.ListView1.Items(1).Checked = False
                                      f.AcceptButton.PerformClick()
                                  End Sub)
        Click(main.SensorInfoToolStripMenuItem)
        probe.WaitForCommand("writeparameters Temp_C,Turb_NTU,Depth_m")
        Assert.Equal({"Temp C", "pH", "Turb NTU", "Depth m"}, offered)
        ' Six columns: Date, Time, the three parameters and the trailing blank one; Turb NTU moves
        ' to the fourth place once pH is gone.
        Ui.WaitOnUi(main, Function() main.ListView1.Columns.Count = 6 AndAlso main.ListView1.Columns(3).Text = "Turb NTU")
        Assert.Equal("Temp_C,degC" & vbCrLf & "Turb_NTU,NTU" & vbCrLf & "Depth_m,meters" & vbCrLf & "*>", probe.Ask("p"))
    End Sub

    <Fact>
    Public Sub M19_CalibrateASensorWithHelp()
        StartConnected()
        Dim help As String = Nothing
        ' Records the help text and closes the help form.
        app.Answer(Of CalibrateSubFormHelp)(Sub(f)
                                                help = f.myLabel
                                                f.Close()
                                            End Sub)
        Dim calibrate As CalibrateSubForm = Nothing
        app.Answer(Of CalibrateSubForm)(Sub(f) calibrate = f)
        ' The fourth item is the first parameter, Temp C, since three other items come first, as
        ' M2 shows.
        Click(main.CalibrateToolStripMenuItem.DropDownItems(3))
        Ui.WaitFor(Function() calibrate IsNot Nothing)
        probe.WaitForCommand("Cal Temp_C")
        Ui.WaitOnUi(calibrate, Function() calibrate.CalValText.Visible)
        Ui.OnUi(calibrate, Sub() calibrate.HelpMeButton.PerformClick())
        Assert.Contains("first calibration point", help)
        Ui.OnUi(calibrate, Sub()
                               calibrate.CalValText.Text = "25"
                               calibrate.OKButton.PerformClick()
                           End Sub)
        Ui.WaitOnUi(calibrate, Function() calibrate.Text1.Text.StartsWith("Wait for the reading") AndAlso calibrate.CurValText.Visible)
        ' The first of a YES / NO choice sends its own caption.
        Ui.OnUi(calibrate, Sub()
                               calibrate.SetButtons("#OPTION 2 YES NO")
                               calibrate.OKButton.PerformClick()
                               calibrate.SetButtons("#OPTION 2 OK Quit")
                           End Sub)
        probe.WaitForCommand("YES")
        Ui.OnUi(calibrate, Sub() calibrate.OKButton.PerformClick())
        Ui.WaitFor(Function() Application.OpenForms.OfType(Of CustomMessageBox).Any(Function(b) b.Line1 = "Calibration Successful."))
        Assert.Contains(",Temp_C,25.00,", probe.Ask("getfile cal.log"))
    End Sub

    <Fact>
    Public Sub M20_SetTimeAndDateFromThePC()
        StartConnected()
        app.Answer(Of DateTimeSet)(Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = "Use PC Time").PerformClick())
        Click(main.SetMantaTimeToolStripMenuItem)
        Dim now = DateTime.Now
        Ui.WaitFor(Function() probe.Received().Any(Function(l) l.StartsWith("date ")))
        probe.WaitForCommand("wconfig")
        ' Date and time go out as space-separated numbers without zero padding, for example a
        ' month of 3 rather than 03; for the time, only the hour is checked.
        Assert.Contains("date " & now.Year & " " & now.Month & " " & now.Day, probe.Received())
        Assert.Contains(probe.Received(), Function(l) l.StartsWith("time " & now.Hour & " "))
        Ui.WaitFor(Function() Application.OpenForms.OfType(Of CustomMessageBox).Any(Function(b) b.Line1 = "Selratec was synched to PC"))
    End Sub

    <Fact>
    Public Sub M21_SetBPReadFromTheDepthSensor()
        StartConnected()
        Dim setBP As SetBP = Nothing
        app.Answer(Of SetBP)(Sub(f) setBP = f)
        Click(main.SetBPToolStripMenuItem)
        Ui.WaitFor(Function() setBP IsNot Nothing)
        Ui.WaitOnUi(main, Function() main.commandsToExecute = "")
        Ui.OnUi(setBP, Sub() setBP.CheckBP.PerformClick())
        probe.WaitForCommand("BP BP")
        Ui.WaitOnUi(setBP, Function() setBP.BPTextBox.Text.StartsWith("75"))
        Dim bp = OnMain(Function() setBP.BPTextBox.Text)
        Ui.OnUi(setBP, Sub() setBP.Button1.PerformClick())
        probe.WaitForCommand("BP " & bp)
        probe.WaitForCommand("wconfig")
        Assert.Equal("BP=" & bp & vbCrLf & "*>", probe.Ask("BP"))
    End Sub

    <Fact>
    Public Sub M22_ScrollDebugDataFromASensor()
        StartConnected()
        Click(main.DebugScrollMenuItem.DropDownItems(0))
        ' The first debug item is Temp 1, so port 1 is entered with pt 1 and then dv is asked.
        probe.WaitForCommand("pt 1")
        probe.WaitForCommand("dv")
        Dim debug = Shown(Of DebugScrolling)()
        Ui.WaitOnUi(debug, Function() debug.Controls(0).Text.Contains("Port 1 raw"))
    End Sub

    <Fact>
    Public Sub M24_VersionFormShowsFirmwareAndSerialNumber()
        StartConnected()
        Dim shown As String = Nothing
        app.Answer(Of VersionForm)(Sub(f)
                                       shown = f.Controls.OfType(Of Label).First().Text
                                       f.Close()
                                   End Sub)
        Click(main.Manta2VersionToolStripMenuItem)
        Ui.WaitFor(Function() shown IsNot Nothing)
        Assert.Contains("Firmware version: 6.96", shown)
        Assert.EndsWith("Serial number: 20231187", shown)
    End Sub

    Sub CreateCustomParameter(equation As String)
        ' Puts TempF in the first box and the equation in the second; the handler is registered
        ' before the menu item is clicked.
        app.Answer(Of CustomParameter)(Sub(f)
                                           Dim boxes = f.Controls.OfType(Of TextBox).ToList()
                                           boxes(0).Text = "TempF"
                                           boxes(1).Text = equation
                                           f.AcceptButton.PerformClick()
                                       End Sub)
        Click(main.ToolStripMenuItem1)
    End Sub

    <Fact>
    Public Sub M25_CustomParameterCreatedAndDeleted()
        StartConnected()
        CreateCustomParameter("Temp_C*1.8+32")
        Ui.WaitFor(Function() app.Said("Parameter created."))
        ' p -l shows only the first four fields, and a custom parameter is added with port 0,
        ' index 0 and the N flag, so it cannot be calibrated.
        Assert.Contains("TempF,0,0,N", probe.Ask("p -l"))
        Ui.WaitOnUi(main, Function() main.commandsToExecute = "")
        app.Answer(Of DelCustomParameter)(Sub(f)
                                              f.Controls.OfType(Of TextBox).First().Text = "TempF"
                                              f.AcceptButton.PerformClick()
                                          End Sub)
        Click(main.DeleteACustomParameterToolStripMenuItem)
        Ui.WaitFor(Function() app.Said("Parameter deleted."))
    End Sub

    <Fact>
    Public Sub M25_CustomParameterRefusedByTheProbe()
        StartConnected()
        CreateCustomParameter("Temp_C*")
        Ui.WaitFor(Function() app.Said("Parameter not created."))
        Assert.DoesNotContain("TempF", probe.Ask("p -l"))
    End Sub

    ''' <summary>Starts the program with the probe reached over Bluetooth, and lists the devices.</summary>
    Function ListBluetooth() As DiscoveryForm
        probe = New ProbeStandIn(withSerial:=False)
        Environment.SetEnvironmentVariable("SELRATEC_BT_PORT", probe.Port.ToString)
        Start(Settings(1, snapshotPath))
        Ui.OnUi(main, Sub() main.Button1.PerformClick())
        Dim discovery = Shown(Of DiscoveryForm)()
        ' Waits for two devices in the list and for Button1 to be enabled before any test chooses
        ' a device.
        Ui.WaitOnUi(discovery, Function() discovery.ComboBoxDevices.Items.Count = 2 AndAlso discovery.Button1.Enabled)
        Return discovery
    End Function

    <Fact>
    Public Sub M26_BluetoothLinkRunsTheProgram()
        Dim discovery = ListBluetooth()
        ' The choice changes while the connect is pending; the link keeps the device it began with.
        Ui.OnUi(discovery, Sub()
                               discovery.ComboBoxDevices.SelectedIndex = 1
                               discovery.Button2.PerformClick()
                               discovery.ComboBoxDevices.SelectedIndex = 0
                           End Sub)
        Ui.WaitOnUi(main, Function() main.mantaInitialized AndAlso main.commandsToExecute = "" AndAlso main.ListView2.Items.Count > 0, 60)
        ' Main_Paint writes the status, when the window is painted again.
        Ui.WaitOnUi(main, Function()
                              main.Refresh()
                              Return main.ToolStripStatusLabel1.Text & main.ToolStripStatusLabel6.Text = "Connected on Selratec " & probe.Port
                          End Function)
        Ui.OnUi(main, Sub() main.WipeOneCycle.PerformClick())
        probe.WaitForCommand("wipe")
        ' Clicking Button2 a second time disconnects: usingBT returns to 0 and the status reads
        ' not connected.
        Ui.OnUi(discovery, Sub() discovery.Button2.PerformClick())
        Ui.WaitOnUi(main, Function() main.usingBT = 0 AndAlso main.ToolStripStatusLabel1.Text = "Selratec Not Connected")
    End Sub

    <Fact>
    Public Sub M26_LinkClosedByTheProbeShowsDisconnected()
        Dim discovery = ListBluetooth()
        Ui.OnUi(discovery, Sub()
                               discovery.ComboBoxDevices.SelectedIndex = 1
                               discovery.Button2.PerformClick()
                           End Sub)
        Ui.WaitOnUi(main, Function() main.mantaInitialized AndAlso main.commandsToExecute = "", 60)
        probe.Kill()
        Ui.WaitOnUi(main, Function() main.usingBT = 0 AndAlso main.ToolStripStatusLabel1.Text = "Selratec Not Connected")
        Assert.Equal("Connect", Ui.OnUi(discovery, Function() discovery.Button2.Text))
    End Sub

    <Fact>
    Public Sub M26_ConnectWithNoDeviceChosenShowsABoxThatOKCloses()
        Dim discovery = ListBluetooth()
        Ui.OnUi(discovery, Sub()
                               ' With no device chosen, Connect shows this box, and its OK button
                               ' is expected to dispose it.
                               discovery.ComboBoxDevices.SelectedIndex = -1
                               discovery.Button2.PerformClick()
                           End Sub)
        Dim box = Shown(Of CustomMessageBox)()
        Assert.Equal("No Device selected.", Ui.OnUi(box, Function() box.Line1))
        Ui.OnUi(box, Sub() box.AcceptButton.PerformClick())
        Ui.WaitFor(Function() box.IsDisposed)
    End Sub

    <Fact>
    Public Sub M27_RestartSavesTheSettingsAndRunsRestartBat()
        Dim bat = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "restart.bat")
        Dim marker = Path.Combine(work, "restarted")
        ' restart.bat is written as a shell script that creates the marker file, and chmod makes
        ' it executable so the program can start it; the marker shows that it ran.
        File.WriteAllText(bat, "#!/bin/sh" & vbLf & "touch " & marker & vbLf)
        Process.Start("chmod", "+x " & bat).WaitForExit()
        Try
            ' Started with 4 as the first settings argument and no serial path; after the restart,
            ' the saved settings must hold scrollInterval 4.
            Start(Settings(4, snapshotPath))
            Assert.True(OnMain(Function() main.Restart2.Visible))
            Ui.OnUi(main, Sub() main.Restart2.PerformClick())
            Ui.WaitFor(Function() File.Exists(marker) AndAlso main.IsDisposed)
            Assert.Contains("<scrollInterval>4</scrollInterval>", File.ReadAllText(SettingsPath))
        Finally
            ' The script is removed in Finally, even when the test fails, so it stays out of later
            ' tests.
            File.Delete(bat)
        End Try
    End Sub

    <Fact>
    Public Sub M28_LinkLossMarksTheRowsAndSearchesAgain()
        StartConnected()
        Ui.WaitOnUi(main, Function() main.ListView1.Items.Count >= 2)
        Dim serial = probe.SerialPath
        probe.Kill()
        ' After the kill, the program must mark the time column of ListView1's second item with
        ' *** and close its port; 30 is the wait limit.
        Ui.WaitOnUi(main, Function() main.ListView1.Items(1).SubItems(1).Text = "***" AndAlso Not main.mantaPort.IsOpen, 30)
        Assert.Equal("Selratec Not Connected", OnMain(Function() main.ToolStripStatusLabel1.Text))
        probe.Dispose()
        probe = New ProbeStandIn()
        Ui.WaitFor(Function() probe.Received().Contains("ver"), 60)
    End Sub
End Class
