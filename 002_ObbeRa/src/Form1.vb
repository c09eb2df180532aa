' Connects to an instrument over a serial port, downloads coefficient sets from a web service as
' JSON, caches them and writes a chosen set into the probe's registers. On load the port list is
' filled from the registry; the connect button opens the port, runs a short command handshake and
' reads the device serial number into SNEdit. The online update button passes that serial and the
' licence text through Crypto.AES_Encrypt, fetches every coefficient set into coefStorage, then
' BuildCoefListUI fills the category combo, whose selection fills the sub-category list and
' enables upload. All serial traffic goes through Query, which returns "STOP" on failure, and
' callers check for that string. Option Compare Text makes every "=" string comparison here, such
' as the "STOP" and button caption checks, ignore case.
Option Compare Text

Imports System.Text
Imports System.IO

Imports System.Text.RegularExpressions
Imports Newtonsoft
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class Form1
    ' Global data
    Public myListener As Diagnostics.TextWriterTraceListener
    ''' <summary>
    ''' Opened for append only when release_mode is False, together with myListener; both stay
    ''' Nothing otherwise, so every write to the listener is guarded by the same flag.
    ''' </summary>
    Public logFile As Stream
    ''' <summary>
    ''' Probe port number sent with "pt" in UploadCoefs; reset to "0" on each connect click and then
    ''' set after the serial number is read.
    ''' </summary>
    Public turbPort As String
    ''' <summary>
    ''' Number sent with "se" before uploading coefficients.
    ''' </summary>
    Public sePort As String


    ' Root Algorithms URLs
    Public loginURL = "https://api.example/prod/login"

    ' SN Config URLs
    Public snListURL = "https://api.example/prod/users/00000000-0000-0000-0000-000000000000/sharedCoefficients"
    ''' <summary>
    ''' The user ID is concatenated between this part and oldcoefListURL2.
    ''' </summary>
    Public oldcoefListURL1 = "https://api.example/prod/users/"
    Public oldcoefListURL2 = "/sharedCoefficients"

    ' New style URLs
    Public coefListURL1 = "https://api.example/prod/users/"
    ''' <summary>
    ''' Joined as coefListURL1 + user ID + coefListURL2 + serial + coefListURL3 in GetCoefs;
    ''' TestGetSN uses only the first two parts plus the user ID.
    ''' </summary>
    Public coefListURL2 = "/serialNumbers/"
    Public coefListURL3 = "/globalCoefficients"

    ' Probe Config
    Public mySN As String
    ''' <summary>
    ''' Copied from LicenceEdit in GetCoefsNew and encrypted into the request path.
    ''' </summary>
    Public myLicence As String

    ''' <summary>
    ''' Passed with the serial number and licence to Crypto.AES_Encrypt in GetCoefsNew, so the
    ''' server path depends on both values.
    ''' </summary>
    Public myKey As String = "YOUR-16-CHAR-KEY"
    Public myIV As String = "YOUR-16-CHAR-IV!"

    ' If in release mode, don't write log file
    Dim release_mode = True

    ' Serial state
    Public isSerialConnected = False

    ' Login data
    Public accessToken As String
    ''' <summary>
    ''' Filled by GetAuthToken from the login response; MaybeLogin opens the login dialog only while
    ''' accessToken is empty.
    ''' </summary>
    Public accessUID As String
    Public accessRefreshToken As String
    Public accessUserName As String

    ' Main dictionary for coefficients.  We will initially load all of it, and cache it here.
    Public Class CoefPair
        ''' <summary>
        ''' value is the text sent to the probe; regid is the register index, converted to Integer
        ''' in UploadCoefs and sent as "cf &lt;regid&gt; &lt;value&gt;".
        ''' </summary>
        Public value As String
        Public regid As String
    End Class

    ''' <summary>
    ''' Category, then sub-category, then coefficient name, then CoefPair. The first two keys come
    ''' from splitting coefficientType on "#", so "Turb#Std" files its values under "Turb" then
    ''' "Std". GetCoefsNew rebuilds it; the list UI and UploadCoefs only read it.
    ''' </summary>
    Dim coefStorage As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, CoefPair)))

    ''' <summary>
    ''' InitializeComponent must run first so the controls exist; outside release mode each session
    ''' appends a separator and a timestamp to turbocoeff.log.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not release_mode Then
            ' Create a trace listener for the  file.
            logFile = File.Open("turbocoeff.log", FileMode.Append)
            myListener = New TextWriterTraceListener(logFile)
            ' Add listener for  which opens the listener output file.
            myListener.WriteLine("========================================================================")
            myListener.WriteLine("Begin session at " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))

        End If

    End Sub


    ''' <summary>
    ''' Toggles between connect and disconnect based on the button caption. Connecting applies 19200
    ''' baud, 8 data bits, no parity, one stop bit, Windows-1252 text and 5-second timeouts before
    ''' opening, then sends the handshake commands.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim SelratecPort As String

        turbPort = "0"

        SelratecPort = ComboBox1.Text

        ' Stops before any port setting is touched when no port is chosen.
        If ComboBox1.Text.Length = 0 Then
            MessageBox.Show("Select a Manta Port first")
            Return
        End If

        If (Button1.Text = "Connect") Then
            Try

                With mantaPort
                    .PortName = SelratecPort
                    .Encoding = System.Text.Encoding.GetEncoding("Windows-1252")
                    .BaudRate = 19200
                    .DataBits = 8
                    .Parity = IO.Ports.Parity.None
                    .StopBits = IO.Ports.StopBits.One
                    .WriteTimeout = 5000
                    .ReadTimeout = 5000
                End With
                ' Settings must be applied before Open; an already open port is left as is.
                If Not mantaPort.IsOpen Then
                    mantaPort.Open()
                    Button1.Text = "Disconnect"
                    ComboBox1.Enabled = False
                End If

                If Not (mantaPort.IsOpen) Then
                    MessageBox.Show("Error occurred, check connection.")
                    Return
                End If

                ' Get the SN
                Dim cr As String = vbCrLf
                Dim reply As String

                ' shake out response
                reply = Query(cr)
                reply = Query(cr)

                ' Then make sure we're not in raw register mode
                reply = Query("exit")

                ' turn off screen probing
                reply = Query("scr -off")

                ' read device SN
                reply = Query("sn")

                ' A reply such as "SN=12345678" followed by a prompt gives mySN "12345678". A
                ' failed Query returns "STOP", whose first three characters do not match. A reply
                ' shorter than 11 characters makes Substring throw, which the Catch below turns
                ' into the connection message.
                If reply.Substring(0, 3) = "SN=" Then
                    ' capture device SN
                    mySN = reply.Substring(3, 8)
                    SNEdit.Text = mySN
                Else
                    MessageBox.Show("Unable to read device serial number!")
                End If


                ' tmp hack
                turbPort = "3"
                sePort = "4"
                If turbPort = "0" Then
                    MessageBox.Show("No turbidity sensor found; please contact Selratec Instruments customer support.")
                Else
                    ComboBox2.Text = turbPort
                End If
            Catch ex As Exception
                MessageBox.Show("Error occurred, check connection.")
            End Try
        Else
            ' Closing only happens when the port is open; the caption and the port combo are then
            ' restored for a new connection.
            If mantaPort.IsOpen Then
                mantaPort.Close()
                Button1.Text = "Connect"
                ComboBox1.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends one command line and returns the raw reply up to and including the prompt. It returns
    ''' "N/A" for an empty command, "STOP" when the port is closed, on timeout or on any other
    ''' error, and "" when mantaPort is Nothing.
    ''' </summary>
    Private Function Query(Data As String) As String
        Dim totalresults As String

        totalresults = ""
        Try
            If Data.Length = 0 Then
                Return "N/A"
            End If

            If Not IsNothing(mantaPort) Then
                If mantaPort.IsOpen Then
                    If Not release_mode Then
                        myListener.WriteLine("Write: " + Data)
                        myListener.Flush()
                    End If
                    mantaPort.Write(Data + vbCrLf)
                Else
                    MessageBox.Show("Cannot write: " + Data + ".  No port open.")
                    Return "STOP"
                End If

                ' ReadExisting does not block, so the loop keeps its own ReadTimeout. It polls
                ' every millisecond until a ">" arrives (each reply ends in a prompt such as
                ' "P3>"), the port throws, or a silent probe lets the time run out.
                Dim deadline As Date = Now.AddMilliseconds(mantaPort.ReadTimeout)
                While totalresults.IndexOf(">") < 0
                    If Now > deadline Then Throw New TimeoutException()
                    Threading.Thread.Sleep(1)
                    totalresults = totalresults + mantaPort.ReadExisting()
                End While


                ' And evaluates both sides, which is harmless here because totalresults is never
                ' Nothing.
                If Not release_mode And totalresults.Trim().Length > 0 Then
                    myListener.WriteLine("Read: " + totalresults)
                    myListener.Flush()
                End If

            End If

        Catch ex As TimeoutException

            MessageBox.Show("Cannot write: " + Data + ".  Timeout.")
            Return "STOP"
        Catch ex As Exception
            MessageBox.Show("Cannot write: " + Data + ". error.")
            Return "STOP"
        End Try

        Return totalresults
    End Function

    ''' <summary>
    ''' Sends "cf &lt;idx&gt;", strips "Response: " and the prompts P1&gt; through P9&gt;, and
    ''' parses what remains as a Double. It returns "STOP" after a failed Query and "GO" otherwise,
    ''' and sets val only when the reply is non-empty.
    ''' </summary>
    Private Function getCF(idx As Integer, ByRef val As String) As String
        Dim Results As String

        Results = Query("cf " & idx)
        If Results = "STOP" Then
            MessageBox.Show("Error occurred, check connection.")
            Return Results
        End If

        If Results.Length > 0 Then
            Results = Results.Replace("Response: ", "")
            Results = Results.Replace("P1>", "")
            Results = Results.Replace("P2>", "")
            Results = Results.Replace("P3>", "")
            Results = Results.Replace("P4>", "")
            Results = Results.Replace("P5>", "")
            Results = Results.Replace("P6>", "")
            Results = Results.Replace("P7>", "")
            Results = Results.Replace("P8>", "")
            Results = Results.Replace("P9>", "")
            Try
                Dim parsedVal As Double
                ' TryParse does not throw; text it cannot parse leaves parsedVal at 0, so val
                ' becomes "0". Trailing whitespace is accepted, so "Response: 1.25 P3>" gives
                ' "1.25".
                Double.TryParse(Results, parsedVal)
                Results = parsedVal.ToString
            Catch ex As InvalidCastException
                Results = "N/A"
            End Try

            val = Results
        End If
        Return "GO"
    End Function

    ''' <summary>
    ''' setCF(12, "0.5") sends "cf 12 0.5". The cleaned reply is not passed back; the result is
    ''' "STOP" after a failed Query and "GO" otherwise.
    ''' </summary>
    Private Function setCF(idx As Integer, text As String) As String
        Dim Results As String

        Results = Query("cf " & idx & " " & text)
        If Results = "STOP" Then
            MessageBox.Show("Error occurred, check connection")
            Return Results
        End If

        If Results.Length > 0 Then
            Results = Results.Replace("Response: ", "")
            Results = Results.Replace("P1>", "")
            Results = Results.Replace("P2>", "")
            Results = Results.Replace("P3>", "")
            Results = Results.Replace("P4>", "")
            Results = Results.Replace("P5>", "")
            Results = Results.Replace("P6>", "")
            Results = Results.Replace("P7>", "")
            Results = Results.Replace("P8>", "")
            Results = Results.Replace("P9>", "")
        End If
        Return "GO"
    End Function

    ''' <summary>
    ''' Requires an open port and a probe port in ComboBox2, then selects that probe with "pt" and
    ''' leaves with "exit".
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        If Not (mantaPort.IsOpen) Then
            MessageBox.Show("Open Port First")
            Return
        End If

        If ComboBox2.Text.Length = 0 Then
            MessageBox.Show("Select a Turb Port first")
            Return
        End If

        Dim Results As String
        Try
            ' Enter probe mode.
            Query("pt " + ComboBox2.Text)
            Results = Query("exit")
        Catch ex As Exception
            MessageBox.Show("Error occurred, check connection")
        End Try

    End Sub

    ''' <summary>
    ''' Selects the probe, stores its coefficients to flash with "cf w" and leaves probe mode. Query
    ''' reports its own failures and returns "STOP", so only exceptions reach the Catch.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs)
        If Not (mantaPort.IsOpen) Then
            MessageBox.Show("Open Port First")
            Return
        End If

        If ComboBox2.Text.Length = 0 Then
            MessageBox.Show("Select a Turb Port first")
            Return
        End If

        Dim Results As String
        Try
            ' Enter probe mode.
            Query("pt " + ComboBox2.Text)


            ' Write the coefficients to flash, return
            Results = Query("cf w")
            Results = Query("exit")
        Catch ex As Exception
            MessageBox.Show("Error occurred, check connection")
            Return
        End Try

        MessageBox.Show("Your coefficients have been successfully loaded into your Selratec.  Disconnect your Selratec, click OK, and go on about your business.")

    End Sub

    ''' <summary>
    ''' Restores the last licence key used for a successful download, then refreshes the port list
    ''' and preselects the first port once the prompt is confirmed.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Last key
        If My.Settings.LastKey.Length > 0 Then
            LicenceEdit.Text = My.Settings.LastKey
        End If

        If MessageBox.Show("Please connect your Selratec to your PC using an underwater or data cable and the USB adapter and click on OK.") = DialogResult.OK Then
            Button4_Click(sender, e)

            If ComboBox1.Items.Count > 0 Then
                ComboBox1.Text = ComboBox1.Items(0)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Lists ports from the value names under HARDWARE\DEVICEMAP\SERIALCOMM, whose values are port
    ''' names. String.IndexOf is case-sensitive regardless of Option Compare, so only names
    ''' containing "Serial" exactly are kept. A missing key leaves the list empty.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'This section obtains the titles in your registry and determines if there contains a "Serial Indexed" character 
        Dim valueName As String
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM\", False)

        ComboBox1.Items.Clear()

        If RegKey Is Nothing Then
            Return
        End If

        For Each valueName In RegKey.GetValueNames()
            If valueName.IndexOf("Serial") <> -1 Then
                ComboBox1.Items.Add(RegKey.GetValue(valueName))
            End If
        Next
    End Sub

    Private Sub TestHTTP_Click(sender As Object, e As EventArgs)
        MaybeLogin()
    End Sub

    ''' <summary>
    ''' GETs the user's serial number list with the bearer token and shows the body in Response; any
    ''' failure is swallowed and leaves Response unchanged.
    ''' </summary>
    Private Sub TestGetSN_Click(sender As Object, e As EventArgs)
        Dim request As HttpWebRequest = WebRequest.Create(coefListURL1 + accessUID + coefListURL2)
        Dim myString As String = ""

        request.Accept = "application/json"


        request.Headers.Add("Authorization", "Bearer " & accessToken)

        Try
            Dim httpResponse As WebResponse = request.GetResponse()

            Using dataStream As Stream = httpResponse.GetResponseStream()
                Dim reader As New StreamReader(dataStream)
                myString = reader.ReadToEnd()
                Response.Text = myString
            End Using
            httpResponse.Close()
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' The dialog is modal, so callers such as btnUpdate_Click continue only after it closes.
    ''' </summary>
    Sub MaybeLogin()
        If String.IsNullOrEmpty(accessToken) Then
            LoginDlg.ShowDialog()
        End If
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs)
        MaybeLogin()
        GetCoefs()

    End Sub

    ''' <summary>
    ''' POSTs compact JSON credentials as UTF-8; user "a" and pass "b" give
    ''' {"username":"a","password":"b"}, 31 bytes. ContentLength must equal that count and be set
    ''' before GetRequestStream. It returns "Success", the exception message on a transport failure,
    ''' or the raw body when a field is missing.
    ''' </summary>
    Function GetAuthToken(user As String, pass As String) As String
        ' Create a new web request using the login URL
        Dim request As HttpWebRequest = WebRequest.Create(loginURL)
        ' Build basic login data.
        Dim loginData As String = New JObject(New JProperty("username", user), New JProperty("password", pass)).ToString(Formatting.None)

        ' Encode it as UTF8
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(loginData)
        Dim myString As String = ""

        ' Initialize request headers
        request.Method = "POST"
        request.ContentType = "application/x-amz-json-1.1"
        request.ContentLength = byteArray.Length


        ' Set up the request
        Try
            ' Get request stream
            Dim dataStream As Stream = request.GetRequestStream()
            ' Write the data to the request stream.
            dataStream.Write(byteArray, 0, byteArray.Length)
            ' Close the Stream object.
            dataStream.Close()

            Dim httpResponse As WebResponse = request.GetResponse()

            Using responseStream As Stream = httpResponse.GetResponseStream()
                Dim reader As New StreamReader(responseStream)
                myString = reader.ReadToEnd()
                Response.Text = myString
            End Using
            httpResponse.Close()

        Catch ex As Exception
            Return ex.Message
        End Try


        ' Extract authentication token from response
        Try

            ' Parse JSON
            Dim o As JObject = JObject.Parse(myString)

            ' Extract tokens
            accessToken = o.SelectToken("access_token").ToString()
            ' SelectToken gives Nothing for a missing key, so ToString throws and the Catch
            ' returns the body, possibly after the earlier tokens were already stored.
            accessUID = o.SelectToken("userID").ToString()
            accessRefreshToken = o.SelectToken("refresh_token").ToString()
            accessUserName = o.SelectToken("userName").ToString()

            ' tmp hack
            UIDText.Text = accessUID
            TokenText.Text = accessToken

        Catch ex As Exception
            Return myString
        End Try


        Return "Success"
    End Function

    ''' <summary>
    ''' The URL is built from mySN as it stands on entry; the assignment below only affects later
    ''' readers of mySN. Every returned set is appended to Response as JSON text.
    ''' </summary>
    Function GetCoefs() As String
        ' Create a new web request
        Dim request As HttpWebRequest = WebRequest.Create(coefListURL1 + accessUID + coefListURL2 + mySN + coefListURL3)
        Dim myString As String = ""

        mySN = "00000000"

        request.Method = "GET"
        request.ContentType = "application/x-amz-json-1.1"
        request.Headers.Add("Authorization", "Bearer " & accessToken)

        Try
            Dim httpResponse As WebResponse = request.GetResponse()
            Using dataStream As Stream = httpResponse.GetResponseStream()
                Dim reader As New StreamReader(dataStream)
                myString = reader.ReadToEnd()
                Response.Text = myString
            End Using
            httpResponse.Close()
        Catch ex As Exception
            Return ex.Message
        End Try

        Try
            ' Parse JSON
            Dim coefSets As List(Of JToken) = JObject.Parse(myString).SelectToken("Items").Children().ToList()
            For Each coefSetToken As JToken In coefSets
                Dim coefSet As String = coefSetToken.ToString()
                Dim coefSetDefinition As JObject = JObject.Parse(coefSet)

                Dim coefSetMeta As JToken = coefSetDefinition.SelectToken("coefficientType")
                Dim coefs As List(Of JToken) = coefSetDefinition.SelectToken("coefficientValues").Children().ToList()

                For Each coef As JToken In coefs
                    Dim coefproperty As JProperty = coef
                    Dim coefName As String = coefproperty.Name
                Next

                Response.AppendText(vbCrLf + coefSet)
            Next
        Catch ex As Exception
            Return myString
        End Try


        Return "Success"
    End Function

    ''' <summary>
    ''' Shows the Crypto.AES_Encrypt outputs in TokenText and UIDText, then runs the download; only
    ''' after it succeeds does the list UI get rebuilt from coefStorage.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles OnlineUpdateBtn.Click
        Dim scrambledSN As String = Crypto.AES_Encrypt("11111111", "jordan", "baker")
        Dim scrambledLicence As String = Crypto.AES_Encrypt("XXXXX-XXXXX-XXXXX-XXXXX", "jordan", "baker")

        TokenText.Text = scrambledSN

        Dim deMangledString As String = Crypto.AES_Decrypt("U0RkcVROMHlKZGZwNXJFbTJSaHA3TEU1Mm1JZ3VkbjdDSXhNaE5OMnh5az0=", "jordan", "baker")

        UIDText.Text = scrambledLicence

        If GetCoefsNew() = False Then
            MessageBox.Show("FAILED to download algorithms")
            Return
        Else
            MessageBox.Show("Succesfully updated algorithms")
            BuildCoefListUI()
            If CoefCatCombo.Items.Count > 0 Then CoefCatCombo.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Reads the serial number and licence from the edits, encrypts each and requests RecordsURL
    ''' &amp; sn &amp; "/" &amp; licence, so the setting must end with its own separator. Any
    ''' failure returns False; success saves the licence as LastKey.
    ''' </summary>
    Private Function GetCoefsNew() As Boolean
        ' Read in the entire collection of coefficients.
        ' Create a new web request

        ' This gives us one JSON file with everything

        mySN = SNEdit.Text
        myLicence = LicenceEdit.Text


        Dim serviceurl As String = My.Settings.RecordsURL

        Dim scrambledSN As String = Crypto.AES_Encrypt(mySN, myKey, myIV)
        Dim scrambledLicence As String = Crypto.AES_Encrypt(myLicence, myKey, myIV)


        Dim request As HttpWebRequest = WebRequest.Create(serviceurl & scrambledSN & "/" & scrambledLicence)
        Dim myString As String = ""

        request.Method = "GET"

        Try
            Dim httpResponse As WebResponse = request.GetResponse()
            Using dataStream As Stream = httpResponse.GetResponseStream()
                Dim reader As New StreamReader(dataStream)
                myString = reader.ReadToEnd()
                Response.Text = myString
            End Using
            httpResponse.Close()
        Catch ex As Exception
            Return False
        End Try

        Try
            ' Cleared before parsing, so a parse error part way through leaves only the sets read
            ' so far and returns False.
            coefStorage.Clear()


            ' Parse JSON
            Dim coefSets As List(Of JToken) = JObject.Parse(myString).SelectToken("items").Children().ToList()
            For Each coefSet As JToken In coefSets
                Dim coefSetDefinition As JObject = JObject.Parse(coefSet.ToString())

                Dim coefType As String = coefSetDefinition.SelectToken("coefficientType").Value(Of String)
                ' "Turb#Std" splits into "Turb" and "Std"; a type without "#" has no second
                ' element, so coefBits(1) throws and the load fails; parts after a second "#" are
                ' ignored.
                Dim coefBits As String() = coefType.Split("#")
                Dim coefCat As String = coefBits(0)
                Dim coefSubCat As String = coefBits(1)

                Dim coefPairDictionary As Dictionary(Of String, Dictionary(Of String, CoefPair))
                If coefStorage.ContainsKey(coefBits(0)) Then
                    coefPairDictionary = coefStorage(coefCat)
                Else
                    coefPairDictionary = New Dictionary(Of String, Dictionary(Of String, CoefPair))
                    coefStorage.Add(coefCat, coefPairDictionary)
                End If

                Dim coefList As New Dictionary(Of String, CoefPair)

                Dim coefs As List(Of JToken) = coefSetDefinition.SelectToken("coefficientValues").Children().ToList()

                For Each coef As JToken In coefs
                    Dim coefproperty As JProperty = coef
                    Dim coefName As String = coefproperty.Name
                    ' Each coefficient is a property whose value is an object, read by position
                    ' rather than by key: its first property gives the value and its second gives
                    ' the regid. {"value":"1.5","regid":"12"} yields "1.5" and "12" only while
                    ' that order holds.
                    Dim coefValue As String = CType(coef.Children.First.Children.First, JProperty).Value.ToString
                    ' My preferred approach; note Value comes off a recursive parse, so I do one children iteration to get it.
                    Dim coefRegID As String = CType(coef.Children.First.Children.ElementAt(1), JProperty).Value.ToString

                    Dim newPair As New CoefPair
                    newPair.value = coefValue
                    newPair.regid = coefRegID
                    ' Dictionary.Add throws on a repeated coefficient name, as the Add below does
                    ' on a repeated sub-category, which aborts the whole load with False.
                    coefList.Add(coefName, newPair)


                Next

                coefPairDictionary.Add(coefSubCat, coefList)
            Next
        Catch ex As Exception
            Return False
        End Try

        My.Settings.LastKey = LicenceEdit.Text
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the category list from coefStorage keys in their insertion order.
    ''' </summary>
    Public Sub BuildCoefListUI()
        CoefCatCombo.Items.Clear()
        CoefCatCombo.Enabled = True
        For Each coefCat As String In coefStorage.Keys
            CoefCatCombo.Items.Add(coefCat)
        Next

        ' Clean up
        CoefSubCatList.Items.Clear()
        ' With at least one category, selecting the first raises SelectedIndexChanged, which fills
        ' the sub-category list.
        If CoefCatCombo.Items.Count > 0 Then CoefCatCombo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Looks up the selected category, which must exist in coefStorage, lists its sub-categories
    ''' and writes every coefficient of every sub-category to Response as lines such as "NTU: value:
    ''' 1.5 regid: 12". Selecting the first sub-category raises CoefSubCatList_SelectedIndexChanged.
    ''' </summary>
    Private Sub CoefCatCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoefCatCombo.SelectedIndexChanged
        Dim cat As String = CoefCatCombo.Text
        Dim coefValues As Dictionary(Of String, Dictionary(Of String, CoefPair)) = coefStorage(cat)

        CoefSubCatList.Items.Clear()
        Dim display_txt = ""
        For Each coefset In coefValues.Keys
            CoefSubCatList.Items.Add(coefset)
            Dim coefdict As Dictionary(Of String, CoefPair) = coefStorage(cat)(coefset)
            display_txt = display_txt + "==" + coefset + "==" + vbCrLf

            For Each cf In coefdict.Keys
                Dim cp As CoefPair = coefdict(cf)
                display_txt = display_txt + cf + ": value: " + cp.value + " regid: " + cp.regid + vbCrLf
            Next

        Next
        CoefSubCatList.Items(0).Selected = True
        Response.Text = display_txt
    End Sub

    ''' <summary>
    ''' Upload is allowed only with a selected sub-category and an open port; the label shows
    ''' "category : sub-category".
    ''' </summary>
    Private Sub CoefSubCatList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoefSubCatList.SelectedIndexChanged
        If CoefSubCatList.SelectedItems.Count > 0 Then
            If mantaPort.IsOpen Then
                UploadBtn.Enabled = True
            Else
                UploadBtn.Enabled = False
            End If
            CurCoefSetLbl.Text = CoefCatCombo.Text + " : " + CoefSubCatList.SelectedItems(0).Text

        Else
            CurCoefSetLbl.Text = ""
            ' not sure this should be disabled
            UploadBtn.Enabled = False
        End If
    End Sub


    Private Sub UploadBtn_Click(sender As Object, e As EventArgs) Handles UploadBtn.Click
        ' Only the first selected sub-category is uploaded.
        UploadCoefs(CoefCatCombo.Text, CoefSubCatList.SelectedItems(0).Text)

    End Sub

    ''' <summary>
    ''' Selects the probe and sensor ports, then writes each coefficient with setCF in dictionary
    ''' order, stopping at the first "STOP". A regid that is not an integer makes Convert.ToInt32
    ''' throw, which also counts as an error. "exit" is attempted whether or not the writes succeed.
    ''' </summary>
    Private Sub UploadCoefs(cat As String, subcat As String)
        ' Upload one pair at a time
        Dim coefValues As Dictionary(Of String, Dictionary(Of String, CoefPair)) = coefStorage(cat)
        Dim coefdict As Dictionary(Of String, CoefPair) = coefStorage(cat)(subcat)
        Dim errs = False

        Try
            Query("pt " + turbPort)
            Query("se " + sePort)
            For Each cf In coefdict.Keys
                Dim cp As CoefPair = coefdict(cf)
                Dim regid As Integer
                Dim result As String

                regid = Convert.ToInt32(cp.regid)
                result = setCF(regid, cp.value)
                If result = "STOP" Then
                    errs = True
                    Exit For
                End If
            Next
            ' cf w stores the written values to flash, unless a write failed; exit leaves probe mode.
            If Not errs Then Query("cf w")
            Query("exit")
        Catch ex As Exception
            errs = True
        End Try

        If errs = True Then
            MessageBox.Show("Error occurred, check connection to probe")
        Else
            MessageBox.Show("Succesfully uploaded algorithms")
        End If

    End Sub


    Private Sub LogoBox_Click(sender As Object, e As EventArgs) Handles LogoBox.Click

    End Sub
End Class
