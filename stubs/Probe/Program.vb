' Stand-in for the Selratec multiprobe, a device that can't be had here. It listens on
' 127.0.0.1 (port from --port, default 5150) and answers each connection as the probe answers its
' serial line. With --serial PATH it also makes that serial line: socat joins a pty, linked at
' PATH, to its port, and PATH is registered under HKLM\HARDWARE\DEVICEMAP\SERIALCOMM as Windows'
' serial driver registers a port, so both programs list it. --log FILE records every line it
' receives, for the tests.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public ReceivedLog As String
    Public ReadOnly State As New ProbeState()

    Public Sub Main(ByVal args() As String)
        Dim port As Integer = CInt(Arg(args, "--port", "5150"))
        ReceivedLog = Arg(args, "--log", Nothing)
        Dim serial As String = Arg(args, "--serial", Nothing)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        If serial IsNot Nothing Then
            Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("HARDWARE\DEVICEMAP\SERIALCOMM")
                key.SetValue("\Device\Serial0", serial)
                key.Flush()
            End Using
            Dim line As New Thread(Sub() KeepSerialLine(serial, port)) With {.IsBackground = True}
            line.Start()
        End If
        Console.WriteLine("Selratec probe stand-in on 127.0.0.1:" & port)
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Session(client)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        End While
    End Sub

    Private Function Arg(ByVal args() As String, ByVal name As String, ByVal fallback As String) As String
        Dim i As Integer = Array.IndexOf(args, name)
        Return If(i >= 0 AndAlso i + 1 < args.Length, args(i + 1), fallback)
    End Function

    ''' <summary>
    ''' The pty ends when the program closes its side, so socat is started again each time.
    ''' </summary>
    Private Sub KeepSerialLine(ByVal path As String, ByVal port As Integer)
        While True
            Dim socat = Process.Start(New ProcessStartInfo("socat", "pty,link=" & path & ",raw,echo=0 tcp:127.0.0.1:" & port) With {.UseShellExecute = False})
            socat.WaitForExit()
            Thread.Sleep(200)
        End While
    End Sub

    Public Sub LogReceived(ByVal line As String)
        If ReceivedLog Is Nothing Then Exit Sub
        SyncLock State
            File.AppendAllText(ReceivedLog, line & vbLf)
        End SyncLock
    End Sub
End Module
