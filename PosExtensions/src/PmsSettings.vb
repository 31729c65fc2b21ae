' Reads each hotel interface setting from the HotelInterface registry section, trimming or parsing
' it as needed, and logs any exception before returning a fixed fallback. For the string getters,
' the fallbacks apply only when the read throws, so an empty or unexpected value read without
' error is returned trimmed as it is.
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Public Class PmsSettings
    'This file contains standard methods to read pms settings from the registry.
    Public Shared Function PmsRemoteIp() As String
        Try
            PmsRemoteIp = Trim(RegistryHelpers.RegRead("HotelInterface", "RemoteIP"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "127.0.0.1"
        End Try
    End Function
    Public Shared Function PmsRemotePort() As String
        Try
            PmsRemotePort = Trim(RegistryHelpers.RegRead("HotelInterface", "RemotePort"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "1555"
        End Try
    End Function
    Public Shared Function PmsCommPort() As String
        Try
            PmsCommPort = Trim(RegistryHelpers.RegRead("HotelInterface", "CommPort"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "1"
        End Try
    End Function
    Public Shared Function PmsTimeout() As Integer
        Try
            Dim PmsTimeoutString As String = RegistryHelpers.RegRead("HotelInterface", "Timeout")
            ' Any non-numeric text, including an empty value, gives the same 10 fallback as an
            ' exception.
            If IsNumeric(PmsTimeoutString) = True Then
                Return Convert.ToInt32(Trim(PmsTimeoutString))
            End If
            Return 10
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 10
        End Try
    End Function
    Public Shared Function GetPmsEmulation() As LormeTia.Enums.PmsEmulation
        Try
            ' Only the exact text "0" selects Mitra and every other value selects OPI, yet a
            ' failed read falls back to Mitra.
            If RegistryHelpers.RegRead("HotelInterface", "Emulation") = "0" Then
                Return LormeTia.Enums.PmsEmulation.Mitra
            Else
                Return LormeTia.Enums.PmsEmulation.OPI
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return LormeTia.Enums.PmsEmulation.Mitra
        End Try
    End Function



    Public Shared Function PmsInterface() As Integer
        Try
            Dim PmsInterfaceString As String = RegistryHelpers.RegRead("HotelInterface", "Interface")
            ' Non-numeric text gives 0, the same value returned on error.
            Return If(IsNumeric(PmsInterfaceString), Convert.ToInt32(PmsInterfaceString), 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
