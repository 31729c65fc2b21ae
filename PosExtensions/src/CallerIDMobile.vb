' Starts a background thread that runs UdpReceiver.UdpIdleReceive and passes each accepted
' caller-ID packet to ProcessCallerIdBoxString. Exceptions are logged, not passed on. The event
' handler runs on that receiver thread and reads the message the receiver stored just before it
' raised DataReceived.
Imports System.Timers
Imports SettingsHelpers
Partial Public Class CallerIdMobile
    Private WithEvents UdpReceiver As New UdpReceiver()
    Private ReadOnly UdpReceiveThread As New Threading.Thread(AddressOf UdpReceiver.UdpIdleReceive)

    Dim callerIDBoxSettings As New LormeTia.CallerIDLogInfoBoxSettings

    Public Sub New()
        Try
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub InitialSetup()
        Try
            UdpReceiveThread.IsBackground = True
            ' A second InitialSetup call would make Start throw for the thread that is already
            ' running, and the catch would only log it.
            UdpReceiveThread.Start()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub DataHandler(ByVal received As String)

        Try
            ProcessCallerIdBoxString(received)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub UdpReceiver_DataReceived() Handles UdpReceiver.DataReceived
        Try
            Dim ssString = UdpReceiver.ReceivedMessage
            DataHandler(ssString)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Exit Sub

    End Sub

End Class
