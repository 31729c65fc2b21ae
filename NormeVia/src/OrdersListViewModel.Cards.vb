Partial Public Class OrdersListViewModel

    ''' <summary>
    ''' Fills what each order's card in the list shows, as the seating chart does for the orders of
    ''' a table: status and order type with number, server, total, start time and age, customer; the
    ''' words the search looks in (order type, customer, notes); and which of the bank, split and
    ''' combine buttons apply to it.
    ''' </summary>
    Private Sub FormatOrders(orders As IEnumerable(Of LormeTia.OrderRecallList))
        Try
            For Each order In orders
                order.OrderType = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = order.OrderTypeId).Select(Function(x) x.OrderType1).FirstOrDefault
                order.HeaderStatusText = If(order.Void, TT_VOID, If(order.Settled, TT_SETTLED, TT_OPEN))
                order.HeaderStatusBackground = If(order.Settled OrElse order.Void, "DarkGray", "DarkOrange")
                order.HeaderStatusForeground = "White"
                order.HeaderCaption = order.OrderType & " " & TT_ORDER & " " & order.OrderId
                order.ServerName = Dataservice.Users.Where(Function(x) x.UserId = order.UserId).Select(Function(x) x.FullNameFirstLast).FirstOrDefault
                order.OrderInfoRow1Column1 = TT_TOTAL & " " & FormatCurrency(Val(order.OrderTotal))
                ' The date is shown only for an order started before today.
                Dim started As String = FormatDateTime(order.OrderStarted, DateFormat.ShortDate)
                order.TimeStarted = TT_STARTED & " " & If(started = FormatDateTime(Now, DateFormat.ShortDate), "", started & " ") & Format(order.OrderStarted, "hh:mm tt")
                order.TimeElapsed = DateDiff(DateInterval.Minute, order.OrderStarted, Now) & " " & TT_MINUTES
                order.AdditionalInfo = If(String.IsNullOrEmpty(order.CustomerNamePhone), order.CustomerName, order.CustomerNamePhone)
                order.Keywords = order.OrderType & " " & order.CustomerNamePhone & " " & order.Notes
                order.ServerBankVisible = Not order.Settled AndAlso CBool(CurrentUser.CurrentPermission.AllowSettle)
                order.SplitVisible = Not order.Settled
                order.CombineVisible = Not order.Settled
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
