' Builds the closing section of one printer's prep ticket: an optional customer block, then order
' type, customer, table, server, guest count, printer name and time, a large pickup id, the
' removed-items warning and trailing line feeds. A PrepPrinterSettings flag switches each part on
' or off. Every text line goes through PrintRemoteHeaderFooter with the font string from
' PrepTicketFontSize, so the printer's type decides the control codes around it. PrintPrepTickets
' appends the result after the header and the item lines. Any exception is logged and gives an
' empty footer, so the ticket is still saved without one.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer

        Private Shared Function PrepTicketFooter(oi As Ticket, printerId As Integer, removedItemsOnly As Boolean, phoneFormatSettings As PhoneFormatSettings, prepPrinterSettings As PrepPrinterSettings) As String
            Try

                Dim ticketStr = String.Empty

                ' FirstOrDefault gives Nothing when no device setting has this printer id; the
                ' helpers that read PrinterType from it then land in their own Catch blocks and
                ' return their fallback values.
                Dim _prepPrinterDeviceSetting = prepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.PrepPrinterId = printerId).FirstOrDefault

                Dim lineFontstr As String
                ' For the Standard type this is the FontSize setting text, which
                ' PrintRemoteHeaderFooter turns into an ESC ! mode byte with CInt; for other types
                ' it is a full size sequence that PrintRemoteHeaderFooter does not use, since that
                ' branch writes its own size codes.
                lineFontstr = PrepTicketFontSize(_prepPrinterDeviceSetting)

                If prepPrinterSettings.RemotePrintCustomerInfo Then
                    ' The customer block needs a linked customer detail id above zero, but the
                    ' blank line after the block is added whenever the flag is on, even when there
                    ' is no customer.
                    If oi.CustomerDetailsId > 0 Then
                        ' Concatenating the empty string with two LF characters gives two blank
                        ' lines between the items and the customer block.
                        ticketStr &= "" & ChrW(10) & ChrW(10)
                        ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.CUSTOMERINFORMATION_TEXT, lineFontstr, _prepPrinterDeviceSetting)
                        ticketStr &= PrintRemoteHeaderFooter(CleanNameAddress(oi.Customer.FullNameText), lineFontstr, _prepPrinterDeviceSetting)
                        'Address1
                        Dim _address = Trim(oi.Customer.SelectedCustomerDetail.StreetNumber & " " & oi.Customer.SelectedCustomerDetail.Street)
                        ' Trim removes the joining space when one part is missing, e.g. "" & " " &
                        ' "Main St" becomes "Main St"; when both parts are empty the length is 0
                        ' and the line is skipped.
                        If Len(_address) > 0 Then ticketStr &= PrintRemoteHeaderFooter(CleanNameAddress(_address), lineFontstr, _prepPrinterDeviceSetting)
                        'Address2
                        If Len(oi.Customer.SelectedCustomerDetail.Street2) > 0 Then ticketStr &= PrintRemoteHeaderFooter(CleanNameAddress(oi.Customer.SelectedCustomerDetail.Street2), lineFontstr, _prepPrinterDeviceSetting)
                        'Notes
                        If Len(oi.Customer.SelectedCustomerDetail.Notes) > 0 Then ticketStr &= PrintRemoteHeaderFooter(CleanNameAddress(oi.Customer.SelectedCustomerDetail.Notes), lineFontstr, _prepPrinterDeviceSetting)
                        'Email
                        If oi.Customer.Email IsNot Nothing AndAlso oi.Customer.Email.Length > 0 Then ticketStr &= PrintRemoteHeaderFooter(oi.Customer.Email, lineFontstr, _prepPrinterDeviceSetting)
                        'Phone
                        ticketStr &= PrintRemoteHeaderFooter(_customerInfo.FormatPhoneCallerId(oi.Customer.PhoneNumberFormatted, phoneFormatSettings), lineFontstr, _prepPrinterDeviceSetting)
                    End If
                    ticketStr &= ChrW(10)
                End If

                If prepPrinterSettings.RemotePrintFooterOrderType Then
                    ' In call center mode the text "<PosOrderId>" is printed in place of the
                    ' numeric order id.
                    Dim txtOrderType = oi.OrderTypeText & " " & If(Not StartupParameters.IsCallCenter(), CStr(oi.OrderId), "<PosOrderId>")
                    ' The Replace collapses a doubled id when the order type text already ends
                    ' with it, e.g. "Delivery 57" & " 57" gives "Delivery 57 57", which becomes
                    ' "Delivery 57".
                    ticketStr &= PrintRemoteHeaderFooter(txtOrderType.Replace(oi.OrderId.ToString & " " & oi.OrderId.ToString, oi.OrderId.ToString), lineFontstr, _prepPrinterDeviceSetting)
                End If

                ' Len of Nothing is 0, so both a missing and an empty customer name skip this
                ' line.
                If prepPrinterSettings.RemotePrinterFooterCustomerName AndAlso Len(oi.CustomerName) > 0 Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.CUSTOMER_TEXT & " " & oi.CustomerName, lineFontstr, _prepPrinterDeviceSetting)

                If prepPrinterSettings.RemotePrintFooterTableName AndAlso Len(oi.SeatingChartText) > 0 Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.TABLE_TEXT & " " & oi.SeatingChartText, lineFontstr, _prepPrinterDeviceSetting)

                ' Server and printer name lines are never printed in call center mode.
                If Not StartupParameters.IsCallCenter() AndAlso prepPrinterSettings.RemotePrintFooterServerName Then ticketStr &= PrintRemoteHeaderFooter(prepPrinterSettings.SERVER_TEXT & " " & oi.UserNameFirstLastInitial, lineFontstr, _prepPrinterDeviceSetting)

                If prepPrinterSettings.RemotePrinterFooterTotalGuests Then
                    ' The singular label is used only when Guests is exactly 1, so 0 guests prints
                    ' "0" with the plural label.
                    ticketStr &= PrintRemoteHeaderFooter(oi.Guests.ToString & " " & If(oi.Guests = 1, prepPrinterSettings.GUEST_TEXT, prepPrinterSettings.GUESTS_TEXT), lineFontstr, _prepPrinterDeviceSetting)
                End If

                If Not StartupParameters.IsCallCenter() AndAlso prepPrinterSettings.RemotePrintFooterPrinterName Then ticketStr &= PrintRemoteHeaderFooter(GetPrinterName(printerId, prepPrinterSettings), lineFontstr, _prepPrinterDeviceSetting)

                ' Prints the hour and minute with AM/PM, then the weekday, day and abbreviated
                ' month, all in the current UI culture.
                If prepPrinterSettings.RemotePrintFooterTime Then ticketStr &= PrintRemoteHeaderFooter(Now.ToString("h:mm tt ddd d MMM", Globalization.CultureInfo.CurrentUICulture), lineFontstr, _prepPrinterDeviceSetting)

                ticketStr &= ChrW(10)

                'Pickup id section
                If Not StartupParameters.IsCallCenter() AndAlso oi.OrderType.PrintLargeTicketIdAtBottom Then
                    ' Right keeps the last three digits of the order id, e.g. 12345 becomes "345";
                    ' ids of three digits or fewer print whole.
                    ticketStr &= PrintRemoteBlockCenter(Right(oi.OrderId, 3), printerId, prepPrinterSettings)
                End If

                If removedItemsOnly Then
                    ' Both warning lines appear only on tickets built from voided items, so cooks
                    ' do not make them.
                    ticketStr &= PrintRemoteHeaderFooter("     !!!" & prepPrinterSettings.REMOVEITEM_TEXT & "!!!", lineFontstr, _prepPrinterDeviceSetting)
                    ticketStr &= PrintRemoteHeaderFooter("     !!!" & prepPrinterSettings.DONOTMAKE_TEXT & "!!!", lineFontstr, _prepPrinterDeviceSetting)
                End If

                ticketStr &= ChrW(10)

                ' Adds RemoteLineFeedsBottom blank lines; a value of zero or less adds none.
                For linectr = 0 To prepPrinterSettings.RemoteLineFeedsBottom - 1
                    ticketStr &= ChrW(10)
                Next

                Return ticketStr
            Catch ex As Exception
                ' The error is logged and the caller gets an empty string, so the header and items
                ' are still joined and saved.
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
