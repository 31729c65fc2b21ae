' Listens for UDP caller-ID datagrams on a port chosen from registry settings. It raises
' DataReceived for each packet that matches the expected pattern and differs from the packet
' before it. UdpIdleReceive blocks in a receive loop, so its caller runs it on a separate thread.
' A handler reads the trimmed packet from ReceivedMessage, which is set just before the event is
' raised.
Imports System.Net.Sockets
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Public Class UdpReceiver
    ' ReSharper disable once InconsistentNaming
    Private _lastPacket As String
    Public ReceivedMessage As String

    Public Event DataReceived()

    Public Event Log(logMessage As String, iLogLevel As Integer)

    Public Sub UdpIdleReceive()
        Try
            ' With a debugger attached the method returns at once, so no port is bound and no
            ' events are raised.
            If Debugger.IsAttached Then
                Exit Sub
            End If

            Dim blnCallerIdBox = RegistryHelpers.RegRead("Peripherals\CallerIdBox", "Enabled") = "1"
            Dim blnCallerIdModem = RegistryHelpers.RegRead("Peripherals\CallerIdModem", "Enabled") = "1"
            Dim blnCallerIdUdp As Boolean = False

            Dim sUdpPort As String = ""

            If blnCallerIdBox Then
                sUdpPort = RegistryHelpers.RegRead("Peripherals\CallerIdBox", "UDPPort")
            ElseIf blnCallerIdModem Then
                sUdpPort = RegistryHelpers.RegRead("Peripherals\CallerIdModem", "NetworkPort")
            Else
                sUdpPort = "3520"
            End If

            Dim iUdpPort As Integer
            ' Box settings take priority over modem settings. For example, a box that is enabled
            ' with UDPPort "abc" falls back to port 3520.
            iUdpPort = If(IsNumeric(sUdpPort), Convert.ToInt32(sUdpPort), 3520)

            ' Declare variables.
            Dim s As Socket = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            Dim iep As New Net.IPEndPoint(Net.IPAddress.Any, iUdpPort)

            s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.IpTimeToLive, True)

            'Try to bind to port
            Try
                s.Bind(iep)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                s.Close()
                Exit Sub
            End Try

            'The UDP Data loop.
            ReceivedMessage = String.Empty
            While Not blnCallerIdUdp
                ' Declare variables.
                Dim data As Byte()
                Dim size As Integer

                ' An upper bound of 255 gives a 256-byte buffer.
                data = New Byte(255) {}
                Dim blnGoodPacket As Boolean = True


                Try
                    size = s.Receive(data)
                Catch ex As Exception
                    If TypeOf ex Is Threading.ThreadAbortException Then
                        s.Close()
                    End If
                    Continue While
                End Try

                Try
                    ReceivedMessage = Text.Encoding.Default.GetString(data, 0, size)

                    ' The comparison uses the untrimmed text, and _lastPacket is updated even for
                    ' rejected packets, so only an immediate repeat is suppressed.
                    If ReceivedMessage = _lastPacket Then
                        blnGoodPacket = False
                    End If
                    ' The unanchored pattern needs ^^<U>, six characters, <S>, six characters, one
                    ' or two $ signs, and two to four digits, anywhere in the text.
                    Dim result = Text.RegularExpressions.Regex.Match(ReceivedMessage, "\^\^<U>.{6}<S>.{6}\$\$?\d{2,4}")
                    If Not result.Success Then
                        blnGoodPacket = False
                    End If

                    _lastPacket = ReceivedMessage
                    ReceivedMessage = ReceivedMessage.Trim()


                    If blnGoodPacket Then
                        RaiseEvent DataReceived()
                    End If
                Catch ex As Exception
                    ErrorLog.WriteErrorLog(ex)
                End Try

                If size > 24 Then
                End If

            End While
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub


End Class
