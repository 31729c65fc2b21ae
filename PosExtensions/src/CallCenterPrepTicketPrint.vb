' Builds kitchen prep tickets for call-center orders, stores or returns them, and handles reprints
' and log inserts. PrintPrepTickets walks each guest check's items, keeps the newly added or
' cancelled ones, and copies each into one record per prep printer slot it is routed to. Item and
' modifier names are encrypted with a key produced by Dec. The records are then grouped by printer
' and guest into text wrapped in a header and footer. Agent callers get these texts back, while
' other callers have each one inserted into PrepTicketLog through SavePrepTicketLogCallCenter;
' ReprintPrepTickets resends or flags stored tickets, and every method catches its exceptions and
' reports them to ErrorLog.WriteErrorLog.
Imports Microsoft.VisualBasic
Imports LormeTia
Imports SettingsHelpers
Public Class CallCenterPrepTicketPrint
#Region "Enc/Decryption"
    ''' <summary>
    ''' Splits the input on dots, parses each piece as a hexadecimal number, divides it by 11, and
    ''' appends the resulting character code, keeping the pieces' order. The division is floating
    ''' point, so a value that is not a multiple of 11 is rounded to a whole code when it is passed
    ''' to ChrW. If any piece fails to parse or convert, the error is logged and the input string is
    ''' returned unchanged.
    ''' </summary>
    Private Function Dec(strdata As String) As String
        Try


            Dim arr() As String = Nothing

            arr = Split(strdata, ".")

            Dim decString As String = Nothing

            For i = LBound(arr) To UBound(arr)
                decString = decString & ChrW(CInt("&h" & arr(i)) / 11)
            Next

            Return decString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(Dec))
        End Try
        Return strdata
    End Function
#End Region
    ''' <summary>
    ''' Expects orderInfo.Customer to be set, because its fields are read and may be overwritten
    ''' before anything else runs. It returns a list with one entry per printer only when isAgent is
    ''' True. Otherwise the tickets are written to the log and an empty list is returned.
    ''' </summary>
    Public Async Function PrintPrepTickets(orderInfo As Ticket, guestCheck As IEnumerable(Of GuestCheck), prnt As PrepPrinterSettings, lblPrnt As LabelPrinterSettings, labelTemplate As String, vatTax As Boolean, removedItemsOnly As Boolean, isTablet As Boolean, phoneFormatSettings As PhoneFormatSettings, isAgent As Boolean) As Task(Of List(Of CallCenterPrepTicketInfo))
        Try


            Dim guestPrepOrder As New List(Of PrepPrinterOrderItem)
            Dim itm As PrepPrinterOrderItem
            Dim mods As PrepPrinterOrderItemModifiers

            Dim guestopLabelPrintItems As New List(Of PrepPrinterOrderItem)
            Dim itmopLabel As PrepPrinterOrderItem
            Dim modsopLabel As PrepPrinterOrderItemModifiers

            Dim isCancelled As Boolean = False
            Dim cancelText As String = String.Empty

            ' Missing name and phone text are replaced with empty strings directly on the caller's
            ' Ticket, so the change remains visible after the call.
            If orderInfo.Customer.FullNameText Is Nothing Then
                orderInfo.Customer.FullNameText = String.Empty
            End If

            If orderInfo.Customer.PhoneNumberFormatted Is Nothing Then
                orderInfo.Customer.PhoneNumberFormatted = String.Empty
            End If

            If (True) Then
                For Each chk In guestCheck
                    For Each itemsToPrint In chk.OrderItems
                        ' Which items print depends on removedItemsOnly. When it is True, only
                        ' items with status eCancel are taken. When it is False, items with status
                        ' eCancelled are taken, and so are eNone items that have a positive
                        ' AddRoundPrepPrintQty. For example, a normal run skips an eNone item
                        ' whose added-round quantity is 0.
                        Dim fullPrint As Boolean = (itemsToPrint.ItemStatusID = TicketsItemStatus.eReadyServe)
                        Dim isCancelledItem = (itemsToPrint.ItemStatusID = If(removedItemsOnly, TicketsItemStatus.eCancel, TicketsItemStatus.eCancelled))
                        Dim fullPrintReady = If(removedItemsOnly, False, (itemsToPrint.ItemStatusID = TicketsItemStatus.eNone))
                        Dim isAdded = (itemsToPrint.AddRoundPrepPrintQty > 0)
                        Dim printIt = fullPrintReady AndAlso isAdded
                        If isCancelledItem OrElse printIt Then
                            If itemsToPrint.LabelPrinterString.Contains("1") And removedItemsOnly = False Then
                                For lp = 1 To 5
                                    If PrepPrinterHelpers.LabelPrinterStringFindPrinter(lp, itemsToPrint.LabelPrinterString) Then
                                        itmopLabel = New PrepPrinterOrderItem
                                        itmopLabel.PrinterId = lp
                                        itmopLabel.GuestID = chk.GuestID
                                        itmopLabel.GuestName = chk.GuestName
                                        itmopLabel.ItemQty = If(itemsToPrint.AddRoundPrepPrintQty > 0, itemsToPrint.AddRoundPrepPrintQty, itemsToPrint.Qty)
                                        itmopLabel.ItemName = itemsToPrint.ItemName
                                        itmopLabel.ItemName = itmopLabel.ItemName.Replace("½", ChrW(171))
                                        itmopLabel.ItemName = itemsToPrint.ItemName
                                        itmopLabel.ItemPrice = itemsToPrint.PriceTotal
                                        itmopLabel.ItemId = itemsToPrint.ItemId.GetValueOrDefault
                                        itmopLabel.ItemTypeId = itemsToPrint.ItemType
                                        itmopLabel.ItemNotes = itemsToPrint.ItemNotes
                                        itmopLabel.TicketDetailsID = itemsToPrint.TicketDetailsId

                                        If Not itemsToPrint.Modifiers Is Nothing Then
                                            For Each mdts In itemsToPrint.Modifiers
                                                If itmopLabel.Modifiers Is Nothing Then
                                                    itmopLabel.Modifiers = New List(Of PrepPrinterOrderItemModifiers)
                                                End If
                                                modsopLabel = New PrepPrinterOrderItemModifiers
                                                modsopLabel.ItemName = mdts.ItemName
                                                modsopLabel.ItemPrice = mdts.PriceTotal
                                                itmopLabel.Modifiers.Add(modsopLabel)
                                            Next
                                        End If

                                        guestopLabelPrintItems.Add(itmopLabel)
                                    End If
                                Next
                            End If

                            ' The ten printer slots are tested with PrepPrinterStringFindPrinter
                            ' only when the routing string contains a "1". Each slot it accepts
                            ' gets its own copy of the item, so one item can appear on several
                            ' printers.
                            If itemsToPrint.PrepPrinterString.Contains("1") Then
                                For pp = 1 To 10
                                    If PrepPrinterHelpers.PrepPrinterStringFindPrinter(pp, itemsToPrint.PrepPrinterString) Then
                                        itm = New PrepPrinterOrderItem
                                        With itm
                                            .PrinterId = pp
                                            .GuestID = chk.GuestID
                                            ' Web orders (a nonzero WebOrderId) take the guest
                                            ' name from the item itself; all other orders use the
                                            ' check's guest name.
                                            .GuestName = If(orderInfo.WebOrderId = 0, chk.GuestName, itemsToPrint.GuestName)
                                            ' The quantity from the current round wins over the
                                            ' full quantity. For example, with Qty 3 and
                                            ' AddRoundPrepPrintQty 1, the ticket shows 1.
                                            .ItemQty = If(itemsToPrint.AddRoundPrepPrintQty > 0, itemsToPrint.AddRoundPrepPrintQty, itemsToPrint.Qty)
                                            .ItemName = itemsToPrint.PrepText
                                            .ItemName = .ItemName.Replace("½", ChrW(171))
                                            ' The name is encrypted after the ½ substitution,
                                            ' using the same Dec-derived key as the modifier names
                                            ' below.
                                            .ItemName = mRijndaelEncryptUTF8.EncryptString128Bit(.ItemName, Dec("386.2F7.30D.323.391.39C.2F7.386.2F7.2EC"))
                                            ' The weight suffix is added after encryption, so it
                                            ' stays readable in front of the encrypted name.
                                            If itemsToPrint.PriceByWeight Then
                                                .ItemName = $"{itemsToPrint.WeightSuffix} {.ItemName}"
                                            End If
                                            .ItemPrice = itemsToPrint.PriceTotal
                                            .ItemId = itemsToPrint.ItemId.GetValueOrDefault
                                            .ItemTypeId = itemsToPrint.ItemType
                                            .ItemNotes = itemsToPrint.ItemNotes
                                            .TicketDetailsID = itemsToPrint.TicketDetailsId

                                            If Not itemsToPrint.Modifiers Is Nothing Then
                                                For Each mdts In itemsToPrint.Modifiers
                                                    If itm.Modifiers Is Nothing Then
                                                        itm.Modifiers = New List(Of PrepPrinterOrderItemModifiers)
                                                    End If
                                                    mods = New PrepPrinterOrderItemModifiers
                                                    With mods
                                                        ' The modifier name comes from PrepText first, then
                                                        ' ItemName, and finally the literal "Modifier Name
                                                        ' Error", so the Replace call never runs on Nothing.
                                                        .ItemName = If(mdts.PrepText IsNot Nothing, mdts.PrepText, If(mdts.ItemName IsNot Nothing, mdts.ItemName, "Modifier Name Error"))
                                                        .ItemName = .ItemName.Replace("½", ChrW(171))
                                                        .ItemName = mRijndaelEncryptUTF8.EncryptString128Bit(.ItemName, Dec("386.2F7.30D.323.391.39C.2F7.386.2F7.2EC"))
                                                        .ItemPrice = mdts.PriceTotal
                                                    End With
                                                    itm.Modifiers.Add(mods)
                                                Next
                                            End If

                                        End With
                                        guestPrepOrder.Add(itm)
                                    End If
                                Next

                            End If

                        End If
                    Next
                Next
            End If

            ' This is the highest GuestID among the prep records, or 0 when there are none. It
            ' sets the upper bound of the guest loop below.
            Dim orderBy = guestPrepOrder.OrderByDescending(Function(x) x.GuestID).Select(Function(x) x.GuestID).FirstOrDefault

            ' Indexed by printer id from 1 to 10; element 0 is never filled.
            Dim groups(10) As String
            Dim oneSpace As String = String.Empty
            For pps = 1 To 10
                Dim ppStr As String = String.Empty
                Dim header As String = String.Empty
                Dim cancelHeader As String = String.Empty

                If orderInfo.OrderType.ShowRooms AndAlso Len(Trim(orderInfo.SeatingChartText)) > 0 Then
                    Dim table As String = prnt.TABLE_TEXT & " " & orderInfo.SeatingChartText
                ElseIf orderInfo.OrderType.ShowPhoneNumber Then
                    If Len(orderInfo.Customer.FullNameText) > 1 Then
                        Dim custAddr As String = PrepPrinterHelpers.CleanNameAddress(orderInfo.Customer.FullNameText)
                    End If
                    If Len(orderInfo.Customer.PhoneNumberFormatted) > 1 Then
                        Dim phoneNumber As String = orderInfo.Customer.PhoneNumberFormatted

                    End If
                ElseIf orderInfo.BarTab.BarTabId > 0 Then
                    If Len(orderInfo.BarTab.CustomerName) > 0 Then
                        Dim bartab As String = prnt.BARTAB_TEXT & " " & orderInfo.BarTab.CustomerName
                    End If
                End If
                Dim loopCountGuests As Integer = orderBy

                ' Guests are visited by number from 1 up to the highest id. With guests 1 and 3,
                ' guest 2 simply matches no rows. Records with a GuestID of 0 or less are never
                ' printed.
                For gstCount As Integer = 1 To loopCountGuests
                    Dim lst = From row In guestPrepOrder
                              Where row.GuestID = gstCount And row.PrinterId = pps
                              Select row

                    Dim didHeader As Boolean = False

                    For Each l In lst
                        ' The guest header is printed once per guest when the printer settings ask
                        ' for remote guest ids and the order type's ShowGuestSelect allows it.
                        Dim p1 As Boolean? = If(prnt.RemotePrintGuestId AndAlso didHeader = False, orderInfo.OrderType.ShowGuestSelect, False)
                        Dim p2 As Boolean? = (orderInfo.WebOrderId > 0)
                        ' For web orders, any item with a guest name also triggers the header.
                        ' This check ignores didHeader, so such orders get a header before every
                        ' named item.
                        Dim p3 As Boolean? = If(p2 = False, False, If(Len(l.GuestName) > 0, p2, False))
                        If p1 OrElse p3 Then
                            header = PrepPrinterFormat.PrintRemoteGuest(gstCount, l.GuestName, l.PrinterId, prnt)
                            ppStr += header
                            didHeader = True
                        End If

                        ' The item line uses its own quantity. Notes follow on a separate line
                        ' with quantity "1", passing the same True flag that modifier lines use.
                        oneSpace = l.ItemName
                        ppStr += PrepPrinterFormat.PrintRemoteMenuItem(l.ItemQty.ToString(), oneSpace, False, l.PrinterId, prnt)

                        If Len(l.ItemNotes) > 0 Then
                            ppStr += PrepPrinterFormat.PrintRemoteMenuItem("1", l.ItemNotes, True, l.PrinterId, prnt)
                        End If

                        If Not l.Modifiers Is Nothing Then
                            For Each mdfs In l.Modifiers
                                ' Only modifier names go through CleanSpecialChars. Each modifier
                                ' line repeats the parent item's quantity.
                                oneSpace = CleanSpecialChars(mdfs.ItemName)
                                ppStr += PrepPrinterFormat.PrintRemoteMenuItem(l.ItemQty.ToString(), oneSpace, True, l.PrinterId, prnt)
                            Next
                        End If
                        ' A separator line is printed after every item, including its notes and
                        ' modifiers.
                        ppStr += PrepPrinterFormat.PrintRemoteLine(l.PrinterId, prnt)
                    Next

                Next

                ' A printer with no item lines gets no ticket. Its groups entry stays Nothing and
                ' is skipped by the loop below.
                If ppStr.Length > 0 Then
                    groups(pps) = PrepPrinterFormat.PrepTicketHeaderCallCenter(orderInfo, pps, prnt, removedItemsOnly) & ppStr & PrepPrinterFormat.PrepTicketFooterCallCenter(orderInfo, pps, prnt, removedItemsOnly, phoneFormatSettings)
                End If

            Next
            Dim pscllList As New List(Of CallCenterPrepTicketInfo)

            ' Agents receive the finished text paired with its printer id. For other callers, each
            ' ticket is awaited and inserted into the log one printer at a time, in printer order.
            For p = 1 To 10
                If groups(p) IsNot Nothing Then
                    If isAgent Then

                        pscllList.Add(New CallCenterPrepTicketInfo() With {.PrepText = groups(p), .PrinterId = p})
                    Else

                        Await SavePrepTicketLogCallCenter(orderInfo.OrderId.GetValueOrDefault, groups(p), p, orderInfo.StoreId)
                    End If

                End If
            Next


            Return pscllList

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(PrintPrepTickets))
            ' On failure this returns Nothing rather than an empty list, so callers must tell the
            ' two apart.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks one of three paths, in this order: the prep ticket server, the tablet flag, or direct
    ''' resending. A remotePrinterId of 0 means all printers of the order in every path.
    ''' </summary>
    Public Async Function ReprintPrepTickets(orderId As Integer, remotePrinterId As Integer, isTablet As Boolean, prepTicketServerEnabled As Boolean, isCallCenter As Boolean) As Task
        Try


            If prepTicketServerEnabled Then
                Await ReprintPrepTicketServer(orderId, remotePrinterId, isTablet)
                Return
            End If

            Dim sql As String = ""
            ' Tablets do not print here. Their log rows for the order get ReprintCount -1, the
            ' same value SavePrepTicketLog writes for tablet tickets.
            If isTablet Then
                sql = "Update PrepTicketLog Set ReprintCount=-1 Where TicketId = " & orderId
                If remotePrinterId <> 0 Then sql &= " And PrepPrinterId = " & remotePrinterId
                Await SqlExecuteAsync(sql)
                Return
            End If

            Dim ServerPrinter As New _printJob

            ' The order is loaded only for its TerminalId, which decides below between sending
            ' directly and flagging.
            Dim orderInfo As Ticket = Await OrderEntry.GetOrder(orderId)

            sql = "Select PrepTicketId, PrepText, PrepPrinterId From PrepTickets Where TicketId = " & orderId.ToString
            If remotePrinterId <> 0 Then sql &= " And PrepPrinterId = " & remotePrinterId.ToString
            ' Call-center rows expose their key as Id, so it is aliased to PrepTicketId. This
            ' keeps the records("PrepTicketId") lookup further down working.
            If isCallCenter Then sql = Replace(sql, "PrepTicketId", "Id As PrepTicketId")
            Using sqlCString As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                sqlCString.Open()
                Using sqlComm As New SqlClient.SqlCommand(DatabaseRoutines.CleanSql(sql), sqlCString)
                    Using records As SqlClient.SqlDataReader = Await sqlComm.ExecuteReaderAsync
                        While Await records.ReadAsync
                            ' Rows for disabled printers are skipped without any update.
                            If PrepPrinterHelpers.PrepPrinterEnabled(records("PrepPrinterId")) Then
                                ' For terminals 20 and below, the stored text is sent again with a
                                ' centered REPRINT banner, and that row's ReprintCount is
                                ' incremented. For higher terminal ids, the log rows are flagged
                                ' with -1 instead.
                                If orderInfo.TerminalId <= 20 Then
                                    ServerPrinter.SendPrintJob(PrepPrinterHelpers.PrepPrinterName(records("PrepPrinterId")), PrepPrinterFormat.PrintRemoteBlockCenter("REPRINT", records("PrepPrinterId")) & records("PrepText"), "Prep Order " & orderId, False, records("PrepPrinterId"), False)

                                    ' The id read from PrepTickets is used as the key into
                                    ' PrepTicketLog.
                                    sql = "Update PrepTicketLog Set [ReprintCount] = [ReprintCount]+1 Where PrepTicketId = " & records("PrepTicketId").ToString
                                    Await SqlExecuteAsync(sql)
                                Else
                                    ' This same order-wide update runs once for every enabled row
                                    ' that is read.
                                    sql = "Update PrepTicketLog Set ReprintCount=-1 Where TicketId = " & orderId
                                    If remotePrinterId <> 0 Then sql &= " And PrepPrinterId = " & remotePrinterId
                                    Await SqlExecuteAsync(sql)
                                End If
                            End If
                        End While
                        sqlComm.Dispose()
                        records.Close()
                        sqlCString.Close()
                        sqlCString.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ReprintPrepTickets))
        End Try
    End Function

    ''' <summary>
    ''' Sets IsPrinted back to 0 on the order's stored prep tickets, limited to one printer when
    ''' remotePrinterId is nonzero.
    ''' </summary>
    Public Async Function ReprintPrepTicketServer(orderId As Integer, remotePrinterId As Integer, isTablet As Boolean) As Task

        Try


            Dim sql As String = "Update PrepTickets Set IsPrinted=0 Where TicketId = " & orderId
            If remotePrinterId <> 0 Then sql &= " And PrepPrinterId = " & remotePrinterId
            Await SqlExecuteAsync(sql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ReprintPrepTicketServer))
        End Try
    End Function

    ''' <summary>
    ''' Inserts one log row with the server's current time. ReprintCount starts at 0 for normal
    ''' terminals and -1 for tablets, matching the flag that ReprintPrepTickets sets for tablets.
    ''' </summary>
    Public Async Function SavePrepTicketLog(orderId As Integer, prepText As String, prepPrinterId As Integer, isTablet As Boolean) As Task
        Try


            Dim sql As String = String.Empty

            sql = "Insert Into PrepTicketLog (TicketId, PrepText, PrepPrinterId, ReprintCount, TimeDateStamp) Values("
            sql &= orderId.ToString & ", '"
            ' Single quotes are doubled so the ticket text stays inside its SQL string literal.
            sql &= Replace(prepText, "'", "''") & "', "
            sql &= prepPrinterId.ToString & ", "
            If isTablet = False Then
                sql &= "0, "
            Else
                sql &= "-1, "
            End If
            sql &= "GetDate()"
            sql &= ")"

            Await SqlExecuteAsync(sql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SavePrepTicketLog))

        End Try
    End Function

    ''' <summary>
    ''' Same as SavePrepTicketLog, but it also stores the store id, and ReprintCount always starts
    ''' at 0.
    ''' </summary>
    Public Async Function SavePrepTicketLogCallCenter(orderId As Integer, prepText As String, prepPrinterId As Integer, storeId As String) As Task
        Try


            Dim sql As String = String.Empty

            sql = "Insert Into PrepTicketLog (TicketId, PrepText, PrepPrinterId, ReprintCount, TimeDateStamp, StoreId) Values("
            sql &= orderId.ToString & ", '"
            sql &= Replace(prepText, "'", "''") & "', "
            sql &= prepPrinterId.ToString & ", "
            sql &= "0, "
            sql &= "GetDate(), '"
            ' The store id is converted to text and its quotes are doubled in the same way as the
            ' ticket text.
            sql &= Replace(storeId.ToString, "'", "''") & "')"

            Await SqlExecuteAsync(sql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SavePrepTicketLogCallCenter))

        End Try
    End Function

End Class
