' Event handlers on the main form drive an instrument over a serial link by building
' pipe-separated command strings in commandsToExecute and sending commands through SendSerialData.
' Most handlers follow one order: check the link with TestMantaConnected, get leave to stop active
' logging from ProceedWithLoggingChange, raise a *Showing flag, show a modal dialog, then either
' send the new commands or turn scrolling back on. Data rows go through AddToMainListViewItem into
' the two list views and through WriteToCaptureFile into the snapshot CSV named in savedSettings.
' CheckInterval turns preset or custom interval text into a log interval in minutes and keeps the
' interval menu's check marks in step.
Imports InTheHand.Net
Imports InTheHand.Net.Bluetooth
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ' Commands to be sent to the manta, along with parameters

    Dim portOpenCount As Integer

    ''' <summary>
    ''' Starting time given to the TimeSet dialog; GetTimeFromDialog sets it just before showing
    ''' that dialog.
    ''' </summary>
    Public timeToDisplay As DateTime
    ''' <summary>
    ''' Set by TakeaSnapshot_Click from the text of the button that was pressed.
    ''' </summary>
    Dim annotateSnapshot As Boolean
    ''' <summary>
    ''' Written ahead of the column names when WriteToCaptureFile creates a new capture file.
    ''' </summary>
    Dim headerLine As String

    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Logging As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents IntervalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Private WithEvents DropDownItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents initTimeoutTimer As System.Windows.Forms.Timer

    ' Manta file options

    Private Sub SetSnapshotLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetSnapshotLocation.Click
        SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.InitialDirectory = savedSettings.exportFolderLocation
        SaveFileDialog1.DefaultExt = ".csv"
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.CheckFileExists = False
        ' The dialog's own overwrite prompt is off because an existing file is handled below with
        ' the AppendOverwrite dialog and a delete confirmation.
        SaveFileDialog1.OverwritePrompt = False
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
            ' The path is stored before the append/overwrite choice, so it is used whether the
            ' file is kept or deleted.
            savedSettings.SnapshotFileLocation = SaveFileDialog1.FileName
            ToolStripStatusLabel2.Text = "| Snapshot: " & savedSettings.SnapshotFileLocation
            If (System.IO.File.Exists(SaveFileDialog1.FileName)) Then
                ' Puts the dialog's corner near screen centre: on a 1920x1080 screen Left is
                ' 960-100 = 860 and Top is 540+100 = 640.
                Dim Rect As System.Drawing.Rectangle = Screen.PrimaryScreen.Bounds
                AppendOverwrite.Left = Rect.Width / 2 - 100
                AppendOverwrite.Top = Rect.Height / 2 + 100
                If AppendOverwrite.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    Dim overwriteResult As DialogResult = DialogResult.No
                    ' Loops until the delete is confirmed, or until the user answers No in the
                    ' AppendOverwrite dialog, which leaves the file alone so rows are appended.
                    While overwriteResult = DialogResult.No
                        overwriteResult = MessageBox.Show("Delete file and start over with same filename?", "Overwrite file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If overwriteResult = DialogResult.No Then
                            If AppendOverwrite.ShowDialog = DialogResult.No Then
                                Exit While
                            End If
                        End If

                    End While
                    If overwriteResult = DialogResult.Yes Then
                        ' With the file gone, the next WriteToCaptureFile call sees no file and
                        ' writes the header line again.
                        File.Delete(SaveFileDialog1.FileName)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the file list from the form that was just used into the other one: FileForm is the
    ''' source while fileFormShowing is set by showFileForm, otherwise NewMantaLog is. Both targets
    ''' are cleared first and then redraw their graphs.
    ''' </summary>
    Private Sub SyncFileLists()
        If fileFormShowing Then
            NewMantaLog.InitExistingFileList()
            For Each mantaFile As ListViewItem In FileForm.ListView1.Items
                NewMantaLog.AddToExistingFileList(mantaFile)
            Next
            NewMantaLog.RedrawGraphs()
        Else
            FileForm.InitFileList()
            For Each mantaFile As ListViewItem In NewMantaLog.ListView1.Items
                FileForm.AddToFileList(mantaFile)
            Next
            FileForm.RedrawGraphs()
        End If
    End Sub

    Private Sub TurnOnScrolling()
        If (Me.TestMantaConnected(False)) Then
            ' The stored scroll interval is passed as the -t argument, so scrolling resumes at the
            ' user's rate.
            Me.commandsToExecute = "scroll -on -t " + savedSettings.ScrollInterval.ToString
            Me.SendSerialData(commandsToExecute)
        End If
    End Sub

    Private Sub TurnOffScrolling()
        If (Me.TestMantaConnected(False)) Then
            Me.commandsToExecute = "scroll -off"
            Me.SendSerialData(commandsToExecute)
        End If
    End Sub

    ''' <summary>
    ''' loggingIsOn is cleared first, then the Logging button handler runs directly with the string
    ''' "Nothing" as sender and no event args.
    ''' </summary>
    Private Sub TurnOffLogging()
        If (Me.TestMantaConnected(False)) Then
            loggingIsOn = False
            Me.Logging_Click("Nothing", Nothing)
        End If
    End Sub

    Private Sub ManageMantaFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageMantaFilesToolStripMenuItem.Click
        FileForm.exportAll = False
        showFileForm()
    End Sub

    ''' <summary>
    ''' fileFormShowing must be True while FileForm is open so SyncFileLists copies from FileForm
    ''' afterwards. Only "scroll -off" is sent now; commandsToExecute keeps "scroll -off|dir".
    ''' Scrolling restarts after the modal dialog closes and the lists are synced.
    ''' </summary>
    Private Sub showFileForm()
        fileFormShowing = True
        FileForm.alreadyShowing = False
        Me.commandsToExecute = "scroll -off|dir"
        Me.SendSerialData("scroll -off")
        FileForm.ShowDialog()
        SyncFileLists()
        fileFormShowing = False
        Me.TurnOnScrolling()
    End Sub

    Private Sub ExploreExportFileLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            System.Diagnostics.Process.Start("explorer.exe", savedSettings.exportFolderLocation)
        Catch ex As Exception
            HandleError(ex.Message, ex, TRACEONLY)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one data row to the snapshot CSV and adds a header line when the file is new.
    ''' Nothing is written when no snapshot location is set.
    ''' </summary>
    Private Sub WriteToCaptureFile(ByVal fileStr As String)
        Dim captureFileName As String = savedSettings.SnapshotFileLocation
        Dim textWriter As StreamWriter
        Dim fileExistsAlready As Boolean
        Dim tempArray As String()
        If savedSettings.SnapshotFileLocation <> Nothing Then
            If savedSettings.SnapshotFileLocation.Length > 0 Then
                ' Existence must be checked before the StreamWriter opens, because opening in
                ' append mode creates the file.
                fileExistsAlready = File.Exists(captureFileName)
                textWriter = New StreamWriter(captureFileName, True)
                ' Drops the "#DATA: " prefix and all line breaks, so the row ends up on a single
                ' line and the CRLF is added at the end.
                fileStr = fileStr.Replace("#DATA: ", "")
                fileStr = fileStr.Replace(vbLf, "")
                fileStr = fileStr.Replace(vbCr, "")
                If circStatusIsPresent Then
                    ' The fields are split on DATADELIMITER and joined again with commas, leaving
                    ' out index 2. For example, fields A,B,C,D,E become A,B,D,E. Rows with two or
                    ' fewer fields keep their original text.
                    tempArray = fileStr.Split(DATADELIMITER)
                    If tempArray.Length > 2 Then
                        fileStr = tempArray(0) & "," & tempArray(1)
                        For datapointIndex As Int16 = 3 To tempArray.Length - 1
                            fileStr += "," & tempArray(datapointIndex)
                        Next
                    End If
                End If
                If Not fileExistsAlready Then
                    If gpsActive Then
                        ' The header goes in the same Write call as the first row. GPS columns
                        ' appear only if GPS is active when the file is created.
                        fileStr = headerLine & "Annotation,UTC Time,Lat,Long" & vbCrLf & fileStr
                    Else
                        fileStr = headerLine & "Annotation" & vbCrLf & fileStr
                    End If
                End If
                textWriter.Write(fileStr)
                If gpsActive Then
                    ' The leading ",," leaves the Annotation column empty, so time, latitude and
                    ' longitude line up under the GPS header columns.
                    textWriter.Write(",," & GPSForm.UTCTimeLabel.Text & "," & GPSForm.LatitudeLabel.Text & "," & GPSForm.LongitudeLabel.Text)
                End If
                textWriter.Write(vbCrLf)
                textWriter.Flush()
                textWriter.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Input is either preset menu text such as "5 min" or "Custom N", where N is minutes. Text
    ''' with a colon has it replaced by a space and leaves hourAndMinute False, so no log command is
    ''' built. Without a colon, hourAndMinute is True and a "log -i &lt;minutes&gt;" command is
    ''' prepared. Any parse failure ends in HandleError.
    ''' </summary>
    Private Sub CheckInterval(ByVal interval As String)
        Dim toolStrip As ToolStripMenuItem
        Dim testString As String

        Dim intervalIsNew As Boolean
        Dim minutes As Integer = 0
        Dim hours As Integer = 0
        Dim UOM As String = "minutes"
        Dim hourAndMinute As Boolean = False
        Dim customSet As Boolean = False

        Try

            If interval.IndexOf("Custom") <> -1 Then
                ' Removes the "Custom " prefix: "Custom 45" becomes "45", then "45 minutes".
                interval = interval.Substring(7)
                interval += " minutes"
                customSet = True
            End If
            interval = interval.Trim(">").Trim()
            If interval.IndexOf(":") = -1 Then
                hourAndMinute = True
            Else
                interval = interval.Replace(":", " ")
            End If
            ' The value before the first space becomes minutes. Text without a space makes
            ' Substring throw, which is handled by the Catch.
            minutes = Convert.ToInt32(interval.Substring(0, interval.IndexOf(" ")))
            ' Exactly 60 becomes "1 hour". Larger values become hours: 120 gives hours 2, minutes
            ' 0, UOM "hours". Values below 60 keep their own unit text.
            If minutes = 60 Then
                UOM = "hour"
                hours = 1
                minutes = 0
            ElseIf minutes >= 60 Then
                UOM = "hours"
                hours = minutes / 60
                minutes = minutes Mod 60
            Else
                UOM = interval.Substring(interval.IndexOf(" ") + 1)
                ' Menu units of "min" become "minute" or "minutes" so they match the preset item
                ' text: "5 min" gives "minutes".
                If UOM = "min" Then
                    If minutes > 1 Then
                        UOM = "minutes"
                    Else
                        UOM = "minute"
                    End If
                End If
            End If
            For Each toolStrip In IntervalMenuItem.DropDownItems
                ' Each preset is expected to read "<number> <unit>". A preset is checked only when
                ' both its number and its unit match; a custom entry unchecks every preset.
                If toolStrip.Text.IndexOf("Custom") = -1 Then
                    If Not customSet Then
                        testString = toolStrip.Text.Substring(0, toolStrip.Text.IndexOf(" "))
                        Dim intervalNumber As Integer
                        If hours > 0 Then
                            intervalNumber = hours
                        Else
                            intervalNumber = minutes
                        End If
                        If testString = intervalNumber.ToString Then
                            If UOM = toolStrip.Text.Substring(toolStrip.Text.IndexOf(" ") + 1) Then
                                toolStrip.Checked = True
                                intervalIsNew = True
                                If hourAndMinute Then
                                    If UOM = "hours" Or UOM = "hour" Then
                                        ' Log intervals are always sent in minutes: a "2 hours"
                                        ' preset sends "log -i 120".
                                        Me.commandsToExecute = "scroll -off|log -i " & (intervalNumber * 60) & "|wconfig|scroll -on -t " & savedSettings.ScrollInterval.ToString
                                    Else
                                        Me.commandsToExecute = "scroll -off|log -i " & intervalNumber & "|wconfig|scroll -on -t " & savedSettings.ScrollInterval.ToString
                                    End If
                                    ' Only the first command, "scroll -off", is sent here; the
                                    ' full chain stays in commandsToExecute.
                                    Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                                End If
                            Else
                                toolStrip.Checked = False
                            End If
                        Else
                            toolStrip.Checked = False
                        End If
                    Else
                        toolStrip.Checked = False
                    End If
                Else
                    ' intervalIsNew only reflects preset items visited earlier in the loop. The
                    ' Custom item is checked when a custom value was entered or no earlier preset
                    ' matched.
                    If customSet Or Not intervalIsNew Then
                        If hourAndMinute Then
                            Me.commandsToExecute = "scroll -off|log -i " & interval.Substring(0, interval.IndexOf(" ")) & _
                            "|wconfig|scroll -on -t " & savedSettings.ScrollInterval.ToString
                            Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                        End If
                        toolStrip.Checked = True
                    End If
                End If
            Next


        Catch e As Exception
            HandleError("CheckInterval", e, Me.SHOWMSG)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False only when logging is on and the user declines. Otherwise it turns logging off
    ''' if needed and returns True, so callers can go ahead.
    ''' </summary>
    Public Function ProceedWithLoggingChange() As Boolean
        If loggingIsOn Then
            If (MessageBox.Show("This will turn logging off.  Continue?", "Logging is Active", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No) Then
                Return False
            Else
                TurnOffLogging()
            End If
        End If
        Return True
    End Function

    Private Sub Warmup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ProceedWithLoggingChange() Then
            ' The sender's ToString gives the menu item's text, such as "5 min", which
            ' CheckInterval parses.
            CheckInterval(sender.ToString)
        End If

    End Sub

    Private Sub CustomToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ProceedWithLoggingChange() Then
            ' The picker opens at 00:01. A chosen 1:30 is sent on as "Custom 90".
            Dim nowTime As DateTime = DateTime.Today.AddMinutes(1)
            If GetTimeFromDialog(nowTime, "Set Logging Interval") Then
                ' The picked hours and minutes go on as a custom interval in minutes.
                CheckInterval("Custom " & (nowTime.Hour * 60 + nowTime.Minute).ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After NewMantaLog closes with OK, logging can be started on the chosen file. The file lists
    ''' are synced whatever the answer.
    ''' </summary>
    Private Sub SetLogFileNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.newMantaLogFormShowing = True
        If Me.NewMantaLog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not loggingIsOn Then
                If (MessageBox.Show("Turn Logging On?", "Logging is Off", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes) Then
                    loggingIsOn = True
                    ' loggingIsOn is set before the chain is sent. Only "scroll -off" goes out at
                    ' once.
                    Me.commandsToExecute = "scroll -off|log -on -f " & NewMantaLog.chosenFile & "|wconfig|scroll -on -t " & savedSettings.ScrollInterval.ToString

                    Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))

                End If

            End If
            Me.SyncFileLists()
        End If
        Me.newMantaLogFormShowing = False
    End Sub

    ''' <summary>
    ''' Rebuilds the instrument's parameter list from the checked rows of SensorInfo. Spaces become
    ''' underscores, so "Temp C" and "pH" give "Temp_C,pH". The command chain deletes all
    ''' parameters, writes the new list, saves the config, reads back parameters and header, and
    ''' then restarts scrolling.
    ''' </summary>
    Private Sub SensorInfoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SensorInfoToolStripMenuItem.Click
        Dim index As Integer
        If Me.TestMantaConnected(True) Then
            Dim writeParams As String = ""
            Try
                If Me.ProceedWithLoggingChange() Then
                    Me.sensorInfoFormShowing = True
                    If Me.SensorInfo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Graphs.InitGraphs()
                        ' create new info command for the manta
                        numberOfSensorParams = 0
                        writeParams = ""
                        parametersChanged = True
                        For index = 0 To SensorInfo.ListView1.Items.Count - 1
                            ' change choose names so they aren't ambiguous
                            If Me.SensorInfo.ListView1.Items(index).Checked Then
                                writeParams &= Me.SensorInfo.ListView1.Items(index).SubItems(0).Text.Replace(" ", "_")
                                writeParams &= ","
                                numberOfSensorParams += 1
                            End If
                        Next
                        ' Removes the trailing comma. With no rows checked, params becomes a
                        ' one-element array holding an empty string.
                        writeParams = writeParams.Trim(",")
                        Me.params = writeParams.Split(","c)
                        writeParams = "p -del -all" & "|writeparameters " & writeParams & "|wconfig|p|hdr"
                        Me.commandsToExecute = "scroll -off|" & writeParams & "|scroll -on"
                        Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                        Me.InitMainListViews()
                    Else
                        ' On cancel the chain still re-reads parameters with "p" before scrolling
                        ' resumes.
                        Me.commandsToExecute = "scroll -off|p|scroll -on"
                        Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                    End If
                    Me.sensorInfoFormShowing = False
                End If
            Catch ex As Exception
                HandleError(ex.Message, ex, Me.SHOWMSG)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ListView2 holds only the newest row. Before a new row is added, its current row is joined
    ''' with DATADELIMITER, split again and moved to the top of ListView1, so older rows build up
    ''' there newest-first.
    ''' </summary>
    Private Sub AddToMainListViewItem(ByVal itemText As String)
        Dim listViewString As String
        Dim commaInd As Integer

        If itemText.Length > 0 Then
            ' Strips form feeds, line breaks and the "?" and ">" prompt characters from the ends
            ' before the row is split into columns.
            itemText = itemText.Trim(ControlChars.FormFeed).Trim(ControlChars.Lf).Trim(ControlChars.Cr)
            itemText = itemText.Trim(">")
            itemText = itemText.Trim("?")
        End If
        If ListView2.Items.Count > 0 Then
            listViewString = ""
            commaInd = 0
            Do While commaInd < ListView2.Items(0).SubItems.Count
                listViewString += ListView2.Items(0).SubItems(commaInd).Text
                listViewString += Me.DATADELIMITER
                commaInd += 1
            Loop
            ListView1.Items.Insert(0, New ListViewItem(listViewString.Split(Me.DATADELIMITER)))
            ListView2.Items.Clear()
        End If

        ListView2.Items.Insert(0, New ListViewItem(itemText.Split(Me.DATADELIMITER)))


    End Sub

    ''' <summary>
    ''' Both views are reset to just Date and Time columns; any sensor columns must be added again
    ''' afterwards.
    ''' </summary>
    Private Sub InitMainListViews()
        ListView2.Columns.Clear()
        ListView2.Items.Clear()
        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        ' re-initialize the ListView settings
        ListView2.Visible = True
        ListView2.Columns.Add("Date", 58, HorizontalAlignment.Left)
        ListView2.Columns.Add("Time", 55, HorizontalAlignment.Left)
        ListView1.Columns.Add("Date", 58, HorizontalAlignment.Left)
        ListView1.Columns.Add("Time", 55, HorizontalAlignment.Left)

    End Sub

    Private Sub ChangeCOMPortToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeCOMPortToolStripMenuItem.Click
        ' The prior state is kept so cancelling the dialog can restore it and restart scrolling.
        Dim initMantaInitialized As Boolean = mantaInitialized
        Try

            ChooseCOMPort.selectedComPort = savedSettings.Port
            ChooseCOMPort.ListBoxString = PortsString
            mantaInitialized = False
            showDC = True
            portOpenCount = 0
            If ChooseCOMPort.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ToolStripProgressBar1.Visible = True
                ToolStripProgressBar1.Value = 0
                fromPortSelection = True
                ' reinitialize port settings
                If ChooseCOMPort.ListBox1.Items.Count > 0 Then
                    ' On OK the new port is saved and initTimeoutTimer started, while
                    ' mantaInitialized stays False.
                    savedSettings.Port = ChooseCOMPort.ListBox1.Items(ChooseCOMPort.ListBox1.SelectedIndex)
                    currentPort = savedSettings.Port
                    initTimeoutTimer.Start()
                End If
            Else
                mantaInitialized = initMantaInitialized
                If mantaInitialized Then
                    showDC = True
                    TurnOnScrolling()
                End If
            End If
        Catch excp As Exception
            HandleError(Me.Name, excp, Me.LOGASEVENT)
        End Try

    End Sub

    '=================================================================================================
    ' asks user for time - interface to for now to set current time
    Private Function GetTimeFromDialog(ByRef thisTime As DateTime, ByVal titleString As String) As Boolean
        ' thisTime is replaced only when the dialog returns OK and the picker text parses. A parse
        ' error is logged and the method returns False.
        Try
            TimeSet.Text = titleString
            Me.timeToDisplay = thisTime
            If Me.TimeSet.ShowDialog() = Windows.Forms.DialogResult.OK Then
                thisTime = DateTime.Parse(Me.TimeSet.DateTimePicker1.Text)
                Return True
            End If
        Catch excp As Exception
            HandleError(Me.Name, excp, Me.LOGASEVENT)
        End Try
        Return False
    End Function

    '=================================================================================================
    ' initialize calibrate menu by removing calibration options
    Private Sub InitCalibrateMenu()
        ' The first three fixed entries stay; every sensor entry added by AddToCalibrateMenu after
        ' them is removed.
        While CalibrateToolStripMenuItem.DropDownItems.Count > 3
            CalibrateToolStripMenuItem.DropDownItems.RemoveAt(3)
        End While


    End Sub

    '=================================================================================================
    ' add an item to the calibrate menu
    Private Sub AddToCalibrateMenu(ByVal itemToAdd As String)
        ' Only rows containing a comma are used. Fields are split on DATADELIMITER, and a fourth
        ' field of "C" adds a menu entry whose text is the first field plus " ...". A row with
        ' fewer than four fields throws, and the whole menu is replaced by a single "None" item.
        Try
            Dim params() As String
            If InStr(itemToAdd, ",") <> 0 Then
                params = itemToAdd.Split(DATADELIMITER)
                If params(3) = "C" Then ' sensor is calibratable
                    DropDownItem1 = New System.Windows.Forms.ToolStripMenuItem
                    DropDownItem1.Name = params(0) & "_" & params(1) & "_ToolStripMenuItem"
                    DropDownItem1.Text = params(0) & " ..."

                    AddHandler DropDownItem1.Click, AddressOf Calibrate_Click
                    CalibrateToolStripMenuItem.DropDownItems.Add(DropDownItem1)
                End If
            End If
        Catch excp As Exception
            HandleError(excp.Message, excp, Me.LOGASEVENT)
            CalibrateToolStripMenuItem.DropDownItems.Clear()
            DropDownItem1 = New System.Windows.Forms.ToolStripMenuItem
            DropDownItem1.Text = "None"
            CalibrateToolStripMenuItem.DropDownItems.Add(DropDownItem1)
        End Try
    End Sub

    ''' <summary>
    ''' The sensor type is the entry's text up to the first period, so "pH ..." gives "pH " with its
    ''' trailing space. Cancelling can lead on to the BP dialog when shouldShowBP is set; otherwise
    ''' a notice is shown and scrolling resumes.
    ''' </summary>
    Private Sub Calibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' do calibration for clicked sensor
        ' stop scrolling if necessary
        ' tell manta selratec is in calibration mode
        ' set up calibration form
        ' open form
        ' if successful go on, else get back to same spot

        Dim sensorTypeToCalibrate As String

        Dim clickedSensor As ToolStripMenuItem

        Try
            If Me.TestMantaConnected(True) Then
                clickedSensor = CType(sender, System.Windows.Forms.ToolStripMenuItem)
                If Not Me.ProceedWithLoggingChange() Then
                    Exit Sub
                End If
                sensorTypeToCalibrate = clickedSensor.Text
                CalibrateSubForm.SensorType = sensorTypeToCalibrate.Substring(0, sensorTypeToCalibrate.IndexOf("."))
                calibrationFormShowing = True
                CalibrateSubForm.successfulYet = False

                If CalibrateSubForm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    If shouldShowBP Then
                        shouldShowBP = False
                        bpFormShowing = True
                        TurnOffScrolling()
                        SetBPToolStripMenuItem_Click(sender, e)
                    Else
                        CustomMessageBox.autoClose = True
                        CustomMessageBox.Line1 = "Calibration Exited."
                        CustomMessageBox.Line2 = ""
                        CustomMessageBox.Show()
                        TurnOnScrolling()
                    End If
                Else
                    CustomMessageBox.Line1 = "Calibration Successful."

                    CustomMessageBox.Show()

                End If
                calibrationFormShowing = False
            End If
        Catch excp As Exception
            HandleError(Me.Name, excp, Me.SHOWMSG + Me.LOGASEXC)
        End Try

    End Sub

    ''' <summary>
    ''' Scrolling stays off while the dialog is open. OK sends "BP &lt;value&gt;" at once and keeps
    ''' the save and scroll commands in commandsToExecute. bpFormShowing is cleared on every path,
    ''' including errors.
    ''' </summary>
    Private Sub SetBPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetBPToolStripMenuItem.Click
        If Me.TestMantaConnected(True) Then

            Try

                bpFormShowing = True
                TurnOffScrolling()
                If SetBP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.commandsToExecute = "BP " & SetBP.BPTextBox.Text & "|wconfig|scroll -on -t " & savedSettings.ScrollInterval.ToString
                    Me.SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                Else
                    TurnOnScrolling()
                End If
                bpFormShowing = False
            Catch excp As Exception
                bpFormShowing = False
                HandleError(Me.Name, excp, Me.SHOWMSG + Me.LOGASEXC)
            End Try
        End If
    End Sub
    Private Sub GraphingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphingToolStripMenuItem.Click
        If Me.TestMantaConnected(True) Then
            Try
                ' The graph window opens modelessly and only after the graphs have been
                ' initialized.
                If Me.Graphs.IsGraphInitialized Then
                    Me.Graphs.Show()
                End If

            Catch excp As Exception
                HandleError(excp.Message, excp, Me.TRACEONLY)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scrolling is stopped while the modal command prompt is open and restarted when it closes.
    ''' </summary>
    Private Sub CommandPromptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            commandPromptShowing = True
            TurnOffScrolling()
            Me.CommandPrompt.ShowDialog()
            TurnOnScrolling()
            commandPromptShowing = False
        Catch excp As Exception
            HandleError(Me.Name, excp, Me.LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Both snapshot buttons share this handler: text containing "without" turns annotation off.
    ''' The handler only stores "snapshot" in commandsToExecute, and only when a snapshot location
    ''' is set; nothing is sent here.
    ''' </summary>
    Private Sub TakeaSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TakeaSnapshotWithAnnotate.Click, TakeaSnapshot.Click
        Dim currentButton As Button
        If Me.TestMantaConnected(True) Then
            Try
                currentButton = CType(sender, Button)
                If currentButton.Text.IndexOf("without") <> -1 Then
                    annotateSnapshot = False
                Else
                    annotateSnapshot = True
                End If
                If savedSettings.SnapshotFileLocation <> Nothing Then
                    If savedSettings.SnapshotFileLocation.Length > 0 Then
                        commandsToExecute = "snapshot"
                    End If
                End If
            Catch excp As Exception
                HandleError(Me.Name, excp, Me.LOGASEVENT)
            End Try

        End If
    End Sub

    Private Sub ExportAllFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Same flow as Manage Manta Files, with exportAll set to True first.
            FileForm.exportAll = True
            showFileForm()

        Catch excp As Exception
            HandleError(Me.Name, excp, Me.LOGASEVENT)
        End Try
    End Sub


    Private Sub RunWiper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WipeOneCycle.Click
        If Me.TestMantaConnected(True) Then
            Try
                ' The wipe command goes straight out without checking logging or scroll state.
                SendSerialData("wipe")
            Catch excp As Exception
                HandleError(Me.Name, excp, Me.LOGASEVENT)
            End Try
        End If
    End Sub

End Class
