' Builds a delivery report. It runs caller-supplied SQL, and for each ticket row it collects
' delivery timing and driver, customer name, street and phone, cashier, payment method and the
' rounded total into one DeliveriesReportInfo. DeliveriesReport drives the row loop and calls
' DeliveryDetail for each ticket, which reads the Deliveries set through an Entity Framework
' context. The rounding and VAT settings are read once before the query and reused for every row.
' On any exception, both functions write to the error log and return Nothing.
Imports LormeTia
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString
Imports Microsoft.VisualBasic
Partial Public Class StandardReports

    ''' <summary>
    ''' The sql must return the columns TicketId, CustomerDetailsId, TimeDateStamp and UserId, and
    ''' each row becomes one list entry in reader order.
    ''' </summary>
    Public Shared Async Function DeliveriesReport(sql As String) As Task(Of IEnumerable(Of DeliveriesReportInfo))
        Try
            Dim customerInfo1 As New List(Of DeliveriesReportInfo)
            ' Read once, so every row's total uses the same rounding setting.
            Dim roundOrderTotal = Await GetNumeric("RoundOrderTotal", 0)
            Dim vatTax = Await GetBool("VatTax", False)
            Dim Connection = New SqlConnection(ConnString(False))
            Connection.Open()
            Dim ComboDeliveriesCommand = New SqlCommand(sql, Connection)

            ' ticket id, timestamp, time out, time in, time total, cashier, driver, Method of Payment, customer , phone, Address, Total

            Dim DTComboDeliveries = Await ComboDeliveriesCommand.ExecuteReaderAsync
            While Await DTComboDeliveries.ReadAsync
                Dim customerInfo As New DeliveriesReportInfo
                Dim deliveryInfo = Await DeliveryDetail(CInt(DTComboDeliveries("TicketId")))
                Dim customerData = Await _customerInfo.GetCustomer(CInt(DTComboDeliveries("CustomerDetailsId")), vatTax, Nothing, 0, False, "Sale", "Payment", "Order")
                customerInfo.TicketId = IntOrDefault(DTComboDeliveries("TicketId"), 0)
                ' The date and time are formatted separately, and a null stamp falls back to the
                ' current time; a stamp at 9:05 in the morning ends in "9:05 AM".
                customerInfo.OrderStarted = DateOrDefault(DTComboDeliveries("TimeDateStamp"), Now).ToShortDateString() & " " & Format(DateOrDefault(DTComboDeliveries("TimeDateStamp"), Now), "H:mm tt")

                ' A DeliveryID of 0 marks a ticket with no delivery row, so the timing and driver
                ' fields stay unset.
                If deliveryInfo.DeliveryID > 0 Then
                    customerInfo.TimeOut = deliveryInfo.TimeOut
                    customerInfo.TimeIn = deliveryInfo.TimeIn
                    ' Counts minute boundaries between leaving and returning; out at 18:10 and in
                    ' at 18:42 gives 32.
                    customerInfo.TotalTime = DateAndTime.DateDiff("n", deliveryInfo.TimeOut, deliveryInfo.TimeIn)
                    customerInfo.Driver = deliveryInfo.DriverNameText
                End If
                customerInfo.Cashier = Await UserFirstLastInitial(CInt(DTComboDeliveries("UserId")))
                customerInfo.PaymentMethod = Await PaymentMethod(CInt(DTComboDeliveries("TicketId")))
                ' The street comes from the customer detail the order was placed with
                ' (SelectedCustomerDetail). It is blank when the customer has no such detail.
                customerInfo.Customer = Trim($"{customerData.FullNameText}" & vbNewLine & $"{customerData.CustomerDetails.Where(Function(x) x Is customerData.SelectedCustomerDetail).Select(Function(x) x.Street).FirstOrDefault()}" & vbNewLine & $"{customerData.PhoneNumberFormatted}")
                customerInfo.Phone = customerData.PhoneNumber
                ' Uses the same lookup as the middle line of Customer, matching the selected
                ' detail by reference.
                customerInfo.Address = customerData.CustomerDetails.Where(Function(x) x Is customerData.SelectedCustomerDetail).Select(Function(x) x.Street).FirstOrDefault()
                customerInfo.Total = FormatCurrency(Await MiscUtilities.RoundOrderTotal(CInt(DTComboDeliveries("TicketId")), roundOrderTotal))
                customerInfo1.Add(customerInfo)
            End While
            ' The reader and connection stay open through the loop because each row's lookups run
            ' while the reader is still positioned on that row.
            ComboDeliveriesCommand.Dispose()
            DTComboDeliveries.Close()
            Connection.Close()
            Connection.Dispose()
            Return customerInfo1
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Shared Async Function DeliveryDetail(orderId As Integer) As Task(Of DeliveryInfo)
        Try
            Using dbContext As New AppDBContext
                ' Takes the first delivery row matching the ticket.
                Dim deliveryInfo = Await dbContext.Deliveries.FirstOrDefaultAsync(Function(x) x.TicketId = orderId)
                If deliveryInfo IsNot Nothing Then
                    Dim info As New DeliveryInfo With {
                        .DeliveryID = deliveryInfo.DeliveryId, .TimeOut = deliveryInfo.TimeOut, .TimeIn = deliveryInfo.TimeIn, .DriverNameText = Await UserFirstLastInitial(deliveryInfo.UserId)
                    }
                    Return info
                Else
                    ' The ID of 0 and the current times tell DeliveriesReport that no delivery
                    ' exists for this ticket.
                    Return New DeliveryInfo With {
                        .DeliveryID = 0, .TimeOut = Now, .TimeIn = Now, .DriverNameText = String.Empty
                    }
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
