Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>The web services' stand-in (stubs/WebServices) for one test, with its request log.</summary>
Public Class WebStandIn
    Implements IDisposable

    ''' <summary>
    ''' FreePort binds a loopback listener to port 0, reads the port the system assigned, then
    ''' releases it.
    ''' </summary>
    Public ReadOnly Port As Integer = ProbeStandIn.FreePort()
    ''' <summary>
    ''' GetTempFileName creates the file empty, so Received can read it before any request arrives.
    ''' </summary>
    Private ReadOnly logPath As String = Path.GetTempFileName()
    Private ReadOnly proc As Process

    Public Sub New()
        proc = Process.Start(New ProcessStartInfo("mono", "SelratecWeb.exe --port " & Port & " --log " & logPath) With {
            .UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        ' Returns once a TCP connection to the port succeeds; WaitFor throws TimeoutException
        ' after 30 seconds.
        Ui.WaitFor(Function() ProbeStandIn.Listening(Port))
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & Port & "/"
        End Get
    End Property

    Public Function Received() As String()
        Return File.ReadAllLines(logPath)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        proc.Kill()
        ' The process has ended before its log is deleted.
        proc.WaitForExit()
        File.Delete(logPath)
    End Sub
End Class
