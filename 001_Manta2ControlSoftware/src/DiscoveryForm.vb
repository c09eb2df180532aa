Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports InTheHand
Imports InTheHand.Net
Imports InTheHand.Net.Sockets
Imports InTheHand.Net.Bluetooth
Imports InTheHand.Net.Bluetooth.AttributeIds

Partial Public Class DiscoveryForm
    Inherits Form

    Private Const MessageBoxIcon_Warning As MessageBoxIcon = MessageBoxIcon.Exclamation
    Public Structure DiscoveryFlags
        Friend ReadOnly m_authenticated As Boolean, m_remembered As Boolean, m_unknown As Boolean, m_discoOnly As Boolean
        Public Sub New(ByVal authenticated As Boolean, ByVal remembered As Boolean, ByVal unknown As Boolean, ByVal discoverableOnly As Boolean)
            m_authenticated = authenticated : m_remembered = remembered : m_unknown = unknown : m_discoOnly = discoverableOnly
        End Sub
    End Structure

    'This was to store the devices found with the device discovery
    Private m_devices() As BluetoothDeviceInfo
    Private m_devicesAll() As BluetoothDeviceInfo
    Private m_startTime As Date, m_endTime As Date
    Private m_skipGetSvcRcdsUnparsed As Boolean
    Private m_lastRecords As Byte()()
    Private m_lastRecordsParsed() As ServiceRecord
    Private m_lastRecordsParseError() As String

    Private m_lock As New Object
    ''' <summary>
    ''' A constant, so the early exit in BackgroundDiscoverAndFill3 is never taken.
    ''' </summary>
    Const m_noBluetooth As Boolean = False

    Public Delegate Function ActionSecurity(ByVal device As BluetoothAddress) As Boolean
    Public Delegate Function ActionSecurityWithPin(ByVal device As BluetoothAddress, ByVal passcode As String) As Boolean
    Public Delegate Function MyFunc(Of TResult)() As TResult
    Public curBtName As String

    Private Shared ReadOnly NewLine As String = Environment.NewLine 'CRLF

    ''' <summary>
    ''' Modal, and not limited by ShowedError, so the caller always gets the user's answer.
    ''' </summary>
    Public Function MessageBox_Show(ByVal owner As Form, ByVal text As String, ByVal caption As String, _
                                     ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, _
                                     ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
    End Function

    Public Sub MessageBox_Show(ByVal owner As Form, ByVal text As String, ByVal caption As String)
        ' While ShowedError is True, further messages through this overload and the next one are
        ' dropped without being shown.
        If CustomMessageBox.ShowedError = False Then
            CustomMessageBox.ShowedError = True
            CustomMessageBox.Line1 = text
            CustomMessageBox.Line2 = ""
            CustomMessageBox.HelpText = ""
            'Start to create the from to display the message, not modal
            CustomMessageBox.Show() 'ShowDialog is blocking... Also, it is more confortable
            ' Forces the next Button2 click down the connect branch, whatever the link state is.
            Button2.Text = "Connect" 'Change the state of button2 to be able to change connection
            Me.Show()
            Main.enableCTTimer = False
        End If
    End Sub

    Public Sub MessageBox_Show(ByVal owner As Form, ByVal text As String)
        If CustomMessageBox.ShowedError = False Then
            CustomMessageBox.ShowedError = True
            CustomMessageBox.Line1 = text
            CustomMessageBox.Line2 = ""
            CustomMessageBox.HelpText = ""
            'Start to create the from to display the message, not modal
            CustomMessageBox.Show() 'ShowDialog is blocking... Also, it is more confortable
            Button2.Text = "Connect" 'Change the state of button2 to be able to change connection
            Me.Show()
            Main.enableCTTimer = False
        End If
    End Sub

    Function ReadBluetoothAddress() As BluetoothAddress
        Dim address As BluetoothAddress
        ' Prompts again after every FormatException. It returns only an address that parsed.
        Do
            Dim value As String = InputBox( _
            "New Device Address", "Add new device")
            Try
                address = BluetoothAddress.Parse(value)
            Catch ex As FormatException
                Continue Do
            End Try
            Return address
        Loop
    End Function

    Private Sub DiscoveryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Data initialization
        If Not Main.usingBT Then
            ' The placeholder list is shown first, and discovery runs on the thread pool so the
            ' window stays responsive.
            SetDiscoveringState(Nothing)
            Dim empty(-1) As BluetoothDeviceInfo
            FillDevicesFill(empty)
            Me.DiscoveryFormConnect_Load(sender, e)
            Dim skipDiscover As Boolean = False
            labelState.Text = "Finding Devices, may take up to 10 seconds."
            ThreadPool.QueueUserWorkItem(AddressOf BackgroundDiscoverAndFill3, skipDiscover)
            SetDiscoveringState("Disco&vering...")
        End If
    End Sub

    Private Sub DiscoveryForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Sub DiscoveryFormConnect_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        'Dev Initialized to unconnected
        labelState.Text = "Disconnected"
    End Sub


    Private Sub BackgroundDiscoverAndFill3(ByVal dummy As Object)
        ' Boxed False gives Not dummy = True. With skipDiscover False, all four flags are True:
        ' authenticated, remembered, unknown and discoverable-only devices are included.
        Dim flags As New DiscoveryFlags(CBool(Not dummy), CBool(Not dummy), True, True)
        If m_noBluetooth Then
            Beep()
            Return 'EARLY EXIT!
        End If

        Dim cli As New BluetoothClient()
        Dim devices() As BluetoothDeviceInfo
        ' Blocks this pool thread for the whole inquiry, and returns at most 255 devices.
        devices = cli.DiscoverDevices(255, flags.m_authenticated, flags.m_remembered, flags.m_unknown, flags.m_discoOnly)
        cli.Close()

        'And update the display (and other state) on the UI thread.
        SyncLock m_lock
            ' m_devices is passed from the pool thread to the UI thread only under m_lock.
            m_devices = devices
        End SyncLock
        Dim d As New EventHandler(AddressOf FillDevices)
        ' Posts FillDevices to the UI thread without waiting for it to run.
        Me.BeginInvoke(d)
    End Sub

    Private Sub FillDevices(ByVal sender As Object, ByVal e As System.EventArgs)
        'On UI-thread
        Debug.Assert(Not Me.InvokeRequired)
        Dim snap() As BluetoothDeviceInfo = Nothing
        SyncLock m_lock
            snap = m_devices
        End SyncLock
        FillDevices(snap, True)
    End Sub

    Private Sub FillDevices(ByVal devices() As BluetoothDeviceInfo, ByVal clearDisplay As Boolean)
        'On UI-thread
        Debug.Assert(Not Me.InvokeRequired)
        Debug.Assert(devices IsNot Nothing)

        SetDiscoveringState("Disco&vered")
        FillDevicesFill(devices)
        SetDiscoveringState("RSSI & Display...")
        DumpDeviceInfo(devices, clearDisplay)
        SetDiscoveringState(Nothing)
    End Sub

    Private Sub SetDiscoveringState(ByVal state As String)
        If state Is Nothing Then
            state = "De&vices:"
        End If
        LabelDiscoveringState.Text = state
    End Sub


    Private Sub FillDevicesFill(ByVal devices() As BluetoothDeviceInfo)
        devices = AppendLocalDeviceInfo(devices)
        FillDevicesFillNoAddLocal(devices)
    End Sub

    Private Sub FillDevicesFillNoAddLocal(ByVal devices() As BluetoothDeviceInfo)
        ' Suspending binding stops the combo from refreshing after each Add.
        BluetoothDeviceInfoBindingSource.SuspendBinding()
        BluetoothDeviceInfoBindingSource.Clear()
        For Each device As BluetoothDeviceInfo In devices
            BluetoothDeviceInfoBindingSource.Add(device)
        Next
        BluetoothDeviceInfoBindingSource.ResumeBinding()
    End Sub

    Private Function AppendLocalDeviceInfo(ByVal devices() As BluetoothDeviceInfo) As BluetoothDeviceInfo()
        Dim radio As BluetoothRadio = BluetoothRadio.PrimaryRadio
        If radio Is Nothing Then
            Dim resp As DialogResult = MessageBox_Show(Me, _
                "There is no Bluetooth hardware, or it uses unsupported software. Quit?", "No Bluetooth support", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ' Any answer except No ends the application.
            If resp <> Windows.Forms.DialogResult.No Then
                Application.Exit()
            End If
        End If
        Debug.Assert(Not (radio Is Nothing And devices.Length <> 0), "PrimaryRadio is null -- but DiscoverDevices worked!")
        If radio IsNot Nothing Then
            Dim addr As BluetoothAddress = radio.LocalAddress
            Dim localDevice As New BluetoothDeviceInfo(addr)
            localDevice.DeviceName = "- Choose a Device -"
            ' Array of Length + 1. For example, 3 found devices become 4 entries: index 0 is the
            ' local radio named as a prompt, and the devices sit at 1 to 3. With no devices, only
            ' the prompt is listed.
            Dim copy(devices.Length) As BluetoothDeviceInfo
            devices.CopyTo(copy, 1)
            copy(0) = localDevice
            devices = copy

        End If
        Return devices

    End Function

    Private Sub DumpDeviceInfo(ByVal devices() As BluetoothDeviceInfo, ByVal clearDisplay As Boolean)
        'Dev Test initialized to unconnected
        labelState.Text = "Choose a device and click Connect"
        ComboBoxDevices.Enabled = True
        Button1.Enabled = True
        Button2.Text = "Connect"
    End Sub

#Region "Button - rescanning for Bluettoth devices"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Disabled until DumpDeviceInfo re-enables them after discovery.
        ComboBoxDevices.Enabled = False
        Button1.Enabled = False
        SetDiscoveringState(Nothing)
        Dim empty(-1) As BluetoothDeviceInfo
        FillDevicesFill(empty)
        Me.DiscoveryFormConnect_Load(sender, e)
        Dim skipDiscover As Boolean = False
        labelState.Text = "Finding Devices, may take up to 10 seconds."
        ThreadPool.QueueUserWorkItem(AddressOf BackgroundDiscoverAndFill3, skipDiscover)
        SetDiscoveringState("Disco&vering...")
    End Sub

#End Region

#Region "Append to the Receive Text Box"
    'deletegate for the append to text box in a thread safe way
    Public Delegate Sub ReceiveAppendCallback(ByVal str As String, ByVal btname As String)

    Public Sub receiveAppend(ByVal str As String, ByVal btname As String)
        'this is needed because we are accessing the user interface possibly from another thread or something like that
        ' It could also just be part of a try catch block.
        ' don't understand the meaning of the InvokeRequired its only been known to cause me trouble.
        ' The form is asked, not the hidden textBoxReceive: under Mono a control that has no
        ' handle never requires Invoke, and Main would then be another thread's default instance.
        If (InvokeRequired) Then
            Dim d As New ReceiveAppendCallback(AddressOf receiveAppend)
            ' Invoke is synchronous, so the reading thread waits until the main window has taken
            ' the text.
            Me.Invoke(d, New Object() {str, btname})
        Else
            ' Text goes to the main window through these fields. The order matters: the name and
            ' the text are set before updateTextBox reads them.
            Main.rxBTName = btname
            Main.fromBT = str
            Main.updateTextBox()
        End If
    End Sub
#End Region

#Region "Bluetooth Connect and Disconnect"
    'Some variables specific to my project.

    Public Structure BluetoothAdapter

        Public m_cli As BluetoothClient

        Public m_lockCli As Object

        Public m_strm As NetworkStream

        Public m_wtr As StreamWriter
        Public m_encoding As Encoding
        Public m_connecting As Boolean
        Public m_disconnecting As Boolean
        Public name As String
    End Structure


    ''' <summary>
    ''' Twenty-one slots (indexes 0 to 20). BluetoothAdapter is a Structure, so every field write
    ''' must go through tabName(index); changes made to a For Each copy are lost.
    ''' </summary>
    Private tabName(20) As BluetoothAdapter

    Public Function getSelDevice(ByVal btname As String) As Long ' returns the selected device if the name matches 
        Dim index As Long = 0
        ' Returns the first slot whose client is set and whose name equals btname, or else the
        ' first slot with no client. If all 21 slots hold clients and none match, the result is
        ' 21, one past the last slot.
        For Each adapter As BluetoothAdapter In tabName
            If adapter.m_cli IsNot Nothing Then
                If adapter.name = btname Then
                    Return index
                End If
            Else
                Return index
            End If
            index += 1
        Next
        Return index
    End Function

    Public Function getSelDevice() As Long ' returns the selected device
        ' Always slot 0, so every parameterless path (connect, send, the parameterless reset)
        ' works on slot 0 only.
        Return 0
    End Function

    'delte the old client and create a new client for reuse
    Private Sub newBluetoothClient(ByVal btname As String)
        ' m_disconnecting is set before the writer is closed so that the blocked reader treats the
        ' resulting error as expected.
        tabName(getSelDevice(btname)).m_connecting = False
        tabName(getSelDevice(btname)).m_disconnecting = True
        newBluetoothClientUpdateLabelStatus("Disconnecting...", btname)


        '...while receiveThreadFn is blocked on Read, it holds a reference
        'to the NetworkStream -- so m_cli.Close won't Dispose the Stream, and 
        'it won't Close the underlying Socket.
        'Nor will these help:  m_strm.Close(), but this does:  m_wtr.Close().
        If tabName(getSelDevice(btname)).m_wtr IsNot Nothing Then
            'Close the StreamWriter and the pipeline and the NetworkStream.
            tabName(getSelDevice(btname)).m_wtr.Close()
            Debug.Assert(Not tabName(getSelDevice(btname)).m_cli.Connected)
        End If
        tabName(getSelDevice(btname)).m_cli.Close()

        ' A fresh client is kept in the slot, and the slot's name is left as it was, so the next
        ' connect can reuse the slot.
        tabName(getSelDevice(btname)).m_cli = New BluetoothClient()

        newBluetoothClientUpdateLabelStatus("Disconnected", btname)
    End Sub

    'delte the old client and create a new client for reuse
    Private Sub newBluetoothClient()
        tabName(getSelDevice()).m_connecting = False
        tabName(getSelDevice()).m_disconnecting = True
        newBluetoothClientUpdateLabelStatus("Disconnecting...", curBtName)

        '...while receiveThreadFn is blocked on Read, it holds a reference
        'to the NetworkStream -- so m_cli.Close won't Dispose the Stream, and 
        'it won't Close the underlying Socket.
        'Nor will these help:  m_strm.Close(), but this does:  m_wtr.Close().
        If tabName(getSelDevice()).m_wtr IsNot Nothing Then
            'Close the StreamWriter and the pipeline and the NetworkStream.
            tabName(getSelDevice()).m_wtr.Close()
            Debug.Assert(Not tabName(getSelDevice()).m_cli.Connected)
        End If
        tabName(getSelDevice()).m_cli.Close()

        tabName(getSelDevice()).m_cli = New BluetoothClient()

        newBluetoothClientUpdateLabelStatus("Disconnected", curBtName)
    End Sub

    Public Sub newBluetoothClientUpdateLabelStatus(ByVal text As String, ByVal btname As String)
        'this is needed because we are accessing the user interface possibly from another thread or something like that
        ' It could also just be part of a try catch block.
        ' don't understand the meaning of the InvokeRequired its only been known to cause me trouble.
        If (labelState.InvokeRequired) Then
            ' Reuses ReceiveAppendCallback because it has the same (String, String) signature.
            Dim d As New ReceiveAppendCallback(AddressOf newBluetoothClientUpdateLabelStatus)
            Me.Invoke(d, New Object() {text, btname})
        Else
            'btname currently ignored
            labelState.Text = text
        End If
    End Sub

    Private Function GetSelectedDeviceInfo() As BluetoothDeviceInfo
        Dim dev As BluetoothDeviceInfo = DirectCast(ComboBoxDevices.SelectedItem, BluetoothDeviceInfo)
        If dev Is Nothing Then
            MessageBox_Show(Me, "No Device selected.")
        End If
        Return dev
    End Function

    Public Function GetSelectedService() As Guid
        ' The standard Serial Port Profile UUID. A failure to parse would return Guid.Empty, which
        ' the caller checks.
        Dim svcUuid As String = "00001101-0000-1000-8000-00805f9b34fb"
        Try
            Dim svcGuid As New Guid(svcUuid)
            Return svcGuid
        Catch ex As OverflowException
        Catch ex As FormatException
        End Try
        Return Guid.Empty
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim dev As BluetoothDeviceInfo
        'Button2.Text is connect 
        If Button2.Text.IndexOf("Dis") <> -1 Then
            If tabName(getSelDevice()).m_connecting Then
                'a diconnect under windows it seems to take about 6 - 8 seconds
                'we can make this go quicker if we stopped the device. we could save
                'the last not stopped state in this structure.
                tabName(getSelDevice()).m_cli.Close() 'abort connect.

            Else
                tabName(getSelDevice()).m_disconnecting = True
                labelState.Text = "Disconnecting..."
                newBluetoothClient()
                labelState.Text = "Disconnected"
            End If
            Button2.Text = "Connect"
            Main.BluetoothConnected(False, "")
        Else
            ' Closes the main window's serial port before the Bluetooth link is opened.
            If Not IsNothing(Main.mantaPort) Then
                If Main.mantaPort.IsOpen Then
                    Main.mantaPort.Close()
                End If
            End If
            dev = Me.GetSelectedDeviceInfo()

            If dev Is Nothing Then
                Return 'EARLY EXIT!
            End If

            Dim svc As Guid = Me.GetSelectedService()
            If svc.Equals(Guid.Empty) Then
                Beep()
                MessageBox_Show(Me, "Invalid Service UUID.")
                Return 'EARLY EXIT
            End If
            'Manta Device Text Box
            tabName(getSelDevice()).name = ComboBoxDevices.Text

            tabName(getSelDevice()).m_cli = New BluetoothClient()

            'Do not change the Encrypt from the default False!
            tabName(getSelDevice()).m_cli.Encrypt = False

            Try
                ' The writer and the reader in receiveThreadFn both use this encoding, so both
                ' directions agree.
                tabName(getSelDevice()).m_encoding = Encoding.GetEncoding("x-IA5")
            Catch ex As ArgumentException
                MessageBox_Show(Me, "Unknown Encoding.")
                newBluetoothClient()
                Return 'EARLY EXIT
            End Try
            textBoxReceive.Clear()
            tabName(getSelDevice()).m_disconnecting = False
            labelState.Text = "Connecting..."
            Try

                Dim cb As AsyncCallback = AddressOf ConnectCallback
                ' Set before BeginConnect so that a Disconnect click during the attempt takes the
                ' abort branch.
                tabName(getSelDevice()).m_connecting = True
                tabName(getSelDevice()).m_cli.BeginConnect(dev.DeviceAddress, svc, cb, Nothing)

            Catch ex As SocketException
                Dim msg As String = "Connect failed: " & ex.SocketErrorCode.ToString() & _
                    " (" & ex.SocketErrorCode.ToString("D") & "); " & ex.Message
                MessageBox_Show(Me, msg)


                labelState.Text = msg
                newBluetoothClient()
                Return 'EARLY EXIT
            End Try


        End If
    End Sub

    Public Sub ConnectCallback(ByVal ar As IAsyncResult)
        Dim d As New AsyncCallback(AddressOf ConnectCallback__Invokee)
        If labelState.InvokeRequired Then
            ' BeginConnect completes on a worker thread, so the rest of the connect is run
            ' synchronously on the UI thread.
            labelState.Invoke(d, New Object() {ar})
        Else
            d.Invoke(ar)
        End If
    End Sub

    Private Sub ConnectCallback__Invokee(ByVal ar As IAsyncResult)
        ' The main window is told it is disconnected until DoneConnect__Invokee has built the
        ' stream and writer.
        Main.BluetoothConnected(False, "")
        Try
            tabName(getSelDevice()).m_cli.EndConnect(ar)
            ' Cleared only when EndConnect succeeds. Each failure path resets the slot instead.
            tabName(getSelDevice()).m_connecting = False
        Catch ex As NullReferenceException
            labelState.Text = "Connect cancelled."
            newBluetoothClient()
            Return ' EARLY EXIT
        Catch ex As ObjectDisposedException
            labelState.Text = "Connect cancelled."
            newBluetoothClient()
            Return ' EARLY EXIT
        Catch ex As SocketException
            Dim msg As String = "Connect failed: " & ex.SocketErrorCode.ToString() & _
                " (" & ex.SocketErrorCode.ToString("D") & ") " & ex.Message
            MessageBox_Show(Me, msg)
            labelState.Text = msg
            newBluetoothClient()
            Return 'EARLY EXIT 
        End Try

        DoneConnect()

        Me.labelState.Text = "Connected"

        ' Button2 Stands for the conncet/disconnect button
        Me.Button2.Text = "Disconnect"

    End Sub

#End Region

#Region "Bluetooth receive thread function and write function"

    Private Sub DoneConnect()
        Dim d As New EventHandler(AddressOf DoneConnect__Invokee)

        If labelState.InvokeRequired Then
            labelState.Invoke(d)
        Else
            d.Invoke(Me, New System.EventArgs())
        End If
    End Sub

    Private Sub DoneConnect__Invokee(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The writer wraps the client's stream. Closing the writer is what unblocks the reader
        ' (see newBluetoothClient).
        tabName(getSelDevice()).m_strm = tabName(getSelDevice()).m_cli.GetStream()
        'Why do we open another NetworkStream?  We already have one.
        tabName(getSelDevice()).m_wtr = New StreamWriter(tabName(getSelDevice()).m_strm, _
                                               tabName(getSelDevice()).m_encoding)
        labelState.Text = "Connected"
        Main.BluetoothConnected(True, tabName(getSelDevice()).name)

        ' The reader finds its slot by the name stored in the slot when the connect began, even
        ' if the combo's choice has changed since.
        ThreadPool.QueueUserWorkItem(AddressOf receiveThreadFn, tabName(getSelDevice()).name)

    End Sub


    Public Sub receiveThreadFn(ByVal state As Object)

        Dim btname As String = state.ToString
        ' Stops before reading if the connect did not leave a live, readable stream.
        Dim closure As Boolean = Not tabName(getSelDevice(btname)).m_cli.Connected OrElse tabName(getSelDevice(btname)).m_strm Is Nothing OrElse Not tabName(getSelDevice(btname)).m_strm.CanRead
        If closure Then
            ' We have to exit here! This happens if we are trying to close an already closed
            Beep()
            Return ' EARLY EXIT
        End If
        Dim rdr As New StreamReader(tabName(getSelDevice(btname)).m_strm, tabName(getSelDevice(btname)).m_encoding)
        Dim cli As BluetoothClient = tabName(getSelDevice(btname)).m_cli

        ' Each Read returns at most 100 chars, and each chunk is passed on alone. For example, 250
        ' received chars arrive as at least three chunks (100, 100, 50), so one line can be split
        ' across calls.
        Dim buffer(99) As Char
        Try
            While True
                Dim amountRead As Integer = rdr.Read(buffer, 0, buffer.Length)
                ' Zero means the remote end closed the stream.
                If amountRead = 0 Then
                    ' Main hears of a link that the remote end closed as of a Disconnect click.
                    If Not tabName(getSelDevice(btname)).m_disconnecting Then Me.BeginInvoke(New EventHandler(AddressOf Button2_Click), Me, EventArgs.Empty)
                    ' The Finally below then finds a new client in the slot and leaves it.
                    newBluetoothClient(btname)
                    Return 'EARLY EXIT!
                Else
                    Dim decoded As String = New String(buffer, 0, amountRead)
                    receiveAppend(decoded, btname)
                End If
            End While
        Catch ex As IOException
            ' newBluetoothClient sets m_disconnecting before it closes the writer. The read errors
            ' caused by a local disconnect are therefore not reported.
            If Not tabName(getSelDevice()).m_disconnecting Then
                Me.BeginInvoke(New EventHandler(AddressOf Button2_Click), Me, EventArgs.Empty)
                Dim se As SocketException = TryCast(ex.InnerException, SocketException)
                If se IsNot Nothing Then
                    Dim code As SocketError = se.SocketErrorCode
                    Me.receiveAppend("!! SocketException: " & code.ToString() & " (" & code.ToString("D") & ") " & ex.Message, btname)
                Else
                    receiveAppend("!! IOException: " & ex.Message, btname)
                End If
            End If
        Catch ex As ObjectDisposedException
            If Not tabName(getSelDevice()).m_disconnecting Then
                receiveAppend("!! ObjectDisposedException: " & ex.Message, btname)
            End If
        Finally
            ' Only the reader's own client is reset; a disconnect or a new connect has already
            ' put another in the slot.
            If tabName(getSelDevice()).m_cli Is cli Then newBluetoothClient() 'to reset to allow reconnect
        End Try

    End Sub
#End Region

#Region "Send data"
    'this button click event handler is called when you click the send button.
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        'take whats in the send box add a carriage return and send it.
        btwrite(textBoxSend.Text & vbCrLf)
    End Sub

    Public Sub btwrite(ByVal toWrite As String)
        If tabName(getSelDevice()).m_wtr Is Nothing OrElse tabName(getSelDevice()).m_wtr.BaseStream Is Nothing OrElse Not tabName(getSelDevice()).m_wtr.BaseStream.CanWrite Then
            MessageBox_Show(Me, "Not connected.")
        Else
            Try
                tabName(getSelDevice()).m_wtr.Write(toWrite)
                ' Flush pushes the StreamWriter's buffer out at once instead of waiting for it to
                ' fill.
                tabName(getSelDevice()).m_wtr.Flush()
            Catch ex As IOException
                Dim se As SocketException = TryCast(ex.InnerException, SocketException)
                If se IsNot Nothing Then
                    Dim code As SocketError = se.SocketErrorCode
                    Me.receiveAppend("!! Send SocketException: " & code.ToString() & " (" & code.ToString("D") & ") " & ex.Message, curBtName)
                Else
                    receiveAppend("!! Send IOException: " & ex.Message, curBtName)
                End If
                newBluetoothClient()
            End Try
        End If
    End Sub


#End Region

#Region "Select the device and or services to use and update the UI"


    Private Sub ComboBoxDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDevices.SelectedIndexChanged
        ' Used as the device name in the status messages of the parameterless paths and in
        ' connected().
        curBtName = ComboBoxDevices.Text
    End Sub

    Private Function connected()
        For Each adapter As BluetoothAdapter In tabName
            If adapter.m_cli IsNot Nothing Then
                If adapter.name = curBtName And (adapter.m_cli.Connected Or adapter.m_connecting) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

#End Region
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The form is hidden, not closed (ControlBox is off), so the connection and the receive
        ' thread keep running.
        Me.Hide()
    End Sub
End Class
