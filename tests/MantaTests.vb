Imports System.IO
Imports Manta2_Control_Software

Partial Public Class MantaTests
    Implements IDisposable

    ''' <summary>
    ''' The settings file the control program reads from the user's personal folder. Every test
    ''' overwrites it, so Dispose restores the contents captured in savedSettings.
    ''' </summary>
    Shared ReadOnly SettingsPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "mySettings.xml")
    ''' <summary>
    ''' Read once per test instance, before Start changes the file. Nothing records that no file
    ''' existed, so Dispose deletes the file instead of rewriting it.
    ''' </summary>
    ReadOnly savedSettings As String = If(File.Exists(SettingsPath), File.ReadAllText(SettingsPath), Nothing)
    ''' <summary>
    ''' A folder unique to this test instance, named with a dash-free GUID. It holds snapshot,
    ''' export and chosen files, and Dispose deletes it with its contents.
    ''' </summary>
    ReadOnly work As String = Path.Combine(Path.GetTempPath(), "manta-" & Guid.NewGuid().ToString("N"))
    Private app As Ui
    Private main As Main
    Private probe As ProbeStandIn

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty work folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(work)
    End Sub

    ''' <summary>Starts the control program as its users do, with these settings (none: absent).</summary>
    Sub Start(Optional settingsXml As String = Nothing, Optional culture As String = "")
        ' Nothing means the program must find no settings file at all, which is how the defaults
        ' test starts. File.Delete does not fail when the file is already missing.
        If settingsXml Is Nothing Then
            File.Delete(SettingsPath)
        Else
            File.WriteAllText(SettingsPath, settingsXml)
        End If
        ' Users start it from its folder, where PCI.exe stands beside it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        ' The lambda runs the program's own entry point. It first sets the culture of the thread
        ' running it, so parsing and formatting follow that culture; an empty culture leaves the
        ' thread's default.
        app = New Ui(Sub()
                         If culture <> "" Then Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
                         Manta2_Control_Software.My.MyApplication.Main(New String() {})
                     End Sub)
        ' Tests act only once the main form is shown; the wait below polls Visible until then.
        main = app.FormOf(Of Main)()
        Ui.WaitOnUi(main, Function() main.Visible)
    End Sub

    ''' <summary>
    ''' Builds the settings XML by plain concatenation, so snapshot and port must not contain XML
    ''' special characters such as &amp; or &lt;. The export folder is always work. Example:
    ''' Settings(7, "/t/snap.csv") gives
    ''' &lt;snapshotFileLocation&gt;/t/snap.csv&lt;/snapshotFileLocation&gt;…&lt;selectedPort&gt;COM1&lt;/selectedPort&gt;&lt;scrollInterval&gt;7&lt;/scrollInterval&gt;.
    ''' </summary>
    Function Settings(scrollInterval As Integer, snapshot As String, Optional port As String = "COM1") As String
        Return "<?xml version=""1.0""?><mantaSettings><snapshotFileLocation>" & snapshot & "</snapshotFileLocation>" &
            "<exportFolderLocation>" & work & "</exportFolderLocation><selectedPort>" & port & "</selectedPort>" &
            "<scrollInterval>" & scrollInterval & "</scrollInterval></mantaSettings>"
    End Function

    ''' <summary>
    ''' Closes the serial port on the form's thread before closing the form, then releases the
    ''' probe, restores the settings file and removes the work folder. The IsDisposed check covers
    ''' M23, where the form has already closed itself.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If app IsNot Nothing Then
            If Not main.IsDisposed Then Ui.OnUi(main, Sub() main.mantaPort.Close())
            app.Close(main)
        End If
        If probe IsNot Nothing Then probe.Dispose()
        If savedSettings Is Nothing Then File.Delete(SettingsPath) Else File.WriteAllText(SettingsPath, savedSettings)
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub M1_StartShowsMainWithTheSavedSettings()
        Dim snapshot = Path.Combine(work, "snap.csv")
        Start(Settings(7, snapshot))
        ' Polled rather than read once, so the test passes as soon as the status bar shows the
        ' snapshot path taken from the settings file.
        Ui.WaitOnUi(main, Function() main.ToolStripStatusLabel2.Text = "| Snapshot: " & snapshot)
        ' 7 is the scrollInterval written by Settings, read back through the loaded settings
        ' object.
        Assert.Equal(7, Ui.OnUi(main, Function() CInt(main.savedSettings.ScrollInterval)))
        Assert.Equal("Selratec Manager", Ui.OnUi(main, Function() main.Text))
    End Sub

    <Fact>
    Public Sub M1_DefaultsWhenTheSettingsFileIsAbsent()
        Start()
        ' With no settings file the port is expected to be COM1, the scroll interval 1, and the
        ' snapshot path to end in snapshot.csv.
        Ui.WaitOnUi(main, Function() main.savedSettings.Port = "COM1")
        Assert.Equal(1, Ui.OnUi(main, Function() CInt(main.savedSettings.ScrollInterval)))
        Assert.EndsWith("snapshot.csv", Ui.OnUi(main, Function() main.savedSettings.SnapshotFileLocation))
    End Sub

    <Fact>
    Public Sub M9_ScrollIntervalIsKeptInTheSettings()
        Start(Settings(1, Path.Combine(work, "snap.csv")))
        ' The handler for ScrollSetup types 15 into its first text box and presses the form's
        ' accept button.
        app.Answer(Of ScrollSetup)(Sub(f)
                                      f.Controls.OfType(Of TextBox).First().Text = "15"
                                      f.AcceptButton.PerformClick()
                                  End Sub)
        Ui.OnUi(main, Sub() main.ScrollIntervalToolStripMenuItem.PerformClick())
        ' The new interval is expected to reach the settings object after the dialog is accepted.
        Ui.WaitOnUi(main, Function() main.savedSettings.ScrollInterval = 15)
    End Sub

    <Fact>
    Public Sub M10_SnapshotLocationOverwritesAnExistingFile()
        Start(Settings(1, Path.Combine(work, "snap.csv")))
        Dim chosen = Path.Combine(work, "chosen.csv")
        ' A file that already has content, so the overwrite path has something to delete.
        File.WriteAllText(chosen, "old row")
        app.FileName = chosen
        app.Reply = DialogResult.Yes
        ' Yes on AppendOverwrite is the overwrite choice here. The checks below expect the file
        ' deleted and the new location saved and shown.
        app.Answer(Of AppendOverwrite)(Sub(f) f.DialogResult = DialogResult.Yes)
        Ui.OnUi(main, Sub() main.SetSnapshotLocation.PerformClick())
        Ui.WaitFor(Function() app.Said("Delete file and start over"))
        Ui.WaitFor(Function() Not File.Exists(chosen))
        Assert.Equal(chosen, Ui.OnUi(main, Function() main.savedSettings.SnapshotFileLocation))
        Assert.Equal("| Snapshot: " & chosen, Ui.OnUi(main, Function() main.ToolStripStatusLabel2.Text))
    End Sub

    <Fact>
    Public Sub M11_AutomaticSnapshotSwitchesCaptureOn()
        Start(Settings(1, Path.Combine(work, "snap.csv")))
        ' The handler for CaptureForm ticks its first check box, the automatic snapshot option,
        ' and accepts the form.
        app.Answer(Of CaptureForm)(Sub(f)
                                      f.Controls.OfType(Of CheckBox).First().Checked = True
                                      f.AcceptButton.PerformClick()
                                  End Sub)
        Ui.OnUi(main, Sub() main.MenuItem5.PerformClick())
        Ui.WaitOnUi(main, Function() main.captureIsOn)
    End Sub

    <Fact>
    Public Sub M14_AboutBoxShowsTheVersion()
        Start(Settings(1, Path.Combine(work, "snap.csv")))
        ' Set from inside the AboutBox1 handler. WaitFor polls until the handler has read the
        ' first label's text.
        Dim shown As String = Nothing
        app.Answer(Of AboutBox1)(Sub(f)
                                    shown = f.Controls.OfType(Of Label).First().Text
                                    f.Close()
                                End Sub)
        Ui.OnUi(main, Sub() main.ControlSoftwareVersionToolStripMenuItem.PerformClick())
        Ui.WaitFor(Function() shown IsNot Nothing)
        Assert.Contains("Version 2.3.0", shown)
    End Sub

    <Fact>
    Public Sub M23_ControlInterfaceStartsPCIAndCloses()
        ' Connected first: the control program leaves the probe's line in its GUI mode.
        StartConnected()
        ' The PCI processes running before the click, so the one the menu item starts can be told
        ' apart by its Id.
        Dim before = PciProcesses()
        Ui.OnUi(main, Sub() main.ObbeRaToolStripMenuItem.PerformClick())
        ' The menu item is expected to close the main form.
        Ui.WaitFor(Function() main.IsDisposed)
        Dim started As Process = Nothing
        Ui.WaitFor(Function()
                       ' The started process is the first one whose Id was not in the earlier
                       ' list.
                       started = PciProcesses().FirstOrDefault(Function(p) Not before.Any(Function(b) b.Id = p.Id))
                       Return started IsNot Nothing
                   End Function)
        ' Only the launch is checked here; the process is killed so it does not outlive the test.
        started.Kill()
        app.Close(main)
        ' O3 on the same line, in a PCI.exe run here so that its window can be used.
        Dim pci As New Ui(Sub() ObbeRa.My.MyApplication.Main(New String() {}))
        Dim form = pci.FormOf(Of ObbeRa.Form1)()
        Try
            ' The O3 steps on the same port: the port must be preselected, and connecting must
            ' read the serial number.
            Ui.WaitOnUi(form, Function() form.ComboBox1.Text = probe.SerialPath)
            Ui.OnUi(form, Sub() form.Button1.PerformClick())
            Ui.WaitOnUi(form, Function() form.SNEdit.Text = "20231187")
        Finally
            ' Runs even when a wait fails, so the port and form are always closed.
            Ui.OnUi(form, Sub() form.mantaPort.Close())
            pci.Close(form)
        End Try
    End Sub

    ''' <summary>
    ''' Finds PCI processes by reading /proc/&lt;pid&gt;/cmdline, so this works only where procfs
    ''' exists. A process that exits between listing and reading raises an IOException and counts as
    ''' not matching.
    ''' </summary>
    Shared Function PciProcesses() As List(Of Process)
        Return Process.GetProcesses().Where(Function(p)
                                                Try
                                                    Return File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("PCI.exe")
                                                Catch ex As IOException
                                                    Return False
                                                End Try
                                            End Function).ToList()
    End Function
End Class
