' Unpacks a submitted order bundle into its order, details and settlement options, forwards them
' to the fuller SaveOrder overload, and logs any exception and returns 0 instead of rethrowing it.
Imports LormeTia
Imports PosExtensions_Standard.AmigoEnums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function SaveOrder(order As SubmitOrderDTO) As Task(Of Integer)
        Try
            Return Await SaveOrder(order.Order, order.OrderDetails, order.KeepOriginalUserOnRecall, order.RoundFactor, order.AutoSettleFractionalBalance, order.AutoSettleOrdersWithNoTransactions, order.CombineTicketItems, order.IsSplitOrder, order.IsCombineOrder)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get 0 rather than an exception, so they must check the returned value.
            Return 0
        End Try

    End Function


End Class
