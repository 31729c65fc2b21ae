' Reads barcode-scanner settings from the registry and converts them to a Boolean and an
' eBarcodeScannerType. Any exception is logged and a fallback value is returned.
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Public Class _barcodeScannerSettings


    Public Shared Function BarcodeScannerEnabled() As Boolean
        Try
            Dim enabled As String = ""

            enabled = String.Empty
            ' Only the exact text "0" disables the scanner. An absent or other value counts as
            ' enabled, while an exception returns False.
            If RegistryHelpers.RegRead("Peripherals\BarcodeScanner", "Enabled") = "0" Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Function BarcodeScannerType() As eBarcodeScannerType
        Try
            Dim ScannerType As String = String.Empty

            ScannerType = RegistryHelpers.RegRead("Peripherals\BarcodeScanner", "ScannerType")
            If Not IsNumeric(ScannerType) Then
                ScannerType = 3
            End If

            ' The string is converted to a number for the comparison, so "01" selects the serial
            ' port. Anything other than 1 or 2 gives _kbw.
            If ScannerType = 1 Then
                Return eBarcodeScannerType._serialPort
            ElseIf ScannerType = 2 Then
                Return eBarcodeScannerType._opos
            End If

            Return eBarcodeScannerType._kbw
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return eBarcodeScannerType._kbw
        End Try


    End Function
End Class
