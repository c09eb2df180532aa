' Manages the serial or Bluetooth link to the device. On load a version string is recorded and
' initTimeoutTimer is started; each of its ticks reads the serial ports from the registry, opens
' one at 19200 baud and sends "ver". keepAliveTimer then sends a probe whenever no commands are
' queued, and if a tick still finds clearScreenTimeout set from the previous tick, it treats the
' device as lost, blanks the list and restarts the port search. Outgoing text passes through
' SendSerialData, which splits it into pieces of at most 512 characters and maps some keywords to
' device commands before rawWrite adds CR LF and picks the Bluetooth or serial path. Incoming data
' is handed to the UI thread, and Main_Paint rebuilds the status strip from the shared flags.
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.Win32
Imports System.Deployment.Application

Partial Public Class Main
	Inherits System.Windows.Forms.Form

	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Restart2 As System.Windows.Forms.Button
	''' <summary>
	''' The interval switches between 1000 ms while the device is treated as lost and 5000 ms once
	''' it recovers; the handler stops the timer whenever enableCTTimer is False.
	''' </summary>
	Private WithEvents keepAliveTimer As System.Windows.Forms.Timer
	Private WithEvents halfsecondTimer As System.Windows.Forms.Timer
	''' <summary>
	''' Started after writes when enableCTTimer is set; if it fires before being stopped, its
	''' handler resends the first command still queued in commandsToExecute.
	''' </summary>
	Private WithEvents comTimeoutTimer As System.Windows.Forms.Timer

	''' <summary>
	''' Sets the starting state for the port search: fromPortSelection True makes the first
	''' initTimeoutHandler tick try the saved port as it is rather than step to the next listed
	''' port.
	''' </summary>
	Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try     'default value in case we get an exception
			Dim applicationVersion As Version = DeployedVersion()
			Dim versionString As String = String.Format("{0}", applicationVersion)
			ProdVer = versionString
		Catch
			ProdVer = "2.3.0"   'used when running from Visual Studio
		End Try

		Try
			savedSettings.LoadSettings()

			ToolStripProgressBar1.Visible = True
			ToolStripProgressBar1.Maximum = 5

			captureIsOn = False
			circulatorIsOn = False
			loggingIsOn = False     'Note after form is loaded, don't try to turn on logging without going through config form

			portOpenCount = 0
			ReceivedString = ""
			currentPort = savedSettings.Port
			fromPortSelection = True

			initTimeoutTimer.Start()

			' The relative path resolves against the current working directory, so Restart2 shows
			' only when restart.bat is there.
			If Not File.Exists("restart.bat") Then Restart2.Visible = False

			If DebugCOM Then MessageBox.Show("Program Loaded")

		Catch ex As Exception
			HandleError(Name, ex, LOGASEVENT)
		End Try
	End Sub

	' Kept apart from Main_Load so that a runtime without ClickOnce (Mono) fails to load the type
	' inside Main_Load's Try, which then supplies the fixed version.
	Private Function DeployedVersion() As Version
		Return ApplicationDeployment.CurrentDeployment.CurrentVersion
	End Function

	''' <summary>
	''' Runs on every repaint, so the status text follows the shared flags without explicit updates;
	''' the Invalidate call in initTimeoutHandler triggers it after each port attempt.
	''' </summary>
	Private Sub Main_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		Try
			ToolStripStatusLabel2.Text = "| Snapshot: " & savedSettings.SnapshotFileLocation
			If mantaInitialized Then
				ToolStripStatusLabel1.Text = "Connected on "
				If usingBT Then
					ToolStripStatusLabel6.Text = btName
				Else
					ToolStripStatusLabel6.Text = currentPort
				End If
				ToolStripStatusLabel3.Text = "| Selratec Logging is "
				If loggingIsOn Then
					ToolStripStatusLabel3.Text &= "ON"
				Else
					ToolStripStatusLabel3.Text &= "OFF"
				End If
				ToolStripStatusLabel4.Text = "| Log Interval: "
				' Convert.ToUInt16 throws if loggingInterval does not fit in 0 to 65535, and the
				' Catch below reports it.
				Dim li As UInt16 = Convert.ToUInt16(loggingInterval)
				If LoggingSetup.LogIntervalIsSeconds Then
					ToolStripStatusLabel4.Text &= li.ToString & " sec"     'Seconds
				Else
					' In minutes mode 135 gives 135 \ 60 = 2 and 135 Mod 60 = 15, shown as "2 hr
					' 15 min"; below 60 only the minutes part appears.
					If li >= 60 Then
						ToolStripStatusLabel4.Text &= (li \ 60).ToString & " hr "  'Hours
					End If
					ToolStripStatusLabel4.Text &= (li Mod 60).ToString & " min"
				End If
				ToolStripStatusLabel5.Text = "| Log File: " & logFileName
				ToolStripProgressBar1.Visible = False
			Else

				ToolStripStatusLabel3.Text = " "
				ToolStripStatusLabel4.Text = " "
				ToolStripStatusLabel5.Text = " "
				ToolStripStatusLabel6.Text = " "

				' The French wording follows the same port checks as the other branch, but only
				' the other branch tests usingBT.
				If System.Threading.Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then			'Output on status box
					If Not IsNothing(mantaPort) Then
						If mantaPort.IsOpen Then
							ToolStripStatusLabel1.Text = "Initialisation Selratec sur " & currentPort
						Else
							If (currentPort = "nextport") = False Then
								ToolStripStatusLabel1.Text = "Selratec non connectée"
							Else
								ToolStripStatusLabel1.Text = "Selratec non connectée"
							End If
						End If
					Else
						ToolStripStatusLabel1.Text = "Selratec non connectée"
					End If
				Else
					If usingBT Then     'Currently only usingBT until comsOpen
						ToolStripStatusLabel1.Text = "Bluetooth device " & btName & " connected"
					Else
						If Not IsNothing(mantaPort) Then
							If mantaPort.IsOpen Then
								ToolStripStatusLabel1.Text = "Selratec Initializing on " & currentPort
							Else
								If currentPort = "nextport" = False Then
									ToolStripStatusLabel1.Text = "Selratec Not Connected"
								Else
									ToolStripStatusLabel1.Text = "Selratec Not Connected"
								End If
							End If
						Else
							ToolStripStatusLabel1.Text = "Selratec Not Connected"
						End If
					End If
				End If

			End If

			'split ProdVer based on decimal; used to drop count of decimals
			Dim ConvertProdVer() As String = ProdVer.Split(".")

			' Only the French culture retitles the form, keeping just the first two parts of
			' ProdVer, so 2.3.0 becomes "2.3".
			If System.Threading.Thread.CurrentThread.CurrentUICulture.Name = "fr-FR" Then
				Me.Text = "Logiciel Contrôle Selratec - " & ConvertProdVer(0) & "." & ConvertProdVer(1)
			End If

		Catch ex As Exception
			HandleError(Name, ex, LOGASEXC)         'looks like we also run this on close of program, even if the connection status lines are commented-out (though that behaviour may have gone away since closing all forms and parent app)
		End Try
	End Sub

	''' <summary>
	''' Resends only the text before the first "|" in commandsToExecute, so "ver|dv" resends "ver";
	''' nothing is sent while files are being received or when no link is open.
	''' </summary>
	Private Sub comTimeoutHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles comTimeoutTimer.Tick
		comTimeoutTimer.Stop()
		myListener.WriteLine("comtimeout")

		If receivingFiles = False Then
			If commandsToExecute.Length > 0 And comsOpen() = True Then
				If commandsToExecute.IndexOf("|") <> -1 Then
					SendSerialData(commandsToExecute.Substring(0, commandsToExecute.IndexOf("|")))
				ElseIf commandsToExecute.Length > 0 Then
					SendSerialData(commandsToExecute)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' usingBT is counted up and down in BluetoothConnected, and any nonzero count makes this True.
	''' Because Or evaluates both sides, mantaPort.IsOpen is read even when Bluetooth is in use.
	''' </summary>
	Public Function comsOpen() As Boolean
		Return mantaPort.IsOpen Or usingBT
	End Function

	''' <summary>
	''' Acts as a one-shot delay: the first tick stops the timer and does nothing else.
	''' </summary>
	Private Sub halfsecondTimerHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles halfsecondTimer.Tick
		halfsecondTimer.Stop()
	End Sub

	''' <summary>
	''' Each tick sets clearScreenTimeout at its end unless the calibration or file form is showing;
	''' if the next tick still finds it True, the device is treated as lost.
	''' </summary>
	Private Sub keepAliveTimerHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles keepAliveTimer.Tick

		Try
			If enableCTTimer = False Then
				keepAliveTimer.Stop()
				Exit Sub
			End If

			' While commandsToExecute begins with "easter", the tick drives a debug exchange
			' instead of the loss check, and it advances only after gotResponseFromDebug reports a
			' reply.
			If commandsToExecute.StartsWith("easter") Then
				If gotResponseFromDebug Then
					gotResponseFromDebug = False
					If DebugScrolling.Visible Then
						SendSerialData("dv")
					ElseIf debugStep = 1 Then
						' At debugStep 1 it sends "scr", empties the queue and returns with the
						' timer disabled, skipping the re-enable at the end of the handler.
						keepAliveTimer.Enabled = False
						SendSerialData("scr")
						commandsToExecute = ""
						Exit Sub
					Else
						debugStep = 0
						SendSerialData("exit")
					End If
				End If
			Else
				If clearScreenTimeout Then
					clearedScreenBefore = True
					keepAliveTimer.Interval = 1000
					' The loop starts at index 1, so the first row keeps its values; every other
					' row shows *** in columns 1 and 2.
					For i As Integer = 1 To ListView1.Items.Count - 1

						ListView1.Items(i).SubItems.Item(1).Text = "***"
						ListView1.Items(i).SubItems.Item(2).Text = "***"

					Next

					If mantaInitialized Then
						mantaPort.Close()
						mantaInitialized = False
						TestMantaConnected(True)
						' With the port closed no data can clear the loss, so the search starts here.
						initTimeoutTimer.Start()
					Else
						TestMantaConnected(False)
					End If

					ToolStripProgressBar1.Visible = True
					ToolStripProgressBar1.Value = 0
					ToolStripStatusLabel1.Text = "Selratec Not Connected"
					ToolStripStatusLabel6.Text = " "
					parametersChanged = True
				ElseIf clearScreenTimeout = False And clearedScreenBefore And receivingFiles = False And fileFormShowing = False And calibrationFormShowing = False Then
					clearedScreenBefore = False
					keepAliveTimer.Interval = 5000
					initTimeoutTimer.Enabled = True
					parametersChanged = True
				End If
			End If

			' A probe goes out only when nothing is queued, so it does not interleave with a
			' pending command; "GHJK" reaches the device as an empty line through SendSerialData.
			If comsOpen() And commandsToExecute.Length = 0 Then
				If calibrationFormShowing Then
					SendSerialData("KEEPALIVE")
				Else
					SendSerialData("GHJK")
				End If
			End If

			keepAliveTimer.Enabled = True

			If calibrationFormShowing = False And fileFormShowing = False Then
				clearScreenTimeout = True
			End If

		Catch ex As Exception
			' "nextport" makes the next search tick pick the first listed port.
			currentPort = "nextport"
			MessageBox.Show(ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Each tick tries one port: it rebuilds the port list, chooses a port, opens it and sends
	''' "ver". The timer keeps firing, so a port that has not answered is closed and a later tick
	''' moves on.
	''' </summary>
	Private Sub initTimeoutHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles initTimeoutTimer.Tick
		Try
			Dim oRegKey As Microsoft.Win32.RegistryKey
			Dim PortsFound As String
			Dim PortFound As String
			Dim listedPort As String
			Dim portInList As String

			oRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM\", False)
			PortsFound = ""
			Array.Clear(PortsString, 0, PortsString.Length)

			Const EvenUnmounted As String = "Serial"

			' Only value names containing "Serial" are kept, and their data, the port names, are
			' joined with commas, giving for example "COM3,COM4,".
			For Each PortFound In oRegKey.GetValueNames
				If PortFound.IndexOf(EvenUnmounted) = -1 Then

				Else
					PortsFound = String.Concat(PortsFound, oRegKey.GetValue(PortFound), ",")
				End If
			Next PortFound
			oRegKey.Close()
			If PortsFound.Length > 0 Then
				' Trimming the trailing comma leaves "COM3,COM4", which is split into
				' {"COM3","COM4"}.
				PortsFound = PortsFound.Trim(",")
				PortsString = Split(PortsFound, ",", -1, CompareMethod.Binary)

				If DebugCOM Then MessageBox.Show("Trying ports")

				' A port opened on an earlier tick that has not answered yet is closed first.
				If mantaPort.IsOpen Then mantaPort.Close()
				' A new SerialPort is created on every tick; assigning the WithEvents field moves
				' the DataReceived handler to the new object.
				mantaPort = New IO.Ports.SerialPort

				' Stepping: with {COM3,COM4} and currentPort COM3, the loop sets "nextport" at
				' COM3 and then picks COM4; from COM4 it ends on "nextport", which the checks
				' below turn back into COM3.
				If fromPortSelection = False Then
					For Each listedPort In PortsString
						If currentPort = listedPort Then
							currentPort = "nextport"
						Else
							If currentPort = "nextport" Then
								currentPort = listedPort
								Exit For
							End If
						End If
					Next
				End If
				fromPortSelection = False

				' portOpenCount counts wraps past the last port; once five have been counted, the
				' next wrap stops the timer and asks whether to start over, and Cancel leaves the
				' search stopped.
				If currentPort = "nextport" And portOpenCount > 4 Then
					portOpenCount = 0
					initTimeoutTimer.Stop()
					CustomMessageBox.Line1 = "Could not find Selratec,"
					CustomMessageBox.Line2 = "try all ports again?"
					CustomMessageBox.autoClose = False
					If CustomMessageBox.ShowDialog() <> Windows.Forms.DialogResult.OK Then
						Exit Sub
					Else
						errorNotShown = 0
						initTimeoutTimer.Start()
						' The loop exits on its first pass, so this takes only the first listed
						' port.
						For Each portInList In PortsString
							currentPort = portInList
							Exit For
						Next
					End If
				ElseIf currentPort = "nextport" Then
					portOpenCount += 1
					For Each portInList In PortsString
						currentPort = portInList
						Exit For
					Next
				End If

				If DebugCOM Then MessageBox.Show("Trying port " & currentPort)

				If Not currentPort.IndexOf("COM") = -1 Then
					Try

						' A port that has dropped out of the current registry list is abandoned,
						' and the next tick steps on from "nextport".
						Dim portListed As Boolean = False
						For Each portInList In PortsString
							If currentPort = portInList Then
								portListed = True
							End If
						Next
						If Not portListed Then
							fromPortSelection = False
							currentPort = "nextport"
							Exit Sub
						End If

						' http://msdn.microsoft.com/en-us/library/system.io.ports.serialport.aspx
						With mantaPort
							.PortName = currentPort
							' The line settings are fixed at 19200 baud, 8 data bits, no parity
							' and one stop bit; a write blocked for more than 2000 ms raises
							' TimeoutException, which SendSerialData handles.
							.Encoding = Encoding.GetEncoding("Windows-1252")
							.BaudRate = 19200
							.DataBits = 8
							.Parity = Parity.None
							.StopBits = StopBits.One
							.WriteTimeout = 2000
						End With

						If Not mantaPort.IsOpen Then mantaPort.Open()
						If DebugCOM Then MessageBox.Show("Opened port " & currentPort)
					Catch ex As UnauthorizedAccessException
						' When access is denied, for example because the port is in use, the same
						' port is retried once on the next tick by setting fromPortSelection; a
						' second denial is only traced.
						If triedToOpenOnceAlready Then
							HandleError(ex.Message, ex, TRACEONLY)
						Else
							triedToOpenOnceAlready = True
							fromPortSelection = True
						End If
						Exit Sub
					Catch ex As ArgumentException
						' An invalid or missing port name moves the search on to the next port.
						currentPort = "nextport"
					Catch ex As System.IO.FileNotFoundException
						currentPort = "nextport"
					Catch ex As IO.IOException
						MessageBox.Show("Cannot open " & currentPort & ", you may need to restart the Program.")
					Catch ex As Exception
						HandleError(ex.Message, ex, TRACEONLY)
					End Try
					' Repaints so that Main_Paint shows the port being tried.
					Invalidate()
				End If
			End If

			' "ver" is both queued in commandsToExecute and sent, so a comTimeoutTimer tick can
			' resend it if no reply stops the timer.
			If comsOpen() Then
				triedToOpenOnceAlready = False
				commandsToExecute = "ver"   'initialize the SerialDataStateMachine to verify the Manta (4/06/12)
				If enableCTTimer Then comTimeoutTimer.Start()
				SendSerialData("ver")
				If DebugCOM Then MessageBox.Show("Waiting for reply from " & currentPort)

			Else
				myListener.WriteLine("OpenSerialPort failed to open " & currentPort & ".")

			End If

			If mantaPort.IsOpen Then
				myListener.WriteLine("OpenSerialPort finished.")
			Else
				ToolStripStatusLabel1.Text = "No COM Ports Found"
			End If

		Catch ex As System.TimeoutException
			' errorNotShown below 2 allows the message box; it is reset to 0 when the user
			' restarts the search.
			If errorNotShown < 2 Then
				MessageBox.Show(currentPort & " did not respond")
			End If
		Catch ex As Exception
			If errorNotShown < 2 Then
				MessageBox.Show(ex.Message)
			End If
		End Try
	End Sub

	''' <summary>
	''' Nothing is sent while programmingMode is set. Otherwise text goes out in pieces of at most
	''' 512 characters, each passing through the keyword mapping below; 1200 characters go out as
	''' 512, 512 and 176.
	''' </summary>
	Public Sub SendSerialData(ByVal data As String)

		Try

			If programmingMode = False Then
				Const maxCmdLength As Integer = 512

				Dim SavedCommand As String
				If data.Length = 0 Then Exit Sub

				Do While Not data.Length = 0
					' Text containing "snapshot" is dropped along with any later pieces.
					If Not data.IndexOf("snapshot") = -1 Then
						Exit Sub    'don't send these; XMODEM downloading is disallowed (for now)
					ElseIf Not data.IndexOf("scroll") = -1 Then
						SavedCommand = ""
					Else
						SavedCommand = ""
					End If

					myListener.WriteLine("About to write.")

					If data.Length > maxCmdLength Then
						SavedCommand = data.Substring(maxCmdLength)
						data = data.Substring(0, maxCmdLength)
					End If

					If Not IsNothing(mantaPort) Then

						If comsOpen() Then
							' Keywords match anywhere in the piece and the first match wins, so
							' under the calibration form any piece containing "OK" sends only "Y".
							If Not data.IndexOf("ENTER") = -1 And calibrationFormShowing Then
								rawWrite("")    'Don't send the word return, just an enter
							ElseIf Not data.IndexOf("GHJK") = -1 Then
								rawWrite("")
							ElseIf Not data.IndexOf("OK") = -1 And calibrationFormShowing Then
								rawWrite("Y")
							ElseIf Not data.IndexOf("Quit") = -1 Or (Not data.IndexOf("Sort") = -1 And calibrationFormShowing) Then
								rawWrite("EXIT")
							ElseIf Not data.IndexOf("rogram") = -1 Or Not data.IndexOf("ROGRAM") = -1 Then
								' Once programmingMode is set, later calls send nothing until
								' other code clears it.
								programmingMode = True
								rawWrite("program")
							ElseIf Not data.IndexOf("pgm_sensor") = -1 Or Not data.IndexOf("PGM_SENSOR") = -1 Then
								programmingMode = True          'Would be safer to use FileFormShowing, but there 
								rawWrite("pgm_sensor")          'are sensor text firmware commands not in CT file
							ElseIf (Not data.IndexOf("z") = -1) And calibrationFormShowing Then
								rawWrite("reset")    'Testing for a strange race condition
							ElseIf (Not data.IndexOf("ontinuer") = -1) And calibrationFormShowing Then
								rawWrite("continue")
							Else
								rawWrite(data)
							End If
							myListener.WriteLine("Wrote: " & data)
							If enableCTTimer Then comTimeoutTimer.Start()
						Else
							myListener.WriteLine("Cannot write: " & data & ".  No port open.")
						End If

					End If

					If SavedCommand.Length > 0 Then
						data = SavedCommand
					Else
						Exit Do
					End If
				Loop
			End If

		Catch ex As TimeoutException
			' The same port is closed and opened again, so it keeps its settings.
			If mantaPort.IsOpen Then
				Try
					mantaPort.Close()
					mantaPort.Open()
				Catch openEx As Exception
					HandleError(Name, openEx, TRACEONLY)
				End Try
			End If

		Catch ex As Exception
			HandleError(Name, ex, TRACEONLY)
		End Try

	End Sub

	''' <summary>
	''' Appends CR LF to every command and uses Bluetooth instead of the serial port whenever
	''' usingBT is nonzero.
	''' </summary>
	Public Sub rawWrite(ByVal toWrite As String)
		If usingBT Then
			DiscoveryForm.btwrite(toWrite & vbCrLf)
		Else
			mantaPort.Write(toWrite & vbCrLf)
		End If
	End Sub

	''' <summary>
	''' Runs on a thread other than the UI thread; it queues updateTextBox on the UI thread and
	''' polls every 10 ms until that call completes, so this handler does not return before the UI
	''' work ends.
	''' </summary>
	Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles mantaPort.DataReceived
		Try
			If FormClosingBool = False Then

				myListener.WriteLine("datarx")

				Dim iar As IAsyncResult = Me.ListView1.BeginInvoke(New myDelegate(AddressOf updateTextBox))
				While Not iar.IsCompleted
					Thread.Sleep(10)
				End While
				ListView1.EndInvoke(iar)

			End If
		Catch ex As System.Threading.ThreadAbortException

			ex = Nothing        'I think this is thrown because we manually shut down the Serial Port in DataReceived - using a sub also is a problem:
			'Point it to something, though I don't know what since Nothing throws an exception "Value of type 'System.Threading.ThreadAbortException' cannot be converted to 'System.Threading.Thread'."

		Catch ex As Exception
			HandleError(Name, ex, LOGASEVENT)
		End Try

	End Sub

	''' <summary>
	''' Stands in under Mono for SerialPort.DataReceived, which Mono never raises: while mantaPort is
	''' open and bytes wait, it calls DataReceived as the event would.
	''' </summary>
	Private Sub WatchSerialPort()
		While Not IsDisposed
			Try
				' IsHandleCreated is checked first because DataReceived calls BeginInvoke, which
				' needs the window handle; any exception only pauses 20 ms before the next check.
				If IsHandleCreated AndAlso mantaPort.IsOpen AndAlso mantaPort.BytesToRead > 0 Then
					DataReceived(mantaPort, Nothing)
				Else
					Thread.Sleep(20)
				End If
			Catch ex As Exception
				Thread.Sleep(20)
			End Try
		End While
	End Sub

	''' <summary>
	''' usingBT counts connections. Connecting adds one; disconnecting removes one only if the count
	''' is above zero, after deleting the ListView1 rows whose text equals the name just passed in.
	''' </summary>
	Public Sub BluetoothConnected(ByVal useBT As Boolean, ByVal useName As String)
		CustomMessageBox.ShowedError = False
		enableCTTimer = True
		btName = useName
		If useBT Then
			usingBT += 1
		ElseIf usingBT > 0 Then
			Dim item As ListViewItem
			For Each item In ListView1.Items
				If item.Text = btName Then
					item.Remove()
				End If
			Next
			usingBT -= 1
		End If

		' Main_Paint shows the not-initialized text until mantaInitialized is set again.
		mantaInitialized = False

		' Connecting sends "ver" through DiscoveryForm and queues it. Disconnecting stops all
		' three timers, so no port search resumes until initTimeoutTimer is started again.
		If useBT Then
			DiscoveryForm.btwrite("ver" & vbCrLf)
			commandsToExecute = "ver"

			ToolStripProgressBar1.Visible = True
			ToolStripProgressBar1.Value = 0
			Button2.Enabled = False
		Else
			ToolStripStatusLabel1.Text = "Selratec Not Connected"
			ToolStripStatusLabel6.Text = ""
			comTimeoutTimer.Stop()
			initTimeoutTimer.Stop()
			keepAliveTimer.Stop()
			Button2.Enabled = True
		End If
	End Sub

#Region "Public Variables"
#End Region

	Private ReceivedString As String
	''' <summary>
	''' Used by the "easter" exchange in keepAliveTimerHandler, which resets it to 0 after sending
	''' "exit".
	''' </summary>
	Private debugStep As Integer

End Class
