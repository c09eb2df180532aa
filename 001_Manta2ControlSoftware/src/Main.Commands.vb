' Runs the instrument's serial command queue. commandsToExecute holds pipe-separated commands, and
' its head is the command awaiting a reply. ExecuteAsyncCommands receives the previous reply,
' matches it to the head command and parses it into form state, menus, list views and other forms.
' Most branches then remove the head, but several keep it until the reply they expect arrives. The
' method finally sends the new head through SendSerialData, so a command left in place is sent
' again. A "ver" reply replaces the whole queue with a startup sequence, and the queue is emptied
' again when the final "scroll -on" is acknowledged.
Option Explicit On
Imports System.IO
Imports System.Threading
Imports System.IO.Ports
Imports System.Deployment.Application
Imports System.Net.Sockets

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Commands to execute"

    ''' <summary>
    ''' Handles the reply to the head of commandsToExecute, then sends the next command. Most
    ''' branches end by cutting the queue after the first "|", or by emptying it when no "|"
    ''' remains; e.g. "sn|dir|p" becomes "dir|p". A branch that does not pop leaves the same head,
    ''' and the block at the end sends it again, so the command is retried. A command that matches
    ''' no branch is never removed here. Some branches read the shared ReceivedString field instead
    ''' of the parameter.
    ''' </summary>
    Private Sub ExecuteAsyncCommands(ByVal responseFromLastCommand As String)
        ' Declared outside the Try so the outer handler can resend it after a failure.
        Dim lastcommand As String = ""
        Try
            ' With an empty queue nothing is awaiting a reply, so the reply is ignored and nothing
            ' is sent.
            If commandsToExecute.Length > 0 Then
                If commandsToExecute.IndexOf("|") <> -1 Then
                    ' The head command is the text before the first "|". With no "|", the whole
                    ' queue is the only command.
                    lastcommand = commandsToExecute.Substring(0, (commandsToExecute.IndexOf("|")))
                Else
                    lastcommand = commandsToExecute
                End If
                ' Only the command is lowercased; response text below is matched with its case
                ' unchanged.
                lastcommand = lastcommand.ToLower

                Dim responseCol As String = ""

                ' Only the first line of the reply, up to its first carriage return, is split into
                ' fields. With no carriage return, responseCol stays empty and responseArray holds
                ' one empty element, so the field-count tests below fail.
                If responseFromLastCommand.Length > 0 And responseFromLastCommand.IndexOf(ControlChars.Cr) <> -1 Then
                    responseCol = responseFromLastCommand.Substring(0, (responseFromLastCommand.IndexOf(ControlChars.Cr)))
                End If

                Dim responseArray() As String = responseCol.Split(DATADELIMITER)
                ' Line feeds are dropped after the first line has been taken, so later splits on
                ' carriage return give clean lines.
                responseFromLastCommand = responseFromLastCommand.Replace(ControlChars.Lf, "")

                ' Prefix test: any command starting with "circ" lands here. An "ERR" reply leaves
                ' the button text and flag unchanged, but the command is still removed.
                If lastcommand.IndexOf("circ") = 0 Then
                    Try
                        If responseFromLastCommand.IndexOf("ERR") = -1 Then
                            ' The circulator is on when the command text contains "on" anywhere,
                            ' e.g. "circ -on". "circ -off" has no "on", so it turns the flag off.
                            If lastcommand.IndexOf("on") <> -1 Then
                                TurnCirculatorOn.Text = "Circulator is ON"
                                circulatorIsOn = True
                            Else
                                TurnCirculatorOn.Text = "Circulator is OFF"
                                circulatorIsOn = False
                            End If
                        End If

                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("circ", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("date") = 0 Then
                    ' Date and time replies are not parsed; the command is just removed from the
                    ' queue.
                    Try
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("date", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("time") = 0 Then
                    Try
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("time", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("sn") = 0 Then
                    Try
                        ReceivedString = ""
                        ' Takes the eight characters after "SN: " as the serial number. A reply
                        ' too short for that throws, which leaves "sn" queued so it is resent.
                        VersionForm.serialNumberString = responseFromLastCommand.Substring(responseFromLastCommand.IndexOf("SN: ") + "SN: ".Length, 8)
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("sn", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "ver" Then
                    Try
                        ReceivedString = ""
                        ' A reply without "V" is not treated as a version reply.
                        If responseFromLastCommand.IndexOf("V") <> -1 Then
                            ' versionNumber takes the four characters after the first "V" for
                            ' comparison and versionText takes five for display; e.g. "V7.01a"
                            ' gives "7.01" and "7.01a".
                            Dim versionNumber As String = responseFromLastCommand.Substring(responseFromLastCommand.IndexOf("V") + "V".Length, 4)
                            Dim versionText As String = responseFromLastCommand.Substring(responseFromLastCommand.IndexOf("V") + "V".Length, 5)
                            Try
                                ' Both flags go back to their defaults before the version tests,
                                ' so the result depends only on this reply.
                                circStatusIsPresent = True
                                canLogInSeconds = False
                                VersionForm.versionString = versionText
                                ' The order of the tests matters. Anything below 2.2 marks the
                                ' circulator status as absent and skips the compatibility warning,
                                ' which only covers 2.2 up to below 6.
                                ' The probe writes the version with a dot, whatever the PC's culture.
                                If Convert.ToDecimal(versionNumber, Globalization.CultureInfo.InvariantCulture) > 6.95 Then
                                    ' E.g. 7.01 sets canLogInSeconds. 6.50 matches none of the
                                    ' three tests, so it keeps both defaults and shows no warning.
                                    canLogInSeconds = True
                                ElseIf Convert.ToDecimal(versionNumber, Globalization.CultureInfo.InvariantCulture) < 2.2 Then
                                    circStatusIsPresent = False
                                ElseIf Convert.ToDecimal(versionNumber, Globalization.CultureInfo.InvariantCulture) < 6 Then
                                    With CustomMessageBox
                                        .Line1 = "Software not fully compatible - "
                                        .Line2 = "Calibration not supported in this version."
                                        .autoClose = False
                                        .Show()
                                    End With
                                End If
                            Catch verEx As Exception
                                ' Reached when the invariant parse throws. It retries under the
                                ' current culture with the dot replaced by a comma and records
                                ' commaForDecimal. This fallback only decides circulator status:
                                ' canLogInSeconds stays False and no warning is shown.
                                Try
                                    If Convert.ToDecimal(versionNumber.Replace(".", ",")) < 2.2 Then
                                        circStatusIsPresent = False
                                    Else
                                        circStatusIsPresent = True
                                    End If
                                    commaForDecimal = True
                                Catch ex As Exception
                                    ' If this parse also fails, the circulator is taken as
                                    ' present.
                                    HandleError(ex.Message, ex, TRACEONLY)
                                    commaForDecimal = True
                                    circStatusIsPresent = True
                                End Try
                            End Try

                            ' A version reply ends the initialization timeout.
                            initTimeoutTimer.Stop()
                            ' serNumber holds the whole version reply, not the value parsed in the
                            ' "sn" branch.
                            serNumber = responseFromLastCommand
                            Dim isDefaultScrollInterval As Boolean = True

                            ' Replaces the entire queue, including the "ver" head, with the
                            ' startup sequence. The next send is "scroll -off", and the final
                            ' "scroll -on -t" carries the saved interval.
                            commandsToExecute = "scroll -off|log -echooff|gui -on|sn|dir|p -l|si|p|hdr|scroll -on -t " & savedSettings.ScrollInterval.ToString

                            ' Checks each menu item whose text contains the saved interval as a
                            ' substring and unchecks the others.
                            For Each item As ToolStripMenuItem In ScrollIntervalToolStripMenuItem.DropDown.Items
                                If item.Text.IndexOf(savedSettings.ScrollInterval.ToString) <> -1 Then
                                    item.Checked = True
                                    isDefaultScrollInterval = False
                                Else
                                    item.Checked = False
                                End If
                            Next

                            ' No preset matched, so the custom item is checked and shows the
                            ' value; e.g. 7 gives "7 seconds".
                            If isDefaultScrollInterval Then
                                ScrollIntervalCustom.Checked = True
                                CustomScroll.Text = savedSettings.ScrollInterval.ToString & " seconds"
                            End If
                        Else
                            ' When usingBT is 0, the method returns without sending and "ver"
                            ' stays queued. Otherwise execution falls through to the end and "ver"
                            ' is sent again.
                            If usingBT = 0 Then
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        HandleError("ver", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "hdr" Then
                    ' This branch parses the shared ReceivedString, not the parameter.
                    Dim headerText As String
                    Dim rowBufArr() As String = Nothing
                    Try
                        headerText = ReceivedString
                        ' The list views are reset before the new columns are added.
                        InitMainListViews()

                        headerText = headerText.Trim()
                        ' The first line of the trimmed text is dropped, and the header is
                        ' searched for from the second line on.
                        If headerText.IndexOf(ControlChars.Cr) <> -1 Then
                            headerText = headerText.Substring(headerText.IndexOf(ControlChars.Cr) + 1)
                            If headerText.IndexOf(ControlChars.Cr) <> -1 Then
                                Dim singleLine As String = headerText.Substring(0, headerText.IndexOf(ControlChars.Cr))
                                headerText = headerText.Substring(headerText.IndexOf(ControlChars.Cr) + 1)
                                ListView1.Clear()
                                rowBufArr = singleLine.Split(",")

                                ' Lines with fewer than three comma fields are skipped while more
                                ' than five characters remain. A remaining text with no carriage
                                ' return makes Substring throw, which leaves "hdr" queued.
                                While rowBufArr.Length < 3 And headerText.Length > 5
                                    singleLine = headerText.Substring(0, headerText.IndexOf(ControlChars.Cr))
                                    headerText = headerText.Substring(headerText.IndexOf(ControlChars.Cr) + 1)
                                    rowBufArr = singleLine.Split(",")
                                End While

                                ' Each header field becomes a 60-pixel column in both list views,
                                ' with underscores shown as spaces. E.g. "Date,Time,Temp_C" gives
                                ' the columns "Date", "Time" and "Temp C", tempCIdx 2 and
                                ' headerLine "Date,Time,Temp C,".
                                If rowBufArr.Length > 2 Then
                                    Dim columnIndex As Integer = 0
                                    headerLine = ""
                                    While columnIndex < rowBufArr.Length
                                        Dim cHdr As New ColumnHeader
                                        Dim cHdr2 As New ColumnHeader
                                        rowBufArr(columnIndex) = rowBufArr(columnIndex).Trim
                                        cHdr.Text = rowBufArr(columnIndex)
                                        cHdr.Text = cHdr.Text.Replace("_", " ")
                                        cHdr2.Text = rowBufArr(columnIndex)
                                        cHdr2.Text = cHdr.Text.Replace("_", " ")
                                        ' When several columns contain "emp", the last one wins
                                        ' because later matches overwrite tempCIdx.
                                        If cHdr.Text.Contains("emp") Then
                                            tempCIdx = columnIndex
                                        End If
                                        headerLine = headerLine & cHdr.Text & ","
                                        ListView2.Columns.Add(cHdr2)
                                        ListView2.Columns(columnIndex).Width = 60
                                        ListView1.Columns.Add(cHdr)
                                        ListView1.Columns(columnIndex).Width = 60
                                        columnIndex += 1
                                    End While
                                    ' Columns 0 and 1 stay at 60. From index 2 on, including the
                                    ' extra blank column, ListView1 columns are sized to their
                                    ' header text but never below 60. ListView2 copies each width
                                    ' so the two views line up.
                                    columnIndex = 2
                                    ListView2.Columns.Add(" ", 60, HorizontalAlignment.Center)
                                    ListView1.Columns.Add(" ", 60, HorizontalAlignment.Center)
                                    While columnIndex < ListView1.Columns.Count
                                        ListView1.Columns(columnIndex).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                                        If ListView1.Columns(columnIndex).Width < 60 Then
                                            ListView1.Columns(columnIndex).Width = 60
                                        End If
                                        ListView2.Columns(columnIndex).Width = ListView1.Columns(columnIndex).Width
                                        columnIndex += 1
                                    End While
                                End If
                            End If
                        End If
                        ' The head is removed only when a header with three or more fields was
                        ' found. If the text held no carriage return, rowBufArr is still Nothing
                        ' here and this test throws the NullReferenceException caught below, so
                        ' "hdr" is resent.
                        If rowBufArr.Length > 2 Then
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        End If
                    Catch nrex As NullReferenceException
                        HandleError("hdr - Null", nrex, TRACEONLY)
                    Catch ex As Exception
                        HandleError("hdr", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "gui -on" Then
                    Try
                        ' The command is removed only when the reply contains "on"; otherwise "gui
                        ' -on" is resent.
                        If responseFromLastCommand.IndexOf("on") <> -1 Then
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        End If
                    Catch ex As Exception
                        HandleError("gui", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "dir" Then
                    Try

                        ' A reply containing "#DATA" is ignored, but the command is still removed.
                        If responseFromLastCommand.IndexOf("#DATA") <> -1 Then
                            responseFromLastCommand = ""
                        ElseIf String.Compare(responseFromLastCommand, lastdir) <> 0 And responseFromLastCommand.Length > 7 Then
                            lastdir = responseFromLastCommand
                            FileForm.InitFileList()
                            NewMantaLog.InitExistingFileList()
                            ' A reply starting with "*" only advances the progress bar, after both
                            ' file lists have already been cleared.
                            If responseFromLastCommand.StartsWith("*") Then
                                UpdateToolStripProgressBar()
                            ElseIf responseArray.Length = 2 Then

                                ' Each carriage-return line before the first line holding "*" is a
                                ' file entry, and CAL.LOG entries are left out. A listing with no
                                ' "*" line indexes past the array and ends in the handler below.
                                Dim cDirs() As String = responseFromLastCommand.Split(ControlChars.Cr)
                                Dim i As Integer = 0

                                While cDirs(i).IndexOf("*") = -1
                                    If cDirs(i).IndexOf("CAL.LOG") = -1 Then
                                        FileForm.AddToFileList(cDirs(i))
                                        NewMantaLog.AddToExistingFileList(cDirs(i))
                                    End If
                                    i += 1
                                End While
                                FileForm.ReselectFiles()
                                FileForm.RedrawGraphs()
                                NewMantaLog.RedrawGraphs()

                                UpdateToolStripProgressBar()
                            End If
                        End If
                        responseFromLastCommand = ""
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If

                    Catch ex As Exception
                        HandleError("dir", ex, TRACEONLY)
                        ' The listing is rebuilt when the resent "dir" brings the same text.
                        lastdir = ""
                    End Try

                ElseIf lastcommand = "si" Then
                    Try
                        ' A reply starting with "*" only advances the progress bar and removes the
                        ' command.
                        If responseFromLastCommand.StartsWith("*") Then
                            UpdateToolStripProgressBar()
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Else
                            ' A sensor list is accepted only when its first field contains "Sensor
                            ' Info:" and the reply contains ">". Any other reply leaves "si"
                            ' queued to be resent.
                            If responseArray(0).IndexOf("Sensor Info:") <> -1 And responseFromLastCommand.IndexOf(">") <> -1 Then
                                sensors = responseFromLastCommand.Split(ControlChars.Cr)

                                If responseFromLastCommand.IndexOf("DPTH") <> -1 Then
                                    hasDepthSensor = True
                                End If
                                ' The debug scroll menu is rebuilt from scratch, with one item for
                                ' each accepted sensor line.
                                Call DebugScrollMenuItem.DropDownItems.Clear()
                                For Each sens As String In sensors
                                    ' Lines containing "ensor" are skipped. The second test uses
                                    ' the integer from IndexOf as a Boolean, so only a line
                                    ' beginning with ">" is excluded and a line without ">"
                                    ' passes.
                                    If sens.IndexOf("ensor") = -1 And sens.IndexOf(">") Then
                                        ' Each accepted line needs at least six comma fields:
                                        ' fields 0 and 1 form the item name, and fields 0 and 5
                                        ' its text. A shorter line throws and leaves "si" queued.
                                        Dim item() As String = sens.Split(",")
                                        DropDownItem1 = New ToolStripMenuItem
                                        DropDownItem1.Name = item(0) + "_" + item(1) + "_ToolStripMenuItem"
                                        DropDownItem1.Text = item(0) + " " + item(5)
                                        AddHandler DropDownItem1.Click, AddressOf DebugScrollMenuItem_Click
                                        DebugScrollMenuItem.DropDownItems.Add(DropDownItem1)
                                    End If
                                Next

                                UpdateToolStripProgressBar()

                                If commandsToExecute.IndexOf("|") <> -1 Then
                                    commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                                Else
                                    commandsToExecute = ""
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        HandleError("si", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("bp") <> -1 Then
                    ' Matches "bp" anywhere in the command, once all the tests above have failed.
                    ' The reply goes to SetBP only while it expects one, split at indexOfNewline:
                    ' the error text after that point, or the value before it.
                    Try
                        If SetBP.bpExpected Then
                            If ReceivedString.Contains("#ERROR") Then
                                SetBP.SetBPTextBox(ReceivedString.Substring(indexOfNewline))
                            Else
                                SetBP.SetBPTextBox(ReceivedString.Substring(0, indexOfNewline))
                            End If
                            SetBP.bpExpected = False
                        End If
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("bp", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("delcustom") <> -1 Then
                    ' "delcustom" is tested before "custom" because "delcustom" also contains
                    ' "custom". Success is judged only by how the reply starts.
                    Try
                        If responseFromLastCommand.StartsWith("Param deleted") Then
                            MessageBox.Show("Parameter deleted.", "Success")
                        Else
                            MessageBox.Show("Parameter not deleted.  Check the name and try again.", "Error")
                        End If
                        ' The flag is reset and the form repainted for either outcome.
                        customParamFormShowing = False
                        Me.Refresh()
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("delcustom", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.IndexOf("custom") <> -1 Then
                    Try
                        ' Any reply not starting with "Param created" is reported as a failure.
                        If responseFromLastCommand.StartsWith("Param created") Then
                            MessageBox.Show("Parameter created.  You can use it in scrolling or logging.", "Success")
                        Else
                            MessageBox.Show("Parameter not created.  Check the name and equation and try again.", "Error")
                        End If
                        customParamFormShowing = False
                        Me.Refresh()
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("custom", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "p" Then
                    Try
                        ' A reply starting with "*" only advances the progress bar and removes the
                        ' command.
                        If responseFromLastCommand.StartsWith("*") Then
                            UpdateToolStripProgressBar()
                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        Else
                            ' Each line before the first line containing ">" describes one graph
                            ' parameter. A reply with no such line indexes past the array and
                            ' leaves "p" queued.
                            params = responseFromLastCommand.Split(ControlChars.Cr)
                            Dim paramIndex As Integer = 0
                            numberOfSensorParams = 0
                            Call Graphs.InitGraphs()
                            Call SensorInfo.InitInfoList()
                            Call SensorInfo.AddToInfoList()
                            While params(paramIndex).IndexOf(">") = -1
                                If Not InStr(params(paramIndex), ",") = 0 Then
                                    ' The name is the text before the first comma, with
                                    ' underscores shown as spaces, and the unit is the text after
                                    ' the last comma. Replace keeps the length, so the comma index
                                    ' from the raw line still fits. E.g. "Temp_C,x,degC" gives
                                    ' "Temp C" and "degC". A line without a comma becomes the
                                    ' name, with unit "10".
                                    Dim GraphName As String = params(paramIndex).Replace("_", " ").Substring(0, params(paramIndex).IndexOf(","))
                                    Dim GraphUnit As String = params(paramIndex).Substring(params(paramIndex).LastIndexOf(",") + 1)
                                    Graphs.SetUpGraph(paramIndex, GraphName, GraphUnit)
                                Else
                                    Graphs.SetUpGraph(paramIndex, params(paramIndex), "10")
                                End If
                                numberOfSensorParams += 1
                                paramIndex += 1
                            End While
                            ' The count ends one below the number of lines read and never goes
                            ' below zero; e.g. five lines give 4.
                            If numberOfSensorParams > 0 Then
                                numberOfSensorParams -= 1
                            End If
                            Call SensorInfo.RedrawGraphs()
                            UpdateToolStripProgressBar()

                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        End If
                    Catch ex As Exception
                        HandleError("p", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.StartsWith("writeparameters") Then
                    Try
                        ' Any "E" anywhere in the shared buffer is reported as a failure. The
                        ' command is removed either way.
                        If Not ReceivedString.IndexOf("E") = -1 Then
                            HandleError("writeparameters", New Exception("Changing Parameters failed"), SHOWMSG)
                        End If
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("writeparameters", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.StartsWith("wconfig") Then
                    Try
                        ' Writing flash counts as failed when "OK" is absent. The command is
                        ' removed either way.
                        If ReceivedString.IndexOf("OK") = -1 Then
                            HandleError("wconfig", New Exception("Writing flash failed."), SHOWMSG)
                        End If
                        If commandsToExecute.IndexOf("|") <> -1 Then
                            commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                        Else
                            commandsToExecute = ""
                        End If
                    Catch ex As Exception
                        HandleError("wconfig", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand = "p -l" Then
                    Try
                        ' Handled only when the first line of the reply has exactly four fields;
                        ' otherwise "p -l" stays queued and is resent.
                        If responseArray.Length = 4 Then
                            Call InitCalibrateMenu()
                            Call SensorInfo.InitParamTable()
                            Dim pSensor() As String = responseFromLastCommand.Split(ControlChars.Cr)
                            Dim pSensorIndex As Integer = 0
                            ' Each line before the first ">" line is added, with underscores as
                            ' spaces, to both the sensor parameter table and the calibrate menu.
                            While pSensor(pSensorIndex).IndexOf(">") = -1
                                pSensor(pSensorIndex) = pSensor(pSensorIndex).Replace("_", " ")
                                SensorInfo.AddToParamSensorTable(pSensor(pSensorIndex))
                                AddToCalibrateMenu(pSensor(pSensorIndex))
                                pSensorIndex += 1
                            End While

                            ' Commas at either end of the accumulated table text are trimmed.
                            SensorInfo.paramSensorTable = SensorInfo.paramSensorTable.Trim(","c)
                            UpdateToolStripProgressBar()

                            While pSensor(pSensorIndex).IndexOf(">") = -1
                                pSensorIndex += 1
                            End While

                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        End If
                    Catch ex As Exception
                        HandleError("p -l", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.StartsWith("log") Then
                    Try
                        ' Parsed only when the first reply line has exactly two fields. The second
                        ' comma field supplies the file name from between its first pair of
                        ' quotes. Split on spaces, it also gives the interval at position 4 and
                        ' its unit at position 5.
                        If responseArray.Length = 2 Then
                            UpdateToolStripProgressBar()
                            Dim textArrayComma() As String = responseFromLastCommand.Split(","c)
                            Dim textArrayQuotes() As String = textArrayComma(1).Split(ControlChars.Quote)
                            Dim textArraySpace() As String = textArrayComma(1).Split(" "c)


                            logFileName = textArrayQuotes(1)

                            ' Logging is on when the first comma field contains "on". The label
                            ' text follows the French or default UI culture.
                            If textArrayComma(0).IndexOf("on") <> -1 Then
                                loggingIsOn = True
                                If Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
                                    Logging.Text = "Enreg. Selratec est ON"
                                Else
                                    Logging.Text = "Selratec Logging is ON"
                                End If
                            Else
                                loggingIsOn = False
                                If Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
                                    Logging.Text = "Enreg. Selratec est OFF"
                                Else
                                    Logging.Text = "Selratec Logging is OFF"
                                End If
                            End If

                            loggingInterval = textArraySpace(4)

                            If textArraySpace(5) = "sec" Then
                                LoggingSetup.LogIntervalIsSeconds = True
                            Else
                                LoggingSetup.LogIntervalIsSeconds = False
                            End If

                            ToolStripStatusLabel4.Text = "| Log Interval: "
                            ' Convert.ToUInt16 throws on non-numeric text or values above 65535,
                            ' which leaves the command queued.
                            Dim loggingIntervalInt As UInt16 = Convert.ToUInt16(loggingInterval)

                            If LoggingSetup.LogIntervalIsSeconds Then
                                ToolStripStatusLabel4.Text &= loggingIntervalInt.ToString & " sec"
                            Else
                                ' Minute intervals are shown as hours and minutes: 90 gives "1 hr
                                ' 30 min", 45 gives "45 min" and 120 gives "2 hr 0 min".
                                If loggingIntervalInt >= 60 Then
                                    ToolStripStatusLabel4.Text &= (loggingIntervalInt \ 60).ToString & " hr "
                                End If
                                ToolStripStatusLabel4.Text &= (loggingIntervalInt Mod 60).ToString & " min"
                            End If

                            If commandsToExecute.IndexOf("|") <> -1 Then
                                commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                            Else
                                commandsToExecute = ""
                            End If
                        End If
                    Catch ex As Exception
                        HandleError("log", ex, TRACEONLY)
                    End Try

                ElseIf lastcommand.StartsWith("scroll -on") Then
                    ' The startup sequence finishes when the shared buffer contains "Scr": the
                    ' whole queue is emptied and mantaInitialized is set. Otherwise the command is
                    ' resent. This branch has no Try of its own, so failures reach the outer
                    ' handler.
                    If Not ReceivedString.IndexOf("Scr") = -1 Then
                        commandsToExecute = ""
                        mantaInitialized = True
                        ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
                        ' Sleep blocks the calling thread for half a second before the repaint is
                        ' requested.
                        System.Threading.Thread.Sleep(500)
                        Me.Invalidate()
                    End If

                ElseIf lastcommand = "scroll -off" Then
                    ' This command needs no reply parsing; the buffer is cleared and the command
                    ' removed.
                    ReceivedString = ""
                    If commandsToExecute.IndexOf("|") <> -1 Then
                        commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                    Else
                        commandsToExecute = ""
                    End If
                ElseIf lastcommand = "p -del -all" Then
                    ' Same as "scroll -off": the buffer is cleared and the command removed without
                    ' parsing.
                    ReceivedString = ""
                    If commandsToExecute.IndexOf("|") <> -1 Then
                        commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                    Else
                        commandsToExecute = ""
                    End If

                ElseIf lastcommand.StartsWith("delete") Then
                    ' A reply with "uccess", or with neither marker, just clears the buffer and
                    ' lets the command be removed below.
                    If Not ReceivedString.IndexOf("uccess") = -1 Then
                        ReceivedString = ""
                    ElseIf Not ReceivedString.IndexOf("ERR") = -1 Then
                        HandleError("File Manager", New Exception("failed: " & ReceivedString), SHOWMSG)
                        ' On "ERR" the queue becomes just "dir", which is sent at once and stays
                        ' queued until its reply rebuilds the file list.
                        commandsToExecute = "dir"
                        SendSerialData(commandsToExecute)
                        Exit Sub
                    Else
                        ReceivedString = ""
                    End If
                    If commandsToExecute.IndexOf("|") <> -1 Then
                        commandsToExecute = commandsToExecute.Substring(commandsToExecute.IndexOf("|") + 1)
                    Else
                        commandsToExecute = ""
                    End If

                End If

                ' Only the new head is sent; the rest of the queue waits for later replies. An
                ' empty queue sends nothing.
                If commandsToExecute.IndexOf("|") <> -1 Then
                    SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
                ElseIf commandsToExecute.Length > 0 Then
                    SendSerialData(commandsToExecute)
                End If

            End If

        Catch ex As Exception
            ' Any exception escaping the branches is logged, and the command being handled is sent
            ' again. lastcommand is still empty if the failure came before it was read.
            HandleError(ex.Message, ex, LOGASEVENT)
            SendSerialData(lastcommand)
        End Try
    End Sub

#End Region

End Class
