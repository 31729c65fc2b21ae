' Schema-upgrade steps for database version 7 that add inventory multiplier columns and a customer
' start date, and that remove a column's default constraint by name. Each step wraps its work in
' Try and logs any exception instead of rethrowing, so a failure skips the rest of that step while
' the caller carries on. Column creation and defaults go through shared helpers, and statements
' run through mAdo.
Imports System.Data
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.Utilities

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "Version DB7"

    Private Async Function AddBarUpchargeInventory() As Task
        Try
            ' Upcharge slots 1 through 6 each get a column, a default of 1 and a backfill of 1 for
            ' rows that already exist.
            For i = 1 To 6
                Await AddDoubleColumn("Menucategories", $"Upcharge{i}Inventory")
                Await AddIntegerFieldDefaultValue("Menucategories", $"Upcharge{i}Inventory", 1)
                ' The default covers only new rows, so this update is needed to set the rows that
                ' already exist.
                Await mAdo.SqlExecuteAsync($"Update MenuCategories Set Upcharge{i}Inventory = 1")
            Next

            Await AddDoubleColumn("TicketDetails", "InventoryAdjust")
            Await AddIntegerFieldDefaultValue("TicketDetails", "InventoryAdjust", 1)
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set InventoryAdjust = 1")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddCustomerSinceField() As Task
        Try
            ' Customers with no tickets keep the GetDate value set below.
            Await AddDateField("Customers", "CustomerSince")

            'Erase All Timestamps for Customer Since
            Dim qry = "Update Customers Set CustomerSince = GetDate()"
            Await mAdo.SqlExecuteAsync(qry)

            'Get First Order Date
            Dim lst As New List(Of String)
            Dim lstCustomer As New List(Of Integer)
            ' Oldest tickets come first and null timestamps sort last, so the first row seen for a
            ' customer holds the earliest dated ticket.
            qry = "Select CustomerId, TimeDateStamp From Tickets Order By Case When TimeDateStamp Is Null Then 1 Else 0 End, TimeDateStamp"
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(qry, cn)
                    Dim rs As SqlDataReader = Await cmd.ExecuteReaderAsync
                    While Await rs.ReadAsync
                        Dim customerId = DbHelpers.IntOrDefault(rs!CustomerId, 0)
                        ' Only the first row for each customer is kept. For example, a customer
                        ' with three tickets gets a single update taken from the oldest one.
                        If Not lstCustomer.Contains(customerId) Then
                            ' A null timestamp falls back to the current time.
                            Dim dtSince = MiscUtilities.MakeUSDate(DbHelpers.DateOrDefault(rs!TimeDateStamp, Now)).ToString
                            qry = $"Update Customers Set CustomerSince = '{dtSince}' Where CustomerId = {customerId}"
                            lst.Add(qry)
                            lstCustomer.Add(customerId)
                        End If
                    End While

                    rs.Close()
                End Using
            End Using
            ' The updates are run only after the reader's connection has been released.
            For Each s In lst
                Await mAdo.SqlExecuteAsync(s)
            Next

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    '''     Drops the constraint.
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <param name="columnName"></param>
    Public Async Function DropConstraint(tableName As String, columnName As String) As Task

        Try
            Dim constraintName As String = String.Empty
            ' This joins the catalog views to find the name of the default constraint bound to the
            ' given table and column.
            Dim qry As String = "select t.name, c.name, d.name, d.definition from sys.tables t join sys.default_constraints d on "
            qry &= "d.parent_object_id = t.object_id join sys.columns c on c.object_id = t.object_id "
            qry &= "and c.column_id = d.parent_column_id where t.name = @tableName and c.name = @columnName"

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()

                Using cmd As New SqlCommand(qry, cn)
                    cmd.Parameters.AddWithValue("@tableName", If(tableName, String.Empty))
                    cmd.Parameters.AddWithValue("@columnName", If(columnName, String.Empty))
                    Using rs = Await cmd.ExecuteReaderAsync
                        While Await rs.ReadAsync
                            ' Column 2 is the constraint name; if several rows match, the last one
                            ' read is the one used.
                            constraintName = rs(2).ToString()
                        End While

                        cmd.Dispose()
                        rs.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            ' Nothing is dropped when no default constraint was found.
            If Microsoft.VisualBasic.Strings.Len(constraintName) > 0 Then
                ' Any closing bracket in a name is doubled to escape it, so a]b becomes [a]]b].
                qry = $"Alter Table [{tableName.Replace("]", "]]")}] Drop Constraint [{constraintName.Replace("]", "]]")}]"
                Await mAdo.SqlExecuteAsync(qry)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region
End Class
End Namespace
