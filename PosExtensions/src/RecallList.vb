' Builds the order recall list. GetOrders assembles a SQL query over Tickets from its filter
' arguments, runs it, and maps each row into an OrderRecallList. It then adds the driver, balance
' due, prep ticket count, card transaction flag, customer name and phone, and table status to each
' row through further lookups, and each shown helper opens its own connection or context. Phone
' format settings are read once per call and reused for every row's customer lookup. Each private
' helper logs exceptions and returns 0, False or Nothing, so a failed lookup leaves a neutral
' value in that row, while any exception inside GetOrders itself discards the whole list.
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ApplicationSettings

''' <summary>
''' All members are Shared and keep no state between calls, so every GetOrders call rereads settings
''' and opens fresh connections.
''' </summary>
Public Class RecallList

    ''' <summary>
    ''' Returns the user on the ticket's delivery row, or 0 when there is none; errors are logged
    ''' and also give 0, so callers cannot tell a failed lookup from a missing delivery.
    ''' </summary>
    Private Shared Function DriverId(orderId As Integer) As Integer
        Try
            Using db = New AppDBContext
                Return (From x In db.Deliveries Where x.TicketId = orderId Select x.UserId).DefaultIfEmpty(0).FirstOrDefault.Value
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "DriverId", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 207)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' With orderId = 0 this lists tickets matching the list filters; with any other orderId only
    ''' the settled and archived flags apply and the query is narrowed to that one ticket.
    ''' </summary>
    Public Shared Async Function GetOrders(
                                 orderId As Integer,
                                 ordersOpenAllCommandIndex As Integer,
                                 orderListDelayedCommandIndex As Integer,
                                 myOrdersCommandIndex As Integer,
                                 allowCrossEdit As Boolean,
                                 userId As Integer,
                                 orderTypesFilterCommandIndex As Integer,
                                 orderAscending As Boolean,
                                 displaySettledOrders As Boolean,
                                 displayArchivedOrders As Boolean,
                                 vatTax As Boolean,
                                 voidsOnly As Boolean,
                                 Optional isApp As Boolean = False,
                                 Optional isUberEats As Boolean = False
                                 ) As Task(Of IEnumerable(Of OrderRecallList))
        Try
            Dim viewData = New List(Of OrderRecallList)

            Dim phoneSettings As PhoneFormatSettings = Await GetPhoneFormatSettings()
            ' Only index 2 switches the list to delayed orders and sorts by their delay time
            ' instead of ticket number.
            Dim delayedOrdersOnly As Boolean = orderListDelayedCommandIndex = 2
            ' Forcing index 1 skips the open-only filter below, so voided tickets show whether or
            ' not they were settled or checked in.
            If voidsOnly Then ordersOpenAllCommandIndex = 1

            'Called from app
            Dim Top20 As String = If(isApp, " Top 20 ", "")
            ' Every column read by name in the loop must stay in this select list, or the reader
            ' throws and the call returns Nothing.
            Dim Qry As String = "Select " & Top20 & " Tickets.TicketId, UserId, OrderTypeId, CustomerDetailsId, SeatingChartId, Tickets.BarTabId, Archived, DrawerReset, Split, "
            Qry &= "Tickets.TimeDateStamp, OrderStarted, Settled, Void, Tickets.Split, Tickets.CustomerName, Notes, "
            Qry &= "Subtotal, Tax1, Tax2, Tax3, Discount, GratuityAmount, SurchargeAmount, DeliveryCharge, "
            Qry &= "WebOrderId, DelayOrder, DelayOrderDateTime, DeliveryStatus, CheckIn, WebOrderId, CallCenterTicketId, UberEatsOrderId From Tickets "
            ' The always-true TicketId<>0 condition lets every later clause begin with "And".
            Qry &= "Where Tickets.TicketId<>0 "

            If orderId = 0 Then
                Qry &= "And Archived = 0 "
                ' Index 0 means open orders only; UberEats listing skips this because it applies
                ' its own CheckIn test below.
                If ordersOpenAllCommandIndex = 0 And Not isUberEats Then
                    Qry &= "And CheckIn = 0 "
                    ' Since CheckIn = 0 is already required, this keeps unsettled tickets plus
                    ' settled web or call-center tickets that are not yet checked in.
                    Qry &= "And ((Settled = 0) Or (WebOrderId > 0 And CheckIn = 0) Or (CallCenterTicketId > 0 And CheckIn = 0)) "
                End If
                If voidsOnly Then
                    Qry &= "And Void = 1 "
                Else
                    Qry &= "And Void = 0 "
                End If

                If delayedOrdersOnly Then
                    ' No trailing space is appended here; the next clause's leading "And" still
                    ' follows the closing parenthesis as valid SQL.
                    Qry &= "And (DelayOrder <> 0 )"
                Else
                    'Open Order an Delayed orders should be displayed best as possible
                    'with the highest priority. 
                    Qry &= "And ((DelayOrderDateTime <= GetDate()) or (DelayOrder=0))"
                End If

                ' A user who may not cross-edit always sees only their own tickets, whatever
                ' myOrdersCommandIndex says.
                If myOrdersCommandIndex = 0 Or allowCrossEdit = False Then Qry &= "And UserId = @UserId "
                ' Values 1 to 11 are treated as an OrderTypeId and bound through @OrderTypeId; 0
                ' means no type filter.
                If orderTypesFilterCommandIndex <> 0 And orderTypesFilterCommandIndex <= 11 Then
                    Qry &= "And OrderTypeId = @OrderTypeId "
                End If
                If orderTypesFilterCommandIndex = OrderType.Call_Center Then Qry &= "And Tickets.CallCenterTicketId > 0 "
                ' 88, 99 and 400 are filter codes rather than order type ids; for example 99 keeps
                ' any ticket with a web order, regardless of its OrderTypeId.
                If orderTypesFilterCommandIndex = 88 Then Qry &= "And Tickets.BarTabId > 0 "
                If orderTypesFilterCommandIndex = 99 Then Qry &= "And WebOrderId > 0 "
                If orderTypesFilterCommandIndex = 400 Then Qry &= "And OrderTypeId = 3 "

                ' Len of a null UberEatsOrderId is null, so tickets without an UberEats id are
                ' excluded.
                If isUberEats Then Qry &= " And (Len(UberEatsOrderId) > 0 And CheckIn = 0) "

                If orderAscending Then
                    Qry &= If(delayedOrdersOnly, " Order By DelayOrderDateTime Asc", " Order By TicketId Asc")
                Else
                    Qry &= If(delayedOrdersOnly, " Order By DelayOrderDateTime Desc", " Order By TicketId Desc")
                End If

                ' Bar tab mode rewrites the finished text: it joins BarTabs, adds BarTabName to
                ' the selected columns and sorts by tab name. It must run after the Order By is
                ' appended, and the replaced fragments must match the text built above exactly.
                If orderTypesFilterCommandIndex = 88 Then
                    Qry = Replace(Qry, " Where ", " Inner Join BarTabs ON Tickets.BarTabId = BarTabs.BarTabId Where ", 1, -1)
                    Qry = Replace(Qry, " From Tickets ", " ,BarTabs.CustomerName As BarTabName From Tickets ", 1, -1)
                    Qry = Replace(Qry, " Order By TicketId Asc", " Order By BarTabs.CustomerName Asc ", 1, -1)
                    Qry = Replace(Qry, " Order By TicketId Desc", " Order By BarTabs.CustomerName Desc ", 1, -1)
                End If
            Else
                ' For ticket 57 with both flags False, the text ends "Where Tickets.TicketId<>0
                ' And Settled = 0 And Archived = 0  And TicketId = @TicketId", so a settled ticket
                ' returns an empty list.
                If displaySettledOrders = False Then Qry &= "And Settled = 0 "
                If displayArchivedOrders = False Then Qry &= "And Archived = 0 "
                Qry = Qry & " And TicketId = @TicketId"
            End If

            Dim conString As String = SettingsHelpers.ConnectionString.ConnString(False)
            Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(conString)
                sqlConnection1.Open()
                Dim reader As SqlDataReader
                Dim command As SqlCommand = New SqlCommand(Qry, sqlConnection1)
                ' All three parameters are always bound even when the text does not use them; SQL
                ' Server ignores the unused ones, so every query shape shares the same parameter
                ' set.
                command.Parameters.AddWithValue("@UserId", userId)
                command.Parameters.AddWithValue("@OrderTypeId", orderTypesFilterCommandIndex)
                command.Parameters.AddWithValue("@TicketId", orderId)
                reader = Await command.ExecuteReaderAsync
                Dim order As OrderRecallList
                Do While Await reader.ReadAsync()
                    ' Keywords starts empty here and nothing below fills it.
                    order = New OrderRecallList With {.Keywords = String.Empty}

                    With order
                        ' The DbHelpers defaults turn null columns into 0, False or an empty
                        ' string instead of throwing.
                        .OrderTypeId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("OrderTypeId"), 0)
                        .OrderId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("TicketId"), 0)
                        .WebOrderId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("WebOrderId"), 0)
                        .CallCenterTicketId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("CallCenterTicketId"), 0)
                        .BarTabId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("BarTabId"), 0)
                        .UserId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("UserId"), 0)
                        .SplitMethod = PosExtensions.Common.DbHelpers.IntOrDefault(reader("Split"), 0)
                        .DelayOrder = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("DelayOrder"), False)
                        .Void = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("Void"), False)
                        'If Settled orders start to display the Void button must disabled and the Reactivate button must be visible
                        .VoidVisible = Not order.Void
                        .Settled = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("Settled"), False)
                        .IsCheckedIn = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("CheckIn"), False)
                        .Archived = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("Archived"), False)
                        .DrawerReset = PosExtensions.Common.DbHelpers.BoolOrDefault(reader("DrawerReset"), False)
                        .CustomerDetailsId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("CustomerDetailsId"), 0)
                        .SeatingChartId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("SeatingChartId"), 0)
                        ' Null dates become the current time, so a ticket with no recorded start
                        ' appears to have started now.
                        .OrderStarted = PosExtensions.Common.DbHelpers.DateOrDefault(reader("OrderStarted"), Now)
                        .TimeDateStamp = PosExtensions.Common.DbHelpers.DateOrDefault(reader("TimeDateStamp"), Now)
                        .DeliveryStatus = PosExtensions.Common.DbHelpers.IntOrDefault(reader("DeliveryStatus"), 0)
                        ' Any nonzero status counts as in progress; only then is the driver looked
                        ' up, which costs one extra query per delivery row.
                        .IsDeliveryInProgress = .DeliveryStatus <> 0
                        .UberEatsOrderId = PosExtensions.Common.DbHelpers.StringOrDefault(reader("UberEatsOrderId"), "")

                        If .DeliveryStatus <> 0 Then .DriverId = DriverId(.OrderId)

                        ' Each amount is rounded to two decimals before it is combined. For
                        ' example, subtotal 20.00 − discount 2.00 + gratuity 3.00 + surcharge 0 +
                        ' delivery 1.50 gives 22.50.
                        Dim orderTotal As Double = CDbl(FormatNumber(reader("Subtotal"), 2)) - CDbl(FormatNumber(reader("Discount"), 2)) +
                            CDbl(FormatNumber(reader("GratuityAmount"), 2)) + CDbl(FormatNumber(reader("SurchargeAmount"), 2)) +
                            CDbl(FormatNumber(reader("DeliveryCharge"), 2))

                        ' With VAT the tax is treated as already inside the subtotal; otherwise
                        ' the three taxes are summed, rounded and added, so 22.50 plus tax of 1.80
                        ' gives 24.30.
                        If vatTax = False Then orderTotal += CDbl(FormatNumber(reader("Tax1") + reader("Tax2") + reader("Tax3"), 2))
                        ' CStr uses the general format, so 22.5 is stored as "22.5", not "22.50".
                        .OrderTotal = CStr(orderTotal)

                        .Notes = PosExtensions.Common.DbHelpers.StringOrDefault(reader("Notes"), "")
                        .DelayOrderDateTime = PosExtensions.Common.DbHelpers.DateOrDefault(reader("DelayOrderDateTime"), Now)
                        .CustomerName = PosExtensions.Common.DbHelpers.StringOrDefault(reader("CustomerName"), "")

                        ' App calls skip these four lookups, each of which costs a round trip per
                        ' row; their fields keep their defaults, and the app query is also capped
                        ' at 20 rows.
                        If isApp = False Then
                            .BalanceDue = Await BalanceDue(.OrderId, vatTax)

                            .PrepTicketCount = Await PrepTicketCount(.OrderId)

                            .OrderHasCreditCardTransactions = Await OrderHasCreditCardTransactions(.OrderId)

                            .OrderHasOpenTimeSessions = Await OrderEntry.OrderHasOpenTimeSessions(.OrderId)
                        End If

                        ' Customer and table lookups run for app calls too, one awaited call per
                        ' row that has a linked customer or table.
                        If .CustomerDetailsId > 0 Then
                            .CustomerNamePhone = Await _customerInfo.GetCustomerNamePhone(.CustomerDetailsId, phoneSettings)
                        End If

                        ' Tickets without a seating chart get table status 0.
                        If .SeatingChartId > 0 Then
                            .TableStatusId = Await SeatingChartHelpers.GetTableStatus(.SeatingChartId)
                        Else
                            .TableStatusId = 0
                        End If

                    End With
                    viewData.Add(order)
                Loop
                ' The Using block also disposes the connection; these explicit calls release the
                ' command and reader before returning.
                command.Dispose()
                reader.Close()
                sqlConnection1.Close()
                sqlConnection1.Dispose()
                Return viewData
            End Using
        Catch ex As Exception
            ' Returning Nothing rather than an empty list lets callers tell a failure from no
            ' matching orders, but any rows already read are lost.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetOrders", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 194)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Balance due is the ticket total from OrderFunctions.GetTicketTotal minus the sum of
    ''' payments, each rounded to two decimals.
    ''' </summary>
    Private Shared Async Function BalanceDue(orderId As Integer, vatTax As Boolean) As Task(Of Double)
        Try

            Dim sqlQuery As String = String.Empty
            Dim paidAmount As Double = 0

            ' Cash discount is counted as paid, and only non-void transactions whose type is 10 or
            ' lower, 13, 14 or 18 are summed.
            sqlQuery = "SELECT Sum([Amount]+[CashDiscount]) AS SumOfTxAmount FROM Transactions WHERE (TicketId=@TicketId"
            sqlQuery &= ") AND (Void=0) AND (TransactionTypeId<=10 or TransactionTypeId=18 or TransactionTypeId=13 or TransactionTypeId=14)"

            Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection1.Open()
                Dim reader As SqlDataReader
                Dim command As SqlCommand = New SqlCommand(sqlQuery, sqlConnection1)
                command.Parameters.AddWithValue("@TicketId", orderId)
                reader = Await command.ExecuteReaderAsync

                Do While Await reader.ReadAsync

                    ' An aggregate without Group By returns one row even when nothing matches, and
                    ' its sum is null then, which is treated as nothing paid.
                    If Not IsDBNull(reader("SumOfTxAmount")) Then
                        paidAmount = CDbl(reader("SumOfTxAmount"))
                    Else
                        paidAmount = 0
                    End If

                Loop

                command.Dispose()
                reader.Close()
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End Using

            sqlQuery = "Select TransactionId, TxAmount From CreditCardTransactions Where TicketId = @TicketId And Void = 0 And TransactionTypeId = 4"

            Using sqlConnection2 As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection2.Open()
                Dim reader2 As SqlDataReader
                Dim command2 As SqlCommand = New SqlCommand(sqlQuery, sqlConnection2)
                command2.Parameters.AddWithValue("@TicketId", orderId)
                reader2 = Await command2.ExecuteReaderAsync

                Do While Await reader2.ReadAsync

                Loop

                command2.Dispose()
                reader2.Close()
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End Using


            Dim orderTotal As Double = Await OrderFunctions.GetTicketTotal(orderId, vatTax)
            ' For example, a total of 24.30 and 20.00 paid give 4.30; overpayment gives a negative
            ' balance, and errors give 0.
            Return CDbl(FormatNumber(CDbl(FormatNumber(orderTotal, 2)) - CDbl(FormatNumber(paidAmount, 2)), 2))
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "BalanceDue", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 261)
            Return 0
        End Try

    End Function


    Private Shared Async Function PreAuthStatus(orderId As Integer) As Task(Of OrderPreAuthStatus)
        Try
            Dim SqlQuery As String = String.Empty
            Dim orderPreAuthStatus As New OrderPreAuthStatus
            With orderPreAuthStatus
                .TransactionId = 0
                .TransactionTypeId = 0
            End With
            SqlQuery = "Select TransactionId, TransactionTypeId From CreditCardTransactions Where TicketId = @TicketId"
            Using sqlConnection As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim reader As SqlDataReader
                Dim command As SqlCommand = New SqlCommand(SqlQuery, sqlConnection)
                command.Parameters.AddWithValue("@TicketId", orderId)
                reader = Await command.ExecuteReaderAsync
                Do While Await reader.ReadAsync

                Loop
                command.Dispose()
                reader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Using
            Return orderPreAuthStatus
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PreAuthStatus", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 293)
            Return New OrderPreAuthStatus With {.TransactionId = 0, .TransactionTypeId = 0}
        End Try
    End Function

    ''' <summary>
    ''' Counts the PrepTickets rows for the ticket through Entity Framework; errors are logged and
    ''' reported as 0.
    ''' </summary>
    Private Shared Async Function PrepTicketCount(orderId As Integer) As Task(Of Integer)
        Try
            Using db = New AppDBContext
                Return Await (From x In db.PrepTickets Where x.TicketId = orderId).CountAsync
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PrepTicketCount", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 309)
            Return 0
        End Try
    End Function

    Private Shared Async Function OrderHasCreditCardTransactions(orderId As Integer) As Task(Of Boolean)
        Try

            Dim SqlQuery As String = String.Empty
            Dim hasTransaction As Boolean = False

            ' Top 1 is enough because only the existence of a non-void card transaction matters.
            SqlQuery = "Select Top 1 TransactionId From CreditCardTransactions Where Void = 0 And TicketId = @TicketId"
            Using sqlConnection As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim reader As SqlDataReader
                Dim command As SqlCommand = New SqlCommand(SqlQuery, sqlConnection)
                command.Parameters.AddWithValue("@TicketId", orderId)
                reader = Await command.ExecuteReaderAsync
                ' HasRows answers without reading any row.
                hasTransaction = reader.HasRows
                command.Dispose()
                reader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Using
            Return hasTransaction
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "OrderHasCreditCardTransactions", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 329)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the five phone format settings one after another, using 0 or False when a setting is
    ''' absent.
    ''' </summary>
    Private Shared Async Function GetPhoneFormatSettings() As Task(Of PhoneFormatSettings)
        Try
            Dim phoneSettings As New PhoneFormatSettings With {
                .PhoneNumberFormatLength = Convert.ToInt32(Await PosExtensions.Utilities.MiscUtilities.GetNumeric("PhoneNumberFormatLength", 0)),
                .PhoneNumberFormatLengthGroup1 = Convert.ToInt32(Await PosExtensions.Utilities.MiscUtilities.GetNumeric("PhoneNumberFormatLengthGroup1", 0)),
                .PhoneNumberFormatLengthGroup2 = Convert.ToInt32(Await PosExtensions.Utilities.MiscUtilities.GetNumeric("PhoneNumberFormatLengthGroup2", 0)),
                .PhoneNumberFormatLengthGroup3 = Convert.ToInt32(Await PosExtensions.Utilities.MiscUtilities.GetNumeric("PhoneNumberFormatLengthGroup3", 0)),
                .PhoneNumberFormatNumbersOnly = Await PosExtensions.Utilities.MiscUtilities.GetBool("PhoneNumberFormatNumbersOnly", False)
                }
            Return phoneSettings
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetPhoneFormatSettings", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Recall\RecallList.vb", 344)
            ' Callers receive Nothing here, and GetOrders passes that value on to every customer
            ' lookup.
            Return Nothing
        End Try
    End Function

End Class
