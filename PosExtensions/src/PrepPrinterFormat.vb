' Builds the text for preparation tickets, mixing printable lines with escape-prefixed printer
' commands: header blocks, menu item and modifier lines, guest separators, divider rows, line
' feeds and footer blocks. Each builder asks ReceiptPrinter.PrepPrinterMode for the target printer
' and emits one of two command sets, one for page mode and one for the other (kitchen) mode. Many
' blocks send a style command ending in 1 before their text and the same command ending in 0 after
' it, so the next block starts unstyled. The header and footer builders assemble whole blocks from
' PrintRemoteHeaderFooter, PrintRemoteTicketAlert, PrintRemoteBlockCenter and
' RemotePrintLineFeeds, following PrepPrinterSettings flags. Every function catches its own
' exceptions, logs them under its own name and returns an empty string or a default font value, so
' a failing piece drops out of the concatenated ticket.
Imports SettingsHelpers
Imports LormeTia
Imports Microsoft.VisualBasic

Public Class PrepPrinterFormat

#Region "Non Payment Ticket"
    ''' <summary>
    ''' Returns a divider row, a blank row, or both, depending on RemotePrinterMenuItemLine and
    ''' RemotePrinterMenuItemLineFeed; the text rows are identical in both modes and only the
    ''' surrounding commands differ.
    ''' </summary>
    Public Shared Function PrintRemoteLine(ByVal printerId As Integer, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim strLine As String = String.Empty
            ' With both flags off this returns the empty string before the printer mode is
            ' queried.
            If Not prnt.RemotePrinterMenuItemLine AndAlso Not prnt.RemotePrinterMenuItemLineFeed Then Return strLine
            ' Page mode: each command sent with value 1 before the rows is sent again with value 0
            ' after them.
            If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                strLine = strLine & ChrW(27) & "a" & ChrW(1)
                strLine = strLine & ChrW(27) & "!" & ChrW(40)
                strLine = strLine & ChrW(29) & "b" & ChrW(1)
                strLine = strLine & ChrW(27) & "E" & ChrW(1)
                strLine = strLine & ChrW(27) & "G" & ChrW(1)
                If prnt.RemotePrinterMenuItemLine Then
                    ' The divider is 21 dashes plus a line feed and the blank row is 22 spaces
                    ' plus a line feed; with both flags on the divider comes first.
                    strLine = strLine & "---------------------" & ChrW(10)
                End If
                If prnt.RemotePrinterMenuItemLineFeed Then
                    strLine = strLine & "                      " & ChrW(10)
                End If
                strLine = strLine & ChrW(29) & "b" & ChrW(0)
                strLine = strLine & ChrW(27) & "E" & ChrW(0)
                strLine = strLine & ChrW(27) & "G" & ChrW(0)
                strLine = strLine & ChrW(27) & "a" & ChrW(0)
            Else ' Kitchen printer mode
                strLine = strLine & ChrW(27) & "W" & ChrW(1)
                strLine = strLine & ChrW(27) & "h" & ChrW(1)
                strLine = strLine & ChrW(27) & ChrW(29) & "a" & ChrW(49)
                If prnt.RemotePrinterMenuItemLine Then
                    strLine = strLine & "---------------------" & ChrW(10)
                End If
                If prnt.RemotePrinterMenuItemLineFeed Then
                    strLine = strLine & "                      " & ChrW(10)
                End If
                strLine = strLine & ChrW(27) & ChrW(29) & "a" & ChrW(48)
                strLine = strLine & ChrW(27) & "W" & ChrW(0)
                strLine = strLine & ChrW(27) & "h" & ChrW(0)
            End If
            Return strLine
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteLine")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds one guest separator row; with GUEST_TEXT "Guest", guestId 2 and guestName "Ann" the
    ''' text is "--   Guest 2: Ann  --". A blank or Nothing name (Trim of Nothing gives an empty
    ''' string) drops the colon part, giving "--   Guest 2  --".
    ''' </summary>
    Public Shared Function PrintRemoteGuest(ByVal guestId As Integer, ByVal guestName As String, ByVal printerId As Integer, ByVal prnt As PrepPrinterSettings) As String

        Try
            Dim strBlock As String = String.Empty
            ' Uses the same style wrapping as PrintRemoteLine, with the text row ending in its own
            ' line feed in both modes.
            If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                strBlock = strBlock & ChrW(27) & "a" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "!" & ChrW(40)
                strBlock = strBlock & ChrW(29) & "b" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "E" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "G" & ChrW(1)
                strBlock = strBlock & "--   " & prnt.GUEST_TEXT & " " & guestId & If(Len(Trim(guestName)) > 0, ": " & guestName, String.Empty) & "  " & "--" & ChrW(10)
                strBlock = strBlock & ChrW(29) & "b" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "E" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "G" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "a" & ChrW(0)
            Else
                strBlock = strBlock & ChrW(27) & "W" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "h" & ChrW(1)
                strBlock = strBlock & ChrW(27) & ChrW(29) & "a" & ChrW(49)
                strBlock = strBlock & "--   " & prnt.GUEST_TEXT & " " & guestId & If(Len(Trim(guestName)) > 0, ": " & guestName, String.Empty) & "  " & "--" & ChrW(10)
                strBlock = strBlock & ChrW(27) & ChrW(29) & "a" & ChrW(48)
                strBlock = strBlock & ChrW(27) & "W" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "h" & ChrW(0)
            End If
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteGuest")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Emits one header or footer line ending in a line feed; headerText is inserted as given, so
    ''' callers clean or trim it first. bHeader is only passed on to
    ''' PrepPrinterHeaderFooterFontSize.
    ''' </summary>
    Public Shared Function PrintRemoteHeaderFooter(ByVal headerText As String, ByVal printerId As Integer, ByVal bHeader As Boolean, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim strBlock As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                strBlock = ChrW(27) & "a" & ChrW(0)
                ' ChrW receives the String result here and converts it: "40" becomes the character
                ' with code 40. A non-numeric result would throw and the catch below would return
                ' an empty line.
                strBlock &= ChrW(27) & "!" & ChrW(PrepPrinterHeaderFooterFontSize(printerId, bHeader, prnt))
                strBlock &= headerText
                strBlock &= ChrW(10)
            Else
                ' Other mode: the text is wrapped in a W 1 / W 0 pair and the line feed follows
                ' the reset.
                strBlock = strBlock & ChrW(27) & ChrW(29) & "a" & ChrW(48)
                strBlock = strBlock & ChrW(27) & "W" & ChrW(1)
                strBlock &= headerText
                strBlock = strBlock & ChrW(27) & "W" & ChrW(0)
                strBlock &= ChrW(10)
            End If
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteHeaderFooter")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a page-mode size as a decimal string for the caller to pass through ChrW, or
    ''' ready-made W/h command text for the other mode, chosen among four combinations of CASE1 and
    ''' CASE2.
    ''' </summary>
    Private Shared Function PrepPrinterHeaderFooterFontSize(ByVal printerId As Integer, ByVal bHeader As Boolean, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim CASE1 As Integer = 0
            Dim CASE2 As Boolean = True
            Dim SoundString As String = String.Empty
            ' CASE1 is 0 and CASE2 is True; VB's And on an Integer and a Boolean is bitwise, so 0
            ' And -1 is 0 (False) here and 0 And Not True is also 0. Only the third block, CASE1 =
            ' 0 And CASE2, holds, giving "40" in page mode or W 1 with h 0 otherwise.
            If CASE1 And CASE2 Then
                If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                    SoundString = CStr(56)
                Else
                    SoundString = SoundString & ChrW(27) & "W" & ChrW(1)
                    SoundString = SoundString & ChrW(27) & "h" & ChrW(1)
                End If
            End If
            If CASE1 And Not CASE2 Then
                If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                    SoundString = CStr(88)
                Else
                    SoundString = SoundString & ChrW(27) & "W" & ChrW(0)
                    SoundString = SoundString & ChrW(27) & "h" & ChrW(1)
                End If
            End If
            If CASE1 = 0 And CASE2 Then
                If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                    SoundString = CStr(40)
                Else
                    SoundString = SoundString & ChrW(27) & "W" & ChrW(1)
                    SoundString = SoundString & ChrW(27) & "h" & ChrW(0)
                End If
            End If
            If CASE1 = 0 And Not CASE2 Then
                If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                    SoundString = CStr(12)
                Else
                    SoundString = SoundString & ChrW(27) & "W" & ChrW(0)
                    SoundString = SoundString & ChrW(27) & "h" & ChrW(0)
                End If
            End If
            Return SoundString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrepPrinterHeaderFooterFontSize")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Page mode sends a single command carrying the count as a character code, then one line feed.
    ''' The other mode repeats the line feed lineFeeds times, so 3 gives three and 0 or a negative
    ''' count gives an empty string.
    ''' </summary>
    Public Shared Function RemotePrintLineFeeds(ByVal lPrinterId As Integer, ByVal lineFeeds As Integer) As String
        Try
            Dim tStr As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(lPrinterId) = LormeTia.Enums.ePrinterMode.ModePage Then
                tStr = ChrW(27) & "d" & ChrW(lineFeeds) & ChrW(10)
            Else
                For x As Integer = 1 To lineFeeds
                    tStr = tStr & ChrW(10)
                Next x
            End If
            Return tStr
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RemotePrintLineFeeds")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Prints an emphasised alert line such as the order notes. In page mode the "r" 1/0 pair is
    ''' added around the styled text and the font byte comes from PrepPrinterHeaderFooterFontSize as
    ''' for a header.
    ''' </summary>
    Public Shared Function PrintRemoteTicketAlert(ByVal strHeaderLine As String, ByVal printerId As Integer, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim strBlock As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                strBlock = strBlock & ChrW(27) & "a" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "r" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "!" & ChrW(PrepPrinterHeaderFooterFontSize(printerId, True, prnt))
                strBlock = strBlock & ChrW(29) & "b" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "E" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "G" & ChrW(1)
                strBlock = strBlock & strHeaderLine & ChrW(10)
                strBlock = strBlock & ChrW(29) & "b" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "E" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "G" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "r" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "a" & ChrW(0)
            Else
                ' Other mode appends no line feed after the text, so the caller must end the line;
                ' PrepTicketHeaderCallCenter appends ChrW(10) after calling this.
                strBlock = strBlock & ChrW(27) & ChrW(29) & "a" & ChrW(49)
                strBlock = strBlock & ChrW(27) & "W" & ChrW(1)
                strBlock = strBlock & strHeaderLine
                strBlock = strBlock & ChrW(27) & "W" & ChrW(0)
            End If
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteTicketAlert")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Prints trimmed text in a large style, used for the last three digits of the order id. Page
    ''' mode sets "!" 56, resets it with "!" 0 and then adds a blank line; the other mode puts a
    ''' line feed before the text as well as after it and resets W and h to 0.
    ''' </summary>
    Public Shared Function PrintRemoteBlockCenter(ByVal tStr As String, ByVal printerId As Integer) As String
        Try
            Dim strBlock As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(printerId) = LormeTia.Enums.ePrinterMode.ModePage Then
                strBlock = strBlock & ChrW(27) & "a" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "!" & ChrW(56)
                strBlock = strBlock & Trim(tStr) & ChrW(10)
                strBlock = strBlock & ChrW(27) & "!" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "a" & ChrW(0)
                strBlock = strBlock & ChrW(10)
            Else
                strBlock = ChrW(27) & ChrW(29) & "a" & ChrW(49)
                strBlock = strBlock & ChrW(10)
                strBlock = strBlock & ChrW(27) & "W" & ChrW(1)
                strBlock = strBlock & ChrW(27) & "h" & ChrW(1)
                strBlock = strBlock & Trim(tStr)
                strBlock = strBlock & ChrW(27) & "W" & ChrW(0)
                strBlock = strBlock & ChrW(27) & "h" & ChrW(0)
                strBlock = strBlock & ChrW(10)
            End If
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteBlockCenter")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Formats one menu item or modifier line. Items get a "(qty) " prefix, modifiers get a
    ''' four-space indent; the colour command is sent before the line and its off command after it,
    ''' keyed by PrintMenuItemRed for items and PrintOptionalRed for modifiers. Example: item, qty
    ''' "0.5", name "Fries*" prints "(1/2) Fries".
    ''' </summary>
    Public Shared Function PrintRemoteMenuItem(ByVal ItemQty As String, ByVal ItemName As String, ByVal bModifier As Boolean, ByVal PrinterId As Integer, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim PrintColor As String = String.Empty
            Dim strOrder As String = String.Empty
            Dim finalString As String = String.Empty
            ' The name is cleaned by CleanSpecialChars, then "·" is removed and "½" is replaced by
            ' the character with code 171; "*" is stripped after the quantity step.
            ItemName = CleanSpecialChars(ItemName)
            ItemName = ItemName.Replace("·", String.Empty)
            ItemName = ItemName.Replace("½", ChrW(171))
            For i As Integer = 1 To Len(ItemName)
            Next
            ' ItemQty is a String compared numerically, so "0.5" < 1 is true; a non-numeric
            ' quantity throws and the catch returns an empty line. Only the exact values 0.25,
            ' 0.33, 0.5 and 0.2 become fractions; any other value under 1, such as "0.75", prints
            ' as given.
            If ItemQty < 1 Then
                Select Case CDbl(ItemQty)


                    Case 0.25
                        ItemQty = "1/4"
                    Case 0.33
                        ItemQty = "1/3"

                    Case 0.5
                        ItemQty = "1/2"

                    Case 0.2
                        ItemQty = "1/5"
                End Select
            End If
            ItemName = ItemName.Replace("*", String.Empty)
            ' Page mode: the font function returns a numeric string that goes through ChrW after
            ' the "!" command, and colour uses "r" 1 and "r" 0.
            If ReceiptPrinter.PrepPrinterMode(PrinterId) = LormeTia.Enums.ePrinterMode.ModePage Then
                finalString = finalString & ChrW(27) & "a" & ChrW(0)
                If bModifier Then
                    If prnt.PrintOptionalRed Then
                        finalString = finalString & ChrW(27) & "r" & ChrW(1)
                    End If
                    ' Replace removes every "- " in the name, not only a leading one, so "- No
                    ' onion" prints as "    No onion".
                    ItemName = ItemName.Replace("- ", String.Empty)
                    ItemName = "    " & ItemName
                Else
                    ItemName = "(" & ItemQty & ") " & ItemName
                    If prnt.PrintMenuItemRed Then
                        finalString = finalString & ChrW(27) & "r" & ChrW(1)
                    End If
                End If
                If Not bModifier Then
                    finalString = finalString & ChrW(27) & "!" & ChrW(PrepPrinterMenuItemFont(PrinterId, prnt))
                Else
                    finalString = finalString & ChrW(27) & "!" & ChrW(PrepPrinterModifierFont(PrinterId, prnt))

                End If
                finalString = finalString & ItemName
                finalString = finalString & ChrW(10)
                ' Each off command repeats the exact condition that sent the matching on command,
                ' so colour set for this line is cleared before the next one.
                If bModifier And prnt.PrintOptionalRed Then finalString = finalString & ChrW(27) & "r" & ChrW(0)
                If Not bModifier And prnt.PrintMenuItemRed Then finalString = finalString & ChrW(27) & "r" & ChrW(0)
            Else

                ' Other mode: the font functions return command text that is inserted directly, W
                ' and h are reset to 0 after the name whichever style was set, and colour uses the
                ' "4"/"5" escape pair.
                finalString = finalString & ChrW(27) & ChrW(29) & "a" & ChrW(48)
                If bModifier Then
                    If prnt.PrintOptionalRed Then finalString = finalString & ChrW(27) & "4"
                    ItemName = ItemName.Replace("- ", String.Empty)
                    ItemName = "    " & ItemName
                Else
                    ItemName = "(" & ItemQty & ") " & ItemName
                    If prnt.PrintMenuItemRed Then finalString = finalString & ChrW(27) & "4"
                End If
                If Not bModifier Then
                    finalString = finalString & PrepPrinterMenuItemFont(PrinterId, prnt)
                Else
                    finalString = finalString & PrepPrinterModifierFont(PrinterId, prnt)
                End If
                finalString = finalString & ItemName
                finalString = finalString & ChrW(27) & "W" & ChrW(0)
                finalString = finalString & ChrW(27) & "h" & ChrW(0)
                finalString = finalString & ChrW(10)
                If bModifier And prnt.PrintOptionalRed Then finalString = finalString & ChrW(27) & "5"
                If Not bModifier And prnt.PrintMenuItemRed Then finalString = finalString & ChrW(27) & "5"
            End If
            Return finalString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRemoteMenuItem")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns "56" in page mode, for the caller to pass through ChrW, or the W 1 and h 1 commands
    ''' otherwise. On error it also returns "56", so a page-mode caller still gets a convertible
    ''' value.
    ''' </summary>
    Public Shared Function PrepPrinterMenuItemFont(ByVal PrinterId As Integer, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim finalString As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(PrinterId) = LormeTia.Enums.ePrinterMode.ModePage Then
                finalString = CStr(56)
            Else
                finalString = finalString & ChrW(27) & "W" & ChrW(1)
                finalString = finalString & ChrW(27) & "h" & ChrW(1)
            End If
            Return finalString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrepPrinterMenuItemFont")
            Return "56"
        End Try
    End Function
    ''' <summary>
    ''' Produces the same values as PrepPrinterMenuItemFont, so items and modifiers print at the
    ''' same size; on error it returns an empty string instead of "56".
    ''' </summary>
    Private Shared Function PrepPrinterModifierFont(ByVal PrinterId As Integer, ByVal prnt As PrepPrinterSettings) As String
        Try
            Dim finalString As String = String.Empty
            If ReceiptPrinter.PrepPrinterMode(PrinterId) = LormeTia.Enums.ePrinterMode.ModePage Then
                finalString = CStr(56)
            Else
                finalString = finalString & ChrW(27) & "W" & ChrW(1)
                finalString = finalString & ChrW(27) & "h" & ChrW(1)
            End If
            Return finalString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrepPrinterModifierFont")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the block printed after the items: optional customer information, then order type,
    ''' customer, table, server, guest count and printer name lines as flags allow, then the sent
    ''' time, a received-at-store line, an optional large order number, removed-item warnings and
    ''' bottom line feeds. Lines use bHeader False except the received line and the warnings.
    ''' </summary>
    Public Shared Function PrepTicketFooterCallCenter(ByVal oi As LormeTia.Ticket, ByVal printerId As Integer, ByVal prnt As PrepPrinterSettings, ByVal removedItemsOnly As Boolean, ByVal phoneFormatSettings As PhoneFormatSettings) As String
        Try
            Dim strBlock As String = String.Empty
            ' Customer lines print only when a customer detail record is linked (CustomerDetailsId
            ' > 0), but the trailing line feed is added whenever RemotePrintCustomerInfo is on.
            If prnt.RemotePrintCustomerInfo Then
                If oi.CustomerDetailsId > 0 Then
                    strBlock = strBlock & ChrW(10) & ChrW(10)
                    strBlock = strBlock & PrintRemoteHeaderFooter(prnt.CUSTOMERINFORMATION_TEXT, printerId, False, prnt)
                    strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.CleanNameAddress(oi.Customer.FullNameText), printerId, False, prnt)
                    If Len(oi.Customer.StreetNumberAndAddress) > 0 Then
                        strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.CleanNameAddress(oi.Customer.StreetNumberAndAddress), printerId, False, prnt)
                    End If
                    ' Street2 is read from the CustomerDetails entry whose id equals the ticket's
                    ' CustomerDetailsId; the same lookup runs again for the printed value.
                    If Len(Trim(oi.Customer.CustomerDetails.Where(Function(x) x.CustomerDetailsId = oi.CustomerDetailsId).FirstOrDefault().Street2)) > 0 Then
                        strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.CleanNameAddress(oi.Customer.CustomerDetails.Where(Function(x) x.CustomerDetailsId = oi.CustomerDetailsId).FirstOrDefault().Street2), printerId, False, prnt)
                    End If

                    If Len(oi.Customer.AdditionalNotes) > 0 Then
                        strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.CleanNameAddress(oi.Customer.AdditionalNotes), printerId, False, prnt)
                    End If

                    If oi.Customer.Email IsNot Nothing AndAlso oi.Customer.Email.Length > 0 Then strBlock = strBlock & PrintRemoteHeaderFooter(oi.Customer.Email, printerId, False, prnt)
                    ' Inside the customer block the phone line is always added, formatted by
                    ' _customerInfo.FormatPhoneCallerId with the given phoneFormatSettings.
                    strBlock = strBlock & PrintRemoteHeaderFooter(_customerInfo.FormatPhoneCallerId(oi.Customer.PhoneNumberFormatted, phoneFormatSettings), printerId, False, prnt)

                End If
                strBlock &= ChrW(10)
            End If
            If prnt.RemotePrintFooterOrderType Then
                ' Outside call-center mode the numeric order id follows the order type; in
                ' call-center mode the literal token "<PosOrderId>" goes there instead. The
                ' Replace collapses a doubled id: OrderTypeText "Pickup 1234" with OrderId 1234
                ' gives "Pickup 1234 1234", printed as "Pickup 1234".
                Dim msg = oi.OrderTypeText & " " & If(Not SettingsHelpers.StartupParameters.IsCallCenter(), CStr(oi.OrderId), "<PosOrderId>")
                msg = msg.Replace(oi.OrderId.ToString() & " " & oi.OrderId.ToString, oi.OrderId.ToString())
                strBlock &= PrintRemoteHeaderFooter(msg, printerId, False, prnt)
            End If

            If prnt.RemotePrinterFooterCustomerName AndAlso Len(oi.CustomerName) > 0 Then strBlock = strBlock & PrintRemoteHeaderFooter(prnt.CUSTOMER_TEXT & " " & oi.CustomerName, printerId, False, prnt)
            If prnt.RemotePrintFooterTableName AndAlso Len(oi.SeatingChartText) > 0 Then strBlock = strBlock & PrintRemoteHeaderFooter(prnt.TABLE_TEXT & " " & oi.SeatingChartText, printerId, False, prnt)
            ' In call-center mode the server line and the printer-name line below are left out
            ' whatever their flags say.
            If Not SettingsHelpers.StartupParameters.IsCallCenter() AndAlso prnt.RemotePrintFooterServerName Then strBlock = strBlock & PrintRemoteHeaderFooter(prnt.SERVER_TEXT & " " & oi.UserNameFirstLastInitial, printerId, False, prnt)
            ' The singular GUEST_TEXT is used only when Guests is exactly 1; 0 or 2 and above take
            ' GUESTS_TEXT.
            If prnt.RemotePrinterFooterTotalGuests Then strBlock &= PrintRemoteHeaderFooter(oi.Guests.ToString & " " & If(oi.Guests = 1, prnt.GUEST_TEXT, prnt.GUESTS_TEXT), printerId, False, prnt)
            If Not SettingsHelpers.StartupParameters.IsCallCenter() AndAlso prnt.RemotePrintFooterPrinterName Then strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.PrepPrinterName(printerId), printerId, False, prnt)
            ' The sent time always prints, formatted "h:mm tt ddd d MMM" in the current UI
            ' culture; the received line carries "<RECEIVED AT STORE />" as literal text in the
            ' returned block.
            strBlock = strBlock & PrintRemoteHeaderFooter("ENVIADA: " & Now.ToString("h:mm tt ddd d MMM", System.Globalization.CultureInfo.CurrentUICulture), printerId, False, prnt)
            strBlock = strBlock & PrintRemoteHeaderFooter("RECIBIDO EN TPV: <RECEIVED AT STORE />", printerId, True, prnt)
            strBlock = strBlock & ChrW(10)
            If Not SettingsHelpers.StartupParameters.IsCallCenter() Then
                If oi.OrderType.PrintLargeTicketIdAtBottom = True Then
                    ' Right takes the last three characters of the order id, so 12345 prints as
                    ' "345" and an id shorter than three digits prints whole.
                    strBlock &= PrintRemoteBlockCenter(Right(oi.OrderId, 3), printerId)
                End If
            End If


            ' The removed-item warnings also print in PrepTicketHeaderCallCenter, so such a ticket
            ' carries them at both ends.
            If removedItemsOnly Then
                strBlock = strBlock & PrintRemoteHeaderFooter("     !!!" & prnt.REMOVEITEM_TEXT & "!!!", printerId, True, prnt)
                strBlock = strBlock & PrintRemoteHeaderFooter("     !!!" & prnt.DONOTMAKE_TEXT & "!!!", printerId, True, prnt)
            End If
            strBlock = strBlock & ChrW(10)
            ' Adds RemoteLineFeedsBottom line feeds after the fixed one; a value of 0 adds none.
            For iLine As Integer = 0 To prnt.RemoteLineFeedsBottom - 1
                strBlock = strBlock & ChrW(10)
            Next
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrepTicketFooterCallCenter")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the block printed before the items: top line feeds, a call-center banner,
    ''' removed-item and delayed-order warnings, order notes, web-order and bar-tab markers, then
    ''' order type, customer, table, server, guest count, printer name and time lines as flags
    ''' allow, ending with one line feed. Every line passes bHeader True.
    ''' </summary>
    Public Shared Function PrepTicketHeaderCallCenter(ByVal oi As LormeTia.Ticket, ByVal PrinterId As Integer, ByVal prnt As PrepPrinterSettings, ByVal RemovedItemsOnly As Boolean) As String
        Try
            Dim strBlock As String = String.Empty
            Dim tStr As String = String.Empty
            ' RemoteLineFeedsTop is checked here, so 0 or a negative value adds nothing at the
            ' top.
            If prnt.RemoteLineFeedsTop > 0 Then strBlock &= RemotePrintLineFeeds(PrinterId, prnt.RemoteLineFeedsTop)
            If SettingsHelpers.StartupParameters.IsCallCenter Then
                strBlock &= PrintRemoteHeaderFooter("CALL CENTER", PrinterId, True, prnt)
            End If
            If RemovedItemsOnly Then
                strBlock = strBlock & PrintRemoteHeaderFooter("     !!!" & prnt.REMOVEITEM_TEXT & "!!!", PrinterId, True, prnt)
                strBlock = strBlock & PrintRemoteHeaderFooter("     !!!" & prnt.DONOTMAKE_TEXT & "!!!", PrinterId, True, prnt) & ChrW(10)
            End If
            ' A delayed order prints its marker line before and after the start line; tStr holds
            ' DelayOrderDateTime as text for that line.
            If oi.DelayOrder = True Then
                strBlock = strBlock & PrintRemoteHeaderFooter("    **" & prnt.DELAYORDER_TEXT & "**", PrinterId, True, prnt)
                tStr = oi.DelayOrderDateTime
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.START_TEXT & " " & tStr, PrinterId, True, prnt)
                strBlock = strBlock & PrintRemoteHeaderFooter("    **" & prnt.DELAYORDER_TEXT & "**", PrinterId, True, prnt) & ChrW(10)
            End If
            ' Notes that are not blank after trimming print under a titled line through
            ' PrintRemoteTicketAlert; the ChrW(10) appended after it ends the alert line in the
            ' other mode, and one more line feed follows for spacing.
            If Len(Trim(oi.Notes)) > 0 Then
                strBlock = strBlock & ChrW(10) & PrintRemoteHeaderFooter("**    " & prnt.ORDERNOTES_TEXT & "    **", PrinterId, True, prnt)
                strBlock = strBlock & PrintRemoteTicketAlert(Trim(oi.Notes), PrinterId, prnt) & ChrW(10)
                strBlock = strBlock & ChrW(10)
            End If
            If oi.WebOrderId > 0 Then
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.WEBORDER_TEXT, PrinterId, True, prnt)
            End If
            ' Each link (tab id, tab object, customer name, trimmed length) is checked before the
            ' name is read, so a missing tab or blank name skips the line.
            If prnt.RemotePrintBarTabName AndAlso oi.BarTabId > 0 AndAlso Not IsNothing(oi.BarTab) AndAlso Not IsNothing(oi.BarTab.CustomerName) AndAlso Len(Trim(oi.BarTab.CustomerName)) > 0 Then
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.BARTAB_TEXT & " " & oi.BarTab.CustomerName, PrinterId, True, prnt)
            End If
            If prnt.RemotePrinterHeaderOrderType Then
                Dim msg = oi.OrderTypeText & " " & If(Not SettingsHelpers.StartupParameters.IsCallCenter(), CStr(oi.OrderId), "<PosOrderId>")
                ' Collapses a doubled order id the same way as the footer's order-type line.
                msg = msg.Replace(oi.OrderId & " " & oi.OrderId, oi.OrderId)
                strBlock &= PrintRemoteHeaderFooter(msg, PrinterId, True, prnt)
            End If
            If prnt.RemotePrinterHeaderCustomerName AndAlso Len(oi.CustomerName) > 0 Then
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.CUSTOMER_TEXT & " " & oi.CustomerName, PrinterId, True, prnt)
            End If
            If prnt.RemotePrinterHeaderTableName AndAlso Len(oi.SeatingChartText) > 0 Then
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.TABLE_TEXT & " " & oi.SeatingChartText, PrinterId, True, prnt)
            End If
            If Not SettingsHelpers.StartupParameters.IsCallCenter() AndAlso prnt.RemotePrinterHeaderServerName Then
                strBlock = strBlock & PrintRemoteHeaderFooter(prnt.SERVER_TEXT & " " & oi.UserNameFirstLastInitial, PrinterId, True, prnt)
            End If
            If prnt.RemotePrinterHeaderTotalGuests Then
                strBlock &= PrintRemoteHeaderFooter(oi.Guests.ToString & " " & If(oi.Guests = 1, prnt.GUEST_TEXT, prnt.GUESTS_TEXT), PrinterId, True, prnt)
            End If
            If Not SettingsHelpers.StartupParameters.IsCallCenter() AndAlso prnt.RemotePrinterHeaderPrinterName Then
                strBlock = strBlock & PrintRemoteHeaderFooter(PrepPrinterHelpers.PrepPrinterName(PrinterId), PrinterId, True, prnt)
            End If
            If prnt.RemotePrintHeaderTime Then strBlock = strBlock & PrintRemoteHeaderFooter(Now.ToString("h:mm tt ddd d MMM", System.Globalization.CultureInfo.CurrentUICulture), PrinterId, True, prnt)
            ' Non-empty Notes are printed again here as a plain, untrimmed header line, in
            ' addition to the alert block above when they are not blank.
            If oi.Notes IsNot Nothing AndAlso oi.Notes.Length > 0 Then strBlock = strBlock & PrintRemoteHeaderFooter(oi.Notes, PrinterId, True, prnt)
            strBlock = strBlock & ChrW(10)
            Return strBlock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrepTicketHeaderCallCenter")
            Return String.Empty
        End Try
    End Function
#End Region
End Class
