' Turns the text the Manta device sends, over Bluetooth or a serial port, into actions on the main
' form and its child forms. updateTextBox appends each arrival to the shared ReceivedString
' buffer, cuts it at carriage returns (or at a leading "*>" prompt), and routes each line by the
' current mode: file download, a pending command in commandsToExecute, or whichever form is
' showing. Data lines feed the list view, the graphs' ring buffers and the capture file, and a
' snapshot request appends one CSV row to the snapshot file. Text without a line end stays in
' ReceivedString for the next call. Other code steers this routing through receivingFiles,
' commandsToExecute and stringOfFilesToGet.
Imports InTheHand.Net.Ports
Imports InTheHand.Net
Imports InTheHand.Net.Sockets
Imports InTheHand.Net.Bluetooth
Imports InTheHand.Windows.Forms
Imports System.IO
Imports System.IO.Ports
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Text reports the circulator state, read from the status field of each #DATA line when
    ''' circStatusIsPresent.
    ''' </summary>
    Friend WithEvents TurnCirculatorOn As System.Windows.Forms.Button

    'For debugging Manta device
    Dim myWriter As System.IO.StreamWriter
    ''' <summary>
    ''' Space-separated names of files to download; only the first name, up to the first space, is
    ''' used to build the getfile command and the default save name.
    ''' </summary>
    Public stringOfFilesToGet As String

    ''' <summary>
    ''' Length of the line at the head of ReceivedString: the index of the first Cr, 2 for a leading
    ''' "*&gt;" prompt, or -1 when no line is complete; the loop body and the Remove at its end both
    ''' rely on it.
    ''' </summary>
    Private indexOfNewline As Integer

    'so that the retrieved information does not get put into an inappropriate file.
    ''' <summary>
    ''' Advances one step per call until the device is initialized. The cap keeps Value within
    ''' Maximum.
    ''' </summary>
    Private Sub UpdateToolStripProgressBar()
        ' Once mantaInitialized is true the bar stops moving and keeps its last value.
        If mantaInitialized = False Then
            If ToolStripProgressBar1.Value < ToolStripProgressBar1.Maximum Then
                ToolStripProgressBar1.Value += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds the last data row after "#DATA", '&gt;' and the circulator status field have been
    ''' removed.
    ''' </summary>
    Dim toAdd As String
    Dim tempCIdx As Integer
    ''' <summary>
    ''' Handles one arrival of device text. The loop consumes one complete line per pass, but the
    ''' file-download and pending-command branches leave with Exit Sub after their first pass, so in
    ''' those modes the rest of the buffer waits for the next call. Only a call that finishes the
    ''' loop restarts keepAliveTimer.
    ''' </summary>
    Public Sub updateTextBox()
        Try

            Dim doUpdateGraphs As Boolean = False

            ' Both timers are stopped while text is handled; comTimeoutTimer is not restarted
            ' anywhere in this method.
            comTimeoutTimer.Stop()
            keepAliveTimer.Stop()
            clearScreenTimeout = False

            ' Text is appended rather than assigned, because a line can arrive split across calls.
            If usingBT Then
                ReceivedString = ReceivedString + fromBT
            Else
                ReceivedString = ReceivedString + mantaPort.ReadExisting()
            End If

            ' A buffer starting with the "*>" prompt is treated as a two-character line, e.g.
            ' "*>dir" gives index 2, so the prompt alone is handled and removed first; later
            ' passes look only for Cr.
            indexOfNewline = ReceivedString.IndexOf(ControlChars.Cr, 0)
            If ReceivedString.StartsWith("*>") Then
                indexOfNewline = ReceivedString.IndexOf("*>") + 2

                'can avoid catching first bit of text. Not really necessary.
            ElseIf (ReceivedString.IndexOf("ISP mode...")) <> -1 Then
                ' Checked only when the buffer does not start with the prompt; "ISP mode..."
                ' anywhere in the buffer closes this form.
                Me.Close()
            End If

            ' With Boolean True as -1, the bitwise And with Length is nonzero exactly when a line
            ' end was found and the buffer is not empty, so the loop stops on -1 or on an empty
            ' buffer.
            While indexOfNewline > -1 And ReceivedString.Length
                Dim truncString As String
                ' Traces the whole buffer at the start of every pass.
                HandleError(ReceivedString, New Exception("No Error"), TRACEONLY)
                ' Same bitwise test: the index must lie within the buffer and the buffer must be
                ' non-empty; otherwise the Else branch discards the buffer.
                If (indexOfNewline <= ReceivedString.Length And ReceivedString.Length) Then
                    truncString = ReceivedString.Substring(0, indexOfNewline)
                    ' truncString is the line without its terminator; later branches test either
                    ' truncString or the whole ReceivedString, which may still hold further lines.
                    truncString = truncString.Trim()
                    ' File-download mode works on the whole accumulated buffer, not line by line:
                    ' a file's text builds up across calls until its closing prompt arrives.
                    If receivingFiles Then

                        Try
                            ' Reports the current buffer length, which grows while one file
                            ' accumulates and starts again after the buffer is cleared.
                            FileForm.bytesReceived = ReceivedString.Length
                            ' The "Scroll " text leads to a getfile request for the first name in
                            ' stringOfFilesToGet, e.g. "a.csv b.csv" requests "getfile a.csv";
                            ' when the list is empty, commandsToExecute keeps its previous value
                            ' and that is sent.
                            If ReceivedString.IndexOf("Scroll ") <> -1 Then

                                If (stringOfFilesToGet.IndexOf(" ") <> -1) Then
                                    savedFileName = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                                    commandsToExecute = ("getfile " + stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" ")))
                                ElseIf (stringOfFilesToGet.Length > 0) Then
                                    savedFileName = stringOfFilesToGet
                                    commandsToExecute = "getfile " + stringOfFilesToGet
                                End If

                                ' The buffer is emptied before sending, so the reply to the
                                ' request starts a fresh file body.
                                ReceivedString = ""
                                SendSerialData(commandsToExecute)

                                'This stops us asking for the same file over and over again
                                FileForm.currentFileNo += 1
                            ElseIf ((ReceivedString.LastIndexOf(">")) > 4) Then
                                ' A '>' past index 4 is taken as the closing prompt of a complete
                                ' file body, so a prompt at the very start does not count.
                                HandleError("Got File " + ReceivedString, New Exception("No Error"), TRACEONLY)
                                ' The trims run in this order so that, for example, "data" + CrLf
                                ' + "*>" loses the '>', then the '*', then the CrLf, leaving
                                ' "data".
                                ReceivedString = ReceivedString.Trim()
                                ReceivedString = ReceivedString.Trim(">"c)
                                ReceivedString = ReceivedString.Trim("*"c)
                                ReceivedString = ReceivedString.Trim()

                                ' When viewingFiles is set, no save dialog is shown and
                                ' savedFileName keeps the value set when the file was requested.
                                If Not viewingFiles Then
                                    SaveFileDialog1.Filter = "Fichiers CSV (*.csv)|*.csv|Tous fichiers (*.*)|*.*"

                                    If (stringOfFilesToGet.IndexOf(" ") <> -1) Then
                                        savedFileName = stringOfFilesToGet.Substring(0, stringOfFilesToGet.IndexOf(" "))
                                    ElseIf (stringOfFilesToGet.Length > 0) Then
                                        savedFileName = stringOfFilesToGet
                                    Else
                                        savedFileName = "default"
                                    End If

                                    ' The extension is added unless ".csv" appears after the first
                                    ' character, so "run1" becomes "run1.csv" while "run1.csv" is
                                    ' kept.
                                    If savedFileName.IndexOf(".csv") <= 0 Then
                                        SaveFileDialog1.FileName = savedFileName + ".csv"
                                    Else
                                        SaveFileDialog1.FileName = savedFileName
                                    End If

                                    SaveFileDialog1.FilterIndex = 0
                                    SaveFileDialog1.InitialDirectory = savedSettings.exportFolderLocation
                                    SaveFileDialog1.DefaultExt = ".csv"
                                    SaveFileDialog1.AddExtension = False
                                    SaveFileDialog1.CheckFileExists = False
                                    SaveFileDialog1.OverwritePrompt = True
                                    ' Cancelling stops the whole download: the file list, the
                                    ' receiving flag and the buffer are all cleared, and the body
                                    ' is not written.
                                    If (SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
                                        stringOfFilesToGet = ""
                                        receivingFiles = False
                                        ReceivedString = ""
                                        Exit Sub
                                    End If
                                    ' The chosen name and folder replace the defaults, so the next
                                    ' dialog opens in the same folder.
                                    savedFileName = IO.Path.GetFileName(SaveFileDialog1.FileName)
                                    savedSettings.exportFolderLocation = IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
                                End If
                                WriteFile(ReceivedString)

                                ReceivedString = ""

                                ' Counts the finished file; the same counter is also advanced when
                                ' a getfile request is sent.
                                FileForm.currentFileNo += 1
                            Else
                                ' Only while clearedScreenBefore is false, once more than 30000
                                ' characters have built up, keepAliveTimer is restarted with a
                                ' 5000 interval; toggling Enabled resets its countdown.
                                If ((FileForm.bytesReceived > 30000) And Not clearedScreenBefore) Then
                                    clearedScreenBefore = True
                                    'Don't think we need to do it again,
                                    'because we already have the graph saved in the filemanager
                                    clearScreenTimeout = False
                                    keepAliveTimer.Enabled = False
                                    keepAliveTimer.Interval = 5000
                                    keepAliveTimer.Enabled = True
                                End If
                            End If
                            ' Exit Sub ends the call here, so keepAliveTimer stays stopped unless
                            ' it was restarted just above.
                            FileForm.SetFileLabel()
                            Exit Sub
                        Catch ex As Exception
                            HandleError(ex.Message, ex, TRACEONLY)
                            ' After an exception the code falls through to the display branches
                            ' below with an empty truncString.
                            truncString = ""
                        End Try
                    ElseIf commandsToExecute.Length > 0 Then
                        Try
                            ' Branch order matters: a reply containing '>' goes to
                            ' ExecuteAsyncCommands before the snapshot and ver checks are reached,
                            ' so those branches see only text without a prompt. Each easter reply
                            ' advances debugStep by one.
                            If commandsToExecute.StartsWith("easter") Then
                                If DebugScrolling.Visible Then
                                    DebugScrolling.UpdateText(ReceivedString)
                                End If
                                gotResponseFromDebug = True
                                ReceivedString = ""
                                debugStep += 1
                            ElseIf ReceivedString.IndexOf(">"c) <> -1 Then
                                ExecuteAsyncCommands(ReceivedString)
                                ReceivedString = ""
                            ElseIf commandsToExecute.StartsWith("snapshot") Then
                                Dim fileExists As Boolean = True
                                Dim snapshotFileName As String
                                Dim stringList As String()
                                ' Cleared first, so a request produces at most one snapshot; OK in
                                ' the box below asks for it again when the file cannot be opened.
                                commandsToExecute = ""
                                ' A location that is Nothing or empty skips the snapshot silently,
                                ' because comparing a String with Nothing treats both alike;
                                ' commandsToExecute has already been cleared by then.
                                snapshotFileName = savedSettings.SnapshotFileLocation
                                If savedSettings.SnapshotFileLocation <> Nothing Then
                                    If savedSettings.SnapshotFileLocation.Length > 0 Then
                                        If Not File.Exists(snapshotFileName) Then
                                            fileExists = False
                                        Else
                                            ' A file that is missing or has no lines is treated as
                                            ' new, so the header row is written first.
                                            stringList = System.IO.File.ReadAllLines(snapshotFileName) 'load file into an array
                                            'with each array entity a text line from the file
                                            If (stringList.Length = 0) Then
                                                fileExists = False
                                            End If
                                        End If

                                        HandleError("Snapshot " + ReceivedString, New Exception("No Error"), TRACEONLY)

                                        Try
                                            ' The writer appends, so each snapshot adds one row to
                                            ' the existing file.
                                            myWriter = New System.IO.StreamWriter(snapshotFileName, True)
                                        Catch ex As Exception
                                            CustomMessageBox.Line1 = "Access denied. Close the snapshot file if open."
                                            CustomMessageBox.Line2 = "Click OK to try again, or Cancel."
                                            CustomMessageBox.HelpText = "The file may be in use by another program.  Or your logon may not be authorized to write to this file."
                                            CustomMessageBox.autoClose = False
                                            If CustomMessageBox.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                                                commandsToExecute = ""
                                            Else
                                                commandsToExecute = "snapshot"
                                            End If
                                            Exit Sub
                                        End Try

                                        ' For a "#DATA: " reply, the date is field 0 after its
                                        ' 7-character "#DATA: " prefix and the time is field 1.
                                        If ReceivedString.IndexOf("#DATA: ") <> -1 Then
                                            Dim splitList As String() = truncString.Split(DATADELIMITER)
                                            mantaDate = splitList(0).Substring(7)
                                            mantaTime = splitList(1)
                                            showDC = True
                                            ' Field 2 is the circulator status; the row is rebuilt
                                            ' from date, time and fields 3 onward joined with
                                            ' commas, e.g. fields d, t, 1, 7.2, 20.5 become
                                            ' "d,t,7.2,20.5". Without circStatusIsPresent,
                                            ' ReceivedString is not rebuilt.
                                            If circStatusIsPresent Then
                                                'Remove extra date and time label from splitList and cycle through writing them.
                                                truncString = splitList(0).Substring(7) + "," + splitList(1)
                                                For i As Short = 3 To splitList.Length - 1
                                                    truncString = truncString + "," + splitList(i)
                                                Next
                                                ReceivedString = truncString
                                            End If

                                        End If
                                        ' Line breaks are removed so the reply becomes a single
                                        ' CSV row.
                                        ReceivedString = ReceivedString.Replace(ControlChars.Lf, "")
                                        ReceivedString = ReceivedString.Replace(ControlChars.Cr, "")

                                        ' A new file first gets headerLine followed by the
                                        ' annotation column name, plus the GPS column names when
                                        ' gpsActive, on its own line.
                                        If Not fileExists Then
                                            If gpsActive Then
                                                ReceivedString = headerLine + "Annotation,UTC Time,Lat,Long" + ControlChars.CrLf + ReceivedString
                                            Else
                                                ReceivedString = headerLine + "Annotation" + ControlChars.CrLf + ReceivedString
                                            End If
                                        End If
                                        ' Row layout is data, then an annotation field, then UTC
                                        ' time, latitude and longitude when gpsActive; without
                                        ' annotateSnapshot the two commas leave an empty
                                        ' annotation field, giving "data,,UTC,Lat,Long".
                                        myWriter.Write(ReceivedString + ",")
                                        If annotateSnapshot Then
                                            If AnnotateForm.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                                                ReceivedString = ""
                                                commandsToExecute = ""
                                                ' The row already written is ended, without an annotation.
                                                myWriter.Write(ControlChars.CrLf)
                                                myWriter.Flush()
                                                myWriter.Close()
                                                Exit Sub
                                            Else
                                                myWriter.Write(AnnotateForm.annotation + ",")
                                            End If
                                        Else
                                            myWriter.Write(",")
                                        End If
                                        If gpsActive Then
                                            myWriter.Write(GPSForm.UTCTimeLabel.Text + "," + GPSForm.LatitudeLabel.Text + "," + GPSForm.LongitudeLabel.Text)
                                        End If
                                        myWriter.Write(ControlChars.CrLf)
                                        'Show user
                                        CustomMessageBox.autoClose = True
                                        CustomMessageBox.Line1 = "Snapshot taken successfully."
                                        CustomMessageBox.Line2 = " "
                                        ' Shown modelessly with autoClose set, unlike the
                                        ' access-denied box above, which waits for OK or Cancel.
                                        CustomMessageBox.Show()

                                        myWriter.Flush()
                                        myWriter.Close()
                                        ReceivedString = ""
                                        commandsToExecute = ""
                                    End If
                                End If

                            ElseIf commandsToExecute.StartsWith("ver") Then
                                ' A ver reply without '>' is still passed to ExecuteAsyncCommands.
                                HandleError("Rx " + ReceivedString, New Exception("No Error"), TRACEONLY)
                                ExecuteAsyncCommands(ReceivedString)
                                ReceivedString = ""
                            ElseIf (ReceivedString.IndexOf("?"c)) <> -1 And ReceivedString.IndexOf("#TEXT") = -1 Then
                                ' A '?' outside a #TEXT reply causes the pending command to be
                                ' sent again; for a pipe-separated command only the part before
                                ' the first '|' is sent, e.g. "dir|ver" sends "dir".
                                HandleError("Throwing away " + ReceivedString, New Exception("No Error"), TRACEONLY)
                                If (commandsToExecute.IndexOf("|") <> -1) Then
                                    SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                                ElseIf commandsToExecute.Length > 0 Then
                                    SendSerialData(commandsToExecute)
                                End If
                            End If
                            ' Every pending-command path ends the call here, so a reply that
                            ' matched no branch stays in the buffer and is tested again, with more
                            ' text, on the next call.
                            Exit Sub
                        Catch ex As Exception
                            HandleError(ex.Message, ex, TRACEONLY)
                            truncString = ""
                            ' A snapshot file opened above is not left open.
                            myWriter?.Close()
                        End Try

                    End If
                    ' Reached only when no file download or command is pending, or after one of
                    ' those branches caught an exception. With the command prompt open, each line
                    ' goes to the top of its list with its arrival time.
                    If commandPromptShowing Then
                        CommandPrompt.ListBox2.Items.Insert(0, Now.ToLongTimeString + ":  " + ReceivedString.Substring(0, indexOfNewline))
                    Else
                        ' Same resend rule as for a pending command above.
                        If ReceivedString.IndexOf("?"c) <> -1 And ReceivedString.IndexOf("#TEXT") = -1 Then
                            HandleError("Throwing away " + ReceivedString, New Exception("No Error"), TRACEONLY)
                            If (commandsToExecute.IndexOf("|") <> -1) Then
                                SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                            ElseIf commandsToExecute.Length > 0 Then
                                SendSerialData(commandsToExecute)
                            End If
                        ElseIf fileFormShowing Or newMantaLogFormShowing Then
                            ' Matching "uccess" catches both "Success" and "success".
                            If (ReceivedString.IndexOf("uccess") <> -1) Then
                                ReceivedString = ""
                            Else
                                ' An ERR reply is shown to the user and a fresh dir listing is
                                ' requested; any other text is discarded.
                                If (ReceivedString.IndexOf("ERR") <> -1) Then
                                    HandleError("File Manager", New Exception("failed: " + ReceivedString), SHOWMSG)
                                    commandsToExecute = "dir"
                                    SendSerialData(commandsToExecute)
                                Else
                                    ReceivedString = ""
                                End If
                            End If
                        ElseIf bpFormShowing Then
                            ' Only one reply is taken per request, since bpExpected is cleared
                            ' after it.
                            If SetBP.bpExpected Then
                                If ReceivedString.Contains("#ERROR") Then
                                    ' For an error, the text from the line end onward is passed;
                                    ' otherwise the first line is passed.
                                    SetBP.SetBPTextBox(ReceivedString.Substring(indexOfNewline))
                                Else
                                    SetBP.SetBPTextBox(ReceivedString.Substring(0, indexOfNewline))
                                End If
                                SetBP.bpExpected = False
                            End If
                        ElseIf calibrationFormShowing Then

                            ' Calibration readings take the value field: index 3 when the
                            ' circulator status field is present, else index 2.
                            If truncString.IndexOf("#DATA") <> -1 Then

                                Dim splitList As String() = truncString.Split(DATADELIMITER)
                                Try
                                    If circStatusIsPresent Then
                                        Try
                                            CalibrateSubForm.AddValueToGraph(System.Convert.ToSingle(splitList(3), Globalization.CultureInfo.InvariantCulture))
                                        Catch
                                            Try
                                                ' The dot-decimal form is read whatever the culture.
                                                ' When it fails, the comma form is tried in the
                                                ' current culture, and commaForDecimal records that
                                                ' it worked.
                                                CalibrateSubForm.AddValueToGraph(System.Convert.ToSingle(splitList(3).Replace(".", ",")))
                                                commaForDecimal = True
                                            Catch ex As Exception
                                                HandleError(ex.Message, ex, TRACEONLY)
                                                truncString = ""
                                            End Try
                                        End Try
                                    Else
                                        Try
                                            CalibrateSubForm.AddValueToGraph(System.Convert.ToSingle(splitList(2), Globalization.CultureInfo.InvariantCulture))
                                        Catch
                                            Try
                                                CalibrateSubForm.AddValueToGraph(System.Convert.ToSingle(splitList(2).Replace(".", ",")))
                                                commaForDecimal = True
                                            Catch ex As Exception
                                                HandleError(ex.Message, ex, TRACEONLY)
                                                truncString = ""
                                            End Try
                                        End Try
                                    End If

                                Catch ex As Exception
                                    HandleError(ex.Message, ex, TRACEONLY)
                                    truncString = ""
                                End Try

                            ElseIf truncString.IndexOf("#ERROR") <> -1 Then
                                Try
                                    CalibrateSubForm.Close()
                                    ' The calibration form is closed first, and the "#ERROR:"
                                    ' prefix is removed before the message is shown.
                                    truncString = truncString.Replace("#ERROR:", "")
                                    MessageBox.Show(truncString)
                                Catch ex As Exception
                                    HandleError(ex.Message, ex, TRACEONLY)
                                    truncString = ""
                                End Try
                            ElseIf truncString.IndexOf("#TEXT") <> -1 Then
                                Try
                                    CalibrateSubForm.SetTextBox(truncString + ControlChars.CrLf)
                                Catch ex As Exception
                                    HandleError(ex.Message, ex, TRACEONLY)
                                    truncString = ""
                                End Try
                            ElseIf truncString.IndexOf("#OPTION") <> -1 Then
                                Try
                                    ' The whole buffer, not just the first line, is passed to
                                    ' SetButtons.
                                    CalibrateSubForm.SetButtons(ReceivedString)
                                Catch ex As Exception
                                    HandleError(ex.Message, ex, TRACEONLY)
                                    truncString = ""
                                End Try
                            ElseIf truncString.IndexOf("Done") <> -1 Then
                                ' Done sets successfulYet on the calibration form; Failed instead
                                ' shows a box reading "Calibration Failed.".
                                CalibrateSubForm.SetTextBox(truncString + ControlChars.CrLf)
                                CustomMessageBox.autoClose = True
                                CustomMessageBox.Line2 = ""
                                CalibrateSubForm.successfulYet = True
                                CalibrateSubForm.SetTextBox("#TEXT1: ")
                            ElseIf truncString.IndexOf("Failed") <> -1 Then
                                CalibrateSubForm.SetTextBox(truncString + ControlChars.CrLf)
                                CustomMessageBox.autoClose = True
                                CustomMessageBox.Line2 = ""
                                CustomMessageBox.Line1 = "Calibration Failed."
                                CustomMessageBox.Show()
                            End If
                        ElseIf truncString.IndexOf("#DATA") <> -1 Then

                            'Removes "#DATA" from line
                            truncString = truncString.Replace("#DATA:", "")
                            ' Any "#DATA" without a colon and every '>' are removed too, so a
                            ' prompt stuck to the line does not reach the fields.
                            truncString = truncString.Replace("#DATA", "")
                            truncString = truncString.Replace(">", "")
                            truncString = truncString.Trim()

                            ' Fields are date, time, then a status field when circStatusIsPresent,
                            ' then the values that feed the graphs.
                            Dim splitList As String() = truncString.Split(DATADELIMITER)
                            mantaDate = splitList(0)
                            mantaTime = splitList(1)
                            If circStatusIsPresent Then
                                ' A status field starting with "0" means off; any other value
                                ' means on.
                                If splitList(2).StartsWith("0") Then
                                    TurnCirculatorOn.Text = "Circulator is OFF"
                                    circulatorIsOn = False
                                Else
                                    TurnCirculatorOn.Text = "Circulator is ON"
                                    circulatorIsOn = True
                                End If
                                'Remove extra date and time label from splitList and cycle through writing them.
                                truncString = splitList(0) + "," + splitList(1)
                                ' The status field is dropped so the list view and graphs see
                                ' date, time and values only, joined with ",".
                                For i As Short = 3 To splitList.Length - 1
                                    truncString = truncString + "," + splitList(i)
                                Next

                            End If

                            AddToMainListViewItem(truncString)

                            toAdd = truncString

                            halfsecondTimer.Start()

                            If Graphs.IsGraphInitialized Then
                                doUpdateGraphs = True
                                ' Two cuts past the delimiter drop the date and time, leaving the
                                ' first value at the head.
                                For i As Integer = 0 To 1
                                    truncString = truncString.Substring(truncString.IndexOf(DATADELIMITER) + 1)
                                Next
                                ' The bound is inclusive, so up to numberOfSensorParams + 1 values
                                ' are stored, each at index currentStart of its graph; a last
                                ' field without a delimiter ends the loop early.
                                For i As Integer = 0 To numberOfSensorParams
                                    Try
                                        If (truncString.IndexOf(DATADELIMITER) <> -1) Then
                                            Graphs.GraphArray(i).dataSet(Graphs.currentStart) = System.Convert.ToDecimal(truncString.Substring(0, (truncString.IndexOf(DATADELIMITER))), Globalization.CultureInfo.InvariantCulture)
                                            truncString = truncString.Substring(truncString.IndexOf(DATADELIMITER) + 1)
                                        Else
                                            Graphs.GraphArray(i).dataSet(Graphs.currentStart) = System.Convert.ToDecimal(truncString, Globalization.CultureInfo.InvariantCulture)
                                            truncString = ""
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                        ' A value that fails to parse stops the loop, and graphs
                                        ' after it keep whatever was already at this index.
                                        HandleError(ex.Message, ex, TRACEONLY)
                                        truncString = ""
                                        Exit For
                                    End Try

                                Next
                                parametersChanged = False
                                ' currentStart is a ring index: with NUMOFPOINTS 100, slots 0 to
                                ' 100 are written, and the write at 100 wraps it back to 0 and
                                ' sets graphArrayFull.
                                Graphs.currentStart += 1


                                If Graphs.currentStart > Graphs.GraphArray(0).NUMOFPOINTS Then
                                    Graphs.graphArrayFull = True
                                    Graphs.currentStart = 0
                                End If


                            End If

                        End If
                        ' A line whose branch above discarded the buffer is not captured.
                        If captureIsOn AndAlso indexOfNewline <= ReceivedString.Length Then
                            ' The line is taken from ReceivedString, not truncString, so it keeps
                            ' its original spacing and gets a CrLf added.
                            WriteToCaptureFile(ReceivedString.Substring(0, indexOfNewline) + vbCrLf)
                        End If
                    End If
                Else
                    'kludge to deal with annoying line which says something like this:
                    'bpm # 12 Read leading the command itself.
                    'Process leaves response at head of receivestring
                    ReceivedString = ""
                End If

                If (indexOfNewline <= ReceivedString.Length And ReceivedString.Length) Then
                    ' Drops the handled line and one terminator character. For example, "abc" + Cr
                    ' + "def" with index 3 removes four characters and leaves "def". An Lf after
                    ' the Cr stays and is trimmed off the next line by the Trim on truncString. A
                    ' lone prompt with nothing after it is removed whole.
                    ReceivedString = ReceivedString.Remove(0, Math.Min(indexOfNewline + 1, ReceivedString.Length))
                End If
                ' When the buffer is empty, the old index is left but the loop test ends on the
                ' empty buffer; when no Cr remains, -1 ends the loop and the partial line waits
                ' for the next call.
                If ReceivedString.Length > 0 Then
                    indexOfNewline = ReceivedString.IndexOf(ControlChars.Cr, 0)
                End If
            End While
            ' Reached only when the loop ran to its end without Exit Sub.
            keepAliveTimer.Start()
            'This is to try to avoid flicker and repetitious redrawing of the graphs.


            If doUpdateGraphs Then
                ' Graphs are redrawn once per call, however many data lines were handled.
                Graphs.RedrawGraphs()
                FileForm.RedrawGraphs()
                NewMantaLog.RedrawGraphs()
                ListView1.Update()
            End If
        Catch ex As Exception
            ' Any unexpected error drops the whole buffer, partial lines included, so the next
            ' call starts from newly arrived text only.
            ReceivedString = ""
            HandleError(Me.Name, ex, TRACEONLY)
        End Try


    End Sub
End Class
