Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Win32

''' <summary>
''' The probe's stand-in (stubs/Probe) for one test: its own port, serial line and log of the
''' lines it received.
''' </summary>
Public Class ProbeStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly SerialPath As String
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "probe-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly logPath As String = Path.Combine(folder, "received.log")
    Private ReadOnly proc As Process

    Public Sub New(Optional withSerial As Boolean = True)
        Directory.CreateDirectory(folder)
        SerialPath = Path.Combine(folder, "COM7")
        Port = FreePort()
        If withSerial Then
            ' The stand-in registers its port; this process keeps its own view of the registry,
            ' so the same value is written here too, through the key's name as the programs open it.
            Registry.LocalMachine.CreateSubKey("HARDWARE\DEVICEMAP\SERIALCOMM").Dispose()
            Using key = Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM\", True)
                key.SetValue("\Device\Serial0", SerialPath)
                key.Flush()
            End Using
        End If
        proc = Process.Start(New ProcessStartInfo("mono", "SelratecProbe.exe --port " & Port & " --log " & logPath & If(withSerial, " --serial " & SerialPath, "")) With {
            .UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        Ui.WaitFor(Function() If(withSerial, File.Exists(SerialPath), Listening(Port)))
    End Sub

    Public Shared Function FreePort() As Integer
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        FreePort = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
    End Function

    Public Shared Function Listening(port As Integer) As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>The lines the probe has received so far.</summary>
    Public Function Received() As List(Of String)
        Return If(File.Exists(logPath), File.ReadAllLines(logPath).ToList(), New List(Of String))
    End Function

    Public Sub WaitForCommand(command As String, Optional seconds As Integer = 30)
        Ui.WaitFor(Function() Received().Contains(command), seconds)
    End Sub

    ''' <summary>Sends commands on a connection of its own and returns the reply to the last.</summary>
    Public Function Ask(ParamArray commands As String()) As String
        Using client As New TcpClient("127.0.0.1", Port), reader As New StreamReader(client.GetStream(), Text.Encoding.ASCII)
            Dim reply As String = ""
            For Each line In commands
                Dim bytes = Text.Encoding.ASCII.GetBytes(line & vbCrLf)
                client.GetStream().Write(bytes, 0, bytes.Length)
                reply = ""
                While Not reply.EndsWith(">")
                    reply &= ChrW(reader.Read())
                End While
            Next
            Return reply
        End Using
    End Function

    Public Sub Kill()
        If Not proc.HasExited Then proc.Kill()
        proc.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Kill()
        Ui.WaitFor(Function() Not File.Exists(SerialPath))
        Directory.Delete(folder, True)
    End Sub
End Class
