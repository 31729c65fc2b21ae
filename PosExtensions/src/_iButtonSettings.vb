' Maps registry settings for an iButton adapter to the strings and numbers its callers use. Any
' exception is logged and a fixed fallback is returned instead.
Imports Microsoft.VisualBasic
Public Class _iButtonSettings
    Public Shared Function IButtonAdapterName() As String


        Try
            Dim sAdapterName As String = String.Empty

            sAdapterName = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\IButton", "AdapterName")
            ' Unknown codes fall back to {DS9490}, but an exception returns {DS9097U}, so the two
            ' defaults differ.
            Select Case sAdapterName
                Case "1"
                    Return "{DS9097U}"
                Case "2"
                    Return "{DS1410E}"
                Case "3"
                    Return "{DS9490}"
                Case "4"
                    Return "{DS9097E}"
                Case Else
                    Return "{DS9490}"
            End Select

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "{DS9097U}"
        End Try

    End Function

    Public Shared Function IButtonDeviceSerialNumber() As String
        Try

            ' Trim from Microsoft.VisualBasic returns an empty string for Nothing, as well as
            ' removing surrounding spaces.
            Return Trim(SettingsHelpers.RegistryHelpers.RegRead("Peripherals\IButton", "DeviceSerialNumber"))
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Function IButtonEnabled() As Boolean
        Try

            ' Only the exact text "1" enables the device.
            Return SettingsHelpers.RegistryHelpers.RegRead("Peripherals\IButton", "Enabled") = "1"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Function IButtonInterface() As String
        Try
            Dim sInterface As String = String.Empty

            sInterface = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\IButton", "Interface")
            ' Codes 1 to 3 pick USB, COM or LPT. Any other value, including empty, and any
            ' exception give USB.
            Select Case sInterface
                Case "1"
                    Return "USB"
                Case "2"
                    Return "COM"
                Case "3"
                    Return "LPT"
                Case Else
                    Return "USB"
            End Select

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "USB"
        End Try
    End Function


    Public Shared Function IButtonPortNumber() As Integer
        Try
            Dim sPortNumber As String = String.Empty

            sPortNumber = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\IButton", "DataServicePort")
            ' IsNumeric accepts decimals, and CInt rounds to even, so "2.5" gives 2. A non-numeric
            ' value gives 1, whereas an exception, such as an overflow from a huge number, gives
            ' 0.
            If IsNumeric(sPortNumber) Then
                Return CInt(sPortNumber)
            Else
                Return 1
            End If
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
