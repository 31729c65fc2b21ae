' Loads one ticket row by id into a new Ticket, filling it column by column and adding looked-up
' values: delivery zone and tax-exempt status for the customer, the bar tab, void reason text and
' user initials. After the connection closes, it attaches the age verification log and order notes
' for the same id. StartupParameters.IsCallCenter is checked twice: once to pick the extra column
' in the query and again to read it back, so both checks must stay matched. A failure while
' loading the row returns Nothing. A failure in the trailing lookups is only logged, and the
' partly filled ticket is still returned.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Partial Public Class OrderEntry
    ''' <summary>
    ''' If no row matches, the caller gets a fresh Ticket with its default values rather than
    ''' Nothing. The later lookups then run with OrderId.GetValueOrDefault, which gives 0 when
    ''' OrderId has no value.
    ''' </summary>
    Public Shared Async Function GetOrder(orderId As Integer) As Task(Of Ticket)
        Try
            Dim sSql As String = String.Empty
            Dim order As New Ticket
            sSql = "Select TimeDateStamp, OrderStarted, CustomerDetailsId, Discount, BarTabId, TicketId, Void, VoidReasonId, VoidUserId, TerminalId, Guests, SeatingChartId, RefundId, "
            sSql &= "SubTotal, Tax1, Tax2, Tax3, OrderTypeId, UserId, DelayOrder, DelayOrderDateTime, WebOrderId, Notes, Settled, CompUserId, CombineUserId, "
            sSql &= "GratuityTypeID, GratuityAmount, DeliveryCharge, SurchargeAmount, LoyaltyCardId, LoyaltyCardBonus, DrawerResetId, LoyaltyCardTrack, Split, CustomerName, ThirdPartyId, UberEatsOrderId "
            ' Call-center builds read StoreId and the others read CallCenterTicketId. Whichever
            ' column is added here is the only one the reader can access later.
            If StartupParameters.IsCallCenter Then
                sSql &= ", StoreId "
            Else
                sSql &= ", CallCenterTicketId "
            End If
            sSql &= "From Tickets Where TicketId = @TicketId"
            Using Cn As New SqlConnection(ConnString(False))
                Cn.Open()
                Using cmd As New SqlCommand(DatabaseRoutines.CleanSql(sSql), Cn)
                    ' The id is bound as a typed Int parameter, so the text passed through
                    ' CleanSql holds only the placeholder.
                    cmd.Parameters.Add("@TicketId", SqlDbType.Int).Value = orderId
                    Using DReader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' Each row read overwrites the same Ticket, so if more than one row came
                        ' back, the last one's values would win.
                        While Await DReader.ReadAsync()
                            With order
                                ' Null dates are replaced with the current time at load. A ticket
                                ' with no stored date therefore shows the moment it was recalled.
                                .TimeDateStamp = DateOrDefault(DReader("TimeDateStamp"), Now)
                                .OrderStarted = DateOrDefault(DReader("OrderStarted"), Now)
                                .CustomerDetailsId = IntOrDefault(DReader("CustomerDetailsId"), 0)
                                ' Customer lookups run only for a positive id. Otherwise
                                ' DeliveryZoneId and TaxExempt keep whatever the new Ticket
                                ' started with.
                                If .CustomerDetailsId > 0 Then
                                    .DeliveryZoneId = Await _customerInfo.DeliveryZoneIdFromCustomerDetailsId(CInt(.CustomerDetailsId))
                                    .TaxExempt = Await _customerInfo.GetTaxExemptStatusByCustomerDetailsId(CInt(.CustomerDetailsId))
                                End If
                                .Discount = DoubleOrDefault(DReader("Discount"), 0D)
                                .CompUserId = IntOrDefault(DReader("CompUserId"), 0)
                                .CombineUserId = IntOrDefault(DReader("CombineUserId"), 0)
                                .BarTabId = IntOrDefault(DReader("BarTabId"), 0)
                                If .BarTabId > 0 Then
                                    .BarTab = Await GetBarTab(CInt(.BarTabId))
                                End If
                                .TicketId = IntOrDefault(DReader("TicketId"), 0)
                                ' OriginalTicketId, OrderId and OrderIdText all mirror the stored
                                ' TicketId. For example, TicketId 1042 gives OrderIdText "1042".
                                .OriginalTicketId = .TicketId
                                .OrderId = .TicketId
                                .OrderIdText = .OrderId.ToString
                                .Void = BoolOrDefault(DReader("Void"), False)
                                .VoidReasonId = IntOrDefault(DReader("VoidReasonId"), 0)
                                .Settled = BoolOrDefault(DReader("Settled"), False)
                                ' With no void reason id, the text is set to empty rather than
                                ' left unset. The void user name below follows the same pattern.
                                If .VoidReasonId > 0 Then
                                    .VoidReasonText = Await TempRoutinesNeedToUpdate.VoidReasonFromId(CInt(.VoidReasonId))
                                Else
                                    .VoidReasonText = String.Empty
                                End If
                                .VoidUserId = IntOrDefault(DReader("VoidUserId"), 0)
                                If .VoidUserId > 0 Then
                                    .VoidUserNameFirstLastInitial = Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(CInt(.VoidUserId))
                                Else
                                    .VoidUserNameFirstLastInitial = String.Empty
                                End If
                                .TerminalId = IntOrDefault(DReader("TerminalId"), 0)
                                .Guests = IntOrDefault(DReader("Guests"), 0)
                                .SeatingChartId = IntOrDefault(DReader("SeatingChartId"), 0)
                                .Subtotal = DoubleOrDefault(DReader("Subtotal"), 0D)
                                .Tax1 = DoubleOrDefault(DReader("Tax1"), 0D)
                                .Tax2 = DoubleOrDefault(DReader("Tax2"), 0D)
                                .Tax3 = DoubleOrDefault(DReader("Tax3"), 0D)
                                .OrderTypeId = IntOrDefault(DReader("OrderTypeId"), 0)
                                .UserId = IntOrDefault(DReader("UserId"), 0)
                                ' Unlike the void user, this lookup runs even when UserId is 0.
                                .UserNameFirstLastInitial = Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(CInt(.UserId))
                                .DelayOrder = BoolOrDefault(DReader("DelayOrder"), False)
                                .DelayOrderDateTime = DateOrDefault(DReader("DelayOrderDateTime"), Now)
                                .GratuityTypeID = IntOrDefault(DReader("GratuityTypeID"), 0)
                                .GratuityAmount = DoubleOrDefault(DReader("GratuityAmount"), 0D)
                                .DeliveryCharge = DoubleOrDefault(DReader("DeliveryCharge"), 0D)
                                .SurchargeAmount = DoubleOrDefault(DReader("SurchargeAmount"), 0D)
                                .RefundId = IntOrDefault(DReader("RefundId"), 0)
                                ' The card id and track data are written into the LoyaltyCard
                                ' object the Ticket already holds rather than into a new card.
                                .LoyaltyCard.LoyaltyCardId = IntOrDefault(DReader("LoyaltyCardId"), 0)
                                .LoyaltyCard.TrackData = StringOrDefault(DReader("LoyaltyCardTrack"), String.Empty)
                                .LoyaltyBonusAmount = DoubleOrDefault(DReader("LoyaltyCardBonus"), 0D)
                                .WebOrderId = IntOrDefault(DReader("WebOrderId"), 0)
                                .Notes = StringOrDefault(DReader("Notes"), String.Empty)
                                .CustomerName = StringOrDefault(DReader("CustomerName"), String.Empty)
                                .DrawerResetId = IntOrDefault(DReader("DrawerResetId"), 0)
                                .Split = IntOrDefault(DReader("Split"), 0)
                                .ThirdPartyId = StringOrDefault(DReader("ThirdPartyId"), String.Empty)
                                .UberEatsOrderId = StringOrDefault(DReader("UberEatsOrderId"), String.Empty)
                                ' On a call-center build every loaded ticket counts as a
                                ' call-center order. Elsewhere only a nonzero CallCenterTicketId
                                ' marks it: 0 gives False and 57 gives True.
                                If StartupParameters.IsCallCenter Then
                                    .StoreId = StringOrDefault(DReader("StoreId"), String.Empty)
                                    .IsCallCenterOrder = True
                                Else
                                    .CallCenterTicketId = IntOrDefault(DReader("CallCenterTicketId"), 0)
                                    .IsCallCenterOrder = .CallCenterTicketId <> 0
                                End If
                            End With
                        End While
                        DReader.Close()
                    End Using
                End Using
                Cn.Close()
            End Using
            ' A separate Try keeps a failure in these two lookups from discarding the ticket
            ' already loaded above.
            Try
                order.AgeVerificationLog = Await GetAgeVerificationInfo(order.OrderId.GetValueOrDefault)
                ' The notes are copied into an ObservableCollection.
                order.OrderNotes = New System.Collections.ObjectModel.ObservableCollection(Of OrderNote)(Await OrderNotes(order.OrderId.GetValueOrDefault))
            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
            Return order
        Catch ex As Exception
            ' Any exception from opening the connection, running the query or the per-row lookups
            ' ends here. Callers must therefore be ready for Nothing.
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
