' Saves a point-of-sale ticket and its lines and returns the ticket id. It writes the Tickets row
' with one hand-built INSERT or UPDATE through mAdo, looks up the id of a new ticket, then writes
' each detail line as raw SQL; modifiers and new order notes go through an AppDBContext. A
' recalled ticket first loses its ItemTypeId 10 lines, which the line loops insert again.
' Call-center mode adds store-id, status and flag writes around the ticket statement. Optional
' merging folds plain new lines into matching recalled lines before anything is written. Any
' exception is logged with the last SQL text and yields 0.
Imports LormeTia
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.Utilities

Partial Public Class OrderEntry

    ''' <summary>
    ''' Returns the ticket id that was written: the given id for a recall, or the id looked up after
    ''' the insert for a new ticket, and 0 after any exception. orderDetails is changed in place:
    ''' merged lines are removed, label printer strings are normalised and modifiers take values
    ''' from their parent. Steps run as separate statements with no shared transaction, so a failure
    ''' partway leaves the earlier rows in place.
    ''' </summary>
    Public Shared Async Function SaveOrderEntityFramework(order As Ticket, orderDetails As List(Of TicketDetail), keepOriginalUserOnRecall As Boolean, roundFactor As Double, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean, combineTicketItems As Boolean, isSplitOrder As Boolean, isCombineOrder As Boolean) As Task(Of Integer)

        ' Starts as the incoming id and is replaced by the looked-up id for a new ticket; every
        ' detail row is written against this value.
        Dim mOrderId As Integer
        ' Declared outside the Try so the Catch can log the statement built last, which is the one
        ' running or about to run when an error occurs.
        Dim mSqlString As String = ""

        Try
            ' The context is used only for modifier rows, order notes and the final save; ticket
            ' and line rows go through mAdo, so the two paths are committed separately.
            Using db As New AppDBContext

                mOrderId = order.OrderId
                Dim mOrder As Ticket = order

                ' A zero user id is replaced by the last valid user for this terminal before
                ' either statement is built.
                If order.UserId = 0 Then
                    mOrder.UserId = Await PosExtensions.OrderEntry.GetLastValidUserId(order.TerminalId)
                End If

                ' An OrderId of 0 marks a ticket with no row yet, so it gets an INSERT; any other
                ' id updates that row.
                If order.OrderId = 0 Then
                    mSqlString = "INSERT INTO Tickets(UserId, CustomerDetailsId, CustomerName, Subtotal, Guests, Tax1, Tax2, Tax3, BarTaxInc1, BarTaxInc2, "
                    mSqlString &= "BarTaxInc3, OrderTypeId, SeatingChartId, Discount, TerminalId, SRMStatus, SplitUserId, DelayOrder, DelayOrderDateTime, "
                    mSqlString &= "OrderStarted, GratuityTypeID, GratuityAmount, DeliveryCharge, SurchargeAmount, LoyaltyCardId, LoyaltyCardBonus, WebOrderId, [Notes], LoyaltyCardTrack"
                    ' The CallCenterTicketId column is listed only outside call-center mode, and
                    ' the last VALUES entry follows the same test so the column and value counts
                    ' stay equal.
                    mSqlString &= If(StartupParameters.IsCallCenter, ")", ", CallCenterTicketId) ")
                    ' Str always uses a period as the decimal separator and puts a space before
                    ' non-negative values, e.g. Str(12.5) gives a space then 12.5, which SQL
                    ' accepts in any culture. A missing CustomerDetailsId becomes 0, and
                    ' CustomerName goes into a plain, non-Unicode literal.
                    mSqlString &= "VALUES(" & mOrder.UserId & "," & mOrder.CustomerDetailsId.GetValueOrDefault & ", '" & EscapeSqlLiteral(mOrder.CustomerName) & "', " & Str(mOrder.Subtotal) & "," & order.Guests & "," & Str(mOrder.Tax1) & "," & Str(mOrder.Tax2)
                    mSqlString &= "," & Str(mOrder.Tax3) & "," & Str(mOrder.BarTaxInc1) & "," & Str(mOrder.BarTaxInc2) & "," & Str(mOrder.BarTaxInc3) & "," & mOrder.OrderTypeId
                    ' SRMStatus always starts at 0 for a new ticket, and a missing SplitUserId is
                    ' written as 0.
                    mSqlString &= "," & mOrder.SeatingChartId & "," & Str(mOrder.Discount) & "," & mOrder.TerminalId & ", 0, " & DbHelpers.IntOrDefault(mOrder.SplitUserId, 0) & ","
                    ' CInt(True) is -1 in Visual Basic, so Math.Abs stores a delayed order as 1
                    ' and False as 0. OrderStarted takes the database server's clock through
                    ' GetDate().
                    mSqlString &= Math.Abs(CInt(mOrder.DelayOrder)) & ", " & MiscUtilities.MakeUSDate(mOrder.DelayOrderDateTime) & ", GetDate(), " & mOrder.GratuityTypeID
                    mSqlString &= ", " & Str(mOrder.GratuityAmount) & ", " & Str(mOrder.DeliveryCharge) & ", " & Str(mOrder.SurchargeAmount) & ", " & mOrder.LoyaltyCard.LoyaltyCardId
                    ' Notes pass through DatabaseRoutines.CleanSql rather than EscapeSqlLiteral;
                    ' notes and loyalty track data are both written as N-prefixed Unicode
                    ' literals.
                    mSqlString &= ", " & Str(mOrder.LoyaltyBonusAmount) & ", " & mOrder.WebOrderId & ", N'" & DatabaseRoutines.CleanSql(Trim(mOrder.Notes)) & "', N'" & EscapeSqlLiteral(mOrder.LoyaltyCard.TrackData) & "'"
                    mSqlString &= If(StartupParameters.IsCallCenter, "", ", " & mOrder.CallCenterTicketId) & ")"
                Else
                    mOrderId = order.OrderId
                    ' The Replace calls below look for the two spaces after UserId =, so they can
                    ' only hit this leading assignment and not the single-spaced CompUserId,
                    ' CombineUserId or SplitUserId ones.
                    mSqlString = "Update Tickets Set UserId =  " & mOrder.UserId & ", CustomerDetailsId =  " & mOrder.CustomerDetailsId & ", Subtotal =  " & Str(mOrder.Subtotal)
                    mSqlString &= ", Guests =  " & mOrder.Guests & ", Tax1 =  " & Str(mOrder.Tax1) & ", Tax2 =  " & Str(mOrder.Tax2)
                    mSqlString &= ", Tax3 =  " & Str(mOrder.Tax3) & ", BarTaxInc1 =  " & Str(mOrder.BarTaxInc1) & ", BarTaxInc2 =  " & Str(mOrder.BarTaxInc2)
                    mSqlString &= ", BarTaxInc3 =  " & Str(mOrder.BarTaxInc3) & ", OrderTypeId =  " & mOrder.OrderTypeId & ", SeatingChartId =  " & mOrder.SeatingChartId
                    mSqlString &= ", Discount =  " & Str(mOrder.Discount) & ", TerminalId = " & mOrder.TerminalId & ", DelayOrder = " & Math.Abs(CInt(mOrder.DelayOrder))
                    mSqlString &= ", DelayOrderDateTime = " & MiscUtilities.MakeUSDate(mOrder.DelayOrderDateTime) & ", "
                    mSqlString &= "GratuityTypeID = " & mOrder.GratuityTypeID & ", "
                    mSqlString &= "GratuityAmount = " & Str(mOrder.GratuityAmount) & ", "
                    mSqlString &= "DeliveryCharge = " & Str(mOrder.DeliveryCharge) & ", "
                    mSqlString &= "SurchargeAmount = " & Str(mOrder.SurchargeAmount) & ", "
                    mSqlString &= "LoyaltyCardId = " & mOrder.LoyaltyCard.LoyaltyCardId & ", "
                    mSqlString &= "LoyaltyCardTrack = N'" & EscapeSqlLiteral(mOrder.LoyaltyCard.TrackData) & "', "
                    ' TimeDateStamp uses this machine's local clock via Now, formatted by
                    ' MakeUSDate, whereas the insert stamps OrderStarted with the server clock.
                    mSqlString &= "TimeDateStamp = " & MiscUtilities.MakeUSDate(Now()) & ", "
                    mSqlString &= "LoyaltyCardBonus = " & Str(mOrder.LoyaltyBonusAmount) & " ,"
                    mSqlString &= "CompUserId = " & mOrder.CompUserId & ", "
                    mSqlString &= "CombineUserId = " & mOrder.CombineUserId & ", "
                    mSqlString &= "SplitUserId = " & mOrder.SplitUserId & ", "
                    ' On update the customer name is cut to 50 characters before it is escaped;
                    ' the insert writes it uncut.
                    mSqlString &= "CustomerName = '" & EscapeSqlLiteral(Left(mOrder.CustomerName, 50)) & "', "
                    mSqlString &= "[Notes] = N'" & DatabaseRoutines.CleanSql(Trim(mOrder.Notes)) & "', "
                    mSqlString &= "Split = " & mOrder.Split & " "
                    ' Same call-center rule as the insert: CallCenterTicketId is set only when not
                    ' running as a call center.
                    If Not StartupParameters.IsCallCenter Then mSqlString &= ", CallCenterTicketId = " & mOrder.CallCenterTicketId & " "
                    mSqlString &= "Where TicketId = " & mOrder.OrderId

                    ' Removing the leading assignment keeps the stored user on the recalled
                    ' ticket, e.g. with UserId 5, Set UserId =  5, CustomerDetailsId becomes Set
                    ' CustomerDetailsId.
                    If keepOriginalUserOnRecall Then
                        mSqlString = mSqlString.Replace("UserId =  " & mOrder.UserId & ",", String.Empty)
                    End If

                    ' A nonzero TransferServerId converts to True and swaps the user, e.g. UserId
                    ' 5 with TransferServerId 9 writes UserId =  9. If the assignment was already
                    ' removed above, the text is not found and nothing changes, so keeping the
                    ' original user wins over a transfer.
                    If mOrder.TransferServerId Then mSqlString = mSqlString.Replace("UserId =  " & mOrder.UserId & ",", "UserId =  " & mOrder.TransferServerId & ",")

                    ' The call-center notification is awaited before the ticket statement runs, so
                    ' it has already happened even if that statement then fails.
                    If StartupParameters.IsCallCenter Then Await CallCenterOrderUpdated(mOrder.OrderId)

                End If

                ' Only the local variable is cleared; everything after this reads order instead.
                mOrder = Nothing
                ' Runs the single INSERT or UPDATE built above; if it throws, control goes
                ' straight to the Catch and no lines are written.
                Await mAdo.SqlExecuteAsync(mSqlString)

                'is a new order
                If order.OrderId = 0 Then
                    ' The INSERT does not hand back the identity, so the new id is looked up
                    ' afterwards from user and terminal; this must come after the insert and
                    ' before any line is written with mOrderId.
                    mOrderId = Await GetNewOrderId(order.UserId, order.TerminalId)
                    ' A new call-center ticket gets its store id, a SubmittedAtCallCenter status
                    ' entry, PosOrderId -1 and PosReceived 0.
                    If StartupParameters.IsCallCenter Then
                        Await mAdo.UpdateStoreId("Tickets", "TicketId", mOrderId, order.StoreId)
                        CallCenterUtilities.AddOrderStatusUpdate(CallCenterEnums.eOrderStatus.SubmittedAtCallCenter, "", mOrderId, 0, order.StoreId, "", "")
                        mSqlString = "Update Tickets Set PosOrderId=-1, PosReceived=0 Where TicketId = " & mOrderId
                        Await mAdo.SqlExecuteAsync(mSqlString)
                    End If
                Else
                    ' A recalled call-center ticket is flagged OrderUpdated with PosReceived 0,
                    ' gets its store id and then a RecalledAndSubmitted status entry; PosReceived
                    ' is set to 0 again after the store-id update.
                    If StartupParameters.IsCallCenter Then
                        mSqlString = "Update Tickets Set PosReceived=0, OrderUpdated=1 Where TicketId=" & mOrderId
                        Await mAdo.SqlExecuteAsync(mSqlString)
                        Await mAdo.UpdateStoreId("Tickets", "TicketId", mOrderId, order.StoreId)
                        mSqlString = "Update Tickets Set PosReceived=0 Where TicketId = " & mOrderId
                        Await mAdo.SqlExecuteAsync(mSqlString)
                        CallCenterUtilities.AddOrderStatusUpdate(CallCenterEnums.eOrderStatus.RecalledAndSubmitted, "", mOrderId, 0, order.StoreId, "", "")
                    End If
                    ' Every ItemTypeId 10 line of a recalled ticket is deleted here, because the
                    ' line loops insert type 10 lines whatever their TicketDetailsId; without the
                    ' delete each save would add another copy.
                    mSqlString = "Delete From TicketDetails Where ItemTypeId=10 And TicketId=" & order.OrderId
                    Await mAdo.SqlExecuteAsync(mSqlString)
                End If

                ' clear combined records
                If combineTicketItems AndAlso Not isCombineOrder Then
                    ' Merge candidates are new lines with no line discount and no modifiers;
                    ' discounted or modified lines always stay separate.
                    Dim mql = (From x In orderDetails _
                                Where x.ItemStatusID = eItemStatusID.NewItem AndAlso x.LineItemDiscountAmount = 0 AndAlso x.LineItemDiscountValue = 0 AndAlso x.Modifiers.Count = 0 _
                                Select x).ToList
                    Dim combinedQl As List(Of TicketDetail)
                    Dim combine As Boolean?
                    ' mql is its own list, so removing from orderDetails inside this loop does not
                    ' disturb the enumeration.
                    For Each ot In mql
                        ' Recalled targets are rebuilt from orderDetails for each candidate; they
                        ' are the same objects, so a target enlarged by an earlier merge can
                        ' absorb further lines.
                        combinedQl = (From x In orderDetails _
                                    Where x.ItemStatusID = eItemStatusID.RecallItem AndAlso x.LineItemDiscountAmount = 0 AndAlso x.LineItemDiscountValue = 0 AndAlso x.Modifiers.Count = 0 _
                                    Select x).ToList
                        For Each item In combinedQl
                            ' A match needs equal price, item type, tax rate, item id and name;
                            ' the guest is compared on the next test.
                            combine = ot.PriceEach = item.PriceEach AndAlso
                                        ot.ItemType = item.ItemType AndAlso
                                        ot.TaxRateId = item.TaxRateId AndAlso
                                        ot.ItemId = item.ItemId AndAlso
                                        ot.ItemName = item.ItemName
                            ' The recalled line absorbs the new one, e.g. a new line of 2
                            ' totalling 6.00 onto a recalled 1 at 3.00 gives 3 at 9.00. The new
                            ' line is then removed so it is not inserted, and Exit For stops at
                            ' the first matching target. A combine of Nothing is treated as no
                            ' match.
                            If combine AndAlso item.GuestId = ot.GuestId Then
                                item.Qty += ot.Qty
                                item.PriceTotal += ot.PriceTotal
                                'also need this for ticket total - remove split item
                                orderDetails.Remove(ot)
                                Exit For
                            End If
                        Next
                    Next
                End If

                ' A combined order writes only its ItemTypeId 10 lines here; other lines and all
                ' modifiers are not written in this branch.
                If isCombineOrder Then
                    For Each tdt As TicketDetail In orderDetails.ToList
                        Dim itmStatus As Integer = tdt.ItemStatusID.GetValueOrDefault
                        ' A missing or zero item status is stored as 1.
                        itmStatus = If(itmStatus = 0, 1, itmStatus)
                        If tdt.ItemType = 10 Then
                            tdt.PreptextLanguage2 = tdt.PrepText
                            ' A label printer string of any length other than 5 is reset to 00000
                            ' before it is written.
                            If Not Len(tdt.LabelPrinterString) = 5 Then tdt.LabelPrinterString = "00000"
                            mSqlString = "Insert Into TicketDetails (TicketId, TimeDateStamp, GuestId, Quantity, ItemName, ItemNameLanguage2, Price, TaxRateId, "
                            mSqlString &= "ItemTypeId, ItemId, MiscPrinterId, RemovedItemReasonId, ItemStatusId, HoldDateTime, IniQty, Deposit, PrepPrinters, LabelPrinters, "
                            mSqlString &= "PrepText, PrepText2, InventoryAdjust, BoundItem, IsModifier, LineItemDiscountAmount, LineItemDiscountValue, LineItemDiscountType, "
                            mSqlString &= "OriginalPrice, RevenueCenterId, GuestName, ItemNotes, IsSpecialPrice, UserId, CompUserId, LineDiscountUserId, PriceChangeUserId, VoidUserId, "
                            mSqlString &= "PreTaxDiscountAmount, PreTaxDiscountType, PreTaxDiscountName, PreTaxDiscountUserId, PreTaxDiscountId, PreTaxDiscountCount)"
                            ' Item names are cut to 100 characters and escaped before going into
                            ' N-prefixed literals.
                            mSqlString &= "Values (" & mOrderId & ", GetDate(), " & tdt.GuestId & ", " & Str(tdt.Qty) & ", N'" & EscapeSqlLiteral(Left(tdt.ItemName, 100)) & "', N'" & EscapeSqlLiteral(Left(tdt.ItemNameLanguage2, 100))
                            mSqlString &= "', " & Str(tdt.PriceEach) & ", " & tdt.TaxRateId & ", " & tdt.ItemType & ", " & tdt.ItemId _
                                    & ", " & tdt.MiscPrinterId & ", " & tdt.RemovedItemReasonId & ", " & itmStatus & ", " & MiscUtilities.MakeUSDate(tdt.HoldDateTime) _
                                    & ", " & Str(tdt.InitialQty) & ", " & Str(tdt.BottleDeposit) & ", " & "'" & EscapeSqlLiteral(tdt.PrepPrinterString) & "', '" & EscapeSqlLiteral(tdt.LabelPrinterString) _
                                    & "', N'"
                            ' Empty prep texts fall back to the item name; InventoryAdjust
                            ' defaults to 1, BoundItem takes the line's OrderItemGuid as text and
                            ' IsModifier is 0.
                            mSqlString &= EscapeSqlLiteral(If(Len(tdt.PrepText) > 0, tdt.PrepText, tdt.ItemName)) & "', N'" & EscapeSqlLiteral(If(Len(tdt.PrepText2) > 0, tdt.PrepText2, tdt.ItemName)) & "', " _
                                            & Str(If(tdt.InventoryAdjust IsNot Nothing, tdt.InventoryAdjust, 1)) & ", '" & EscapeSqlLiteral(Convert.ToString(tdt.OrderItemGuid)) & "', 0,"
                            mSqlString &= Str(tdt.LineItemDiscountAmount) & ", " & Str(tdt.LineItemDiscountValue) & ", " & CInt(tdt.LineItemDiscountType) & ", "
                            ' OriginalPrice defaults to PriceEach and RevenueCenterId to 0;
                            ' IsSpecialPrice True becomes 1 through Math.Abs of CInt, and Nothing
                            ' becomes 0.
                            mSqlString &= Str(If(tdt.OriginalPrice IsNot Nothing, tdt.OriginalPrice, tdt.PriceEach)) & ", " & If(tdt.RevenueCenterId, 0) & ", N'" & EscapeSqlLiteral(tdt.GuestName) & "', N'" _
                                        & DatabaseRoutines.CleanSql(tdt.ItemNotes) & "', " & If(tdt.IsSpecialPrice IsNot Nothing, Math.Abs(CInt(tdt.IsSpecialPrice)), 0) & ", "
                            mSqlString &= tdt.UserId & ", " & tdt.CompUserId & ", " & tdt.LineDiscountUserId & ", " & tdt.PriceChangeUserId & ", " & tdt.VoidUserId & ", "
                            ' The pre-tax discount amount is rounded to two decimals by
                            ' FormatNumber before Str renders it.
                            mSqlString &= Str(FormatNumber(tdt.PreTaxDiscountAmount, 2)) & ", " & tdt.PreTaxDiscountType & ", N'" & EscapeSqlLiteral(tdt.PreTaxDiscountName) & "', "
                            mSqlString &= tdt.PreTaxDiscountUserId & ", " & tdt.PreTaxDiscountId & ", " & tdt.PreTaxDiscountCount & ")"

                            ' Each remaining plain literal that starts with the raw item name,
                            ' prep text or language-2 prep text gains an N prefix; literals
                            ' already opened with N are not matched, because the N sits between
                            ' their comma and quote.
                            mSqlString = mSqlString.Replace(", '" & tdt.ItemName, ", N'" & tdt.ItemName)
                            mSqlString = mSqlString.Replace(", '" & tdt.PrepText, ", N'" & tdt.PrepText)
                            mSqlString = mSqlString.Replace(", '" & tdt.PreptextLanguage2, ", N'" & tdt.PreptextLanguage2)

                            ' Type 10 lines are inserted even when they already carry a
                            ' TicketDetailsId; on a recall the delete above removed the earlier
                            ' copies.
                            Await mAdo.SqlExecuteAsync(mSqlString)
                        End If
                    Next

                Else
                    ' A normal save writes every remaining line, and each line is followed by its
                    ' modifiers.
                    For Each tdt As TicketDetail In orderDetails.ToList
                        Dim itmStatus As Integer = tdt.ItemStatusID.GetValueOrDefault
                        itmStatus = If(itmStatus = 0, 1, itmStatus)
                        ' New lines (TicketDetailsId 0) and all ItemTypeId 10 lines are inserted;
                        ' every other line updates its existing row.
                        If tdt.TicketDetailsId = 0 OrElse tdt.ItemType = 10 Then
                            tdt.PreptextLanguage2 = tdt.PrepText
                            If Not Len(tdt.LabelPrinterString) = 5 Then tdt.LabelPrinterString = "00000"
                            mSqlString = "Insert Into TicketDetails (TicketId, TimeDateStamp, GuestId, Quantity, ItemName, ItemNameLanguage2, Price, TaxRateId, "
                            mSqlString &= "ItemTypeId, ItemId, MiscPrinterId, RemovedItemReasonId, ItemStatusId, HoldDateTime, IniQty, Deposit, PrepPrinters, LabelPrinters, "
                            mSqlString &= "PrepText, PrepText2, InventoryAdjust, BoundItem, IsModifier, LineItemDiscountAmount, LineItemDiscountValue, LineItemDiscountType, OriginalPrice, RevenueCenterId, GuestName, ItemNotes, IsSpecialPrice, "
                            mSqlString &= "UserId, CompUserId, LineDiscountUserId, PriceChangeUserId, VoidUserId, PreTaxDiscountAmount, PreTaxDiscountType, PreTaxDiscountName, PreTaxDiscountUserId, PreTaxDiscountId, PreTaxDiscountCount)"
                            mSqlString &= "Values (" & mOrderId & ", GetDate(), " & tdt.GuestId & ", " & Str(tdt.Qty) & ", N'" & EscapeSqlLiteral(Left(tdt.ItemName, 100)) & "', N'" & EscapeSqlLiteral(Left(tdt.ItemNameLanguage2, 100)) & "', " & Str(tdt.PriceEach) & ", " & tdt.TaxRateId & ", " & tdt.ItemType & ", " & tdt.ItemId & ", " & tdt.MiscPrinterId & ", " & tdt.RemovedItemReasonId & ", " & itmStatus.ToString & ", " & MiscUtilities.MakeUSDate(tdt.HoldDateTime) & ", " & Str(tdt.InitialQty) & ", " & Str(tdt.BottleDeposit) & ", " & "'" & EscapeSqlLiteral(tdt.PrepPrinterString) & "', '" & EscapeSqlLiteral(tdt.LabelPrinterString) & "', N'"
                            mSqlString &= EscapeSqlLiteral(If(Len(tdt.PrepText) > 0, tdt.PrepText, tdt.ItemName)) & "', N'" & EscapeSqlLiteral(If(Len(tdt.PrepText2) > 0, tdt.PrepText2, tdt.ItemName)) & "', " & Str(If(tdt.InventoryAdjust IsNot Nothing, tdt.InventoryAdjust, 1)) & ", '" & EscapeSqlLiteral(Convert.ToString(tdt.OrderItemGuid)) & "', 0,"
                            mSqlString &= Str(tdt.LineItemDiscountAmount) & ", " & Str(tdt.LineItemDiscountValue) & ", " & CInt(tdt.LineItemDiscountType) & ", " & Str(If(tdt.OriginalPrice IsNot Nothing, tdt.OriginalPrice, tdt.PriceEach)) & ", " & If(tdt.RevenueCenterId, 0) & ", N'" & EscapeSqlLiteral(tdt.GuestName) & "', N'" & DatabaseRoutines.CleanSql(tdt.ItemNotes) & "', " & If(tdt.IsSpecialPrice IsNot Nothing, Math.Abs(CInt(tdt.IsSpecialPrice)), 0) & ", "
                            mSqlString &= tdt.UserId & ", " & tdt.CompUserId & ", " & tdt.LineDiscountUserId & ", " & tdt.PriceChangeUserId & ", " & tdt.VoidUserId & ", "
                            mSqlString &= Str(FormatNumber(tdt.PreTaxDiscountAmount, 2)) & ", " & tdt.PreTaxDiscountType & ", N'" & EscapeSqlLiteral(tdt.PreTaxDiscountName) & "', "
                            mSqlString &= tdt.PreTaxDiscountUserId & ", " & tdt.PreTaxDiscountId & ", " & tdt.PreTaxDiscountCount & ")"

                            mSqlString = mSqlString.Replace(", '" & tdt.ItemName, ", N'" & tdt.ItemName)
                            mSqlString = mSqlString.Replace(", '" & tdt.PrepText, ", N'" & tdt.PrepText)
                            mSqlString = mSqlString.Replace(", '" & tdt.PreptextLanguage2, ", N'" & tdt.PreptextLanguage2)
                        Else
                            ' The update rewrites guest, hold time, removal reason, status,
                            ' quantity, name, special price, deposit, price, line discount, guest
                            ' name, notes, user ids and pre-tax discount fields; item id, tax
                            ' rate, printers and prep text keep their stored values.
                            mSqlString = "Update TicketDetails Set GuestId = " & tdt.GuestId & ", HoldDateTime = " & MiscUtilities.MakeUSDate(tdt.HoldDateTime)
                            mSqlString &= ", RemovedItemReasonId = " & tdt.RemovedItemReasonId & ", ItemStatusId = " & itmStatus.ToString & ", Quantity = " & Str(tdt.Qty)
                            mSqlString &= ", ItemName = N'" & EscapeSqlLiteral(Left(tdt.ItemName, 100).ToString) & "'"
                            mSqlString &= ", IsSpecialPrice = " & If(tdt.IsSpecialPrice IsNot Nothing, Math.Abs(CInt(tdt.IsSpecialPrice)), 0)
                            mSqlString &= ", Deposit = " & Str(tdt.BottleDeposit)
                            mSqlString &= ", Price = " & Str(tdt.PriceEach)
                            mSqlString &= ", LineItemDiscountAmount = " & Str(tdt.LineItemDiscountAmount) & ", LineItemDiscountValue = " & Str(tdt.LineItemDiscountValue) & ", LineItemDiscountType = " & tdt.LineItemDiscountType & ", GuestName = N'" & EscapeSqlLiteral(tdt.GuestName) & "', ItemNotes = N'" & DatabaseRoutines.CleanSql(tdt.ItemNotes) & "', "
                            mSqlString &= "UserId = " & tdt.UserId & ","
                            mSqlString &= "CompUserId = " & tdt.CompUserId & ","
                            mSqlString &= "LineDiscountUserId = " & tdt.LineDiscountUserId & ","
                            mSqlString &= "PriceChangeUserId = " & tdt.PriceChangeUserId & ","
                            mSqlString &= "VoidUserId = " & tdt.VoidUserId & ","
                            mSqlString &= "PreTaxDiscountAmount = " & Str(FormatNumber(tdt.PreTaxDiscountAmount, 2)) & ","
                            mSqlString &= "PreTaxDiscountType = " & tdt.PreTaxDiscountType & ","
                            mSqlString &= "PreTaxDiscountName = N'" & EscapeSqlLiteral(tdt.PreTaxDiscountName) & "',"
                            mSqlString &= "PreTaxDiscountUserId = " & tdt.PreTaxDiscountUserId & ","
                            mSqlString &= "PreTaxDiscountId = " & tdt.PreTaxDiscountId & ", "
                            mSqlString &= "PreTaxDiscountCount = " & tdt.PreTaxDiscountCount
                            mSqlString &= " Where TicketDetailsId = " & tdt.TicketDetailsId
                        End If

                        ' The parent row is written before its modifiers; modifiers link to it
                        ' through BoundItem, the parent's OrderItemGuid, not through its row id.
                        Await mAdo.SqlExecuteAsync(mSqlString)

                        ' Modifiers without a row are added through the context; existing ones are
                        ' loaded and partly updated. Each is saved as soon as it is handled.
                        For Each mMod As TicketDetail In tdt.Modifiers.ToList

                            If mMod.TicketDetailsId = 0 Then
                                ' Same status rule as the parent line: 0 or missing becomes 1.
                                Dim modItmStatus As Integer = mMod.ItemStatusID.GetValueOrDefault
                                modItmStatus = If(modItmStatus = 0, 1, modItmStatus)
                                If Not Len(mMod.LabelPrinterString) = 5 Then mMod.LabelPrinterString = "00000"
                                mMod.PreptextLanguage2 = mMod.PrepText
                                mMod.TicketId = mOrderId
                                mMod.TimeDateStamp = Now
                                ' A new modifier takes guest, guest name, quantity, tax rate, hold
                                ' time, prep printers, revenue center and bound item from its
                                ' parent, e.g. a modifier on a line of quantity 3 is stored with
                                ' quantity 3.
                                mMod.GuestId = tdt.GuestId
                                mMod.GuestName = tdt.GuestName
                                mMod.Quantity = tdt.Qty
                                ' Modifier names are cut to 50 characters, not the 100 used for
                                ' lines.
                                mMod.ItemName = Left(mMod.ItemName, 50)
                                mMod.Price = mMod.PriceEach
                                mMod.TaxRateId = tdt.TaxRateId
                                mMod.ItemTypeId = mMod.ItemType
                                mMod.ItemId = mMod.ItemId
                                mMod.MiscPrinterId = mMod.MiscPrinterId
                                mMod.RemovedItemReasonId = mMod.RemovedItemReasonId
                                mMod.ItemStatusID = modItmStatus
                                mMod.HoldDateTime = tdt.HoldDateTime
                                mMod.IniQty = mMod.InitialQty
                                mMod.Deposit = mMod.BottleDeposit
                                mMod.PrepPrinters = tdt.PrepPrinterString
                                ' LabelPrinterString was already forced to five characters above,
                                ' so this copies it as it stands.
                                mMod.LabelPrinters = If(Len(mMod.LabelPrinterString) <> 5, "00000", mMod.LabelPrinterString)
                                ' An empty prep text takes the already-truncated modifier name,
                                ' and PrepText2 copies the result.
                                mMod.PrepText = If(Len(mMod.PrepText) > 0, mMod.PrepText, mMod.ItemName)
                                mMod.PrepText2 = mMod.PrepText
                                mMod.InventoryAdjust = mMod.InventoryAdjust
                                mMod.BoundItem = tdt.OrderItemGuid
                                mMod.IsModifier = True
                                mMod.RevenueCenterId = tdt.RevenueCenterId
                                mMod.InventoryAddedQty = 0
                                ' Each new modifier gets a fresh RowGuid and is marked as not yet
                                ' synced.
                                mMod.RowGuid = Guid.NewGuid()
                                mMod.IsSynced = False
                                mMod.TaxRateId = tdt.TaxRateId
                                ' SaveChangesAsync runs once per modifier, so each insert is
                                ' committed before the next one is handled.
                                db.TicketDetails.Add(mMod)
                                Await db.SaveChangesAsync
                            Else
                                ' The stored modifier row is loaded by id and tracked by the
                                ' context. If no row has that id, item is Nothing, the next line
                                ' throws, and the outer Catch logs it and returns 0 with the
                                ' earlier rows already written.
                                Dim item = (From x As TicketDetail In db.TicketDetails
                                            Where x.TicketDetailsId = mMod.TicketDetailsId _
                                            Select x).FirstOrDefault
                                ' Only guest, hold time, removal reason, status, quantity, deposit
                                ' and price are copied; quantity here comes from the modifier's
                                ' own Qty, not from the parent.
                                item.GuestId = mMod.GuestId
                                item.GuestName = mMod.GuestName
                                item.HoldDateTime = mMod.HoldDateTime
                                item.RemovedItemReasonId = mMod.RemovedItemReasonId
                                item.ItemStatusID = mMod.ItemStatusID
                                item.Quantity = mMod.Qty
                                item.Deposit = mMod.BottleDeposit
                                item.Price = mMod.PriceEach
                                Await db.SaveChangesAsync
                            End If

                        Next

                    Next

                End If

                ' The new id is set on order before the notes and later calls read order.OrderId.
                If order.OrderId = 0 Then order.OrderId = mOrderId
                If order.OrderNotes.Count > 0 Then
                    For Each oNote As OrderNote In order.OrderNotes
                        ' Notes whose Id already differs from Nothing are skipped, so only new
                        ' notes are added, each with its own save.
                        If oNote.Id <> Nothing Then Continue For
                        oNote.TicketId = order.OrderId
                        db.OrderNotes.Add(oNote)
                        Await db.SaveChangesAsync
                    Next
                End If
                ' Call-center saves record the user's display name against the ticket and store.
                If StartupParameters.IsCallCenter Then Await CallCenterUtilities.SaveUserName(order.UserNameFirstLastInitial, order.OrderId, order.StoreId)
                ' Runs only after all lines and modifiers are written: the rounded total for
                ' mOrderId is computed first and passed to SetOrderStatus with the two auto-settle
                ' flags.
                Await MiscUtilities.SetOrderStatus(order, Await MiscUtilities.RoundOrderTotal(mOrderId, roundFactor), autoSettleFractionalBalance, autoSettleOrdersWithNoTransactions)

                ' An age verification row is inserted only when a method with a positive id was
                ' chosen; SaveAgeVerificationMethodLog logs its own errors rather than throwing.
                If order.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethodId > 0 Then Await SaveAgeVerificationMethodLog(order.OrderId, order.AgeVerificationLog)

                Await UpdateRemoteDisplayLog(order)
                ' Flushes anything still tracked by the context before the id is returned.
                Await db.SaveChangesAsync

                Return mOrderId
            End Using
        Catch ex As Exception
            ' Any exception, including a failed id lookup or a missing modifier row, is logged
            ' twice: once on its own and once with the SQL text built last.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            SettingsHelpers.ErrorLog.WriteErrorLogSql(ex, mSqlString)
        End Try

        ' 0 is reached only through the Catch and tells the caller the save failed; rows written
        ' before the failure remain.
        Return 0
    End Function

    ''' <summary>
    ''' Doubles apostrophes so the text stays inside its single-quoted literal, and turns Nothing
    ''' into an empty string, e.g. it's becomes it''s.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

End Class
