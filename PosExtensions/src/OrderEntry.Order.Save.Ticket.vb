' Saves a ticket and its lines and returns the ticket id, or 0 on failure;
' SaveOrder(SubmitOrderDTO) in this document unwraps its DTO into this call. The Tickets row is
' written by one hand-built INSERT or UPDATE through mAdo, a new ticket's id is then looked up,
' and each line is written as raw SQL while modifiers and new order notes are saved through
' AppDBContext. A recall first deletes the ticket's ItemTypeId 10 lines. A combined order writes
' only its Tip lines, while a normal save writes every line and its modifiers. Rounding, status,
' age verification and display updates follow once the rows exist.
#Region "Imports"

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Linq.Expressions
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

#End Region

Partial Public Class OrderEntry

#Region "Public Methods"

    ''' <summary>
    ''' orderDetails is changed in place: merged lines are removed, label printer strings are
    ''' normalised and modifiers take values from their parent. Each step is a separate statement or
    ''' save with no shared transaction, so a failure partway leaves the earlier rows written.
    ''' </summary>
    Public Shared Async Function SaveOrder(order As Ticket, orderDetails As List(Of TicketDetail), keepOriginalUserOnRecall As Boolean, roundFactor As Double, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean, combineTicketItems As Boolean, isSplitOrder As Boolean, isCombineOrder As Boolean) As Task(Of Integer)

        ' Starts as the incoming id, or 0 when there is none, and is replaced after an insert;
        ' every line row and the return value use it.
        Dim newOrderId As Integer
        ' Declared outside the Try so the Catch can log the statement built last alongside the
        ' exception.
        Dim sql As String = ""

        Try

            ' The context handles only modifiers, order notes and the final save; ticket and line
            ' rows go through mAdo and are committed separately.
            Using dbContext = New AppDBContext

                newOrderId = order.OrderId.GetValueOrDefault

                Dim myOrder = order

                ' A zero user id is filled from the last valid user for this terminal, or for
                ' terminal 0 when none is set, before any SQL is built.
                If myOrder.UserId = 0 Then
                    myOrder.UserId = Await GetLastValidUserId(order.TerminalId.GetValueOrDefault) '*** HACK TO RE-USE LAST USER ID
                End If

                ' An OrderId of 0 means no row exists yet, so the ticket is inserted; otherwise
                ' the row with that id is updated.
                If order.OrderId = 0 Then
                    ' Table did not contain any more records

                    sql = "INSERT INTO Tickets(UserId, CustomerDetailsId, CustomerName, Subtotal, Guests, Tax1, Tax2, Tax3, BarTaxInc1, BarTaxInc2, "
                    sql &= "BarTaxInc3, OrderTypeId, SeatingChartId, Discount, TerminalId, SRMStatus, SplitUserId, DelayOrder, DelayOrderDateTime, "
                    sql &= "OrderStarted, GratuityTypeID, GratuityAmount, DeliveryCharge, SurchargeAmount, LoyaltyCardId, LoyaltyCardBonus, WebOrderId, [Notes], LoyaltyCardTrack"
                    ' CallCenterTicketId is listed only outside call-center mode, and the last
                    ' VALUES entry uses the same test so the column and value counts match.
                    sql &= $"{If(Not SettingsHelpers.StartupParameters.IsCallCenter(), ", CallCenterTicketId) ", ")")}"
                    ' Str always uses a period as the decimal separator and prefixes non-negative
                    ' values with a space, e.g. Str(12.5) gives a space then 12.5, whatever the
                    ' culture. A missing CustomerDetailsId becomes 0; CustomerName is escaped into
                    ' a plain, non-Unicode literal. DelayOrder True writes 1 and False writes 0.
                    ' OrderStarted uses the server clock through GetDate(), and missing gratuity,
                    ' delivery and surcharge values are written as 0.
                    sql &= "VALUES(" & myOrder.UserId & "," & myOrder.CustomerDetailsId.GetValueOrDefault & ", '" & EscapeSqlText(myOrder.CustomerName) & "', " & Str(myOrder.Subtotal) & "," & order.Guests & "," & Str(myOrder.Tax1) & "," & Str(myOrder.Tax2) & "," & Str(myOrder.Tax3) & "," & Str(myOrder.BarTaxInc1) & "," & Str(myOrder.BarTaxInc2) & "," &
                                   Str(myOrder.BarTaxInc3) & "," & myOrder.OrderTypeId & "," & myOrder.SeatingChartId & "," & Str(myOrder.Discount) & "," & myOrder.TerminalId & ", " &
                                   "0, " & Common.DbHelpers.IntOrDefault(myOrder.SplitUserId, 0) & "," & CStr(Math.Abs(If(myOrder.DelayOrder, 1, 0))) & ", " & MiscUtilities.MakeUSDate(myOrder.DelayOrderDateTime.GetValueOrDefault) & ", GetDate(), " &
                                   $"{myOrder.GratuityTypeID.GetValueOrDefault}, {Str(myOrder.GratuityAmount.GetValueOrDefault)}, {Str(myOrder.DeliveryCharge.GetValueOrDefault)}, {Str(myOrder.SurchargeAmount.GetValueOrDefault)}, {myOrder.LoyaltyCard.LoyaltyCardId}, {Str(myOrder.LoyaltyBonusAmount)}, " &
                                   $"{myOrder.WebOrderId.ToString}, N'{DatabaseRoutines.CleanSql(Trim(myOrder.Notes))}', N'{EscapeSqlText(myOrder.LoyaltyCard.TrackData)}'" &
                                   $"{If(SettingsHelpers.StartupParameters.IsCallCenter(), "", ", " & myOrder.CallCenterTicketId)}" & ")"
                Else
                    ' An OrderId is assigned to this table

                    newOrderId = myOrder.OrderId.GetValueOrDefault

                    ' The two spaces after UserId = are what the Replace calls below search for,
                    ' so only this leading assignment can match, not the single-spaced user
                    ' columns further on. Missing nullable values are written as 0.
                    sql = "Update Tickets Set UserId =  " & myOrder.UserId.GetValueOrDefault & ", CustomerDetailsId =  " & myOrder.CustomerDetailsId.GetValueOrDefault & ", Subtotal =  " & Str(myOrder.Subtotal.GetValueOrDefault) & ", Guests =  " & myOrder.Guests.GetValueOrDefault &
                          ", Tax1 =  " & Str(myOrder.Tax1.GetValueOrDefault) & ", Tax2 =  " & Str(myOrder.Tax2.GetValueOrDefault) & ", Tax3 =  " & Str(myOrder.Tax3.GetValueOrDefault)
                    ' CInt(True) is -1, so Math.Abs stores a delayed order as 1. TimeDateStamp
                    ' takes this machine's clock via Now, the customer name is cut to 50
                    ' characters, and CallCenterTicketId is set only outside call-center mode.
                    sql = sql & ", BarTaxInc1 =  " & Str(myOrder.BarTaxInc1.GetValueOrDefault) & ", BarTaxInc2 =  " & Str(myOrder.BarTaxInc2.GetValueOrDefault) & ", BarTaxInc3 =  " & Str(myOrder.BarTaxInc3.GetValueOrDefault) & ", OrderTypeId =  " & myOrder.OrderTypeId.GetValueOrDefault &
                          ", SeatingChartId =  " & myOrder.SeatingChartId.GetValueOrDefault & ", Discount =  " & Str(myOrder.Discount.GetValueOrDefault) & ", TerminalId = " & myOrder.TerminalId & ", DelayOrder = " & CStr(Math.Abs(CInt(myOrder.DelayOrder))) & ", DelayOrderDateTime = " & MiscUtilities.MakeUSDate(myOrder.DelayOrderDateTime.GetValueOrDefault) & ", " &
                          "GratuityTypeID = " & myOrder.GratuityTypeID.GetValueOrDefault & ", " &
                          "GratuityAmount = " & Str(myOrder.GratuityAmount.GetValueOrDefault) & ", " &
                          "DeliveryCharge = " & Str(myOrder.DeliveryCharge.GetValueOrDefault) & ", " &
                          "SurchargeAmount = " & Str(myOrder.SurchargeAmount.GetValueOrDefault) & ", " &
                          "LoyaltyCardId = " & myOrder.LoyaltyCard.LoyaltyCardId & ", " &
                          "LoyaltyCardTrack = N'" & EscapeSqlText(myOrder.LoyaltyCard.TrackData) & "', " &
                          "TimeDateStamp = " & MiscUtilities.MakeUSDate(Now()) & ", " &
                          "LoyaltyCardBonus = " & Str(myOrder.LoyaltyBonusAmount.GetValueOrDefault) & " ," &
                          "CompUserId = " & myOrder.CompUserId.GetValueOrDefault & ", " &
                          "CombineUserId = " & myOrder.CombineUserId.GetValueOrDefault & ", " &
                          "SplitUserId = " & myOrder.SplitUserId.GetValueOrDefault & ", " &
                          "CustomerName = '" & EscapeSqlText(Strings.Left(myOrder.CustomerName, 50)) & "', " &
                          "[Notes] = N'" & DatabaseRoutines.CleanSql(Trim(myOrder.Notes)) & "', " &
                          "Split = " & myOrder.Split & " " &
                          $"{If(Not SettingsHelpers.StartupParameters.IsCallCenter(), ", CallCenterTicketId = " & myOrder.CallCenterTicketId.GetValueOrDefault & " ", "")}" &
                          "Where TicketId = " & myOrder.OrderId.GetValueOrDefault

                    ' Dropping the leading assignment leaves the stored user on the recalled
                    ' ticket, e.g. with UserId 5, Set UserId =  5, CustomerDetailsId becomes Set
                    ' CustomerDetailsId.
                    If keepOriginalUserOnRecall Then
                        sql = sql.Replace("UserId =  " & myOrder.UserId.GetValueOrDefault & ",", String.Empty)  ' Remove order.UserId field from SQL string, do not update
                    End If

                    ' A nonzero TransferServerId converts to True, e.g. UserId 5 with
                    ' TransferServerId 9 writes UserId =  9. If the assignment was already removed
                    ' above, nothing is found to replace, so keeping the original user wins over a
                    ' transfer.
                    If myOrder.TransferServerId Then
                        sql = sql.Replace("UserId =  " & myOrder.UserId.GetValueOrDefault & ",", "UserId =  " & myOrder.TransferServerId.GetValueOrDefault & ",")  ' Replace order.UserId with the transfer server
                    End If

                    ' The call-center notification is awaited before the ticket statement runs, so
                    ' it has happened even if that statement then fails.
                    If SettingsHelpers.StartupParameters.IsCallCenter() Then
                        Await CallCenterOrderUpdated(myOrder.OrderId.GetValueOrDefault)
                    End If
                End If

                ' Runs the one INSERT or UPDATE built above; an exception here skips all line
                ' writes and ends in the Catch.
                Await mAdo.SqlExecuteAsync(sql)

                If order.OrderId = 0 Then

                    ' The insert does not return the identity, so the new id is looked up
                    ' afterwards from user and terminal; every line below is written against it.
                    newOrderId = Await GetNewOrderId(order.UserId.GetValueOrDefault, order.TerminalId.GetValueOrDefault)

                    ' A new call-center ticket gets its store id, a SubmittedAtCallCenter status
                    ' entry, PosOrderId -1 and PosReceived 0.
                    If SettingsHelpers.StartupParameters.IsCallCenter() Then
                        Await mAdo.UpdateStoreId("Tickets", "TicketId", newOrderId, order.StoreId)
                        CallCenterUtilities.AddOrderStatusUpdate(CallCenterEnums.eOrderStatus.SubmittedAtCallCenter, "", newOrderId, 0, order.StoreId, "", "")
                        sql = "Update Tickets Set PosOrderId=-1, PosReceived=0 Where TicketId = " & newOrderId
                        Await mAdo.SqlExecuteAsync(sql)
                    End If
                Else
                    ' A recalled call-center ticket is flagged OrderUpdated with PosReceived 0,
                    ' gets its store id, has PosReceived cleared once more and then gets a
                    ' RecalledAndSubmitted status entry.
                    If SettingsHelpers.StartupParameters.IsCallCenter() Then
                        sql = "Update Tickets Set PosReceived=0, OrderUpdated=1 Where TicketId=" & newOrderId
                        Await mAdo.SqlExecuteAsync(sql)
                        Await mAdo.UpdateStoreId("Tickets", "TicketId", newOrderId, order.StoreId)

                        sql = "Update Tickets Set PosReceived=0 Where TicketId = " & newOrderId
                        Await mAdo.SqlExecuteAsync(sql)
                        CallCenterUtilities.AddOrderStatusUpdate(CallCenterEnums.eOrderStatus.RecalledAndSubmitted, "", newOrderId, 0, order.StoreId, "", "")
                    End If

                    ' Every ItemTypeId 10 line of a recalled ticket is deleted before the lines
                    ' are written again; lines of other types keep their ids and are updated
                    ' below.
                    sql = "Delete From TicketDetails Where ItemTypeId=10 And TicketId=" & order.OrderId
                    Await mAdo.SqlExecuteAsync(sql)
                End If

                ' Merge candidates are new lines with no line discount and no modifiers;
                ' discounted or modified lines are never merged.
                If combineTicketItems AndAlso Not isCombineOrder Then

                    Dim combinableItems = From x In orderDetails Where x.ItemStatusID = eItemStatusID.NewItem AndAlso x.LineItemDiscountAmount = 0 AndAlso x.LineItemDiscountValue = 0 AndAlso x.Modifiers.Count = 0

                    ' Iterating a ToList snapshot lets the loop remove merged lines from
                    ' orderDetails without disturbing the enumeration.
                    For Each parentRecord In combinableItems.ToList
                        ' Loop thru, group and combine Regular Items
                        For Each listitem In (From x In orderDetails Where x.ItemStatusID = eItemStatusID.RecallItem AndAlso x.LineItemDiscountAmount = 0 AndAlso x.LineItemDiscountValue = 0 AndAlso x.Modifiers.Count = 0 Select x).ToList
                            ' A recalled line matches when price, item type, tax rate, item id,
                            ' name and guest are all equal. It then absorbs the new line, e.g. a
                            ' new line of 2 totalling 6.00 onto a recalled 1 at 3.00 gives 3 at
                            ' 9.00.
                            If parentRecord.PriceEach = listitem.PriceEach AndAlso parentRecord.ItemType = listitem.ItemType AndAlso parentRecord.TaxRateId = listitem.TaxRateId AndAlso
                               parentRecord.ItemId = listitem.ItemId AndAlso parentRecord.ItemName = listitem.ItemName AndAlso
                               parentRecord.GuestId = listitem.GuestId Then
                                listitem.Qty += parentRecord.Qty
                                listitem.PriceTotal += parentRecord.PriceTotal
                                ' The new line is dropped so it is not inserted, and Exit For
                                ' stops at the first matching recalled line.
                                orderDetails.Remove(parentRecord)
                                Exit For
                            End If
                        Next
                    Next

                End If

                ' A normal save writes every line followed by its modifiers; a combined order
                ' takes the Else branch instead.
                If Not isCombineOrder Then
                    For Each record In orderDetails.ToList

                        ' And Insert them
                        Dim ani As Integer = record.ItemStatusID.GetValueOrDefault
                        ' A missing or zero item status is stored as 1.
                        If ani = 0 Then ani = 1

                        ' New lines (TicketDetailsId 0) and ComboDiscount lines are inserted;
                        ' every other line updates its existing row.
                        If record.TicketDetailsId = 0 OrElse record.ItemType = Enums.eItemTypeId.ComboDiscount Then
                            record.PreptextLanguage2 = record.PrepText
                            ' A label printer string of any length other than 5 is reset to 00000.
                            If Len(record.LabelPrinterString) <> 5 Then record.LabelPrinterString = "00000"
                            sql = "Insert Into TicketDetails (TicketId, TimeDateStamp, GuestId, Quantity, ItemName, ItemNameLanguage2, Price, TaxRateId, "
                            sql &= "ItemTypeId, ItemId, MiscPrinterId, RemovedItemReasonId, ItemStatusId, HoldDateTime, IniQty, Deposit, PrepPrinters, LabelPrinters, "
                            sql &= "PrepText, PrepText2, InventoryAdjust, BoundItem, IsModifier, LineItemDiscountAmount, LineItemDiscountValue, LineItemDiscountType, OriginalPrice, RevenueCenterId, GuestName, ItemNotes, IsSpecialPrice, "
                            sql &= "UserId, CompUserId, LineDiscountUserId, PriceChangeUserId, VoidUserId, PreTaxDiscountAmount, PreTaxDiscountType, PreTaxDiscountName, PreTaxDiscountUserId, PreTaxDiscountId, PreTaxDiscountCount)"
                            ' Names are cut to 100 characters; empty prep texts fall back to the
                            ' item name, InventoryAdjust defaults to 1, OriginalPrice to PriceEach
                            ' and RevenueCenterId to 0, and BoundItem holds the line's
                            ' OrderItemGuid as text. IsSpecialPrice True becomes 1 via Math.Abs of
                            ' CInt, and the pre-tax discount is rounded to two decimals by
                            ' FormatNumber.
                            sql &= "Values (" & newOrderId & ", GetDate(), " & record.GuestId & ", " & Str(record.Qty) & ", N'" & EscapeSqlText(Strings.Left(record.ItemName, 100)) & "', N'" & EscapeSqlText(Strings.Left(record.ItemNameLanguage2, 100)) & "', " & Str(record.PriceEach) & ", " & record.TaxRateId & ", " &
                                   record.ItemType & ", " & record.ItemId & ", " & record.MiscPrinterId & ", " & record.RemovedItemReasonId & ", " & ani & ", " & MiscUtilities.MakeUSDate(record.HoldDateTime.GetValueOrDefault) & ", " & Str(record.InitialQty) & ", " & Str(record.BottleDeposit) & ", '" & EscapeSqlText(record.PrepPrinterString) & "', '" & EscapeSqlText(record.LabelPrinterString) & "', N'" &
                                   EscapeSqlText(If(Len(record.PrepText) > 0, record.PrepText, record.ItemName)) & "', N'" & EscapeSqlText(If(Len(record.PrepText2) > 0, record.PrepText2, record.ItemName)) & "', " & Str(If(record.InventoryAdjust.HasValue, record.InventoryAdjust, 1)) & ", '" & EscapeSqlText(Convert.ToString(record.OrderItemGuid)) & "', 0," & Str(record.LineItemDiscountAmount) & ", " & Str(record.LineItemDiscountValue) & ", " & record.LineItemDiscountType & ", " & Str(If(record.OriginalPrice.HasValue, record.OriginalPrice, record.PriceEach)) & ", " & If(record.RevenueCenterId, 0) & ", N'" & EscapeSqlText(record.GuestName) & "', N'" &
                                   DatabaseRoutines.CleanSql(record.ItemNotes) & "', " & CStr(If(record.IsSpecialPrice.HasValue, Math.Abs(CInt(record.IsSpecialPrice)), 0)) & ", " & record.UserId & ", " & record.CompUserId & ", " & record.LineDiscountUserId & ", " & record.PriceChangeUserId & ", " & record.VoidUserId & ", " &
                                   Str(FormatNumber(record.PreTaxDiscountAmount, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & ", " & record.PreTaxDiscountType & ", N'" & EscapeSqlText(record.PreTaxDiscountName) & "', " & record.PreTaxDiscountUserId & ", " & record.PreTaxDiscountId & ", " & record.PreTaxDiscountCount.GetValueOrDefault & ")"
                            ' Each remaining plain literal that starts with the raw item name,
                            ' prep text or language-2 prep text gains an N prefix; literals
                            ' already opened with N are not matched, because the N sits between
                            ' their comma and quote.
                            sql = sql.Replace(", '" & record.ItemName, ", N'" & record.ItemName)
                            sql = sql.Replace(", '" & record.PrepText, ", N'" & record.PrepText)
                            sql = sql.Replace(", '" & record.PreptextLanguage2, ", N'" & record.PreptextLanguage2)
                        Else
                            ' The update rewrites guest, hold time, removal reason, status,
                            ' quantity, name, special price, deposit, price, line discount, guest
                            ' name, notes, user ids and pre-tax discount fields; item id, tax
                            ' rate, printers and prep text stay as stored.
                            sql = "Update TicketDetails Set GuestId = " & record.GuestId.GetValueOrDefault & ", HoldDateTime = " & MiscUtilities.MakeUSDate(record.HoldDateTime.GetValueOrDefault) & ", RemovedItemReasonId = " & record.RemovedItemReasonId & ", ItemStatusId = " & CStr(ani) & ", Quantity = " & Str(record.Qty)
                            sql = sql & ", ItemName = N'" & EscapeSqlText(Strings.Left(record.ItemName, 100)) & "'"
                            sql = sql & ", IsSpecialPrice = " & CStr(If(record.IsSpecialPrice.HasValue, Math.Abs(CInt(record.IsSpecialPrice)), 0))
                            sql = sql & ", Deposit = " & Str(record.BottleDeposit) & ", Price = " & Str(record.PriceEach)
                            sql = sql & ", LineItemDiscountAmount = " & Str(record.LineItemDiscountAmount) & ", LineItemDiscountValue = " & Str(record.LineItemDiscountValue) & ", LineItemDiscountType = " & record.LineItemDiscountType & ", GuestName = N'" & EscapeSqlText(record.GuestName) & "', " &
                                  "ItemNotes = N'" & DatabaseRoutines.CleanSql(record.ItemNotes) & "', " &
                                  "UserId = " & record.UserId & "," &
                                  "CompUserId = " & record.CompUserId & "," &
                                  "LineDiscountUserId = " & record.LineDiscountUserId & "," &
                                  "PriceChangeUserId = " & record.PriceChangeUserId & "," &
                                  "VoidUserId = " & record.VoidUserId & "," &
                                  "PreTaxDiscountAmount = " & Str(FormatNumber(record.PreTaxDiscountAmount, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & "," &
                                  "PreTaxDiscountType = " & record.PreTaxDiscountType & "," &
                                  "PreTaxDiscountName = N'" & EscapeSqlText(record.PreTaxDiscountName) & "'," &
                                  "PreTaxDiscountUserId = " & record.PreTaxDiscountUserId & "," &
                                  "PreTaxDiscountId = " & record.PreTaxDiscountId & ", " &
                                  "PreTaxDiscountCount = " & record.PreTaxDiscountCount.GetValueOrDefault &
                                  " Where TicketDetailsId = " & record.TicketDetailsId
                        End If

                        ' The parent row is written before its modifiers, which refer to it
                        ' through BoundItem, the parent's OrderItemGuid, not through its row id.
                        Await mAdo.SqlExecuteAsync(sql)

                        ' Item modifiers
                        For Each voidmod In record.Modifiers.ToList

                            ' A modifier without a row is filled in and added through the context;
                            ' an existing one is loaded and partly updated.
                            If voidmod.TicketDetailsId = 0 Then

                                Dim amo As Integer = voidmod.ItemStatusID.GetValueOrDefault
                                ' Same status rule as the parent line: 0 or missing becomes 1.
                                If amo = 0 Then amo = 1

                                If Len(voidmod.LabelPrinterString) <> 5 Then voidmod.LabelPrinterString = "00000"
                                voidmod.PreptextLanguage2 = voidmod.PrepText

                                voidmod.TicketId = newOrderId
                                voidmod.TimeDateStamp = Now
                                ' A new modifier takes guest, guest name, quantity, tax rate, hold
                                ' time, prep printers, revenue center and bound item from its
                                ' parent, e.g. a modifier on a line of quantity 3 is stored with
                                ' quantity 3.
                                voidmod.GuestId = record.GuestId
                                voidmod.GuestName = record.GuestName
                                voidmod.Quantity = record.Qty
                                ' Modifier names are cut to 50 characters, not the 100 used for
                                ' lines.
                                voidmod.ItemName = Strings.Left(voidmod.ItemName, 50)
                                voidmod.Price = voidmod.PriceEach
                                voidmod.TaxRateId = record.TaxRateId
                                voidmod.ItemTypeId = voidmod.ItemType
                                voidmod.ItemId = voidmod.ItemId
                                voidmod.MiscPrinterId = voidmod.MiscPrinterId
                                voidmod.RemovedItemReasonId = voidmod.RemovedItemReasonId
                                voidmod.ItemStatusID = amo
                                voidmod.HoldDateTime = record.HoldDateTime
                                voidmod.IniQty = voidmod.InitialQty
                                voidmod.Deposit = voidmod.BottleDeposit
                                voidmod.PrepPrinters = record.PrepPrinterString
                                ' LabelPrinterString was already forced to five characters above,
                                ' so this copies it as it stands.
                                voidmod.LabelPrinters = If(Len(voidmod.LabelPrinterString) <> 5, "00000", voidmod.LabelPrinterString)
                                ' An empty prep text takes the already-truncated modifier name,
                                ' and PrepText2 copies the result.
                                voidmod.PrepText = If(Len(voidmod.PrepText) > 0, voidmod.PrepText, voidmod.ItemName)
                                voidmod.PrepText2 = voidmod.PrepText
                                voidmod.InventoryAdjust = voidmod.InventoryAdjust
                                voidmod.BoundItem = record.OrderItemGuid
                                voidmod.IsModifier = True
                                voidmod.RevenueCenterId = record.RevenueCenterId
                                ' Each new modifier gets a fresh RowGuid and is marked as not yet
                                ' synced.
                                voidmod.RowGuid = Guid.NewGuid
                                voidmod.IsSynced = False
                                voidmod.TaxRateId = record.TaxRateId

                                dbContext.TicketDetails.Add(voidmod)
                                ' Saving once per modifier commits each insert before the next
                                ' modifier is handled.
                                Await dbContext.SaveChangesAsync()

                            Else
                                ' The stored row is loaded by id and tracked by the context. If no
                                ' row has that id, FirstOrDefault yields Nothing and the first
                                ' assignment throws; the outer Catch logs it and the method
                                ' returns 0 with the earlier rows already written.
                                With dbContext.TicketDetails.Where(Function(x) x.TicketDetailsId = voidmod.TicketDetailsId).FirstOrDefault
                                    .GuestId = voidmod.GuestId
                                    .GuestName = voidmod.GuestName
                                    .HoldDateTime = voidmod.HoldDateTime
                                    .RemovedItemReasonId = voidmod.RemovedItemReasonId
                                    .ItemStatusID = voidmod.ItemStatusID
                                    ' Quantity comes from the modifier's own Qty, not from the
                                    ' parent; only these eight fields are changed.
                                    .Quantity = voidmod.Qty
                                    .Deposit = voidmod.BottleDeposit
                                    .Price = voidmod.PriceEach
                                End With
                                Await dbContext.SaveChangesAsync()

                            End If

                        Next

                    Next
                Else
                    ' A combined order writes only its Tip lines; all other lines and all
                    ' modifiers are left untouched here.
                    For Each record In orderDetails.ToList

                        Dim ani As Integer = record.ItemStatusID.GetValueOrDefault
                        If ani = 0 Then ani = 1

                        ' Tip lines are always inserted, whatever their TicketDetailsId, using the
                        ' same value rules as the normal insert.
                        If record.ItemType = Enums.eItemTypeId.Tip Then
                            record.PreptextLanguage2 = record.PrepText
                            If Len(record.LabelPrinterString) <> 5 Then record.LabelPrinterString = "00000"
                            sql = "Insert Into TicketDetails (TicketId, TimeDateStamp, GuestId, Quantity, ItemName, ItemNameLanguage2, Price, TaxRateId, "
                            sql &= "ItemTypeId, ItemId, MiscPrinterId, RemovedItemReasonId, ItemStatusId, HoldDateTime, IniQty, Deposit, PrepPrinters, LabelPrinters, "
                            sql &= "PrepText, PrepText2, InventoryAdjust, BoundItem, IsModifier, LineItemDiscountAmount, LineItemDiscountValue, LineItemDiscountType, "
                            sql &= "OriginalPrice, RevenueCenterId, GuestName, ItemNotes, IsSpecialPrice, UserId, CompUserId, LineDiscountUserId, PriceChangeUserId, VoidUserId, "
                            sql &= "PreTaxDiscountAmount, PreTaxDiscountType, PreTaxDiscountName, PreTaxDiscountUserId, PreTaxDiscountId, PreTaxDiscountCount)"
                            sql &= "Values (" & newOrderId & ", GetDate(), " & record.GuestId & ", " & Str(record.Qty) & ", N'" & EscapeSqlText(Strings.Left(record.ItemName, 100)) & "', N'" & EscapeSqlText(Strings.Left(record.ItemNameLanguage2, 100)) & "', " & Str(record.PriceEach) & ", " & record.TaxRateId & ", " &
                                   record.ItemType & ", " & record.ItemId & ", " & record.MiscPrinterId & ", " & record.RemovedItemReasonId & ", " & ani & ", " & MiscUtilities.MakeUSDate(record.HoldDateTime.GetValueOrDefault) & ", " & Str(record.InitialQty) & ", " & Str(record.BottleDeposit) & ", '" & EscapeSqlText(record.PrepPrinterString) & "', '" & EscapeSqlText(record.LabelPrinterString) & "', N'" &
                                   EscapeSqlText(If(Len(record.PrepText) > 0, record.PrepText, record.ItemName)) & "', N'" & EscapeSqlText(If(Len(record.PrepText2) > 0, record.PrepText2, record.ItemName)) & "', " & Str(If(record.InventoryAdjust.HasValue, record.InventoryAdjust, 1)) & ", '" & EscapeSqlText(Convert.ToString(record.OrderItemGuid)) & "', 0," & Str(record.LineItemDiscountAmount) & ", " & Str(record.LineItemDiscountValue) & ", " & record.LineItemDiscountType & ", " & Str(If(record.OriginalPrice.HasValue, record.OriginalPrice, record.PriceEach)) & ", " & If(record.RevenueCenterId, 0) & ", N'" & EscapeSqlText(record.GuestName) & "', N'" &
                                   DatabaseRoutines.CleanSql(record.ItemNotes) & "', " & CStr(If(record.IsSpecialPrice.HasValue, Math.Abs(CInt(record.IsSpecialPrice)), 0)) & ", " & record.UserId & ", " & record.CompUserId & ", " & record.LineDiscountUserId & ", " & record.PriceChangeUserId & ", " & record.VoidUserId & ", " &
                                   Str(FormatNumber(record.PreTaxDiscountAmount, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & ", " & record.PreTaxDiscountType & ", N'" & EscapeSqlText(record.PreTaxDiscountName) & "', " & record.PreTaxDiscountUserId & ", " & record.PreTaxDiscountId & ", " & record.PreTaxDiscountCount.GetValueOrDefault & ")"
                            ' Same N-prefix pass as the normal insert, applied to plain literals
                            ' that start with the raw item name, prep text or language-2 prep
                            ' text.
                            sql = sql.Replace(", '" & record.ItemName, ", N'" & record.ItemName)
                            sql = sql.Replace(", '" & record.PrepText, ", N'" & record.PrepText)
                            sql = sql.Replace(", '" & record.PreptextLanguage2, ", N'" & record.PreptextLanguage2)

                            ' The statement runs only inside the Tip branch, so other lines of a
                            ' combined order issue no SQL.
                            Await mAdo.SqlExecuteAsync(sql)
                        End If

                    Next
                End If

                ' The new id is stored on order before notes and later calls read order.OrderId.
                If order.OrderId = 0 Then order.OrderId = newOrderId

                If order.OrderNotes.Count > 0 Then                ' new order has a message
                    For Each i In order.OrderNotes
                        ' Only notes with Id 0 are added, each with its own save, so notes saved
                        ' earlier are not added twice.
                        If i.Id = 0 Then
                            i.TicketId = order.OrderId.GetValueOrDefault
                            dbContext.OrderNotes.Add(i)
                            Await dbContext.SaveChangesAsync()
                        End If
                    Next
                End If

                ' Call-center saves record the user's display name against the ticket and store.
                If SettingsHelpers.StartupParameters.IsCallCenter() Then
                    Await CallCenterUtilities.SaveUserName(order.UserNameFirstLastInitial, order.OrderId.GetValueOrDefault, order.StoreId)
                End If

                ' Runs after every line and modifier is written: the rounded total for newOrderId
                ' is computed first and passed to SetOrderStatus with the two auto-settle flags.
                Await MiscUtilities.SetOrderStatus(order, Await MiscUtilities.RoundOrderTotal(newOrderId, roundFactor), autoSettleFractionalBalance, autoSettleOrdersWithNoTransactions)

                ' An age verification row is inserted only when a method with a positive id was
                ' chosen; SaveAgeVerificationMethodLog logs its own errors rather than throwing.
                If order.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethodId > 0 Then
                    Await SaveAgeVerificationMethodLog(order.OrderId.GetValueOrDefault, order.AgeVerificationLog)
                End If

                ' Called once the ticket has its final id and status.
                Await UpdateRemoteDisplayLog(order)


                ' Flushes anything still tracked by the context before the id is returned.
                Await dbContext.SaveChangesAsync()

            End Using

            ' Reached only when every step succeeded; the value is the id passed in or the one
            ' looked up after the insert.
            Return CInt(newOrderId)

        Catch ex As Exception
            ' Any exception, including a failed id lookup or a missing modifier row, is logged
            ' twice: once on its own and once with the last SQL text.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            SettingsHelpers.ErrorLog.WriteErrorLogSql(ex, sql)
            ' 0 tells the caller the save failed; rows written before the failure remain.
            Return 0
        End Try

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Doubles apostrophes, e.g. it's becomes it''s. Nothing is returned unchanged, and Visual
    ''' Basic's &amp; turns it into empty text, so the literal ends up with no characters.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

#End Region

End Class
