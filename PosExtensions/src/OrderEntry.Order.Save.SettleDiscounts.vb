' Marks orders settled, finds an order's highest guest number, moves order lines between orders,
' and writes age-verification and discount log rows. Each method builds its SQL text by joining
' values into the string and runs it. Exceptions are caught and written to the error log, not
' rethrown, so callers get no failure signal.
Imports PosExtensions.OrderEntry.Enums
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports PosExtensions.CompanySettings
Imports PosExtensions.CustomerFunctions
Partial Public Class OrderEntry
#Region "Save"
    ''' <summary>
    ''' The customer receipt trigger runs only if the settle update did not throw.
    ''' </summary>
    Public Shared Async Function ForceSettleOrder(orderId As Integer) As Task
        Try
            Await mAdo.SqlExecuteAsync("Update Tickets Set Settled = 1 Where TicketId = " & orderId)
            MiscUtilities.ExternalTriggerCustomerReceipt(orderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Does the same two steps as ForceSettleOrder: set the Settled flag, then trigger the receipt.
    ''' </summary>
    Public Shared Async Function MarkOrderAsSettled(orderId As Integer) As Task
        Try
            Await mAdo.SqlExecuteAsync("Update Tickets Set Settled = 1 Where TicketId = " & orderId)
            MiscUtilities.ExternalTriggerCustomerReceipt(orderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function MaximumGuestIdFromOrderId(orderId As Integer) As Task(Of Integer)
        ' Stays 1 when the order has no detail rows.
        Dim i = 1
        Try
            ' Sorting descending and taking one row gives the highest guest; for guests 1, 3 and 2
            ' the result is 3.
            Dim sql As String = "Select Top 1 GuestId From TicketDetails Where TicketId = " & orderId & " Order By GuestId Desc"
            Using currConn As New SqlConnection(ConnectionString.ConnString(False))
                currConn.Open()
                Using cmd As New SqlCommand(DatabaseRoutines.CleanSql(sql), currConn)
                    Using rs = Await cmd.ExecuteReaderAsync
                        While Await rs.ReadAsync
                            ' A null GuestId counts as guest 1.
                            Dim newGuestId As Integer = DbHelpers.IntOrDefault(rs!GuestId, 1)
                            i = newGuestId
                        End While
                        rs.Close()
                        currConn.Close()
                        currConn.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 1, the same as an order with no lines.
            Return 1
        End Try
        Return i
    End Function

    Public Shared Async Function RenumberOrderDetailsForCombinedOrder(oldOrderId As Integer, newOrderId As Integer) As Task
        Try
            ' Moves every detail row, so the old order is left with no lines.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set TicketId = " & newOrderId & " Where TicketId = " & oldOrderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function SaveAgeVerificationMethodLog(orderId As Integer, ageVerificationLog As AgeVerificationLog) As Task
        Try
            Dim sql = "Insert Into AgeVerificationLog (AgeVerificationMethodId, TicketId, Birthdate, Description) Values("
            With ageVerificationLog
                sql &= .AgeVerificationMethod.AgeVerificationMethodId.ToString & ", "
                sql &= orderId.ToString & ", "
                ' The birthdate uses Date.ToString's default, culture-dependent format, wrapped in
                ' the character from DateChar.
                sql &= DatabaseRoutines.DateChar() & .Birthdate.ToString & DatabaseRoutines.DateChar() & ", '"
                ' Doubling single quotes keeps the text inside the SQL literal; O'Neil becomes
                ' O''Neil.
                sql &= .Description.ToString.Replace("'", "''") & "'"
            End With
            sql &= ")"
            Await mAdo.SqlExecuteAsync(sql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function SaveDiscounts(orderId As Integer, discounts As IEnumerable(Of DiscountsLog), Optional storeId As String = "") As Task
        Try
            ' Existing rows are deleted first, so saving replaces the whole set, and an empty
            ' sequence simply clears the log.
            Dim sql As String = "Delete From DiscountsLog Where TicketId=" & orderId.ToString
            Await mAdo.SqlExecuteAsync(sql)
            For Each discount In discounts
                If Not StartupParameters.IsCallCenter Then
                    sql = "Insert Into DiscountsLog (DiscountId,TicketId,TotalItems,TotalAmount,TaxRateId, UserId) "
                    ' Str always writes a period as the decimal separator, with a leading space
                    ' for non-negative values; 2.5 becomes " 2.5".
                    sql &=
                        "Values (" & discount.DiscountId.ToString() & ", " & orderId.ToString() & ", " & discount.TotalItems.ToString() & ", " &
                        Str(discount.TotalAmount) & ", " & discount.TaxRateId.ToString() & ", " & CStr(discount.UserId) & ")"
                Else
                    ' Only call-center mode also stores the store id; a Nothing storeId is written
                    ' as an empty string.
                    sql = "Insert Into DiscountsLog (DiscountId,TicketId,TotalItems,TotalAmount,TaxRateId, UserId, StoreId) "
                    sql &= "Values (" & discount.DiscountId.ToString() & ", " & orderId.ToString() & ", " & discount.TotalItems.ToString() & ", " &
                        Str(discount.TotalAmount) & ", " & discount.TaxRateId.ToString() & ", " & CStr(discount.UserId) & ", '" & If(storeId, "").Replace("'", "''") & "')"
                End If

                Await mAdo.SqlExecuteAsync(sql)
            Next
        Catch ex As Exception
            ' If an insert throws, the loop stops: the deleted rows stay deleted, and only the
            ' discounts inserted before the error remain.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

End Class
