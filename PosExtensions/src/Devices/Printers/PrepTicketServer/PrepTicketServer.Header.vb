' Builds the text printed above a prep ticket's item lines for one printer. It adds optional top
' feeds, then call-center, removed-items and delay-order banners, order notes and web or bar tab
' markers, then the order details that the settings switch on, and ends with a blank line. Each
' line goes through PrintRemoteHeaderFooter with the device setting matched to printerId and the
' font string from PrepTicketFontSize. PrintPrepTickets puts this text in front of the items and
' the footer, and only for printers that received items.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer

        Private Shared Function PrepTicketHeader(oi As Ticket, printerId As Integer, removedItemsOnly As Boolean, prepPrinterSettings As PrepPrinterSettings) As String
            Try

                Dim ticketStr = String.Empty

                ' Nothing when no device setting has this printerId; every PrintRemoteHeaderFooter
                ' line then comes back empty.
                Dim _prepPrinterDeviceSetting = prepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.PrepPrinterId = printerId).FirstOrDefault
                Dim lineFontstr As String
                ' On a Standard printer this is the stored FontSize text, which
                ' PrintRemoteHeaderFooter passes to CInt. On other printers it is an escape
                ' sequence that PrintRemoteHeaderFooter ignores.
                lineFontstr = PrepTicketFontSize(_prepPrinterDeviceSetting)

                ' Feeds are added only for a positive count.
                If prepPrinterSettings.RemoteLineFeedsTop > 0 Then ticketStr &= RemotePrintLineFeeds(printerId, prepPrinterSettings.RemoteLineFeedsTop, _prepPrinterDeviceSetting)

                ' Call-center tickets also leave out the server and printer name lines and show
                ' "<PosOrderId>" in place of the order id.
                If StartupParameters.IsCallCenter Then ticketStr &= PrintRemoteHeaderFooter("CALL CENTER", lineFontstr, _prepPrinterDeviceSetting)

                ' The footer repeats these same two warning lines when removedItemsOnly is set.
                If removedItemsOnly Then
                    ticketStr &= PrintRemoteHeaderFooter("     !!!" & prepPrinterSettings.REMOVEITEM_TEXT & "!!!", lineFontstr, _prepPrinterDeviceSetting)
                    ' The extra LF separates the warning from what follows.
                    ticketStr &= PrintRemoteHeaderFooter("     !!!" & prepPrinterSettings.DONOTMAKE_TEXT & "!!!", lineFontstr, _prepPrinterDeviceSetting) & ChrW(10)
                End If

                ' The start time is framed by two identical DELAYORDER_TEXT banner lines. The LF
                ' after the second one separates the block from what follows.
                If oi.DelayOrder Then
                    ticketStr &= PrintRemoteHeaderFooter("    **" & prepPrinterSettings.DELAYORDER_TEXT & "**", lineFontstr, _prepPrinterDeviceSetting)
                    ' Assigning to String converts DelayOrderDateTime with the current culture's
                    ' date format.
                    Dim _delayOrderTime As String = oi.DelayOrderDateTime
                    ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.START_TEXT & " " & _delayOrderTime, lineFontstr, _prepPrinterDeviceSetting)
                    ticketStr &= PrintRemoteHeaderFooter("    **" & prepPrinterSettings.DELAYORDER_TEXT & "**", lineFontstr, _prepPrinterDeviceSetting) & ChrW(10)
                End If

                'show notes
                If Len(Trim(oi.Notes)) > 0 Then
                    ' Skipped when the notes are only whitespace.
                    ticketStr &= ChrW(10) & PrintRemoteHeaderFooter("**    " & prepPrinterSettings.ORDERNOTES_TEXT & "    **", lineFontstr, _prepPrinterDeviceSetting)
                    'Call to line break ticket notes
                    ticketStr &= PrintRemoteTicketAlert(Trim(oi.Notes), printerId, lineFontstr, _prepPrinterDeviceSetting) & ChrW(10)
                    ' PrintRemoteTicketAlert ends with an LF only on Standard printers. The LF
                    ' appended above finishes the line on other printers and adds a blank line on
                    ' Standard ones, and this LF adds one more blank line.
                    ticketStr &= ChrW(10)
                End If

                ' Any positive WebOrderId prints the fixed WEBORDER_TEXT line.
                If oi.WebOrderId > 0 Then
                    ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.WEBORDER_TEXT, lineFontstr, _prepPrinterDeviceSetting)
                End If

                ' Each check short-circuits, so a missing bar tab or a blank name prints nothing.
                If prepPrinterSettings.RemotePrintBarTabName AndAlso oi.BarTabId > 0 AndAlso Not IsNothing(oi.BarTab) AndAlso Not IsNothing(oi.BarTab.CustomerName) AndAlso Len(Trim(oi.BarTab.CustomerName)) > 0 Then
                    ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.BARTAB_TEXT & " " & oi.BarTab.CustomerName, lineFontstr, _prepPrinterDeviceSetting)
                End If

                If prepPrinterSettings.RemotePrinterHeaderOrderType Then
                    Dim txtOrderType = oi.OrderTypeText & " " & If(Not StartupParameters.IsCallCenter(), CStr(oi.OrderId), "<PosOrderId>")
                    ' Same doubled-id collapse as in the footer: "X 1042 1042" becomes "X 1042".
                    ticketStr &= PrintRemoteHeaderFooter(txtOrderType.Replace(oi.OrderId & " " & oi.OrderId, oi.OrderId.ToString), lineFontstr, _prepPrinterDeviceSetting)
                End If

                ' Len of Nothing is 0, so a missing customer name prints no line. The table check
                ' below works the same way.
                If prepPrinterSettings.RemotePrinterHeaderCustomerName AndAlso Len(oi.CustomerName) > 0 Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.CUSTOMER_TEXT & " " & oi.CustomerName, lineFontstr, _prepPrinterDeviceSetting)

                If prepPrinterSettings.RemotePrinterHeaderTableName AndAlso Len(oi.SeatingChartText) > 0 Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.TABLE_TEXT & " " & oi.SeatingChartText, lineFontstr, _prepPrinterDeviceSetting)

                If Not StartupParameters.IsCallCenter() AndAlso prepPrinterSettings.RemotePrinterHeaderServerName Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.SERVER_TEXT & " " & oi.UserNameFirstLastInitial, lineFontstr, _prepPrinterDeviceSetting)

                ' The guest count prints only when the order type shows guest selection.
                If prepPrinterSettings.RemotePrinterHeaderTotalGuests AndAlso
                    oi.OrderType.ShowGuestSelect Then
                    ' With 3 guests this prints "3 <GUESTS_TEXT>". Zero guests also uses
                    ' GUESTS_TEXT.
                    ticketStr &= PrintRemoteHeaderFooter(oi.Guests.ToString & " " & If(oi.Guests = 1, prepPrinterSettings.GUEST_TEXT, prepPrinterSettings.GUESTS_TEXT), lineFontstr, _prepPrinterDeviceSetting)
                End If

                ' This line is skipped on call-center terminals even when the setting is on.
                If Not StartupParameters.IsCallCenter() AndAlso prepPrinterSettings.RemotePrinterHeaderPrinterName Then ticketStr &= PrintRemoteHeaderFooter(GetPrinterName(printerId, prepPrinterSettings), lineFontstr, _prepPrinterDeviceSetting)

                ' Day and month names come from the current UI culture.
                If prepPrinterSettings.RemotePrintHeaderTime Then ticketStr &= PrintRemoteHeaderFooter(Now.ToString("h:mm tt ddd d MMM", Globalization.CultureInfo.CurrentUICulture), lineFontstr, _prepPrinterDeviceSetting)

                'print order notes
                If oi.Notes IsNot Nothing AndAlso oi.Notes.Length > 0 AndAlso Len(Trim(oi.Notes)) = 0 Then
                    ticketStr &= PrintRemoteHeaderFooter(oi.Notes, lineFontstr, _prepPrinterDeviceSetting)
                End If

                ' The blank line separates the header from the first item.
                ticketStr &= ChrW(10)

                ' The text always ends with the blank line added above, so the items start on a
                ' fresh line.
                Return ticketStr
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' An empty header is still concatenated by PrintPrepTickets, so the ticket is
                ' printed without its header.
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
