' Builds the printer control fragments that the other partial files join into tickets: font size,
' separator lines, guest headers, header and footer lines, line feeds, alerts and large centred
' text. Every fragment has a branch for the Standard type, written as ESC/POS commands, and a
' branch with the other type's sequences. Most fragments switch their styles off again after the
' text. Some helpers take a device setting directly, while others find the type by printer id
' through GetPrinterType. Errors are logged and give empty text or a fixed fallback.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer

        ''' <summary>
        ''' The Standard type returns the FontSize text itself, which callers convert to an ESC !
        ''' byte; other types return ESC i followed by FontSize read as hex, twice, e.g. "11" gives
        ''' character 17 twice.
        ''' </summary>
        Private Shared Function PrepTicketFontSize(prepPrinterDeviceSetting As PrepPrinterDeviceSetting) As String
            Try
                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    Return prepPrinterDeviceSetting.FontSize
                Else
                    Dim _hexString = "&H" & Trim(prepPrinterDeviceSetting.FontSize)
                    Return ChrW(27) & "i" & ChrW(_hexString) & ChrW(_hexString)
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' This fallback is also hit when the setting is Nothing.
                Return "56"
            End Try
        End Function

        ''' <summary>
        ''' For the Standard type the 0 becomes "0", which callers turn into ESC ! 0; other types
        ''' get ESC i with two zero bytes.
        ''' </summary>
        Private Shared Function PrepTicketFontSizeReset(prepPrinterDeviceSetting As PrepPrinterDeviceSetting) As String
            Try
                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    Return 0
                Else
                    Dim _hexString = "&H" & 0
                    Return ChrW(27) & "i" & ChrW(_hexString) & ChrW(_hexString)
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return "56"
            End Try
        End Function

        ''' <summary>
        ''' Returns empty text when both the line and the blank-line settings are off, so no styling
        ''' codes are sent.
        ''' </summary>
        Private Shared Function PrintRemoteLine(prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As String
            Try

                Dim returnString = String.Empty

                If Not prepPrinterSettings.RemotePrinterMenuItemLine AndAlso Not prepPrinterSettings.RemotePrinterMenuItemLineFeed Then
                    Return returnString
                End If

                If GetPrinterType(prepPrinterId, prepPrinterSettings) = ePrinterDeviceType.Standard Then
                    ' ESC/POS: centre alignment, then print mode 40 (32 double width plus 8
                    ' emphasized), smoothing, emphasis and double-strike.
                    returnString &= ChrW(27) & "a" & ChrW(1)
                    returnString &= ChrW(27) & "!" & ChrW(40)
                    returnString &= ChrW(29) & "b" & ChrW(1)
                    returnString &= ChrW(27) & "E" & ChrW(1)
                    returnString &= ChrW(27) & "G" & ChrW(1)
                    If prepPrinterSettings.RemotePrinterMenuItemLine Then returnString &= "------------" & ChrW(10)
                    If prepPrinterSettings.RemotePrinterMenuItemLineFeed Then returnString &= "                      " & ChrW(10)
                    ' Styles are cleared and left alignment restored, so the next item starts in
                    ' the default state.
                    returnString &= ChrW(27) & "!" & ChrW(0)
                    returnString &= ChrW(29) & "b" & ChrW(0)
                    returnString &= ChrW(27) & "E" & ChrW(0)
                    returnString &= ChrW(27) & "G" & ChrW(0)
                    returnString &= ChrW(27) & "a" & ChrW(0)
                Else
                    ' The other type sets its two size flags and centre alignment, then clears
                    ' them in the reverse order after the text.
                    returnString &= ChrW(27) & "W" & ChrW(1)
                    returnString &= ChrW(27) & "h" & ChrW(1)
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(49)
                    If prepPrinterSettings.RemotePrinterMenuItemLine Then returnString &= "------------" & ChrW(10)
                    If prepPrinterSettings.RemotePrinterMenuItemLineFeed Then returnString &= "                      " & ChrW(10)
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(48)
                    returnString &= ChrW(27) & "W" & ChrW(0)
                    returnString &= ChrW(27) & "h" & ChrW(0)
                End If

                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Prints the guest header, e.g. "*Guest 3: Window*" when GUEST_TEXT is "Guest", or "*Guest
        ''' 3*" when the name is blank.
        ''' </summary>
        Private Shared Function PrintRemoteGuest(guestId As Integer, guestName As String, prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As String
            Try
                Dim returnString = String.Empty

                If GetPrinterType(prepPrinterId, prepPrinterSettings) = ePrinterDeviceType.Standard Then
                    returnString &= ChrW(27) & "a" & ChrW(1)
                    returnString &= ChrW(27) & "!" & ChrW(40)
                    returnString &= ChrW(29) & "b" & ChrW(1)
                    returnString &= ChrW(27) & "E" & ChrW(1)
                    returnString &= ChrW(27) & "G" & ChrW(1)
                    ' Trim stops a name made only of spaces from adding ": ".
                    returnString &= "*" & prepPrinterSettings.GUEST_TEXT & " " & guestId & If(Len(Trim(guestName)) > 0, ": " & guestName, String.Empty) & "*" & ChrW(10)
                    returnString &= ChrW(29) & "b" & ChrW(0)
                    returnString &= ChrW(27) & "E" & ChrW(0)
                    returnString &= ChrW(27) & "G" & ChrW(0)
                    returnString &= ChrW(27) & "a" & ChrW(0)
                Else
                    returnString &= ChrW(27) & "W" & ChrW(1)
                    returnString &= ChrW(27) & "h" & ChrW(1)
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(49)
                    returnString &= "*" & prepPrinterSettings.GUEST_TEXT & " " & guestId & If(Len(Trim(guestName)) > 0, ": " & guestName, String.Empty) & "*" & ChrW(10)
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(48)
                    returnString &= ChrW(27) & "W" & ChrW(0)
                    returnString &= ChrW(27) & "h" & ChrW(0)
                End If

                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Writes one left-aligned header or footer line. The Standard branch sets the print mode
        ''' from fontString and does not reset it, so the next call sets it again. The other branch
        ''' ignores fontString and uses a fixed ESC i 1 1 around the text.
        ''' </summary>
        Private Shared Function PrintRemoteHeaderFooter(ByVal headerText As String, ByVal fontString As String, prepPrinterDeviceSetting As PrepPrinterDeviceSetting) As String
            Try
                Dim returnString = String.Empty

                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    returnString = ChrW(27) & "a" & ChrW(0)
                    ' A fontString that is not numeric makes CInt throw, and the line comes back
                    ' empty.
                    returnString &= ChrW(27).ToString & "!" & ChrW(CInt(fontString))
                    returnString &= headerText
                    returnString &= ChrW(10)
                Else
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(48)
                    returnString &= ChrW(27) & ChrW(105) & ChrW(1) & ChrW(1)
                    returnString &= headerText
                    returnString &= ChrW(27) & ChrW(105) & ChrW(0) & ChrW(0)
                    returnString &= ChrW(10)
                End If

                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' For the Standard type ESC d n feeds n lines and then one LF follows; the other type
        ''' sends n LF characters, so 0 sends nothing there.
        ''' </summary>
        Private Shared Function RemotePrintLineFeeds(prepPrinterId As Integer, numberLines As Integer, prepPrinterDeviceSetting As PrepPrinterDeviceSetting) As String
            Try
                Dim returnString = String.Empty

                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    returnString = ChrW(27) & "d" & ChrW(numberLines) & ChrW(10)
                Else
                    For ctmp = 1 To numberLines
                        returnString &= ChrW(10)
                    Next
                End If
                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' The Standard branch prints the line centred in red and bold at the given print mode,
        ''' then resets every style it set. The other branch adds no LF after the text.
        ''' </summary>
        Private Shared Function PrintRemoteTicketAlert(ByVal strHeaderLine As String, prepPrinterId As Integer, fontString As String, prepPrinterDeviceSetting As PrepPrinterDeviceSetting) As String
            Try
                Dim returnString = String.Empty

                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    returnString &= ChrW(27) & "a" & ChrW(1)
                    returnString &= ChrW(27) & "r" & ChrW(1)
                    returnString &= ChrW(27) & "!" & ChrW(CInt(fontString))
                    returnString &= ChrW(29) & "b" & ChrW(1)
                    returnString &= ChrW(27) & "E" & ChrW(1)
                    returnString &= ChrW(27) & "G" & ChrW(1)
                    returnString &= strHeaderLine & ChrW(10)
                    returnString &= ChrW(29) & "b" & ChrW(0)
                    returnString &= ChrW(27) & "E" & ChrW(0)
                    returnString &= ChrW(27) & "G" & ChrW(0)
                    returnString &= ChrW(27) & "r" & ChrW(0)
                    returnString &= ChrW(27) & "a" & ChrW(0)
                Else
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(49)
                    returnString &= ChrW(27) & ChrW(105) & ChrW(1) & ChrW(1)
                    returnString &= strHeaderLine
                    returnString &= ChrW(27) & ChrW(105) & ChrW(0) & ChrW(0)
                End If

                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Used for the pickup id. The Standard branch uses print mode 56 (32 double width, 16
        ''' double height, 8 emphasized); the other uses ESC i 4 4.
        ''' </summary>
        Private Shared Function PrintRemoteBlockCenter(tStr As String, prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As String
            Try
                Dim returnString = String.Empty

                If GetPrinterType(prepPrinterId, prepPrinterSettings) = ePrinterDeviceType.Standard Then
                    returnString &= ChrW(27) & "a" & ChrW(1)
                    returnString &= ChrW(27) & "!" & ChrW(56)
                    ' Trim removes padding so the centred text is not shifted.
                    returnString &= Trim(tStr) & ChrW(10)
                    returnString &= ChrW(27) & "!" & ChrW(0)
                    returnString &= ChrW(27) & "a" & ChrW(0)
                    returnString &= ChrW(10)
                Else
                    returnString = ChrW(27) & ChrW(29) & "a" & ChrW(49)
                    returnString &= ChrW(10)
                    returnString &= ChrW(27) & ChrW(105) & ChrW(4) & ChrW(4)
                    returnString &= Trim(tStr)
                    returnString &= ChrW(27) & ChrW(105) & ChrW(0) & ChrW(0)
                    returnString &= ChrW(10)
                End If

                Return returnString

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try

        End Function

    End Class
End Namespace
