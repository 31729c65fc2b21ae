' Reads settled, non-void tickets that have not yet been uploaded, turns each ticket line into a
' sales-mix record with a sales category, and posts the whole batch as JSON to a remote API. The
' Tickets.SRMStatus column is the shared state: 0 means not yet sent, and a successful upload sets
' it to 1. The two query helpers read that same flag, giving the unsent TicketId range (usable as
' the upload's starting id) and a count of unsent tickets.
Imports System.Data.Entity
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers
Public Class CogsWell

    ''' <summary>
    ''' A startingId of 0 sends every unarchived unsent ticket with no row limit. Any other value
    ''' sends at most 1000 detail rows from that TicketId upward, so the limit counts lines, not
    ''' tickets. Returns "" on success, "No orders found" when the query reads nothing, or the
    ''' exception message on failure.
    ''' </summary>
    Public Shared Async Function UploadSalesMix(accessToken As String, baseUrl As String, startingId As Integer) As Task(Of String)
        Try
            Using Db As New AppDBContext
                Dim sqlCmd As String = String.Empty
                Dim uploadedOrderIds As New HashSet(Of Integer)

                ' The whole menu and category tables are loaded once, so the category lookup for
                ' each row runs in memory rather than as one query per line.
                Dim menuCats = Await Db.MenuCategories.ToListAsync()
                Dim regularMenu = Await Db.RegularMenuItems.ToListAsync()
                Dim barMenu = Await Db.BarMenuItems.ToListAsync()
                Dim siteId = Await GetString("CogsWellSiteId", "")

                Dim dta As New List(Of CogsWellSalesMixInfo)
                'Run Query 
                If startingId = 0 Then
                    sqlCmd = "Select "
                Else
                    sqlCmd = "Select Top 1000 "
                End If
                sqlCmd &= "Tickets.TicketId, Tickets.TimeDateStamp, TicketDetails.ItemName, TicketDetails.ItemTypeId, TicketDetails.ItemId, TicketDetails.Price, "
                sqlCmd &= "TicketDetails.Quantity, TicketDetails.PreTaxDiscountAmount, TicketDetails.PreTaxDiscountType, TicketDetails.LineItemDiscountAmount, TicketDetails.LineItemDiscountType "
                ' A ticket qualifies only when it is not void, is settled, and still has SRMStatus
                ' 0.
                sqlCmd &= "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketID Where Tickets.Void = 0  And Tickets.Settled <> 0 And Tickets.SRMStatus = 0 And "
                If startingId = 0 Then
                    sqlCmd = sqlCmd & "Tickets.Archived = 0"
                Else
                    ' For example, a startingId of 500 appends "Tickets.TicketId >= 500", so the
                    ' batch starts at that ticket.
                    sqlCmd = sqlCmd & "Tickets.TicketId >= " & startingId
                End If

                Using cnt As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                    Await cnt.OpenAsync()
                    Using cmd As New SqlClient.SqlCommand(sqlCmd, cnt)
                        Using reader = Await cmd.ExecuteReaderAsync
                            ' Returning here skips the POST and the status update, so no ticket is
                            ' flagged when nothing was read.
                            If reader IsNot Nothing AndAlso reader.HasRows Then
                                While Await reader.ReadAsync
                                    ' Each ticket read is one that the post sends, and only these
                                    ' are marked as sent afterwards.
                                    uploadedOrderIds.Add(IntOrDefault(reader("TicketId"), 0))
                                    Dim sm As New CogsWellSalesMixInfo
                                    Dim itemId As Integer = IntOrDefault(reader("ItemId"), 0)
                                    ' ItemTypeId picks the category. Types 1 and 3 go item, then
                                    ' category id, then category through the regular or bar menu.
                                    ' Types 8 and 9 get fixed modifier buckets 8000 and 9000, and
                                    ' any other type becomes 10000 "MISC ITEM".
                                    Select Case IntOrDefault(reader("ItemTypeId"), 0)
                                        Case 1 'regular menu
                                            ' The null-conditional gives Nothing when no menu item
                                            ' matches, and that skips the category search. An
                                            ' unknown item or an unknown category both end as id
                                            ' "0" with "NAME ERROR".
                                            Dim categoryId As Integer? = regularMenu.FirstOrDefault(Function(x) x.RegularItemId = itemId)?.MenuCategoryId
                                            Dim menuCategory As MenuCategory = If(categoryId Is Nothing, Nothing, menuCats.FirstOrDefault(Function(x) x.MenuCategoryId = categoryId))
                                            If menuCategory IsNot Nothing Then
                                                sm.SalesCategoryId = menuCategory.MenuCategoryId.ToString()
                                                sm.SalesCategoryName = menuCategory.MenuCategoryName.ToUpper()
                                            Else
                                                sm.SalesCategoryId = 0.ToString
                                                sm.SalesCategoryName = "NAME ERROR"
                                            End If
                                        Case 3 'bar menu
                                            Dim categoryId As Integer? = barMenu.FirstOrDefault(Function(x) x.BarItemId = itemId)?.MenuCategoryId
                                            Dim menuCategory As MenuCategory = If(categoryId Is Nothing, Nothing, menuCats.FirstOrDefault(Function(x) x.MenuCategoryId = categoryId))
                                            If menuCategory IsNot Nothing Then
                                                sm.SalesCategoryId = menuCategory.MenuCategoryId.ToString()
                                                sm.SalesCategoryName = menuCategory.MenuCategoryName.ToUpper()
                                            Else
                                                sm.SalesCategoryId = 0.ToString
                                                sm.SalesCategoryName = "NAME ERROR"
                                            End If
                                        Case 8
                                            sm.SalesCategoryId = 8000.ToString
                                            sm.SalesCategoryName = "REGULAR MENU MODIFIER"
                                        Case 9
                                            sm.SalesCategoryId = 9000.ToString
                                            sm.SalesCategoryName = "BAR MENU MODIFIER"
                                        Case Else
                                            sm.SalesCategoryId = 10000.ToString
                                            sm.SalesCategoryName = "MISC ITEM"
                                    End Select
                                    ' A ticket without a timestamp is dated with the current local
                                    ' time.
                                    sm.BusinessDate = DateOrDefault(reader("TimeDateStamp"), Now)
                                    sm.SiteId = siteId
                                    sm.ItemId = StringOrDefault(reader("ItemId"), 0.ToString)
                                    ' Every "- " in the name is removed, not only a leading one,
                                    ' so "- Fries" becomes "FRIES".
                                    sm.ItemName = StringOrDefault(reader("ItemName"), "Unknown").Replace("- ", "").ToUpper
                                    sm.NetQuantitySold = DoubleOrDefault(reader("Quantity"), 1)
                                    sm.ItemRetailPrice = DoubleOrDefault(reader("Price"), 0)
                                    ' Only the line-item discount is subtracted. For example,
                                    ' price 4.50 with quantity 2 and a line discount of 1 gives
                                    ' 9.00 - 1 = 8.00.
                                    sm.TotalNetSales = (sm.ItemRetailPrice * sm.NetQuantitySold) - DoubleOrDefault(reader("LineItemDiscountAmount"), 0)
                                    dta.Add(sm)
                                End While
                            Else
                                Return "No orders found"
                            End If
                        End Using
                    End Using
                End Using

                ' The 15-second timeout covers the POST and reading its response. baseUrl must be
                ' an absolute URI. The relative path "api/cogswell" replaces the base's last
                ' segment unless the base ends with "/".
                Using client As New HttpClient() With {.Timeout = New TimeSpan(0, 0, 15), .BaseAddress = New Uri(baseUrl)}
                    Dim json = JsonConvert.SerializeObject(dta)
                    Dim data = New StringContent(json, Text.Encoding.UTF8, "application/json")
                    client.DefaultRequestHeaders.Accept.Clear()
                    client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                    client.DefaultRequestHeaders.Add("Authorization", "Bearer " & accessToken)

                    Dim response As HttpResponseMessage = Await client.PostAsync("api/cogswell", data)
                    Dim message = $"Status Code: {response.StatusCode}" & Environment.NewLine & $"Reason Phrase: {response.ReasonPhrase}" & Environment.NewLine & $"Headers: {response.Headers}" & Environment.NewLine & $"Content: {Await response.Content.ReadAsStringAsync}"
                    ' A non-success status throws here, before any update, so the tickets keep
                    ' SRMStatus 0 and are picked up again by the next upload.
                    response.EnsureSuccessStatusCode()

                    ' ExecuteSqlCommandAsync turns {0} into a SQL parameter. Tickets are flagged
                    ' one statement at a time, so a failure partway leaves the earlier ones
                    ' flagged.
                    sqlCmd = "Update Tickets Set SRMStatus = 1 Where TicketId = {0}"
                    For Each orderId In uploadedOrderIds
                        Await Db.Database.ExecuteSqlCommandAsync(sqlCmd, orderId)
                    Next

                    Return ""

                End Using

            End Using
        Catch ex As Exception
            ' Failures are logged and reported through the return value rather than thrown, so
            ' callers must check for a non-empty string.
            ErrorLog.WriteErrorLog(ex, "UploadSalesMix")
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Gives the lowest and highest TicketId with SRMStatus 0, whatever their Void or Settled
    ''' state. With no such tickets, the aggregate's NULLs go through IntOrDefault with a default of
    ''' 0. Returns Nothing on error, so callers must check for it.
    ''' </summary>
    Public Shared Async Function CogsWellMinMaxOrderIds() As Task(Of IntegerMinMaxValuePair)
        Try
            Dim result As New IntegerMinMaxValuePair With {.MinValue = 0, .MaxValue = 0}
            Dim sqlCmd As String = "Select Min(TicketId) As MinValue, Max(TicketId) As MaxValue From Tickets Where SRMStatus = 0"
            Using cnt As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Await cnt.OpenAsync
                Using cmd As New SqlClient.SqlCommand(sqlCmd, cnt)
                    Using reader = Await cmd.ExecuteReaderAsync
                        If reader IsNot Nothing AndAlso reader.HasRows Then
                            While Await reader.ReadAsync
                                result.MinValue = IntOrDefault(reader("MinValue"), 0)
                                result.MaxValue = IntOrDefault(reader("MaxValue"), 0)
                            End While
                        End If
                    End Using
                End Using
            End Using

            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CogsWellMinMaxOrderIds")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counts non-void tickets with SRMStatus 0. Unlike the upload, it does not require Settled, so
    ''' it can include tickets the upload skips.
    ''' </summary>
    Public Shared Async Function CogsWellOrdersNotSynced() As Task(Of Integer)
        Try
            Dim sqlCmd As String = "Select Count(TicketId) From Tickets Where Void = 0 And SRMStatus = 0"
            Using cnt As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Await cnt.OpenAsync
                Using cmd As New SqlClient.SqlCommand(sqlCmd, cnt)
                    Using reader = Await cmd.ExecuteReaderAsync
                        If reader IsNot Nothing AndAlso reader.HasRows Then
                            While Await reader.ReadAsync
                                ' The aggregate yields a single row, so the first value read is
                                ' the answer.
                                Return IntOrDefault(reader(0), 0)
                            End While
                        End If
                    End Using
                End Using
            End Using

            ' Reached when the reader reports no rows.
            Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CogsWellOrdersNotSynced")
            Return 0
        End Try
    End Function

End Class
