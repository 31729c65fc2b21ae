' Sends one UDP datagram carrying BroadcastMessage, UTF-8 encoded, to the configured address and
' port. It reports the outcome through the MessageSent or MessageFailed event. Either constructor
' creates the socket and stores the target. SendMessage then enables broadcast, binds, sends, and
' finally closes the socket.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Public Class UdpBroadcaster
    Private _NetIPAddress As String
    Private _Port As Int16
    Private _BroadcastMessage As String
    Private myClient As Socket
    Private _Info As Byte()

    Public Delegate Sub MessageFailure()
    Public Delegate Sub MessageSuccess()

    Public Event MessageSent As MessageSuccess
    Public Event MessageFailed As MessageFailure

#Region "Properties"
    Public Property NetIPAddress As String
        Get
            Return _NetIPAddress
        End Get
        Set(ByVal value As String)
            _NetIPAddress = value
        End Set
    End Property

    Public Property Port As Short
        Get
            Return _Port
        End Get
        Set(ByVal value As Short)
            _Port = value
        End Set
    End Property

    Public Property BroadcastMessage As String
        Get
            Return _BroadcastMessage
        End Get
        Set(ByVal value As String)
            _BroadcastMessage = value
        End Set
    End Property
#End Region

    Public Sub New(ipAddress As String, port As Int16, msg As String)
        myClient = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        NetIPAddress = ipAddress
        Me.Port = port
        BroadcastMessage = msg
    End Sub

    Public Sub New(ipAddress As String, port As Int16)
        myClient = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        NetIPAddress = ipAddress
        Me.Port = port
    End Sub

    ''' <summary>
    ''' With the two-argument constructor, BroadcastMessage must be set before this call. A bad
    ''' NetIPAddress makes Parse throw to the caller; it is not caught here.
    ''' </summary>
    Public Sub SendMessage()
        'Set up socket
        myClient.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.IpTimeToLive, True)
        myClient.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, True)

        Dim ipep As IPEndPoint
        ipep = New IPEndPoint(Net.IPAddress.Any, 0)
        Try
            ' Binding to IPAddress.Any with port 0 lets the system pick the local interface and an
            ' ephemeral source port.
            myClient.Bind(ipep)

            'Set message
            _Info = Encoding.UTF8.GetBytes(BroadcastMessage)

            'Broadcast the message
            Dim remoteEP As New IPEndPoint(Net.IPAddress.Parse(NetIPAddress), Port)
            Dim senderEP As New IPEndPoint(Net.IPAddress.Parse("255.255.255.255"), 0)
            Try
                ' Only a SocketException from the send becomes MessageFailed. Both events are
                ' raised synchronously on the calling thread, before the socket is closed.
                myClient.SendTo(_Info, _Info.Length, SocketFlags.None, remoteEP)
                RaiseEvent MessageSent()
            Catch ex As SocketException
                RaiseEvent MessageFailed()
            End Try

        Finally
            'Close the socket
            myClient.Close()
        End Try
    End Sub
End Class
