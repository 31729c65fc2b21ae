' Provides private shared helpers for inventory count reports. Two of them each run a single query
' that yields at most one number for an item. One sums the remaining quantity over all received
' rows, and the other takes one stored daily total from inside a one-day window. The third builds
' a centred HTML header from business settings. Each helper catches any exception, logs it and
' returns a neutral value (0 or an empty string), so callers always get a result rather than an
' error.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace InventoryModule

    Partial Public Class InventoryHelpers

        ''' <summary>
        ''' SUM with no GROUP BY yields one row. Its value goes to DoubleOrDefault with 0 as the
        ''' fallback.
        ''' </summary>
        Private Shared Async Function InventoryRemainingTotal(itemId As Integer) As Task(Of Double)

            Try

                Dim sql As String = "Select Sum(QtyRemaining) AS SumOfQtyRemaining From InventoryReceived " _
                                    & "Where (InventoryItemId = @itemId) "

                Dim mainTotal As Double = 0

                Using conni As New SqlConnection(ConnectionString.ConnString(False))

                    conni.Open()
                    Using comi As New SqlCommand(sql, conni)
                        comi.Parameters.AddWithValue("@itemId", itemId)
                        Using dri As SqlDataReader = Await comi.ExecuteReaderAsync

                            Do While Await dri.ReadAsync

                                ' Returning from inside the loop still leaves every Using block,
                                ' so the reader, command and connection are disposed. Only the
                                ' first row is ever read.
                                Return Common.DbHelpers.DoubleOrDefault(dri("SumOfQtyRemaining"), 0)
                            Loop
                            comi.Dispose()
                            dri.Close()
                        End Using
                    End Using
                End Using
                ' Reached only when the reader produced no row. mainTotal is never changed, so
                ' this returns 0.
                Return mainTotal

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex, "InventoryRemainingTotal" _
                                       , "C:\Users\builder\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Inventory\InventoryHelpers.Count.vb", 220)
                ' A failed query also returns 0, so callers cannot tell it apart from an item with
                ' nothing remaining.
                Return 0

            End Try

        End Function

        Private Shared Async Function InventoryInitialTotal(itemId As Integer,
                                                            queryDate As Date,
                                                            businessDayStartTime As Date) As Task(Of Double)

            Try

                ' The window starts at the time CalculateStartTimeLocal derives from the date and
                ' the business-day start. The end added below is exactly one day after that start.
                queryDate = Utilities.DateTimeHelpers.CalculateStartTimeLocal(queryDate, businessDayStartTime)

                ' TOP 1 has no ORDER BY, so if several daily totals fall in the window, the query
                ' does not fix which one is returned.
                Dim sql As String = "Select Top 1 Total From InventoryDailyTotals Where InventoryItemId = @itemId" _
                                & " "

                ' The dates are inserted as text built by MakeUSDate. BETWEEN includes both ends,
                ' so a row stamped exactly at the next day's start also matches the following
                ' day's window.
                sql += "And TimeDateStamp Between " & Utilities.MiscUtilities.MakeUSDate(queryDate) _
                                & " And " & Utilities.MiscUtilities.MakeUSDate(queryDate.AddDays(1))

                Dim mainTotal As Double = 0

                Using conni As New SqlConnection(ConnectionString.ConnString(False))

                    conni.Open()
                    Using comi As New SqlCommand(sql, conni)
                        comi.Parameters.AddWithValue("@itemId", itemId)
                        Using dri As SqlDataReader = Await comi.ExecuteReaderAsync

                            Do While Await dri.ReadAsync

                                Return Common.DbHelpers.DoubleOrDefault(dri("Total"), 0)
                            Loop
                            comi.Dispose()
                            dri.Close()
                        End Using
                    End Using
                End Using
                Return mainTotal

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex, "InventoryInitialTotal" _
                        , "C:\Users\builder\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Inventory\InventoryHelpers.Count.vb", 247)
                Return 0

            End Try

        End Function

        ''' <summary>
        ''' Each setting is read with an empty-string default, and any part that is empty is left
        ''' out of the markup.
        ''' </summary>
        Private Shared Async Function ReportHeader() As Task(Of String)

            Try

                Dim businessName As String = Await Utilities.MiscUtilities.GetString("BusinessName", "")
                Dim streetaddress As String = Await Utilities.MiscUtilities.GetString("BusinessAddress", "")
                Dim address2 As String = Await Utilities.MiscUtilities.GetString("BusinessAddressLine2", "")
                Dim city As String = Await Utilities.MiscUtilities.GetString("BusinessCity", "")
                Dim locationLine As String = ""
                Dim region As String = Await Utilities.MiscUtilities.GetString("BusinessRegion", "")
                Dim postalcode As String = Await Utilities.MiscUtilities.GetString("BusinessPostalCode", "")
                Dim phone As String = Await Utilities.MiscUtilities.GetString("BusinessTelephone", "")

                Dim topInfo As String = "<center>"

                ' The business name has no leading break. If it is empty, the output begins with a
                ' break, and the first shown line is blank.
                If Len(businessName) > 0 Then topInfo += businessName

                If Len(streetaddress) > 0 Then topInfo += "<br />" & streetaddress
                If Len(address2) > 0 Then topInfo += "<br />" & address2

                ' For example, city "Springfield", no region and postal code "12345" give
                ' "Springfield 12345". A region with no city gives ", " followed by the region.
                If Len(city) > 0 Then locationLine += city
                If Len(region) > 0 Then locationLine += ", " & region
                If Len(postalcode) > 0 Then locationLine += " " & postalcode

                If Len(locationLine) > 0 Then topInfo += "<br />" & locationLine
                If Len(phone) > 0 Then topInfo += "<br />" & phone

                topInfo += "</center>"

                Return topInfo

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex, "ReportHeader" _
                                       , "C:\Users\builder\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Inventory\InventoryHelpers.Count.vb", 327)
                ' On failure the result is empty, without even the center tags.
                Return ""

            End Try

        End Function

    End Class

End Namespace
