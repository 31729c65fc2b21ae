' Looks up the revenue center set for a sold item and fills it in on ticket detail rows that have
' none. The fill-in method reads candidate rows with one open reader and calls the lookup for each
' row, which opens its own connection. It then writes the result back through
' mAdo.SqlExecuteAsync. Both methods log exceptions through SettingsHelpers.ErrorLog and return a
' fallback instead of throwing.
Imports System.Data.SqlClient
Imports LormeTia

Public Class _revenueCenterHelpers
    Public Shared Async Function GetRevenueCenterId(ItemTypeId As Enums.eItemTypeId, ItemId As Integer) As Task(Of Integer)
        Try
            Dim strSQL As String = String.Empty
            Dim intRevenueCenterId As Integer = 0
            ' Each item type reads from its own menu table and key column; any type not listed
            ' returns 0 without running a query.
            Select Case ItemTypeId
                Case Enums.eItemTypeId.BarPrepack
                    strSQL = "Select RevenueCenterId From BarMenu Where BarItemId = " & ItemId.ToString
                Case Enums.eItemTypeId.BarOptional
                    strSQL = "Select RevenueCenterId From BarOptionals Where BarOptionalID = " & ItemId.ToString
                Case Enums.eItemTypeId.Bottle
                    strSQL = "Select RevenueCenterId From RegularMenu Where RegularItemId = " & ItemId.ToString
                Case Enums.eItemTypeId.Prepack
                    strSQL = "Select RevenueCenterId From Optionals Where OptionalID = " & ItemId.ToString
                Case Else
                    Return 0
            End Select
            Using SqlConn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                SqlConn.Open()
                Using SqlCmd = New SqlCommand(strSQL, SqlConn)
                    Using SqlDR As SqlDataReader = Await SqlCmd.ExecuteReaderAsync
                        ' If several rows match, the last one read wins; if none match, the result
                        ' stays 0.
                        Do While Await SqlDR.ReadAsync
                            intRevenueCenterId = CInt(SqlDR("RevenueCenterId"))
                        Loop
                        SqlCmd.Dispose()
                        SqlDR.Close()
                        SqlConn.Close()
                        SqlConn.Dispose()
                        Return intRevenueCenterId
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Zero means both "no match" and "lookup failed", so callers cannot tell the two
            ' apart.
            Return 0
        End Try
    End Function

    Public Shared Async Function RevenueCentersFix(IncludeArchived As Boolean, Optional strStartDateUS As String = "", Optional strEndDateUS As String = "") As Task
        Try
            Dim lngRevenueCenterId As Integer = 0
            Dim Centers = Await OrderEntry.GetRevenueCenters("")
            ' The returned list is used only for this check; with no centers at all, no rows are
            ' touched.
            If Centers.Count = 0 Then Exit Function
            Dim strSQL As String = "Select TicketDetails.TicketDetailsId, TicketDetails.ItemTypeId, TicketDetails.ItemId From Tickets Inner Join "
            ' Only unassigned rows (RevenueCenterId = 0) with a positive price are picked, newest
            ' detail first.
            strSQL += "TicketDetails On Tickets.TicketId = TicketDetails.TicketId Where (Tickets.Archived = 0) And " &
                "(TicketDetails.RevenueCenterId = 0) And (TicketDetails.Price > 0) Order By TicketDetails.TicketDetailsId Desc"
            ' With IncludeArchived, the archived filter is replaced by a date range and each call
            ' is capped at 500 rows. Updated rows no longer match RevenueCenterId = 0, so repeated
            ' calls work through the range in batches.
            If IncludeArchived Then
                strSQL = strSQL.Replace("Select", "Select Top 500")
                strSQL = strSQL.Replace("(Tickets.Archived = 0)", "(Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) ")
            End If
            Using SqlConn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                SqlConn.Open()
                Using SqlCmd = New SqlCommand(strSQL, SqlConn)
                    If IncludeArchived Then
                        ' A Nothing date becomes an empty string, and surrounding single quotes
                        ' are stripped before the value is bound.
                        SqlCmd.Parameters.AddWithValue("@StartDate", If(strStartDateUS, "").Trim("'"c))
                        SqlCmd.Parameters.AddWithValue("@EndDate", If(strEndDateUS, "").Trim("'"c))
                    End If
                    Using SqlDR As SqlDataReader = Await SqlCmd.ExecuteReaderAsync
                        Do While Await SqlDR.ReadAsync
                            lngRevenueCenterId = Await GetRevenueCenterId(CType(CInt(SqlDR("ItemTypeId")), Enums.eItemTypeId), CInt(SqlDR("ItemId")))

                            If lngRevenueCenterId > 0 Then
                                strSQL = "Update TicketDetails Set RevenueCenterId = " & lngRevenueCenterId.ToString & " Where TicketDetailsID = " & SqlDR("TicketDetailsID").ToString
                            Else
                                ' Setting -1 marks the row as processed but unresolved, so the
                                ' RevenueCenterId = 0 filter skips it on later runs.
                                strSQL = "Update TicketDetails Set RevenueCenterId = -1 Where TicketDetailsID = " & SqlDR("TicketDetailsID").ToString
                            End If
                            ' Each update runs as a separate command while this reader stays open
                            ' on its own connection.
                            Await mAdo.SqlExecuteAsync(strSQL)

                        Loop
                        SqlCmd.Dispose()
                        SqlDR.Close()
                        SqlConn.Close()
                        SqlConn.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
