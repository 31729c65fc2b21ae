Imports LormeTia

Partial Public Class OrderEntry

    ''' <summary>
    ''' Fills the values of an order line that the screens work with from the columns SaveOrder
    ''' writes them to (Quantity, Price, ItemTypeId, PrepPrinters, BoundItem ...), and the display
    ''' values the database does not hold: the item name length and the dark theme colour.
    ''' </summary>
    Public Shared Sub LoadOrderDetailMissingData(orderDetail As TicketDetail, itemNameLength As Integer, appThemeDark As String)
        Try
            orderDetail.ItemNameLength = itemNameLength
            orderDetail.AppThemeDark = appThemeDark
            With orderDetail
                .Qty = .Quantity : .PriceEach = .Price : .PriceTotal = .Price.GetValueOrDefault * .Quantity.GetValueOrDefault
                .ItemType = CType(.ItemTypeId.GetValueOrDefault, Enums.eItemTypeId) : .InitialQty = .IniQty : .BottleDeposit = .Deposit
                .PrepPrinterString = .PrepPrinters : .LabelPrinterString = .LabelPrinters : .OrderItemGuid = .BoundItem
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LoadOrderDetailMissingData")
        End Try
    End Sub

End Class
