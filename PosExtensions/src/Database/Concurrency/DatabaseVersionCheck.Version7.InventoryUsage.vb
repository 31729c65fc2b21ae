' Creates the InventoryReceived and InventoryUsage tables, registers default values for their
' columns, and then seeds InventoryReceived from the existing Inventory table. A single UserId
' taken from Users is recorded on every seeded row. Each Inventory row with a positive
' CurrentQuantityEstimate becomes one receipt, with its unit cost derived from case pricing. The
' table creation must run before the seeding inserts, and any failure is only logged.
Imports System.Data.SqlClient
Imports System.Globalization
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Inventory
Imports PosExtensions.ProductOption
Imports PosExtensions.Utilities.DateTimeHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddInventoryUsageTables() As Task
        Try
            Dim cmdText As String
            Dim rd As SqlDataReader
            Dim cmd As SqlCommand
            Dim conn As SqlConnection
            ' Stays 0 when Users has no rows, and that 0 is then written as the UserId of every
            ' seeded receipt.
            Dim defaultUser As Integer = 0

            cmdText = "CREATE TABLE InventoryReceived(InventoryReceivedId INT IDENTITY PRIMARY KEY, InventoryItemId Int, QtyReceived float, QtyRemaining float, UnitCost float, UserId Int, SupplierId Int, TimeDateStamp smalldatetime)"
            Await mAdo.SqlExecuteAsync(cmdText)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "InventoryItemId", 0)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "QtyReceived", 0)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "QtyRemaining", 0)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "UnitCost", 0)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "UserId", 0)
            Await AddIntegerFieldDefaultValue("InventoryReceived", "SupplierId", 0)
            Await AddDateFieldDefaultValue("InventoryReceived", "TimeDateStamp")

            cmdText = "CREATE TABLE InventoryUsage(InventoryUsageId INT IDENTITY PRIMARY KEY, InventoryItemId Int, TicketDetailsId Int, QtyUsed float, Cost float)"
            Await mAdo.SqlExecuteAsync(cmdText)
            Await AddIntegerFieldDefaultValue("InventoryUsage", "InventoryItemId", 0)
            Await AddIntegerFieldDefaultValue("InventoryUsage", "TicketDetailsId", 0)
            Await AddIntegerFieldDefaultValue("InventoryUsage", "QtyUsed", 0)
            Await AddIntegerFieldDefaultValue("InventoryUsage", "Cost", 0)

            ' Top 1 with no ORDER BY returns whichever row the server yields first, so the read
            ' loop below runs at most once.
            cmdText = "Select Top 1 UserId From Users"
            conn = New SqlConnection(ConnectionString.ConnString(False))
            Using conn
                conn.Open()
                cmd = New SqlCommand(cmdText, conn)
                Using cmd
                    rd = Await cmd.ExecuteReaderAsync
                    Using rd
                        Do While Await rd.ReadAsync()
                            defaultUser = CInt(rd("UserId"))
                        Loop

                        cmd.Dispose()
                        rd.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            'Put all existing inventory in Inventory Received
            cmdText = "Select InventoryId, CurrentQuantityEstimate, CaseCost, ItemsPerPack, PacksPerCase, SupplierId, TimeDateStamp From Inventory Where CurrentQuantityEstimate > 0"
            conn = New SqlConnection(ConnectionString.ConnString(False))
            cmd = Nothing
            rd = Nothing
            Try
                conn.Open()
                cmd = New SqlCommand(cmdText, conn)
                rd = Await cmd.ExecuteReaderAsync
                Dim unitCost As Double
                Do While Await rd.ReadAsync()
                    unitCost = 0
                    ' Unit cost spreads the case cost across every item in the case: CaseCost 24,
                    ' ItemsPerPack 6 and PacksPerCase 2 give 24 / (6 * 2) = 2. If any of the three
                    ' is null or not positive, unitCost stays 0, which also avoids dividing by
                    ' zero.
                    If Not IsDBNullStd(rd("ItemsPerPack")) AndAlso Not IsDBNullStd(rd("PacksPerCase")) AndAlso Not IsDBNullStd(rd("CaseCost")) AndAlso rd("ItemsPerPack") > 0 AndAlso rd("PacksPerCase") > 0 AndAlso rd("CaseCost") > 0 Then
                        unitCost = CDbl(rd("CaseCost") / (rd("ItemsPerPack") * rd("PacksPerCase")))
                    End If
                    cmdText = "Insert Into InventoryReceived (InventoryItemId, QtyReceived, QtyRemaining, UnitCost, UserId, SupplierId, TimeDateStamp) Values ("
                    ' QtyReceived and QtyRemaining both start at the current estimate, so each
                    ' item begins with one fully unused receipt. Numbers use InvariantCulture so
                    ' the decimal separator is a period whatever the machine's locale. A null
                    ' SupplierId becomes the SQL literal NULL, and the date is wrapped in
                    ' DatabaseRoutines.DateChar on both sides.
                    cmdText = CStr(cmdText & rd("InventoryId") & ", " & Convert.ToDouble(rd("CurrentQuantityEstimate")).ToString(CultureInfo.InvariantCulture) & ", " & Convert.ToDouble(rd("CurrentQuantityEstimate")).ToString(CultureInfo.InvariantCulture) & ", " & unitCost.ToString(CultureInfo.InvariantCulture) & ", " & defaultUser & ", " & If(IsDBNullStd(rd("SupplierId")), "NULL", CStr(rd("SupplierId"))) & ", " & DatabaseRoutines.DateChar() & StandardDate(rd("TimeDateStamp")) & DatabaseRoutines.DateChar() & ")")
                    Await mAdo.SqlExecuteAsync(cmdText)
                Loop
            Finally
                ' cmd and rd are checked for Nothing because Open or ExecuteReaderAsync can throw
                ' before either is assigned.
                If cmd IsNot Nothing Then cmd.Dispose()
                If rd IsNot Nothing Then rd.Close()
                conn.Close()
                conn.Dispose()
            End Try
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller carries on even if only some
            ' of the tables or rows were created.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
