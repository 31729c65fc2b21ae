' Reads the customer display settings from the registry key Peripherals\CustomerDisplay into a
' PoleDisplaySettings object and writes text to that display over a serial port.
' GetPoleDisplaySettings fills in a default whenever a stored value is missing or not numeric, and
' PoleDisplayOutput takes the object it returns as its settings argument. Both methods catch every
' exception and log it. GetPoleDisplaySettings returns Nothing on failure, and passing Nothing as
' settings ends in a logged exception with nothing shown on the display.
Imports System.IO.Ports
Imports SettingsHelpers

Public Class PoleDisplay

    Public Function GetPoleDisplaySettings() As PoleDisplaySettings
        Try
            Dim newSetting As New PoleDisplaySettings
            Dim tempString As String = String.Empty
            Dim tempCommPort As String = String.Empty
            Dim tempStopBits As String = String.Empty
            Dim tempBaud As String = String.Empty
            Dim tempDataBits As String = String.Empty
            ' Assigning Nothing to a value type gives its default, so these start at 0 and at
            ' Parity.None.
            Dim tempDisplayType As Integer = Nothing
            Dim tempCodePage As Integer = Nothing
            Dim tempFontSet As Integer = Nothing
            Dim tempParity As Parity = Nothing
            Dim tempFlow As String = String.Empty
            Dim tempDisplayInterface As String = String.Empty
            Dim tempIdleText1 As String = String.Empty
            Dim tempIdleText2 As String = String.Empty
            Dim tempBlinkText As Boolean = False

            'Load DisplayType
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "DisplayType")
            ' IsNumeric also accepts fractional text, which CInt rounds to even ("2.5" gives 2).
            ' Numeric text too large for Integer throws in CInt, and the whole method then returns
            ' Nothing.
            If IsNumeric(tempString) Then
                tempDisplayType = CInt(tempString)
            Else
                tempDisplayType = 0
            End If

            ''Load Display Interface COM or USB
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "DisplayInterface")
            ' The interface is kept as text, and "0" means the display is off (see DisplayEnabled
            ' below).
            If IsNumeric(tempString) Then
                tempDisplayInterface = tempString
            Else
                tempDisplayInterface = "0"
            End If

            ''Load Comm Port
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "CommPort")
            If IsNumeric(tempString) Then
                tempCommPort = tempString
            Else
                tempCommPort = "1"
            End If
            ''Load Baud Rate
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "Baud")
            If IsNumeric(tempString) Then
                tempBaud = tempString
            Else
                tempBaud = "9600"
            End If
            ''Load Data Bits
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "DataBits")
            If IsNumeric(tempString) Then
                tempDataBits = tempString
            Else
                ' DataBits and StopBits stay as strings until the CInt conversions when the
                ' settings are assigned.
                tempDataBits = "8" ''Note: should be string
            End If
            ''Load Stop Bits
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "StopBits")
            If IsNumeric(tempString) Then
                tempStopBits = tempString
            Else
                tempStopBits = "1"
            End If
            ''Load Parity
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "Parity")
            ' Only the exact strings "0" to "4" select a parity, and anything else, including
            ' empty, falls back to None.
            Select Case tempString
                Case "0"
                    tempParity = System.IO.Ports.Parity.None
                Case "1"
                    tempParity = System.IO.Ports.Parity.Odd
                Case "2"
                    tempParity = System.IO.Ports.Parity.Even
                Case "3"
                    tempParity = System.IO.Ports.Parity.Mark
                Case "4"
                    tempParity = System.IO.Ports.Parity.Space
                Case Else
                    tempParity = System.IO.Ports.Parity.None
            End Select
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "FlowControl")
            If IsNumeric(tempString) Then
                tempFlow = tempString
            Else
                tempFlow = "0"
            End If

            ' The idle lines are copied without validation, and their length is handled only when
            ' they are written.
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "Line1")
            tempIdleText1 = tempString
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "Line2")
            tempIdleText2 = tempString
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "BlinkIdleText")
            ' Only the exact value "1" turns blinking on, so "2" or "True" leave it off.
            If tempString = "1" Then
                tempBlinkText = True
            Else
                tempBlinkText = False
            End If
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "CodePage")
            If IsNumeric(tempString) Then
                tempCodePage = CInt(tempString)
            Else
                tempCodePage = 0
            End If
            tempString = RegistryHelpers.RegRead("Peripherals\CustomerDisplay", "FontSet")
            If IsNumeric(tempString) Then
                tempFontSet = CInt(tempString)
            Else
                tempFontSet = 0
            End If

            ' A missing or non-numeric interface defaults to "0", so the display counts as
            ' disabled.
            newSetting.DisplayEnabled = tempDisplayInterface <> "0"
            newSetting.DisplayInterface = tempDisplayInterface
            newSetting.DisplayType = tempDisplayType
            newSetting.CommPort = tempCommPort
            newSetting.Baud = tempBaud
            newSetting.DataBits = CInt(tempDataBits)
            newSetting.StopBits = CInt(tempStopBits)
            newSetting.Parity = tempParity
            newSetting.FlowControl = tempFlow
            newSetting.Line1 = tempIdleText1
            newSetting.Line2 = tempIdleText2
            newSetting.BlinkIdleText = tempBlinkText
            newSetting.CodePage = tempCodePage
            newSetting.FontSet = tempFontSet
            Return newSetting

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes two lines to the customer display on its serial port (COM and CommPort). With
    ''' defaultText the idle text of the settings (Line1, Line2) is shown instead of the given
    ''' lines, blinking when BlinkIdleText is set; blink makes the given lines blink. Each line is
    ''' cut or padded to the 20 characters of a two-line display. A failure is only logged.
    ''' </summary>
    Public Sub PoleDisplayOutput(topLine As String, bottomLine As String, defaultText As Boolean, settings As PoleDisplaySettings, blink As Boolean)
        Try
            ' Idle mode also replaces the caller's blink flag with the stored BlinkIdleText.
            If defaultText Then
                topLine = settings.Line1
                bottomLine = settings.Line2
                blink = settings.BlinkIdleText
            End If
            ' CommPort "3" opens "COM3". StopBits is cast straight to the enum (1 One, 2 Two, 3
            ' OnePointFive).
            Using port As New SerialPort("COM" & settings.CommPort, CInt(settings.Baud), settings.Parity, settings.DataBits, CType(settings.StopBits, StopBits))
                ' FlowControl is cast to Handshake: 0 None, 1 XOnXOff, 2 RequestToSend, 3
                ' RequestToSendXOnXOff.
                port.Handshake = CType(CInt(settings.FlowControl), Handshake)
                port.Open()
                ' ESC @ resets the display, FF clears it, US E n sets the blink interval (0 = off).
                port.Write(New Byte() {&H1B, &H40, &HC, &H1F, &H45, CByte(If(blink, 10, 0))}, 0, 6)
                ' "Total" becomes "Total" plus 15 spaces, longer text is cut at 20, and Nothing
                ' counts as empty, so 40 characters are sent. SerialPort encodes them with its
                ' default ASCII encoding.
                port.Write(Left(If(topLine, "").PadRight(20), 20) & Left(If(bottomLine, "").PadRight(20), 20))
            End Using
        Catch ex As Exception
            ' The Using block has already closed the port by the time the error is logged.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
