' Builds the submission payload for one order by flattening its guest checks' item lines into one
' list and bundling them with the order and the view model's rounding, auto-settle, combine and
' split settings. Each line is stamped with its guest's id before being added, and an order with
' no terminal id gets the station id. On any exception the error is logged and Nothing is returned
' instead of a partial payload.
Imports System.Collections.ObjectModel
Imports WelsanexLogging
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Utilities
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Private Async Function SaveOrderDTO(order As Ticket, guestChecks As ObservableCollection(Of GuestCheck)) As Task(Of SubmitOrderDTO)
        Try
            Dim flattened As New List(Of TicketDetail)
            For Each gc As GuestCheck In guestChecks
                For Each detail As TicketDetail In gc.OrderItems
                    detail.GuestId = gc.GuestID
                    ' Blank or whitespace-only prep text, in either language, falls back to the
                    ' item name, so no line goes out with empty prep text.
                    If detail.PrepText Is Nothing OrElse Strings.Len(Strings.Trim(detail.PrepText)) = 0 Then
                        detail.PrepText = detail.ItemName
                    End If
                    If detail.PreptextLanguage2 Is Nothing OrElse Strings.Len(Strings.Trim(detail.PreptextLanguage2)) = 0 Then
                        detail.PreptextLanguage2 = detail.ItemName
                    End If
                    flattened.Add(detail)
                Next
            Next
            If order.TerminalId = 0 Then
                order.TerminalId = MiscUtilities.GetPosStationId()
            End If
            Dim dtoToSave As New SubmitOrderDTO With {.Order = order, .OrderDetails = flattened, .KeepOriginalUserOnRecall = keepOriginalUserAfterRecall,
                                                        .RoundFactor = roundFactor, .AutoSettleFractionalBalance = AutoSettleFractionalBalance, .AutoSettleOrdersWithNoTransactions = AutoSettleOrdersWithNoTransactions,
                                   .CombineTicketItems = combineTicketItems, .IsSplitOrder = isSplitOrder, .IsCombineOrder = isCombineOrder}
            Return dtoToSave
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
End Class
End Namespace
