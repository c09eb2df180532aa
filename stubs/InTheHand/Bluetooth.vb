' Stand-in for the Bluetooth library that DiscoveryForm was written for (its 3.x release is not
' served, and the served 4.x lacks these members). There is no Bluetooth radio here: the one
' device it finds is the probe's stand-in, and a connection to it is a TCP connection on this
' machine. The environment variable SELRATEC_BT_PORT names the stand-in's port (default 5150).
Imports System.Net.Sockets

Namespace InTheHand.Net
    Public Class BluetoothAddress
        Public ReadOnly Value As Long

        Public Sub New(value As Long)
            Me.Value = value
        End Sub

        Public Shared Function Parse(text As String) As BluetoothAddress
            Return New BluetoothAddress(Convert.ToInt64(text.Replace(":", ""), 16))
        End Function

        Public Overrides Function ToString() As String
            Return Value.ToString("X12")
        End Function
    End Class
End Namespace

Namespace InTheHand.Net.Bluetooth
    Public Class BluetoothRadio
        Public ReadOnly Property LocalAddress As InTheHand.Net.BluetoothAddress = New InTheHand.Net.BluetoothAddress(0)

        Public Shared ReadOnly Property PrimaryRadio As BluetoothRadio = New BluetoothRadio()
    End Class

    Public Class ServiceRecord
    End Class
End Namespace

Namespace InTheHand.Net.Sockets
    Public Class BluetoothDeviceInfo
        Public Sub New(address As InTheHand.Net.BluetoothAddress)
            DeviceAddress = address
        End Sub

        Public ReadOnly Property DeviceAddress As InTheHand.Net.BluetoothAddress
        Public Property DeviceName As String
    End Class

    ''' <summary>A Bluetooth serial-port client carried over TCP on 127.0.0.1.</summary>
    Public Class BluetoothClient
        Private tcp As New TcpClient()

        Public Property Encrypt As Boolean

        Public ReadOnly Property Connected As Boolean
            Get
                Return tcp.Client IsNot Nothing AndAlso tcp.Connected
            End Get
        End Property

        ''' <summary>The probe's stand-in, at the address that carries its TCP port.</summary>
        Public Function DiscoverDevices(maxDevices As Integer, authenticated As Boolean, remembered As Boolean, unknown As Boolean, discoverableOnly As Boolean) As BluetoothDeviceInfo()
            Dim port As String = Environment.GetEnvironmentVariable("SELRATEC_BT_PORT")
            Dim probe As New BluetoothDeviceInfo(New InTheHand.Net.BluetoothAddress(If(String.IsNullOrEmpty(port), 5150, CLng(port))))
            probe.DeviceName = "Selratec " & probe.DeviceAddress.Value
            Return {probe}
        End Function

        Public Function BeginConnect(address As InTheHand.Net.BluetoothAddress, service As Guid, callback As AsyncCallback, state As Object) As IAsyncResult
            Return tcp.BeginConnect("127.0.0.1", CInt(address.Value), callback, state)
        End Function

        Public Sub EndConnect(result As IAsyncResult)
            tcp.EndConnect(result)
        End Sub

        Public Function GetStream() As NetworkStream
            If stream Is Nothing Then stream = New FrameStream(tcp.Client)
            Return stream
        End Function

        Private stream As FrameStream

        ''' <summary>
        ''' Hands on at most one short frame a read, as a Bluetooth serial link delivers its data.
        ''' Mono's StreamReader, which DiscoveryForm reads 100 characters at a time through, holds
        ''' back what it has read beyond those until more data comes; frames of that size leave it
        ''' nothing to hold back.
        ''' </summary>
        Private Class FrameStream
            Inherits NetworkStream

            Public Sub New(socket As Socket)
                MyBase.New(socket, False)
            End Sub

            Public Overrides Function Read(buffer As Byte(), offset As Integer, size As Integer) As Integer
                Return MyBase.Read(buffer, offset, Math.Min(size, 100))
            End Function
        End Class

        Public Sub Close()
            tcp.Close()
        End Sub
    End Class
End Namespace
