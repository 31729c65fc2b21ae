' Adds received-stock records and reads them back to keep the Inventory table's stock counts
' current. One method sums an item's received quantity over a single business day, another
' rebuilds every item's actual quantity from the remaining quantities, and a third finds an item
' by any of its barcodes. Each method opens its own context or connection and closes it before
' returning. Every method catches exceptions, logs them under its own name and returns a fallback
' value (0, False or Nothing) rather than throwing.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic.Conversion
Imports PosExtensions.Utilities
Imports PosExtensions.Common
Imports PosExtensions.PrintUtilities.Printing
Imports PosExtensions.Common.sql
Imports System.Data.SqlClient
Imports Microsoft.Win32.Registry
Imports System.Data.Entity
Namespace InventoryModule
    Partial Public Class InventoryHelpers
#Region "Recieving"


        ''' <summary>
        ''' Saves one received-stock row through Entity Framework and returns its database key, or 0
        ''' if anything fails.
        ''' </summary>
        Public Shared Async Function InventoryReceivedEntry(inventoryReceived As InventoryReceived) As Task(Of Integer)
            Try
                Using context As New AppDBContext()
                    context.InventoryReceived.Add(inventoryReceived)
                    Await context.SaveChangesAsync()
                    ' SaveChangesAsync has by now filled in the key the database generated, so the
                    ' entity itself supplies the new id.
                    Return inventoryReceived.InventoryReceivedId
                End Using
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "InventoryReceivedEntry")
                Return 0
            End Try
        End Function


        ''' <summary>
        ''' Returns the total quantity received for one item during the business day that contains
        ''' queryDate.
        ''' </summary>
        Private Shared Async Function InventoryReceivedTotal(itemId As Integer, queryDate As Date, businessDayStartTime As Date) As Task(Of Double)
            Try
                Dim mQuery As String
                Dim mTotal As Double
                mQuery = String.Empty

                mTotal = 0
                ' The adjusted date becomes the start of a 24-hour window, so a business day that
                ' starts in the morning counts early-morning stock against the previous day.
                queryDate = CalculateStartTimeLocal(queryDate, businessDayStartTime)
                mQuery = "Select Sum(QtyReceived) AS SumOfQtyReceived From InventoryReceived Where "
                mQuery = mQuery & "InventoryItemId = @ItemId "
                ' Between includes both ends, so a row stamped exactly at the end of the window
                ' also counts toward the next day.
                mQuery += "And TimeDateStamp Between @StartDate And @EndDate"
                Using conn As New SqlConnection(ConnectionString.ConnString(False))
                    conn.Open()
                    Using mCommand As New SqlCommand(mQuery, conn)
                        mCommand.Parameters.AddWithValue("@ItemId", itemId)
                        mCommand.Parameters.AddWithValue("@StartDate", queryDate)
                        ' Example: a start of 06:00 gives an end of 06:00 on the following day.
                        mCommand.Parameters.AddWithValue("@EndDate", queryDate.AddDays(1))
                        Using reader As SqlDataReader = Await mCommand.ExecuteReaderAsync()
                            With reader
                                Do While Await .ReadAsync = True
                                    ' SUM returns a single row, which is NULL when nothing
                                    ' matches; 0 is passed as the default for that case.
                                    mTotal += DoubleOrDefault(.Item("SumOfQtyReceived"), 0)
                                Loop
                                Call mCommand.Dispose()
                                Call reader.Close()
                            End With
                        End Using
                    End Using
                End Using
                Return mTotal
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "InventoryReceivedTotal")
                Return 0
            End Try

        End Function


#End Region

        ''' <summary>
        ''' Resets every item's actual quantity to zero, then sets it to the sum of QtyRemaining
        ''' across that item's received rows.
        ''' </summary>
        Public Shared Async Function UpdateInventoryReceived() As Task(Of Boolean)
            Try
                ' Zeroing all rows first means items with no received rows end at 0 rather than
                ' keeping an old value.
                Await mAdo.SqlExecuteAsync("Update Inventory Set CurrentQuantityActual = 0")
                Dim mQuery = "SELECT InventoryItemId, SUM(QtyRemaining) AS SumQty FROM InventoryReceived Group By InventoryItemId"
                Using conn As New SqlConnection(ConnectionString.ConnString(False))
                    conn.Open()
                    Using mCommand As New SqlCommand(mQuery, conn)
                        Using reader As SqlDataReader = Await mCommand.ExecuteReaderAsync()
                            Dim mSumRemaining As Double
                            With reader
                                Do While Await .ReadAsync = True
                                    mSumRemaining = DoubleOrDefault(.Item("SumQty"), 0)
                                    ' Example: item 7 with remaining quantities 3 and 2 gets
                                    ' CurrentQuantityActual set to 5; InventoryItemId is matched
                                    ' against InventoryId.
                                    mQuery = "Update Inventory Set CurrentQuantityActual = " & Str(mSumRemaining) & " Where InventoryId = " & IntOrDefault(.Item("InventoryItemId"), 0)
                                    Await mAdo.SqlExecuteAsync(mQuery)
                                Loop
                                Call mCommand.Dispose()
                                Call reader.Close()
                            End With
                        End Using
                    End Using
                    Call conn.Close()
                    Call conn.Dispose()
                End Using
                Return True
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UpdateInventoryReceived")
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Looks up an inventory item by a scanned code.
        ''' </summary>
        Public Shared Async Function InventoryItemFromSku(barcode As String) As Task(Of Inventory)
            Try
                Using context As New AppDBContext()
                    ' The code may match the unit, pack or case SKU; no ordering is applied, so if
                    ' several items match, the query does not fix which one is returned.
                    Return Await (From x In context.InventoryItems
                                  Where
                       x.UnitSKU = barcode Or
                       x.PackSKU = barcode Or
                       x.CaseSKU = barcode).FirstOrDefaultAsync()
                End Using
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "InventoryItemFromSku")
                Return Nothing
            End Try
        End Function


    End Class

End Namespace
