' Turns an order's guest checks into stored prep tickets, one per prep printer. A first pass picks
' the items to print and copies them into flat lists, one entry per routed printer; each item's
' printer string has a "1" in the position of every printer it goes to. A second pass builds, for
' each printer 1 to 12, the item lines grouped by guest and wraps them with PrepTicketHeader and
' PrepTicketFooter. A third pass saves each non-empty ticket through SavePrepTicket, and the label
' list goes to label printing. When remote display is enabled, every printed line is also sent to
' PrepPrinterRemoteDisplay.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer
        ''' <summary>
        ''' Returns True only when every non-empty ticket was saved; any exception in building them
        ''' is logged and gives False. OrderInfo, its Customer and its OrderType are read without
        ''' null checks.
        ''' </summary>
        Public Shared Async Function PrintPrepTickets(prepTicketsDTO As PrintPrepTicketsDTO) As Task(Of Boolean)
            Try
                Dim prepPrinterOrderItems As New List(Of PrepPrinterOrderItem)
                Dim _prepPrinterOrderItemsForLabels As New List(Of PrepPrinterOrderItem)

                ' Set during the first pass, which finishes before any remote display call, so
                ' every display call receives the value for the whole order.
                Dim _hasReprintableItems As Boolean = False

                ' Nothing becomes empty text so the later Len, CleanNameAddress and Replace calls
                ' on the name and phone work.
                If prepTicketsDTO.OrderInfo.Customer.FullNameText Is Nothing Then prepTicketsDTO.OrderInfo.Customer.FullNameText = String.Empty
                If prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted Is Nothing Then prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted = String.Empty

                For Each gc In prepTicketsDTO.GuestCheck
                    For Each itm In gc.OrderItems

                        If itm.ItemStatusID = eKitchenDisplayStatus.Reprints Then _hasReprintableItems = True

                        ' In removed-items mode only VoidSent items qualify; otherwise only Sent
                        ' items do.
                        Dim _status As Boolean? = (itm.ItemStatusID = If(prepTicketsDTO.RemovedItemsOnly, eKitchenDisplayStatus.VoidSent, eKitchenDisplayStatus.Sent))

                        ' Reprints count only when the ticket is not for removed items.
                        Dim _reprint As Boolean? = (itm.ItemStatusID = eKitchenDisplayStatus.Reprints AndAlso Not prepTicketsDTO.RemovedItemsOnly)

                        Dim _addPrepQty As Boolean? = (itm.AddRoundPrepPrintQty > 0)

                        ' An item is printed when its status matches, or when it is a reprint with
                        ' a positive AddRoundPrepPrintQty; a reprint whose AddRoundPrepPrintQty is
                        ' 0 is skipped.
                        Dim _printLabel As Boolean? = (_status OrElse (_reprint AndAlso _addPrepQty))

                        'Check if button push to print on this printer
                        If _printLabel Then

                            ' Labels are never made for removed items; the Contains check avoids
                            ' scanning positions 1 to 5 when no label printer is flagged.
                            If itm.LabelPrinterString.Contains("1") And Not prepTicketsDTO.RemovedItemsOnly Then
                                For cprinter = 1 To 5
                                    If PrinterStringFindPrinter(cprinter, itm.LabelPrinterString) Then
                                        Dim _prepOI As New PrepPrinterOrderItem
                                        _prepOI.PrinterId = cprinter
                                        _prepOI.GuestID = gc.GuestID
                                        _prepOI.GuestName = gc.GuestName
                                        With _prepOI
                                            ' A positive AddRoundPrepPrintQty replaces the ordered
                                            ' quantity, so a reprint prints only the added amount.
                                            .ItemQty = If(itm.AddRoundPrepPrintQty > 0, itm.AddRoundPrepPrintQty, itm.Qty)
                                            .ItemName = itm.ItemName
                                            .ItemName = .ItemName.Replace("½", ChrW(171))
                                            .ItemName = itm.ItemName
                                            .ItemPrice = itm.PriceTotal
                                            .ItemId = itm.ItemId.GetValueOrDefault
                                            .ItemTypeId = itm.ItemType
                                            .ItemNotes = itm.ItemNotes
                                            .TicketDetailsID = itm.TicketDetailsId

                                            'Add Modifiers
                                            If itm.Modifiers IsNot Nothing Then
                                                For Each modItem In itm.Modifiers
                                                    ' The list is created on the first modifier, so an
                                                    ' empty Modifiers collection leaves it Nothing, and
                                                    ' the printing loop checks for that.
                                                    If _prepOI.Modifiers Is Nothing Then _prepOI.Modifiers = New List(Of PrepPrinterOrderItemModifiers)
                                                    Dim _orderItemModifier As New PrepPrinterOrderItemModifiers
                                                    With _orderItemModifier
                                                        .ItemName = modItem.ItemName
                                                        .ItemPrice = modItem.PriceTotal
                                                    End With
                                                    _prepOI.Modifiers.Add(_orderItemModifier)
                                                Next
                                            End If
                                        End With
                                        ' One label entry is added for each label printer flagged
                                        ' on the item.
                                        _prepPrinterOrderItemsForLabels.Add(_prepOI)
                                    End If
                                Next
                            End If

                            ' Positions past the end of the string read as empty text in
                            ' PrinterStringFindPrinter, so they count as not routed.
                            If itm.PrepPrinterString.Contains("1") Then
                                For ctmp = 1 To 12
                                    If PrinterStringFindPrinter(ctmp, itm.PrepPrinterString) Then
                                        Dim _orderItem As New PrepPrinterOrderItem
                                        With _orderItem
                                            .PrinterId = ctmp
                                            .GuestID = gc.GuestID
                                            ' Web orders use the guest name stored on the item
                                            ' rather than the guest check's name.
                                            .GuestName = If(prepTicketsDTO.OrderInfo.WebOrderId = 0, gc.GuestName, itm.GuestName)
                                            .ItemQty = If(itm.AddRoundPrepPrintQty > 0, itm.AddRoundPrepPrintQty, itm.Qty)
                                            .ItemName = itm.PrepText
                                            .ItemName = .ItemName.Replace("½", ChrW(171))
                                            ' Items priced by weight get their weight suffix in
                                            ' front of the name.
                                            If itm.PriceByWeight Then .ItemName = itm.WeightSuffix & " " & .ItemName
                                            .ItemPrice = itm.PriceTotal
                                            .ItemId = itm.ItemId
                                            .ItemTypeId = itm.ItemType
                                            .ItemNotes = itm.ItemNotes
                                            .TicketDetailsID = itm.TicketDetailsId

                                            'Add Modifiers
                                            If itm.Modifiers IsNot Nothing Then
                                                For Each modItem In itm.Modifiers
                                                    If _orderItem.Modifiers Is Nothing Then _orderItem.Modifiers = New List(Of PrepPrinterOrderItemModifiers)
                                                    Dim _orderItemModifier As New PrepPrinterOrderItemModifiers
                                                    With _orderItemModifier
                                                        .ItemName = modItem.PrepText
                                                        .ItemName = .ItemName.Replace("½", ChrW(171))
                                                        .ItemPrice = modItem.PriceTotal
                                                    End With
                                                    _orderItem.Modifiers.Add(_orderItemModifier)
                                                Next
                                            End If
                                        End With
                                        ' One entry is added per routed prep printer, so an item
                                        ' sent to two printers appears twice with different
                                        ' PrinterId values.
                                        prepPrinterOrderItems.Add(_orderItem)
                                    End If
                                Next
                            End If

                        End If
                    Next
                Next

                'Get Max Guests
                Dim maxGuests = (From lst In prepPrinterOrderItems Order By lst.GuestID Descending Select lst.GuestID).FirstOrDefault

                'Itterate through printers (1-12)
                Dim prepTickets(12) As String

                ' Slot 0 of prepTickets is never used; printers are numbered from 1.
                For cprinter As Integer = 1 To 12
                    Dim prepTicketString = String.Empty
                    Dim _displayName = String.Empty
                    Dim _displayPhone = String.Empty

                    ' The display name is the table when the order type shows rooms and seating
                    ' text is present, otherwise the customer name and phone, otherwise the bar
                    ' tab name. A name or phone of one character or less is shown as "-".
                    If prepTicketsDTO.OrderInfo.OrderType.ShowRooms AndAlso Len(Trim(prepTicketsDTO.OrderInfo.SeatingChartText)) > 0 Then
                        _displayName = prepTicketsDTO.PrepPrinterSettings.TABLE_TEXT & " " & prepTicketsDTO.OrderInfo.SeatingChartText
                    ElseIf prepTicketsDTO.OrderInfo.OrderType.ShowPhoneNumber Then
                        _displayName = If(Len(prepTicketsDTO.OrderInfo.Customer.FullNameText) > 1, CleanNameAddress(prepTicketsDTO.OrderInfo.Customer.FullNameText), "-")
                        _displayPhone = If(Len(prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted) > 1, prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted, "-")
                    ElseIf prepTicketsDTO.OrderInfo.BarTab.BarTabId > 0 Then
                        _displayName = If(Len(prepTicketsDTO.OrderInfo.BarTab.CustomerName) > 0, prepTicketsDTO.PrepPrinterSettings.BARTAB_TEXT & " " & prepTicketsDTO.OrderInfo.BarTab.CustomerName, "-")
                    End If

                    ' maxGuests is the highest GuestID among the prep entries, so with no entries
                    ' it is 0 and nothing runs; entries with GuestID below 1 produce no lines.
                    For cguest As Integer = 1 To maxGuests
                        Dim PrepTicketGuestItms = From alst In prepPrinterOrderItems Where alst.GuestID = cguest And alst.PrinterId = cprinter

                        ' Limits the guest header to one per guest on each printer.
                        Dim _printedGuest As Boolean = False
                        For Each itm In PrepTicketGuestItms
                            Dim _prepItemname = Dec("2EC.2F7.34F.365.160.3B2.2F7.386.391.323.365.35A")
                            'Print guest name before the first item
                            If (prepTicketsDTO.PrepPrinterSettings.RemotePrintGuestId AndAlso Not _printedGuest AndAlso prepTicketsDTO.OrderInfo.OrderType.ShowGuestSelect) OrElse (prepTicketsDTO.OrderInfo.WebOrderId > 0 AndAlso Len(itm.GuestName) > 0) Then
                                ' For web orders with a guest name the second condition does not
                                ' check _printedGuest, so the guest header is repeated before each
                                ' of that guest's items.
                                Dim _guestString = PrintRemoteGuest(cguest, itm.GuestName, itm.PrinterId, prepTicketsDTO.PrepPrinterSettings)
                                prepTicketString &= _guestString
                                _printedGuest = True
                            End If
                            ' The item quantity is passed as text and isModifier is False, so the
                            ' line gets the "(qty) " prefix.
                            prepTicketString &= PrintRemoteMenuItem(itm.ItemQty.ToString, _prepItemname, False, itm.PrinterId, prepTicketsDTO.PrepPrinterSettings)

                            If prepTicketsDTO.PrepPrinterSettings.RemoteDisplayEnabled Then
                                ' Each display call is awaited before the next line is built, so
                                ' the display receives lines in ticket order.
                                Await PrepPrinterRemoteDisplay.RemoteDisplayMenuItem(CInt(itm.ItemQty), _prepItemname, False, cprinter, prepTicketsDTO.OrderInfo.OrderId.GetValueOrDefault, prepTicketsDTO.OrderInfo.Notes, prepTicketsDTO.OrderInfo.OrderTypeId.GetValueOrDefault, itm.GuestID, itm.ItemId, itm.ItemTypeId,
                                                                                itm.TicketDetailsID, itm.ItemPrice, _displayName, _displayPhone,
                                                                                prepTicketsDTO.OrderInfo.TimeDateStamp.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrder.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrderDateTime.GetValueOrDefault, _hasReprintableItems, prepTicketsDTO.RemovedItemsOnly, prepTicketsDTO.OrderInfo.UserId.GetValueOrDefault)
                            End If

                            'item notes
                            If Len(itm.ItemNotes) > 0 Then
                                'Menu Item
                                prepTicketString &= PrintRemoteMenuItem(1, itm.ItemNotes, True, itm.PrinterId, prepTicketsDTO.PrepPrinterSettings)

                                ' Note lines send the customer's cleaned name and phone to the
                                ' display instead of the table or bar tab name chosen above.
                                If prepTicketsDTO.PrepPrinterSettings.RemoteDisplayEnabled Then
                                    Await PrepPrinterRemoteDisplay.RemoteDisplayMenuItem(CInt(itm.ItemQty), itm.ItemNotes, True, cprinter, prepTicketsDTO.OrderInfo.OrderId.GetValueOrDefault, prepTicketsDTO.OrderInfo.Notes, prepTicketsDTO.OrderInfo.OrderTypeId.GetValueOrDefault, itm.GuestID, itm.ItemId, itm.ItemTypeId,
                                                                                    itm.TicketDetailsID, itm.ItemPrice, CleanNameAddress(prepTicketsDTO.OrderInfo.Customer.FullNameText), prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted,
                                                                                    prepTicketsDTO.OrderInfo.TimeDateStamp.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrder.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrderDateTime.GetValueOrDefault, _hasReprintableItems, prepTicketsDTO.RemovedItemsOnly, prepTicketsDTO.OrderInfo.UserId.GetValueOrDefault)
                                End If
                            End If

                            'Print Modifiers
                            If itm.Modifiers IsNot Nothing Then
                                ' Every modifier is printed as a modifier line under its item, so
                                ' the quantity passed is not shown.
                                For Each modItem In itm.Modifiers
                                    _prepItemname = Dec("2EC.2F7.34F.365.160.3B2.2F7.386.391.323.365.35A")
                                    _prepItemname = mMiscFunctions.CleanSpecialChars(_prepItemname)

                                    prepTicketString &= PrintRemoteMenuItem(itm.ItemQty.ToString, _prepItemname, True, itm.PrinterId, prepTicketsDTO.PrepPrinterSettings)

                                    If prepTicketsDTO.PrepPrinterSettings.RemoteDisplayEnabled Then
                                        ' The display gets the modifier's own TicketDetailsID and
                                        ' price, with the parent item's ids.
                                        Await PrepPrinterRemoteDisplay.RemoteDisplayMenuItem(CInt(itm.ItemQty), _prepItemname, True, cprinter, prepTicketsDTO.OrderInfo.OrderId.GetValueOrDefault, prepTicketsDTO.OrderInfo.Notes, prepTicketsDTO.OrderInfo.OrderTypeId.GetValueOrDefault, itm.GuestID, itm.ItemId, itm.ItemTypeId,
                                                                                        modItem.TicketDetailsID, modItem.ItemPrice, CleanNameAddress(prepTicketsDTO.OrderInfo.Customer.FullNameText), prepTicketsDTO.OrderInfo.Customer.PhoneNumberFormatted,
                                                                                        prepTicketsDTO.OrderInfo.TimeDateStamp.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrder.GetValueOrDefault, prepTicketsDTO.OrderInfo.DelayOrderDateTime.GetValueOrDefault, _hasReprintableItems, prepTicketsDTO.RemovedItemsOnly, prepTicketsDTO.OrderInfo.UserId.GetValueOrDefault)
                                    End If
                                Next
                            End If

                            ' Adds the separator after each item with its notes and modifiers; it
                            ' is empty when both line settings are off.
                            prepTicketString &= PrintRemoteLine(itm.PrinterId, prepTicketsDTO.PrepPrinterSettings)
                        Next
                    Next

                    ' A printer with no lines keeps a Nothing slot, so it gets no ticket and the
                    ' save loop skips it.
                    If prepTicketString.Length > 0 Then
                        ' Header, item lines and footer are joined in that order into one string
                        ' per printer.
                        prepTickets(cprinter) = PrepTicketHeader(prepTicketsDTO.OrderInfo, cprinter, prepTicketsDTO.RemovedItemsOnly, prepTicketsDTO.PrepPrinterSettings) &
                                                prepTicketString &
                                                PrepTicketFooter(prepTicketsDTO.OrderInfo, cprinter, prepTicketsDTO.RemovedItemsOnly, prepTicketsDTO.PhoneFormatSettings, prepTicketsDTO.PrepPrinterSettings)
                    End If

                Next

                'Save Prep Tickets
                Dim _allSaved As Boolean = True
                ' Tickets are saved one at a time; a failed save does not stop the rest, it only
                ' makes the method return False.
                For cprinter = 1 To 12
                    If prepTickets(cprinter) IsNot Nothing Then
                        If Not (Await SavePrepTicket(prepTicketsDTO.OrderInfo.OrderId.GetValueOrDefault, prepTickets(cprinter), cprinter)) Then _allSaved = False
                    End If
                Next

                'Save labels
                If prepTicketsDTO.OrderInfo.OrderType.PrintLabels Then Await _labelPrint.SaveLabels(prepTicketsDTO.OrderInfo, prepTicketsDTO.LabelPrinterSettings, prepTicketsDTO.LabelPrinterDeviceSettings, _prepPrinterOrderItemsForLabels)

                ' Label saving does not change the result, which reports only prep ticket saves.
                Return _allSaved

            Catch ex As Exception
                ' Tickets already saved before the exception stay in the database.
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds one unprinted, unsynced PrepTicket row stamped with the current time and a new
        ''' RowGuid. It uses its own context and returns False, after logging, when the save throws.
        ''' </summary>
        Public Shared Async Function SavePrepTicket(orderId As Integer, prepText As String, prepPrinterId As Integer) As Task(Of Boolean)
            Try

                ' Using disposes the context after each ticket, so calls share no tracked state.
                Using db = New AppDBContext
                    db.PrepTickets.Add(New PrepTicket With {
                                             .TimeDateStamp = Now,
                                             .TicketId = orderId,
                                             .PrepPrinterId = prepPrinterId,
                                             .PrepText = prepText,
                                             .IsPrinted = False,
                                             .IsSynced = False,
                                             .RowGuid = Guid.NewGuid
                                       })
                    ' The method finishes only after the row is committed, so a True result means
                    ' the row is stored.
                    Await db.SaveChangesAsync()
                End Using

                Return True

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
