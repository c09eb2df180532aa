' One connection to the probe stand-in (the serial line or a Bluetooth link): it reads command
' lines and answers them, scrolls data rows, and holds the calibration and sensor-port modes.
Imports System.Net.Sockets
Imports System.Text

Public Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly latin1 As Encoding = Encoding.GetEncoding(28591)
    Private gui As Boolean = False
    Private pt As Integer = 0
    Private scrollOn As Boolean = False
    Private scrollInterval As Integer = 1
    Private secondsSinceRow As Integer = 0
    Private calParam As String = Nothing
    Private calStep As Integer = 0
    Private calStandard As Double
    Private ticker As Threading.Timer

    Public Sub New(ByVal client As TcpClient)
        Me.client = client
        stream = client.GetStream()
    End Sub

    Private ReadOnly Property Prompt As String
        Get
            Return If(pt > 0, "P" & pt & ">", "*>")
        End Get
    End Property

    Public Sub Run()
        ticker = New Threading.Timer(AddressOf Tick, Nothing, 1000, 1000)
        Dim pending As String = ""
        Dim buffer(1023) As Byte
        Try
            While True
                Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                If n = 0 Then Exit While
                pending &= latin1.GetString(buffer, 0, n)
                ' Empty lines that arrive together get one prompt between them.
                Dim promptedEmpty As Boolean = False
                Dim cut As Integer = pending.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
                While cut >= 0
                    Dim line As String = pending.Substring(0, cut)
                    Dim skip As Integer = If(pending.Substring(cut).StartsWith(vbCrLf), 2, 1)
                    pending = pending.Substring(cut + skip)
                    Program.LogReceived(line.Trim())
                    If line.Trim().Length > 0 OrElse calParam IsNot Nothing Then
                        SyncLock Program.State
                            Handle(line.Trim())
                        End SyncLock
                    ElseIf Not promptedEmpty Then
                        promptedEmpty = True
                        Send(Prompt)
                    End If
                    cut = pending.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
                End While
            End While
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is ObjectDisposedException
        Finally
            ticker.Dispose()
            client.Close()
        End Try
    End Sub

    Private Sub Send(ByVal text As String)
        Dim bytes() As Byte = latin1.GetBytes(text)
        SyncLock stream
            stream.Write(bytes, 0, bytes.Length)
        End SyncLock
    End Sub

    ''' <summary>The reply's lines, then the prompt (by default the current one).</summary>
    Private Sub Reply(ByVal text As String, Optional ByVal ending As String = Nothing)
        Send(If(text.Length > 0, text & vbCrLf, "") & If(ending, Prompt))
    End Sub

    ''' <summary>Every second: the calibration reading, or a data row at each scroll interval.</summary>
    Private Sub Tick(ByVal state As Object)
        Try
            SyncLock Program.State
                Dim s As ProbeState = Program.State
                Dim now As DateTime = s.Clock()
                Dim circ As String = If(s.CirculatorOn, "1", "0")
                If calStep = 2 Then
                    Send("#DATA: " & ProbeState.Stamp(now) & "," & circ & "," & s.Reading(calParam, now).ToString("0.00", ProbeState.Inv) & vbCrLf)
                ElseIf scrollOn AndAlso pt = 0 AndAlso calParam Is Nothing Then
                    secondsSinceRow += 1
                    If secondsSinceRow >= scrollInterval Then
                        secondsSinceRow = 0
                        Dim row As String = s.DataRow(now, s.Current)
                        Send("#DATA: " & row.Insert(row.IndexOf(","c, row.IndexOf(","c) + 1), "," & circ) & vbCrLf)
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            ' The connection closed; Run ends the session.
        End Try
    End Sub

    Private Sub Handle(ByVal cmd As String)
        Dim s As ProbeState = Program.State
        If calParam IsNot Nothing Then
            Calibrate(cmd)
            Exit Sub
        End If
        Dim words() As String = cmd.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim verb As String = words(0).ToLowerInvariant()
        Dim rest As String = cmd.Substring(words(0).Length).Trim()
        If verb = "keepalive" Then Exit Sub
        If pt > 0 Then
            SensorPort(verb, words)
            Exit Sub
        End If
        Select Case verb
            Case "ver"
                Reply("Selratec Multiprobe V6.96 2026-11-30")
            Case "scroll", "scr"
                scrollOn = Array.IndexOf(words, "-off") < 0
                Dim t As Integer = Array.IndexOf(words, "-t")
                If t > 0 AndAlso t + 1 < words.Length Then scrollInterval = Math.Max(1, CInt(words(t + 1)))
                secondsSinceRow = scrollInterval
                Reply(If(scrollOn, "Scroll on, every " & scrollInterval & " s", "Scroll off"))
            Case "log"
                For i As Integer = 1 To words.Length - 1
                    Select Case words(i)
                        Case "-on" : s.LoggingOn = True
                        Case "-off" : s.LoggingOn = False
                        Case "-sec" : s.LogInSeconds = True
                        Case "-min" : s.LogInSeconds = False
                        Case "-i" : s.LogInterval = CInt(words(i + 1))
                        Case "-f" : s.LogFile = words(i + 1)
                    End Select
                Next
                Reply(s.LogStatus())
            Case "gui"
                gui = rest = "-on"
                Reply("gui " & If(gui, "on", "off"))
            Case "sn"
                Reply(If(gui, "SN: ", "SN=") & "20231187")
            Case "dir"
                Reply(String.Join(vbCrLf, s.Files.Select(Function(f) If(f.Key.Equals("cal.log", StringComparison.OrdinalIgnoreCase), "CAL.LOG", f.Key) & "," & String.Join(vbCrLf, f.Value).Length + 2)))
            Case "p"
                If rest = "-l" Then
                    Reply(String.Join(vbCrLf, s.Table.Select(Function(p) String.Join(",", p.Take(4)))))
                ElseIf rest = "-del -all" Then
                    s.Current.Clear()
                    Reply("")
                Else
                    Reply(String.Join(vbCrLf, s.Current.Select(Function(n) n & "," & s.Param(n)(4))))
                End If
            Case "si"
                ' The sensor menu ends with its own prompt, ">", at the start of the line.
                Reply("Sensor Info: " & s.Sensors.Length & " sensors" & vbCrLf & String.Join(vbCrLf, s.Sensors), ">")
            Case "hdr"
                Reply("Header:" & vbCrLf & "Date,Time," & String.Join(",", s.Current))
            Case "writeparameters"
                Dim names = rest.Split(","c).Select(Function(n) n.Trim()).Where(Function(n) s.Param(n) IsNot Nothing).ToList()
                s.Current.Clear()
                s.Current.AddRange(names.Select(Function(n) s.Param(n)(0)))
                Reply("")
            Case "wconfig"
                Reply("OK")
            Case "circ"
                s.CirculatorOn = rest = "-on"
                Reply("Circulator " & If(s.CirculatorOn, "on", "off"))
            Case "wipe"
                Reply("Wiping")
            Case "time", "date"
                If words.Length = 4 Then
                    Dim t As DateTime = s.Clock()
                    Dim v() As Integer = words.Skip(1).Select(Function(w) CInt(w)).ToArray()
                    Dim wanted As DateTime = If(verb = "time", t.Date.Add(New TimeSpan(v(0), v(1), v(2))), New DateTime(v(0), v(1), v(2)).Add(t.TimeOfDay))
                    s.ClockOffset += wanted - t
                End If
                Reply(s.Clock().ToString(If(verb = "time", "HH:mm:ss", "yyyy/MM/dd"), ProbeState.Inv))
            Case "bp"
                Dim value As Double
                If rest.Equals("BP", StringComparison.OrdinalIgnoreCase) Then
                    Reply("BP=" & s.Reading("BP_mmHg", s.Clock()).ToString("0.00", ProbeState.Inv))
                ElseIf rest.Length = 0 OrElse Double.TryParse(rest, Globalization.NumberStyles.Float, ProbeState.Inv, value) Then
                    If rest.Length > 0 Then s.BP = value
                    Reply("BP=" & s.BP.ToString("0.00", ProbeState.Inv))
                Else
                    Reply("#ERROR: BP must be a number")
                End If
            Case "customparam"
                Reply(CreateCustom(If(words.Length > 1, words(1), ""), If(words.Length > 2, rest.Substring(words(1).Length).Trim(), "")))
            Case "delcustomparam"
                If s.Custom.Remove(rest) Then
                    s.Table.RemoveAll(Function(p) p(0).Equals(rest, StringComparison.OrdinalIgnoreCase))
                    s.Current.RemoveAll(Function(n) n.Equals(rest, StringComparison.OrdinalIgnoreCase))
                    Reply("Param deleted")
                Else
                    Reply("ERR: no custom parameter " & rest)
                End If
            Case "cal"
                Dim p As String() = s.Param(rest)
                If p Is Nothing OrElse p(3) <> "C" Then
                    Reply("#ERROR: " & rest & " cannot be calibrated")
                Else
                    calParam = p(0)
                    calStep = 1
                    Send("#TEXT1: Calibrating " & calParam & ". Type the value of the standard, then click OK." & vbCrLf & "#OPTION 2 val OK Quit Help" & p(5).PadLeft(2, "0"c) & vbCrLf)
                End If
            Case "pt"
                pt = CInt(words(1))
                Reply("")
            Case "exit"
                gui = False
                Reply("")
            Case "getfile"
                If s.Files.ContainsKey(rest) Then Reply(String.Join(vbCrLf, s.Files(rest))) Else Reply("ERR: no file " & rest)
            Case "delete"
                Reply(If(s.Files.Remove(rest), "Delete success", "ERR: no file " & rest))
            Case Else
                Reply("ERR: unknown command " & verb)
        End Select
    End Sub

    Private Function CreateCustom(ByVal name As String, ByVal equation As String) As String
        Dim s As ProbeState = Program.State
        If Not Text.RegularExpressions.Regex.IsMatch(name, "^[A-Za-z][A-Za-z0-9_]*$") OrElse s.Param(name) IsNot Nothing OrElse equation.Length = 0 Then
            Return "ERR: bad parameter name or equation"
        End If
        Try
            s.Evaluate(equation, s.Clock())
        Catch ex As Exception
            Return "ERR: bad equation " & equation
        End Try
        s.Custom(name) = equation
        s.Table.Add(New String() {name, "0", "0", "N", "calc", "0"})
        Return "Param created"
    End Function

    ''' <summary>pt mode: the sensor on that port, its coefficient registers and debug values.</summary>
    Private Sub SensorPort(ByVal verb As String, ByVal words() As String)
        Dim s As ProbeState = Program.State
        If Not s.Registers.ContainsKey(pt) Then s.Registers(pt) = New Dictionary(Of Integer, String)
        Dim regs = s.Registers(pt)
        Select Case verb
            Case "se"
                Reply("")
            Case "cf"
                If words.Length = 2 AndAlso words(1) = "w" Then
                    Reply("Response: OK")
                ElseIf words.Length = 2 Then
                    Reply("Response: " & If(regs.ContainsKey(CInt(words(1))), regs(CInt(words(1))), "0"))
                Else
                    regs(CInt(words(1))) = words(2)
                    Reply("Response: OK")
                End If
            Case "dv"
                Dim param As String() = s.Table.FirstOrDefault(Function(p) p(1) = pt.ToString)
                Dim value As Double = If(param Is Nothing, 0, s.Reading(param(0), s.Clock()))
                Reply("Port " & pt & " raw " & CInt(value * 100) & " counts, value " & value.ToString("0.000", ProbeState.Inv))
            Case "exit"
                pt = 0
                Reply("")
            Case Else
                Reply("ERR: unknown command " & verb)
        End Select
    End Sub

    ''' <summary>
    ''' The calibration conversation: the standard's value, then readings until OK (an empty line)
    ''' ends it with Done; Exit leaves it at any step.
    ''' </summary>
    Private Sub Calibrate(ByVal cmd As String)
        Dim s As ProbeState = Program.State
        Dim value As Double
        Dim help As String = "Help" & s.Param(calParam)(5).PadLeft(2, "0"c)
        If cmd.Equals("exit", StringComparison.OrdinalIgnoreCase) Then
            calParam = Nothing
            calStep = 0
            Reply("Calibration exited")
        ElseIf calStep = 1 AndAlso Double.TryParse(cmd, Globalization.NumberStyles.Float, ProbeState.Inv, value) Then
            If value < 0 Then
                calParam = Nothing
                calStep = 0
                Reply("Calibration Failed: a standard cannot be negative")
            Else
                calStandard = value
                calStep = 2
                Send("#TEXT1: Wait for the reading to stabilize, then click OK." & vbCrLf & "#OPTION 2 OK Quit " & help & vbCrLf)
            End If
        ElseIf calStep = 1 AndAlso cmd.Length > 0 AndAlso cmd <> "KEEPALIVE" Then
            Send("#TEXT2: " & cmd & " is not a number." & vbCrLf)
        ElseIf calStep = 2 AndAlso cmd.Length = 0 Then
            Dim now As DateTime = s.Clock()
            Dim offset As Double = calStandard - s.Reading(calParam, now)
            If Not s.Offsets.ContainsKey(calParam) Then s.Offsets(calParam) = 0
            s.Offsets(calParam) += offset
            If Not s.Files.ContainsKey("cal.log") Then s.Files("cal.log") = New List(Of String)
            s.Files("cal.log").Add(ProbeState.Stamp(now) & "," & calParam & "," & calStandard.ToString("0.00", ProbeState.Inv) & "," & offset.ToString("0.00", ProbeState.Inv))
            calParam = Nothing
            calStep = 0
            Reply("Calibration Done")
        End If
    End Sub
End Class
