Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
''' <summary>
''' Provides methods for handling settings for main form and other data associated with running the system.
''' </summary>
Public Class MantaSettingsFile
    ''' <summary>
    ''' location for program to store the settings file to persist between uses.
    ''' </summary>
    Private SettingsFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\mySettings.xml"
    Private mysettings As mantaSettings = New mantaSettings

    ''' <summary>
    ''' Port selected for the camera unit.
    ''' </summary>
    Public Property Port As String
        Get
            Return mysettings.selectedPort
        End Get
        Set(ByVal value As String)
            Try
                mysettings.selectedPort = value
                ' Everything up to and including the first "(" is dropped. For example, "USB
                ' Serial Port (COM3)" becomes "COM3)" and then "COM3". With no "(", IndexOf gives
                ' -1, so nothing is removed and "COM1" stays as it is.
                mysettings.selectedPort = mysettings.selectedPort.Remove(0, mysettings.selectedPort.IndexOf("(") + 1)
                mysettings.selectedPort = mysettings.selectedPort.Trim(")"c)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' File location to put the .csv file containing .PDF images for viewing.
    ''' </summary>
    Public Property exportFolderLocation As String
        Get
            Return mysettings.exportFolderLocation
        End Get
        Set(ByVal value As String)
            mysettings.exportFolderLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Location of the snapshot .csv file to be viewed by visual basic.
    ''' </summary>
    Public Property SnapshotFileLocation As String
        Get
            Return mysettings.snapshotFileLocation
        End Get
        Set(ByVal value As String)
            mysettings.snapshotFileLocation = value
        End Set
    End Property
    ''' <summary>
    ''' The shutdown time to automatically shutdown the unit in the event of an error not discovered before during phase of operation. 
    ''' </summary>
    Public Property TimeUntilShutdown As DateTime
        Get
            Return mysettings.timeUntilShutdown
        End Get
        Set(ByVal value As DateTime)
            mysettings.timeUntilShutdown = value
        End Set
    End Property
    ''' <summary>
    ''' The number of pages to scroll with each click of the scroll up/down button on the main form.
    ''' </summary>
    ''' <value>must be 1 or higher</value>
    ''' <returns>value between 1 and maximum of 65,535 (ushort)</returns>
    Public Property ScrollInterval As UInt16
        Get
            ' A zero from a new instance or from a file without this element is turned into 1
            ' here, so callers never get 0.
            If mysettings.scrollInterval = 0 Then mysettings.scrollInterval = 1
            Return mysettings.scrollInterval
        End Get

        Set(ByVal value As UInt16)
            ' A zero step would not scroll, so it is raised to 1.
            If value = 0 Then
                value = 1
            End If
            mysettings.scrollInterval = value
        End Set
    End Property
    ''' <summary>
    ''' Time that DO unit should be warmed up before essay supply is shutoff.
    ''' </summary>
    Public Property DOWarmupTime As DateTime
        Get
            Return mysettings.DOWarmupTime
        End Get
        Set(ByVal value As DateTime)
            mysettings.DOWarmupTime = value
        End Set
    End Property
    ''' <summary>
    ''' Time that all pictures should be taken from when essay supply is turned on.
    ''' </summary>
    Public Property CircWarmupTime As DateTime
        Get
            Return mysettings.circWarmupTime
        End Get
        Set(ByVal value As DateTime)
            mysettings.circWarmupTime = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the current settings from the file, or sets defaults when the file is empty, has
    ''' the wrong root, or fails to deserialize.
    ''' </summary>
    Public Sub LoadSettings()
        Dim tempstring As String
        Try
            Dim XMLreader As XmlReader
            Dim settings As XmlReaderSettings
            Dim CanDeSerialize As Boolean = True

            Dim x As XmlSerializer = New XmlSerializer(GetType(mantaSettings))
            ' OpenOrCreate leaves an empty file when none exists, so a missing file takes the
            ' zero-length branch and gets defaults.
            Dim fs As Stream = File.Open(SettingsFile, FileMode.OpenOrCreate)


            If fs.Length <> 0 Then
                ' File.Open with no share argument allows no sharing, so this stream must be
                ' closed before XmlReader.Create opens the same path.
                fs.Close()
                settings = New XmlReaderSettings
                settings.ConformanceLevel = ConformanceLevel.Fragment
                settings.IgnoreWhitespace = True
                settings.IgnoreComments = True
                XMLreader = XmlReader.Create(SettingsFile, settings)
                ' This only checks that the root element matches mantaSettings. A matching root
                ' with bad content is caught at Deserialize instead.
                Try
                    CanDeSerialize = x.CanDeserialize(XMLreader)
                Finally
                    XMLreader.Close()
                End Try
            Else
                fs.Close()
                CanDeSerialize = False
            End If

            If CanDeSerialize Then
                fs = File.Open(SettingsFile, FileMode.Open)

                Try
                    ' Elements missing from the file keep their type defaults: Nothing, 0 or
                    ' DateTime.MinValue.
                    mysettings = CType(x.Deserialize(fs), mantaSettings)
                    fs.Close()
                Catch
                    fs.Close()
                    LoadDefaults()
                End Try

            Else
                LoadDefaults()
            End If

        Catch ex As Exception
            tempstring = "MantaSettingFiles.LoadSettings"
            Main.myListener.IndentLevel += 1
            Main.myListener.WriteLine(tempstring)
            Main.myListener.WriteLine(Me.SnapshotFileLocation)
            Main.myListener.WriteLine(Me.exportFolderLocation)
            Main.myListener.WriteLine(Me.TimeUntilShutdown)
            Main.myListener.WriteLine(Me.ScrollInterval)
            Main.myListener.WriteLine(Me.DOWarmupTime)
            Main.myListener.WriteLine(Me.CircWarmupTime)
            Main.myListener.WriteLine(Me.Port)
            Main.myListener.IndentLevel -= 1
            Main.HandleError(tempstring, ex, Main.LOGASEXC)
            LoadDefaults()
        End Try
    End Sub

    Private Sub LoadDefaults()
        Me.exportFolderLocation = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Me.SnapshotFileLocation = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\snapshot.csv"
        ' A time-only string parses to the current date at that time of day.
        Me.TimeUntilShutdown = DateTime.Parse("00:15:00")
        Me.ScrollInterval = 1
        Me.DOWarmupTime = DateTime.Parse("00:00:05")
        Me.CircWarmupTime = DateTime.Parse("00:00:30")
        ' This passes through the Port setter; with no parentheses the value is stored unchanged.
        Me.Port = "COM1"
    End Sub
    Public Sub SaveSettings()
        Dim tempstring As String
        Dim x As XmlSerializer

        Try

            ' The file is overwritten, not appended to.
            Dim w As New StreamWriter(SettingsFile)
            x = New XmlSerializer(GetType(mantaSettings))
            x.Serialize(w, mysettings)

            w.Close()


        Catch comEx As Exception
            tempstring = "MantaSettingFiles.SaveSettings"
            Main.myListener.IndentLevel += 1
            Main.myListener.WriteLine(tempstring)
            Main.myListener.WriteLine(Me.SnapshotFileLocation)
            Main.myListener.WriteLine(Me.exportFolderLocation)
            Main.myListener.WriteLine(Me.TimeUntilShutdown)
            Main.myListener.WriteLine(Me.ScrollInterval)
            Main.myListener.WriteLine(Me.DOWarmupTime)
            Main.myListener.WriteLine(Me.CircWarmupTime)
            Main.myListener.WriteLine(Me.Port)
            Main.myListener.IndentLevel -= 1
            Main.HandleError(tempstring, comEx, Main.LOGASEXC)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' XmlSerializer writes these public fields as elements named after them. Renaming a field
    ''' makes older files lose that value. Renaming the class changes the root element, so
    ''' CanDeserialize fails and defaults are loaded.
    ''' </summary>
    Public Class mantaSettings
        Public snapshotFileLocation As String
        Public exportFolderLocation As String
        Public selectedPort As String
        Public timeUntilShutdown As DateTime
        Public scrollInterval As UInt16
        Public DOWarmupTime As DateTime
        Public circWarmupTime As DateTime
    End Class

End Class
