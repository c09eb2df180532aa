' The probe stand-in's state, shared by its connections: clock, sensors and their readings,
' parameters, logging, files and the sensors' coefficient registers.
Imports System.Globalization

Public Class ProbeState
    Public Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public ClockOffset As TimeSpan = TimeSpan.Zero
    Public BP As Double = 760
    Public CirculatorOn As Boolean = False
    Public LoggingOn As Boolean = False
    Public LogFile As String = "LOG001.log"
    Public LogInterval As Integer = 15
    Public LogInSeconds As Boolean = False
    Private lastLogged As DateTime = DateTime.MinValue
    ''' <summary>Sensor lines of "si": name, type, serial, version, status, port.</summary>
    Public ReadOnly Sensors As String() = {"Temp,TMP,A1001,1.02,OK,1", "pH,PH,A1002,2.10,OK,2", "Turb,TRB,A1003,1.40,OK,3", "DPTH,DEP,A1004,1.00,OK,4"}
    ''' <summary>Parameters of "p -l": name, sensor port, index, C when calibratable; unit; help step.</summary>
    Public ReadOnly Table As New List(Of String()) From {
        New String() {"Temp_C", "1", "1", "C", "degC", "7"}, New String() {"pH", "2", "1", "C", "units", "9"},
        New String() {"Turb_NTU", "3", "1", "C", "NTU", "22"}, New String() {"Depth_m", "4", "1", "C", "meters", "21"},
        New String() {"BP_mmHg", "4", "2", "N", "mmHg", "13"}}
    Public ReadOnly Custom As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Current As New List(Of String) From {"Temp_C", "pH", "Turb_NTU", "Depth_m"}
    Public ReadOnly Offsets As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Files As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Registers As New Dictionary(Of Integer, Dictionary(Of Integer, String))

    Public Sub New()
        Dim start As DateTime = Clock().AddDays(-1)
        For Each name As String In {"LOG001.log", "LOG002.log"}
            Dim rows As New List(Of String) From {"Date,Time," & String.Join(",", Current)}
            For i As Integer = 0 To 4
                rows.Add(DataRow(start.AddMinutes(15 * i), Current))
            Next
            Files(name) = rows
            start = start.AddHours(2)
        Next
        Files("cal.log") = New List(Of String) From {"Date,Time,Parameter,Standard,Offset",
            Stamp(start) & ",pH,7.00,0.02", Stamp(start.AddMinutes(5)) & ",Temp_C,25.00,-0.10"}
        logger = New Threading.Timer(AddressOf LogTick, Nothing, 1000, 1000)
    End Sub
    Private ReadOnly logger As Threading.Timer

    Public Function Clock() As DateTime
        Return DateTime.Now + ClockOffset
    End Function

    Public Shared Function Stamp(ByVal t As DateTime) As String
        Return t.ToString("MM/dd/yy,HH:mm:ss", Inv)
    End Function

    Public Function Param(ByVal name As String) As String()
        Return Table.FirstOrDefault(Function(p) p(0).Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>A parameter's reading at time t: its sensor's slow swing, plus its calibration.</summary>
    Public Function Reading(ByVal name As String, ByVal t As DateTime) As Double
        Dim s As Double = t.TimeOfDay.TotalSeconds
        Dim raw As Double
        Select Case name.ToLowerInvariant()
            Case "temp_c" : raw = 18 + 2 * Math.Sin(s / 300)
            Case "ph" : raw = 7.2 + 0.3 * Math.Sin(s / 420)
            Case "turb_ntu" : raw = 4 + 1.5 * Math.Sin(s / 90)
            Case "depth_m" : raw = 1.5 + 0.05 * Math.Sin(s / 60)
            Case "bp_mmhg" : raw = 752.3 + 0.5 * Math.Sin(s / 600)
            Case Else
                If Custom.ContainsKey(name) Then Return Evaluate(Custom(name), t)
                Return 0
        End Select
        Dim offset As Double = 0
        Offsets.TryGetValue(name, offset)
        Return raw + offset
    End Function

    ''' <summary>A custom parameter's equation, with parameter names standing for their readings.</summary>
    Public Function Evaluate(ByVal equation As String, ByVal t As DateTime) As Double
        Dim expr As String = equation
        For Each p In Table.OrderByDescending(Function(x) x(0).Length)
            If Not Custom.ContainsKey(p(0)) Then expr = expr.Replace(p(0), "(" & Reading(p(0), t).ToString(Inv) & ")")
        Next
        Return Convert.ToDouble(New System.Data.DataTable().Compute(expr, ""), Inv)
    End Function

    Public Function DataRow(ByVal t As DateTime, ByVal names As IEnumerable(Of String)) As String
        Return Stamp(t) & "," & String.Join(",", names.Select(Function(n) Reading(n, t).ToString("0.00", Inv)))
    End Function

    ''' <summary>While logging is on, a row goes to the log file at each interval.</summary>
    Private Sub LogTick(ByVal state As Object)
        SyncLock Me
            Dim now As DateTime = Clock()
            Dim every As TimeSpan = If(LogInSeconds, TimeSpan.FromSeconds(LogInterval), TimeSpan.FromMinutes(LogInterval))
            If Not LoggingOn OrElse now - lastLogged < every Then Exit Sub
            lastLogged = now
            If Not Files.ContainsKey(LogFile) Then Files(LogFile) = New List(Of String) From {"Date,Time," & String.Join(",", Current)}
            Files(LogFile).Add(DataRow(now, Current))
        End SyncLock
    End Sub

    ''' <summary>The first line of every "log" reply: state, file and interval.</summary>
    Public Function LogStatus() As String
        Return If(LoggingOn, "on", "off") & ", file """ & LogFile & """ interval " & LogInterval & If(LogInSeconds, " sec ", " min ")
    End Function
End Class
