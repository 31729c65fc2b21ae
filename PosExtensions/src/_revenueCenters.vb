Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers


Public Class _revenueCenters

	''' <summary>
	''' UpdateCount is the number of rows processed so far, TotalCount comes from the count query,
	''' and the third argument is either the current row's TicketDetailsID or a translated status
	''' message.
	''' </summary>
	Public Event DisplayUpdate(ByVal UpdateCount As Integer, ByVal TotalCount As Integer, ByVal TicketDetailsIDOrStatus As String)
	''' <summary>
	''' Read only after each row has been updated and reported, so setting it stops the loop before
	''' the next row, never partway through one.
	''' </summary>
	Public Property CancellationPending As Boolean = False

    Public Async Function RevenueCentersFixAll() As Task
        Try
            Dim SqlStr As String
            Dim RevenueCenterId As Integer
            Dim rv As Integer = 0
            Dim TicketDetailsId As Integer = 0
            Dim revenueCenters As IEnumerable(Of RevenueCenter)

            revenueCenters = Await OrderEntry.GetRevenueCenters("")

            ' With no revenue centers, nothing is counted or updated and no DisplayUpdate event is
            ' raised.
            If revenueCenters.Count = 0 Then Exit Function

            Dim sqlCon As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim r As SqlDataReader

            ' Only rows still at RevenueCenterId 0 with a positive price are counted, matching the
            ' filter of the second query so the total lines up with the rows that get processed.
            SqlStr = "Select Count(TicketDetails.TicketDetailsId) As TotalCount "
            SqlStr &= "From Tickets Inner Join "
            SqlStr &= "TicketDetails On Tickets.TicketId = TicketDetails.TicketId Where (TicketDetails.RevenueCenterId = 0) "
            SqlStr &= "And (TicketDetails.Price > 0) "

            sqlCon = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Try
                sqlCon.Open()
                sqlCmd = New SqlCommand(SqlStr, sqlCon)
                r = Await sqlCmd.ExecuteReaderAsync
                Do While Await r.ReadAsync
                    ' The count goes into TicketDetailsId, which later serves as the TotalCount
                    ' event argument; a null result leaves it at 0.
                    If DBNull.Value.Equals(r("TotalCount")) = False Then TicketDetailsId = r("TotalCount")
                Loop
            Finally
                If sqlCmd IsNot Nothing Then sqlCmd.Dispose()
                If r IsNot Nothing Then r.Close()
                sqlCon.Close() : sqlCon.Dispose()
            End Try

            SqlStr = "Select TicketDetails.TicketDetailsId, TicketDetails.ItemTypeId, TicketDetails.ItemId From Tickets Inner Join "
            SqlStr &= "TicketDetails On Tickets.TicketId = TicketDetails.TicketId Where (TicketDetails.RevenueCenterId = 0) "
            SqlStr &= "And (TicketDetails.Price > 0) "
            SqlStr &= "Order By TicketDetails.TicketDetailsId Desc"

            sqlCon = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Try
                sqlCon.Open()
                sqlCmd = New SqlCommand(SqlStr, sqlCon)
                r = Await sqlCmd.ExecuteReaderAsync
                If r.HasRows = True Then

                    Do While Await r.ReadAsync

                        ' The revenue center is looked up separately for each row from its item
                        ' type and item id.
                        RevenueCenterId = Await _revenueCenterHelpers.GetRevenueCenterId(CType(r("ItemTypeId"), eItemTypeId), r("ItemId"))
                        ' A lookup returning, say, 7 stores 7; a result of 0 or below stores -1
                        ' instead, so the row no longer matches RevenueCenterId = 0 and a later
                        ' run skips it.
                        If RevenueCenterId > 0 Then
                            SqlStr = "Update TicketDetails Set RevenueCenterId = " & RevenueCenterId.ToString & " Where TicketDetailsID = " & r("TicketDetailsID").ToString
                        Else
                            SqlStr = "Update TicketDetails Set RevenueCenterId = -1 Where TicketDetailsID = " & r("TicketDetailsID").ToString
                        End If
                        Await mAdo.SqlExecuteAsync(SqlStr)
                        rv += 1
                        RaiseEvent DisplayUpdate(rv, TicketDetailsId, r("TicketDetailsID"))
                        If CancellationPending Then Exit Do
                    Loop

                    ' Also raised after a cancellation, reporting the partial count.
                    RaiseEvent DisplayUpdate(rv, TicketDetailsId, Await _translations.TranStr(eScreenId.OrderEntry, "Update Complete"))
                Else
                    RaiseEvent DisplayUpdate(rv, TicketDetailsId, Await _translations.TranStr(eScreenId.OrderEntry, "Update Not Required"))
                End If
            Finally
                If sqlCmd IsNot Nothing Then sqlCmd.Dispose()
                If r IsNot Nothing Then r.Close()
                sqlCon.Close() : sqlCon.Dispose()
            End Try
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the returned Task still completes normally.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
