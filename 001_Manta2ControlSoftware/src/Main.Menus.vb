' Menu and button handlers of the main form drive a device over a serial link and report errors.
' Most commands are built as a pipe-separated chain in commandsToExecute, and only the segment
' before the first pipe is sent at once through SendSerialData; the rest of the chain stays in
' that field. File downloads share state across calls. A menu click seeds stringOfFilesToGet and
' savedFileName, sends "getfile", and sets receivingFiles. Each later WriteFile call saves or
' displays one file's text, then requests the next queued name until the queue is empty.
' HandleError escalates from a trace line up to closing the form, depending on the level passed
' in.
Imports System
Imports Microsoft.Win32.Registry
Imports System.Threading
Imports System.IO
Imports System.IO.Path
Imports System.IO.Directory
Imports System.Math
Imports System.Reflection.Assembly
Imports System.Deployment.Application.ApplicationDeployment
Imports System.IO.Ports
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Public myListener As New System.Diagnostics.DefaultTraceListener
    ''' <summary>
    ''' These levels are ordered because HandleError compares with &gt;=. 0 only traces. 1 also
    ''' shows a message box. 2 adds a log entry. 4 logs the full exception instead. 8 also closes
    ''' the form.
    ''' </summary>
    Public LOGASQUIT As Integer = 8
    Public LOGASEXC As Integer = 4
    Public LOGASEVENT As Integer = 2
    Public SHOWMSG As Integer = 1
    Public TRACEONLY As Integer = 0
    Public DATADELIMITER As Char = ","
    Private gotResponseFromDebug As Boolean = False
    Private DebugCOM As Boolean = False
    Private powerDownGPS As Boolean = False

    ''' <summary>
    ''' Handles the text of one received file. fileStr carries that text. stringOfFilesToGet is a
    ''' space-separated queue whose first name is the file just received.
    ''' </summary>
    Public Sub WriteFile(ByVal fileStr As String)
        Try
            ' An unset queue means no download is running, so the call does nothing.
            If stringOfFilesToGet = Nothing Then
                Exit Sub
            End If
            If stringOfFilesToGet.Length > 0 Then
                stringOfFilesToGet = stringOfFilesToGet.Trim
            End If
            If stringOfFilesToGet.Length > 0 Then
                Dim fileNameToGet As String = ""
                Dim fileLocation As String = ""
                ' The head of the queue is everything before the first space. With no space, the
                ' whole queue is one last name.
                If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                    fileNameToGet = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                Else
                    fileNameToGet = stringOfFilesToGet
                End If
                fileNameToGet = fileNameToGet.Trim
                If fileNameToGet.IndexOf(ControlChars.Lf) <> -1 Then
                    fileNameToGet = fileNameToGet.Substring(1)
                End If

                ' The output path joins the export folder with savedFileName, the name recorded
                ' when this file was requested. With no export folder, fileLocation stays empty,
                ' the StreamWriter below raises, and the Catch ends the download.
                If savedSettings.exportFolderLocation <> Nothing Then
                    If savedSettings.exportFolderLocation.Length > 0 Then fileLocation = savedSettings.exportFolderLocation + "\" + savedFileName
                End If

                ' The file name becomes the first line of the text, ahead of the received content.
                fileStr = fileNameToGet + vbCrLf + fileStr
                If File.Exists(fileLocation) Then File.Delete(fileLocation)

                ' In viewing mode the text goes to a new viewer window instead of disk. This
                ' happens only while no viewer is already open; otherwise the file is written as
                ' usual.
                If viewingFiles And Not viewFileFormShowing Then
                    Dim viewFileForm As New ViewFile
                    viewFileForm.CreateControl()
                    viewFileForm.Visible = True
                    viewFileForm.Text = "Viewing " & fileNameToGet

                    ' Removes the name line added above, up to its carriage return. If "#DATA"
                    ' occurs anywhere, one more line is removed. For example, "cal.log" CR LF
                    ' "#DATA" CR LF "1,2" becomes LF "1,2".
                    fileStr = fileStr.Substring(fileStr.IndexOf(ControlChars.Cr) + 1)
                    If fileStr.IndexOf("#DATA") <> -1 Then
                        fileStr = fileStr.Substring(fileStr.IndexOf(ControlChars.Cr) + 1)
                    End If
                    viewFileForm.FillListView(fileStr)
                    viewFileForm.Show()
                Else
                    myWriter = New StreamWriter(fileLocation)
                    myWriter.Write(fileStr)
                    myWriter.Flush()
                    myWriter.Close()
                End If

                ' Advances the queue by dropping the head and its space, then requests the new
                ' head. The new head also becomes savedFileName, so the next call saves under it.
                ' For example, "a.log b.log c.log" becomes "b.log c.log" and sends "getfile
                ' b.log".
                If stringOfFilesToGet.Length <> 0 And stringOfFilesToGet.IndexOf(" ") <> -1 Then
                    stringOfFilesToGet = stringOfFilesToGet.Substring(stringOfFilesToGet.IndexOf(" ") + 1)
                    If stringOfFilesToGet.IndexOf(" ") <> -1 Then
                        savedFileName = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                        SendSerialData("getfile " & stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" ")))
                    Else
                        savedFileName = stringOfFilesToGet
                        SendSerialData("getfile " & stringOfFilesToGet)
                    End If
                Else
                    ' The last name had no space after it, so the download is over. The state is
                    ' reset, and scrolling resumes unless the file form is open.
                    stringOfFilesToGet = ""
                    FileForm.SetFileLabel()
                    receivingFiles = False
                    If Not fileFormShowing Then
                        commandsToExecute = "scroll -on"
                        SendSerialData(commandsToExecute)
                    End If
                    If Not viewingFiles Then
                        ' The completion message is shown only for downloads written to disk, not
                        ' for viewed files.
                        MessageBox.Show("All Files Written", "")
                    End If
                End If

            End If
        Catch ex As Exception
            ' The user is told, and the download ends as when its queue runs out.
            HandleError(ex.Message, ex, SHOWMSG)
            fileStr = ""
            stringOfFilesToGet = ""
            receivingFiles = False
            If Not fileFormShowing Then
                commandsToExecute = "scroll -on"
                SendSerialData(commandsToExecute)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Every call writes to the trace listener first. Further steps depend on errorType: all of
    ''' them sit inside the &gt;= SHOWMSG test, so level 0 stops after the trace. For example,
    ''' LOGASEVENT (2) traces, shows a box and writes a log entry, but does not close the form.
    ''' </summary>
    Public Sub HandleError(ByVal sender As String, ByVal exc As Exception, ByVal errorType As Integer)
        Try
            myListener.IndentLevel += 1
            ' An exception whose message is exactly "No Error" is traced as a plain read of
            ' sender's text, not as an error.
            If exc.Message = "No Error" Then
                myListener.WriteLine("Read: " + sender + vbCrLf)
            Else
                myListener.WriteLine(sender + " Error: " + exc.Message + vbCrLf + exc.StackTrace)
            End If
            myListener.IndentLevel -= 1
            If errorType >= SHOWMSG Then
                MsgBox(sender + " Error: " + exc.Message + vbCrLf + exc.StackTrace, MsgBoxStyle.OkOnly)
                ' ElseIf makes the levels exclusive. Level 4 and above writes the whole exception,
                ' and only levels 2 and 3 write the short entry.
                If errorType >= LOGASEXC Then
                    My.Application.Log.WriteException(exc)
                ElseIf errorType >= LOGASEVENT Then
                    My.Application.Log.WriteEntry(exc.Message)
                End If
                If errorType >= LOGASQUIT Then Close()
            End If
        Catch ex As Exception
            ' A failure while reporting is shown only once per run; later failures are swallowed.
            If Not showedHandleErrorError Then
                showedHandleErrorError = True
                MessageBox.Show("Another process has locked a file in use by this software, or out of memory")
            End If
        End Try
    End Sub

    Private Sub PHToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Calibrate_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Calibrate_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Both clear-screen controls share this handler and empty the two lists together.
    ''' </summary>
    Private Sub ClearScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearScreen2.Click, ClearScreen.Click
        ListView1.Items.Clear()
        ListView2.Items.Clear()
    End Sub

    Private gpsActive As Boolean = False
    Private gpsCurrentPort As String = "nextport"


    Private WithEvents gpsTimeoutTimer As System.Windows.Forms.Timer
    Public lastdir As String = ""
    Private errorNotShown As UShort = 0
    Private FormClosingBool As Boolean = False
    Private gpsStatusChanged As Boolean = False
    Public captureIsOn As Boolean = False
    Private programmingMode As Boolean = False
    Private showDC As Boolean = False
    Private fromPortSelection As Boolean = False
    Public fromBT As String = ""
    Public usingBT As Integer = 0
    Private btName As String = ""
    Public rxBTName As String = ""
    Public commandsToExecute As String = ""
    Public params() As String = {"*"}
    Public sensors() As String = {"*"}
    Public hasDepthSensor As Boolean = False
    Public enableCTTimer As Boolean = True

    Private PortsString() As String = {"*"}
    Private currentPort As String = "nextport"
    Private triedToOpenOnceAlready As Boolean = False

    Private parametersChanged As Boolean = True
    Public shouldShowBP As Boolean = False

    Public loggingInterval As String = "1"
    Private commaForDecimal As Boolean = False


    Private clearScreenTimeout As Boolean = False
    Private clearedScreenBefore As Boolean = False
    Public ProdVer As String = "0.0.0.0"
    Public numberOfSensorParams As Integer = 0
    Public mantaDate As String = "00/00/00"
    Public mantaTime As String = "00:00:00"
    ''' <summary>
    ''' Holds the export folder and the scroll interval read by these handlers. Restart2_Click saves
    ''' it to disk.
    ''' </summary>
    Public savedSettings As New MantaSettingsFile()

    Public WithEvents mantaPort As New SerialPort
    Public WithEvents gpsPort As New SerialPort

    Private showedHandleErrorError As Boolean = False
    Private fillAverageWithFirstValue As Integer = 0
    Public logFileName As String = ""
    Public savedFileName As String = ""
    Private heightNormal As Integer = 600
    Private widthNormal As Integer = 800
    Private heightVertical As Integer = 380
    Private widthVertical As Integer = 240
    Public mantaInitialized As Boolean = False
    Private circStatusIsPresent As Boolean = False

    Public canLogInSeconds As Boolean = False
    Private loggingIsOn As Boolean = False
    Private circulatorIsOn As Boolean = False
    Private fileFormShowing As Boolean = False
    Public viewFileFormShowing As Boolean = False
    Private newMantaLogFormShowing As Boolean = False
    Public sensorInfoFormShowing As Boolean = False
    Private commandPromptShowing As Boolean = False
    Private calibrationFormShowing As Boolean = False
    Private customParamFormShowing As Boolean = False
    Private bpFormShowing As Boolean = False
    Private displayIsChanged As Boolean = False

    Public serNumber As String = ""

    ' The forms that Main reaches as Me.X are their default instances.
    Private ReadOnly Property Graphs As Graphs
        Get
            Return My.Forms.Graphs
        End Get
    End Property
    Private ReadOnly Property SensorInfo As SensorInfo
        Get
            Return My.Forms.SensorInfo
        End Get
    End Property
    Private ReadOnly Property NewMantaLog As NewMantaLog
        Get
            Return My.Forms.NewMantaLog
        End Get
    End Property
    Private ReadOnly Property CommandPrompt As CommandPrompt
        Get
            Return My.Forms.CommandPrompt
        End Get
    End Property
    Private ReadOnly Property TimeSet As TimeSet
        Get
            Return My.Forms.TimeSet
        End Get
    End Property

    Public receivingFiles As Boolean = False
    Public viewingFiles As Boolean = False
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollIntervalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollIntervalCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomScroll As System.Windows.Forms.ToolStripTextBox

    ''' <summary>
    ''' Each timer is created after InitializeComponent with its own period: init search 6 s, half
    ''' second, command timeout 2 s, GPS timeout 2 s, and keep-alive 5 s. DebugScrollMenuItem_Click
    ''' later shortens the keep-alive period to 1 s.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        initTimeoutTimer = New System.Windows.Forms.Timer
        initTimeoutTimer.Interval = 6000
        halfsecondTimer = New System.Windows.Forms.Timer
        halfsecondTimer.Interval = 500
        comTimeoutTimer = New System.Windows.Forms.Timer
        comTimeoutTimer.Interval = 2000
        gpsTimeoutTimer = New System.Windows.Forms.Timer
        gpsTimeoutTimer.Interval = 2000
        keepAliveTimer = New System.Windows.Forms.Timer
        keepAliveTimer.Interval = 5000
        ' Mono never raises SerialPort.DataReceived; there a background thread stands in for it.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim watcher As New Thread(AddressOf WatchSerialPort)
            ' As a background thread, the watcher does not keep the process running after the form
            ' closes.
            watcher.IsBackground = True
            watcher.Start()
        End If
    End Sub


    ''' <summary>
    ''' A sender equal to the string "Nothing" marks a call from code rather than a click. That path
    ''' only sends "log -off" and sets the label, leaving loggingIsOn unchanged. A real click flips
    ''' loggingIsOn and builds a four-step chain.
    ''' </summary>
    Private Sub Logging_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Logging.Click
        If sender.Equals("Nothing") = False Then
            If loggingIsOn = False Then
                loggingIsOn = True
                ' Only the exact culture name "fr-FR" gets French text; every other culture gets
                ' English.
                If Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
                    Logging.Text = "Enreg. Selratec est ON"
                Else
                    Logging.Text = "Selratec Logging is ON"
                End If
                ' For example, file "run1" with scroll interval 5 builds "scroll -off|log -on -f
                ' run1|wconfig|scroll -on -t 5". Only "scroll -off" is sent now.
                commandsToExecute = "scroll -off|log -on -f " + logFileName + "|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
            Else
                loggingIsOn = False
                If Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
                    Logging.Text = "Enreg. Selratec est OFF"
                Else
                    Logging.Text = "Selratec Logging is OFF"
                End If
                commandsToExecute = "scroll -off|log -off|wconfig|scroll -on -t " + savedSettings.ScrollInterval.ToString
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
            End If
        Else
            If Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
                Logging.Text = "Enreg. Selratec est OFF"
            Else
                Logging.Text = "Selratec Logging is OFF"
            End If
            commandsToExecute = "log -off"
            SendSerialData(commandsToExecute)
        End If
    End Sub
    ''' <summary>
    ''' Fetches a one-name queue in viewing mode. Because the queue has no space, WriteFile shows
    ''' the file in a viewer and then ends the download without a message box.
    ''' </summary>
    Private Sub CalRecordToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CalRecordToolStripMenuItem.Click
        If TestMantaConnected(True) = True Then
            stringOfFilesToGet = "cal.log"
            savedFileName = stringOfFilesToGet
            SendSerialData("getfile " & stringOfFilesToGet)
            receivingFiles = True
            viewingFiles = True

        End If
    End Sub
    Private Sub CopyPDAFilesToPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyPDAFilesToPC.Click
        Try
            ' If the key does not exist, OpenSubKey returns Nothing and the loop below raises. The
            ' Catch then reports it as a transfer error.
            Dim regKey As Microsoft.Win32.RegistryKey = CurrentUser.OpenSubKey("SOFTWARE\MICROSOFT\WINDOWS CE SERVICES\PARTNERS", False)
            Dim regKeyPartner As Microsoft.Win32.RegistryKey
            Dim tempString As String = ""
            Array.Clear(PortsString, 0, PortsString.Length)
            For Each skn As String In regKey.GetSubKeyNames()
                regKeyPartner = regKey.OpenSubKey(skn, False)
                For Each vn As String In regKeyPartner.GetValueNames()
                    If vn.IndexOf("DisplayName") <> -1 Then
                        ' Collects the display name of every partner subkey, each followed by a
                        ' comma, into one message.
                        tempString += regKeyPartner.GetValue(vn) + ","
                    End If
                Next
                regKeyPartner.Close()
            Next
            regKey.Close()
            MessageBox.Show("Found " + tempString)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Transfer Error")
        End Try

    End Sub
    Private Sub TurnCirculatorOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TurnCirculatorOn.Click
        Try
            ' The circulator state is kept only in circulatorIsOn. Each click sends the opposite
            ' of the last command sent from here.
            If circulatorIsOn = True Then
                commandsToExecute = "circ -off"
                SendSerialData("circ -off")
                circulatorIsOn = False
            Else
                commandsToExecute = "circ -on"
                SendSerialData("circ -on")
                circulatorIsOn = True
            End If
        Catch ex As Exception
            HandleError(Me.Name, ex, LOGASEVENT)
        End Try
    End Sub
    Private Sub SetMantaTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetMantaTimeToolStripMenuItem.Click
        If TestMantaConnected(True) = True Then
            Try
                ' The date dialog opens only after the device is connected and
                ' ProceedWithLoggingChange agrees.
                If ProceedWithLoggingChange() Then
                    Dim ret As DialogResult = DateTimeSet.ShowDialog
                    If ret = DialogResult.OK Or ret = DialogResult.Yes Then
                        ' The chain sets time, then date, then saves the configuration. For
                        ' example, 14:05:09 sends "time 14 05 09" first. A Yes result additionally
                        ' shows an auto-closing notice that the clock was synced to the PC.
                        commandsToExecute = "time " + DateTimeSet.Hour.Text + " " + DateTimeSet.Minute.Text + " " + DateTimeSet.Second.Text + "|date " + DateTimeSet.Year.Text + " " + DateTimeSet.Month.Text + " " + DateTimeSet.Day.Text + "|wconfig"
                        SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                        If ret = DialogResult.Yes Then
                            CustomMessageBox.autoClose = True
                            CustomMessageBox.Line1 = "Selratec was synched to PC"
                            CustomMessageBox.Line2 = ""
                            CustomMessageBox.Show()
                        End If
                    End If
                End If
            Catch ex As Exception
                HandleError(Me.Name, ex, LOGASEVENT)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The interval is the number before the first space of the clicked item's text, so "10
    ''' seconds" gives 10. Text with no space or no number lands in the Catch, which leaves the
    ''' interval and the check marks unchanged.
    ''' </summary>
    Private Sub ScrollInterval_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        Try
            savedSettings.ScrollInterval = Convert.ToUInt16(selectedItem.Text.Substring(0, selectedItem.Text.IndexOf(" ")))
            For Each tsmi As ToolStripMenuItem In ScrollIntervalToolStripMenuItem.DropDown.Items
                tsmi.Checked = False
            Next
            selectedItem.Checked = True
        Catch
            Exit Sub
        End Try
        TurnOnScrolling()
    End Sub
    Private Sub CustomScroll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomScroll.Click
        CustomScroll.Text = ""
    End Sub
    Private Sub CustomScroll_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CustomScroll.KeyUp
        If e.KeyValue = Keys.Enter Then
            ' Enter commits the typed value. Text that already contains "sec" was formatted by an
            ' earlier commit and is not parsed again. For example, "15" sets the interval to 15
            ' and becomes "15 seconds".
            If CustomScroll.Text.Length > 0 And CustomScroll.Text.IndexOf("sec") = -1 Then
                Try
                    savedSettings.ScrollInterval = Convert.ToUInt16(CustomScroll.Text)
                Catch
                    Exit Sub
                End Try
                If CustomScroll.Text = "1" Then
                    CustomScroll.Text = CustomScroll.Text + " second"
                Else
                    CustomScroll.Text = CustomScroll.Text + " seconds"
                End If
                TurnOnScrolling()
                FileToolStripMenuItem.HideDropDown()
            End If
            ' The custom entry is marked checked on every Enter, even when nothing new was parsed.
            For Each tsmi As ToolStripMenuItem In ScrollIntervalToolStripMenuItem.DropDown.Items
                tsmi.Checked = False
            Next
            ScrollIntervalCustom.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' The dialog is pre-filled with the current file name and interval. Its values are kept only
    ''' when OK is chosen.
    ''' </summary>
    Private Sub LoggingIntervalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoggingIntervalToolStripMenuItem.Click
        LoggingSetup.LogFile = logFileName
        LoggingSetup.Interval = loggingInterval

        If ProceedWithLoggingChange() Then
            Dim ret As DialogResult = LoggingSetup.ShowDialog

            If ret = DialogResult.OK Then
                loggingInterval = LoggingSetup.Interval
                logFileName = LoggingSetup.LogFile

                commandsToExecute = "scroll -off|log"
                ' A unit flag is added only when needed: "-sec" for seconds, and "-min" only when
                ' the device can log in seconds. Otherwise no unit flag is sent. For example, 30
                ' minutes to "data" builds "scroll -off|log -min -i 30 -f data|wconfig|scroll
                ' -on".
                If LoggingSetup.LogIntervalIsSeconds = True Then
                    commandsToExecute = commandsToExecute + " -sec"
                ElseIf canLogInSeconds = True Then
                    commandsToExecute = commandsToExecute + " -min"
                End If
                commandsToExecute = commandsToExecute + " -i " + loggingInterval + " -f " + logFileName + "|wconfig|scroll -on"
                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
            End If
        End If
    End Sub
    Private Sub ScrollIntervalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollIntervalToolStripMenuItem.Click
        ' The interval goes to the dialog as text and is parsed back into the UInt16 setting on
        ' OK.
        ScrollSetup.Interval = savedSettings.ScrollInterval.ToString
        If ScrollSetup.ShowDialog() = Windows.Forms.DialogResult.OK Then
            savedSettings.ScrollInterval = Convert.ToUInt16(ScrollSetup.Interval)
            TurnOnScrolling()
        End If
    End Sub
    Private Sub Manta2VersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Manta2VersionToolStripMenuItem.Click
        If TestMantaConnected(True) = True Then
            VersionForm.ShowDialog()
        End If
    End Sub
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' The dialog's result has no effect here.
        If CaptureForm.ShowDialog = Windows.Forms.DialogResult.OK Then
        End If
    End Sub
    ''' <summary>
    ''' The clicked item's text must have at least two space-separated words, and three when it
    ''' contains a colon. Otherwise indexing debugParams raises. The second word is sent with "pt".
    ''' When a colon is present, "se" plus the third word is queued ahead of "easteregg".
    ''' </summary>
    Private Sub DebugScrollMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim menuText As String = sender.ToString
        Dim debugParams() As String = menuText.Split(" "c)
        commandsToExecute = "easteregg"
        debugStep = 0
        ' Speeds up the keep-alive timer to one second and resets debugStep for the debug screen.
        keepAliveTimer.Enabled = True
        keepAliveTimer.Interval = 1000
        DebugScrolling.Show()
        SendSerialData("pt " & debugParams(1))
        gotResponseFromDebug = True
        If menuText.IndexOf(":") <> -1 Then commandsToExecute = "se " + debugParams(2) + "|easteregg"
    End Sub

    Private Sub ToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Sends the new parameter and leaves "scroll -on" queued. Cancelling sends "scroll -on" at
        ' once instead.
        customParamFormShowing = True
        If CustomParameter.ShowDialog = Windows.Forms.DialogResult.OK Then
            commandsToExecute = "customparam " & CustomParameter.paramName & " " & CustomParameter.paramEquation & "|scroll -on"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        Else
            commandsToExecute = "scroll -on"
            SendSerialData(commandsToExecute)
        End If
    End Sub

    Private Sub DeleteACustomParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteACustomParameterToolStripMenuItem.Click
        customParamFormShowing = True
        If DelCustomParameter.ShowDialog = Windows.Forms.DialogResult.OK Then
            commandsToExecute = "delcustomparam " & DelCustomParameter.paramName & "|scroll -on"
            SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
        Else
            commandsToExecute = "scroll -on"
            SendSerialData(commandsToExecute)
        End If
    End Sub

    Private Sub ControlSoftwareVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlSoftwareVersionToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns mantaInitialized. The "not connected" notice appears when forceShow is set or a
    ''' pending showDC request exists. Clearing showDC makes a pending request show only once. An
    ''' exception is reported and the function returns False.
    ''' </summary>
    Private Function TestMantaConnected(Optional ByVal forceShow As Boolean = False) As Boolean
        Try
            If mantaInitialized = False Then
                If showDC = True Or forceShow = True Then
                    showDC = False
                    CustomMessageBox.autoClose = False
                    CustomMessageBox.Line1 = "Selratec not connected."
                    CustomMessageBox.Line2 = ""
                    CustomMessageBox.Show()
                End If
            End If
            Return mantaInitialized
        Catch ex As Exception
            HandleError(Me.Name, ex, LOGASEVENT)
            Exit Function
        End Try
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DiscoveryForm.Show()
        DiscoveryForm.Focus()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The button's own text holds the search state. Text containing "for" means idle, so the 6
        ' s init timer starts. "Stop Search" contains no "for", so the next click stops it.
        If Button2.Text.Contains("for") Then
            initTimeoutTimer.Start()
            Button2.Text = "Stop Search"
        Else
            initTimeoutTimer.Stop()
            Button2.Text = "Auto-Search for Selratec"
        End If

    End Sub

    Private Sub ListViewRX_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ListView1.Items.Clear()
        ListView2.Items.Clear()
    End Sub
    Private Sub Restart2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Restart2.Click
        ' Settings are saved before the batch file runs and the form closes, so the restarted
        ' program can read them.
        savedSettings.SaveSettings()
        Shell("restart.bat", AppWinStyle.MinimizedFocus)
        Me.Close()
    End Sub

    Private Sub ListView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListView1.ColumnWidthChanged
        Dim i As Integer = 0
        ' Copies each ListView1 column width to the column with the same index in ListView2.
        ' ListView2 must have at least as many columns.
        For Each ch As ColumnHeader In ListView1.Columns
            ListView2.Columns(i).Width = ch.Width
            i += 1
        Next
    End Sub

    Private Sub ObbeRaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObbeRaToolStripMenuItem.Click
        ' Starts the other program and closes this form.
        Shell("PCI.exe", AppWinStyle.MinimizedFocus)
        Me.Close()
    End Sub

    Public Delegate Sub myDelegate()
End Class
