Imports LormeTia

Partial Public Class OrderEntry

    ''' <summary>
    ''' Fills the display values of an order line that the database does not hold: the item name
    ''' length and the dark theme colour the screens lay the line out with.
    ''' </summary>
    Public Shared Sub LoadOrderDetailMissingData(orderDetail As TicketDetail, itemNameLength As Integer, appThemeDark As String)
        Try
            orderDetail.ItemNameLength = itemNameLength
            orderDetail.AppThemeDark = appThemeDark
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LoadOrderDetailMissingData")
        End Try
    End Sub

End Class
