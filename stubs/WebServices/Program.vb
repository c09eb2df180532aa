' Stand-in for the vendor's web services, which can't be reached here: HttpListener on 127.0.0.1
' (port from --port, default 5160).
' - Sign-in (a plain stand-in): POST .../login with a user name and password gets tokens; an empty
'   user name or password gets a refusal body.
' - Coefficients: GET .../users/<userID>/serialNumbers/<SN>/globalCoefficients, with a bearer token
'   this service issued for that user, answers the sets in coefficients.json.
' - Records (the download of algorithms) checks the licence; this stand-in always refuses it.
' --log FILE records each request line, for the tests.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Module Program
    ' Each token issued, with the user it was issued to.
    Private ReadOnly tokens As New Dictionary(Of String, String)

    Public Sub Main(ByVal args() As String)
        Dim i As Integer = Array.IndexOf(args, "--port")
        Dim port As String = If(i >= 0, args(i + 1), "5160")
        i = Array.IndexOf(args, "--log")
        Dim log As String = If(i >= 0, args(i + 1), Nothing)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Selratec web services stand-in on 127.0.0.1:" & port)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Dim request As HttpListenerRequest = context.Request
            If log IsNot Nothing Then File.AppendAllText(log, request.HttpMethod & " " & request.Url.AbsolutePath & vbLf)
            Dim status As Integer = 200
            Dim body As String
            Try
                body = Answer(request, status)
            Catch ex As Exception
                status = 400
                body = "{""message"": ""Bad request""}"
            End Try
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
            context.Response.StatusCode = status
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub

    Private Function Answer(ByVal request As HttpListenerRequest, ByRef status As Integer) As String
        Dim path() As String = request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        If request.HttpMethod = "POST" AndAlso path.Last() = "login" Then
            Dim login As JObject = JObject.Parse(New StreamReader(request.InputStream).ReadToEnd())
            Dim user As String = CStr(login("username"))
            If String.IsNullOrEmpty(user) OrElse String.IsNullOrEmpty(CStr(login("password"))) Then
                Return "{""message"": ""User name and password are both required.""}"
            End If
            Dim userID As String = Guid.NewGuid().ToString()
            Dim token As String = Guid.NewGuid().ToString("N")
            tokens(token) = userID
            Return New JObject(New JProperty("access_token", token), New JProperty("userID", userID),
                               New JProperty("refresh_token", Guid.NewGuid().ToString("N")), New JProperty("userName", user)).ToString()
        End If
        Dim users As Integer = Array.IndexOf(path, "users")
        If users >= 0 AndAlso path.Last() = "globalCoefficients" Then
            Dim bearer As String = If(request.Headers("Authorization"), "").Replace("Bearer ", "")
            If Not tokens.ContainsKey(bearer) OrElse tokens(bearer) <> path(users + 1) Then
                status = 401
                Return "{""message"": ""Unauthorized""}"
            End If
            Return File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "coefficients.json"))
        End If
        If Array.IndexOf(path, "get_records") >= 0 Then
            status = 403
            Return "{""message"": ""Licence refused""}"
        End If
        status = 404
        Return "{""message"": ""Not found""}"
    End Function
End Module
