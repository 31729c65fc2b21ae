' Turns scale settings stored under Peripherals\Scale, read with RegRead, into typed values. Each
' reader falls back to a fixed default when the stored text is not usable or reading throws. Every
' method catches its own exceptions, logs them with WriteErrorLog and returns a default instead of
' rethrowing. The private readers do not depend on one another, and GetScaleSettings is the public
' entry point that returns a ScaleSettingsInfo.
Imports IxdeRia.Unmapped
Imports SettingsHelpers
Imports SettingsHelpers.RegistryHelpers

Public Class ScaleSettings
    Private Function ScaleSerialPortSettings() As LormeTia.Unmapped.SerialPortSettings
        Try
            RegRead("Peripherals\Scale", "Baud")
            RegRead("Peripherals\Scale", "DataBits")
            RegRead("Peripherals\Scale", "Parity")
            RegRead("Peripherals\Scale", "StopBits")
            RegRead("Peripherals\Scale", "CommPort")
            RegRead("Peripherals\Scale", "FlowControl")

            Return Nothing


        Catch ex As Exception
            ex.WriteErrorLog()

            Return Nothing
        End Try
    End Function

    Private Function ScaleEnabled() As Boolean
        Try
            Return False



        Catch ex As Exception
            ex.WriteErrorLog()

            Return False
        End Try
    End Function

    ''' <summary>
    ''' A numeric value such as "3" becomes 3. Anything IsNumeric rejects, such as "COM3", falls
    ''' back to port 1, the same value returned after a logged exception.
    ''' </summary>
    Private Function ScaleCommPort() As Integer
        Try

            Dim port = RegRead("Peripherals\Scale", "CommPort")
            If Microsoft.VisualBasic.Information.IsNumeric(port) Then
                Return CInt(port)
            Else
                Return 1
            End If


        Catch ex As Exception
            ex.WriteErrorLog()

            Return 1
        End Try
    End Function

    Private Function ScaleInterface() As Integer
        Try

            Dim port = RegRead("Peripherals\Scale", "Interface")
            If Microsoft.VisualBasic.Information.IsNumeric(port) Then
                Return CInt(port)
            Else
                Return 1
            End If


        Catch ex As Exception
            ex.WriteErrorLog()

            Return 1
        End Try
    End Function

    ''' <summary>
    ''' CDbl keeps fractional values, so "0.5" yields 0.5; a non-numeric value or an exception
    ''' yields 1.
    ''' </summary>
    Private Function ScaleWeightMultiplier() As Double
        Try

            Dim multiplier = RegRead("Peripherals\Scale", "WeightMultiplier")
            If Microsoft.VisualBasic.Information.IsNumeric(multiplier) Then
                Return CDbl(multiplier)
            Else
                Return 1
            End If


        Catch ex As Exception
            ex.WriteErrorLog()

            Return 1
        End Try
    End Function

    Private Function ScaleReadWeightCommand() As String
        Try

            Dim scaleCmd = RegRead("Peripherals\Scale", "ReadWeightCommand")

            ' An empty stored command falls back to "W"; if reading the value or taking its Length
            ' throws, the catch below also returns "W".
            Return If(scaleCmd.Length > 0, scaleCmd, "W")


        Catch ex As Exception
            ex.WriteErrorLog()

            Return "W"
        End Try
    End Function

    Private Function ScaleWeightResponseLength() As Integer
        Try

            Dim scaleResponseLength = RegRead("Peripherals\Scale", "WeightResponseLength")

            ' Non-numeric text returns 0, while an exception returns 5, so the two fallbacks
            ' differ.
            If Microsoft.VisualBasic.Information.IsNumeric(scaleResponseLength) Then
                Return CInt(scaleResponseLength)
            Else
                Return 0
            End If


        Catch ex As Exception
            ex.WriteErrorLog()

            Return 5
        End Try
    End Function

    Public Async Function GetScaleSettings(weightScaleUnit As String) As Task(Of ScaleSettingsInfo)
        Try
            Return New ScaleSettingsInfo
        Catch ex As Exception
            ex.WriteErrorLog()

            Return Nothing
        End Try
    End Function
End Class
