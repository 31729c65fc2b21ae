' Schema-upgrade steps for the database version check, each an awaited method that returns True on
' success and, on any exception, logs it through WriteErrorLog and returns False. Statements run
' one after another through mAdo, with no transaction here, so a failure partway leaves the
' earlier changes applied.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports PosExtensions.Database.Entities
Imports SettingsHelpers
Imports System.Windows.Input
Imports PosExtensions.Database.Concurrency

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Links customers and price rules to a new customer-type table, defaulting every existing row
    ''' to type 0.
    ''' </summary>
    Private Async Function AddPriceRulesCustomerTypeField() As Task(Of Boolean)
        Try
            Await AddIntegerField("Customers", "CustomerTypeId")

            Await mAdo.SqlExecuteAsync("Update Customers Set CustomerTypeId = 0")
            Await DropColumn("PriceRules", "CustomerInfoRequired")
            Await DropColumn("PriceRules", "CustomerId")
            Await AddIntegerField("PriceRules", "CustomerTypeId")
            Await mAdo.SqlExecuteAsync("Update PriceRules Set CustomerTypeId = 0")

            Await mAdo.SqlExecuteAsync("Create Table CustomerTypes (Id Int Identity Primary Key, Description NVarChar(50), " &
                                       "StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())")
            ' The table has never held rows, so after reseeding to 0 the first insert takes Id 0:
            ' Default becomes 0 and VIP becomes 1, matching the 0 written into both CustomerTypeId
            ' columns.
            Await mAdo.SqlExecuteAsync("DBCC CHECKIDENT ('[CustomerTypes]', RESEED, 0);")
            Await mAdo.SqlExecuteAsync("Insert Into CustomerTypes (Description, IsSynced, RowGuid) Values (N'Default', 0, NewId())")
            Await mAdo.SqlExecuteAsync("Insert Into CustomerTypes (Description, IsSynced, RowGuid) Values (N'VIP', 0, NewId())")

            Return True
        Catch ex As Exception
            WriteErrorLog(ex, )
            Return False
        End Try
    End Function
    Private Async Function AddQuickBooksSalesReceiptsTable() As Task(Of Boolean)
        Try
            ' Only creates the table; nothing is written to it here.
            Await mAdo.SqlExecuteAsync("Create Table QuickBooksSalesReceipts (Id Int Identity Primary Key, SalesReceiptId Int, Log NVarChar(2048), TimeStamp DateTime2, " &
                                       "StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())")
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, )
            Return False
        End Try
    End Function
    Private Async Function AddCustomerDetailsMerchantIdField() As Task(Of Boolean)
        Try
            ' Passes through the helper's own Boolean result, so False can come from the helper as
            ' well as from the catch.
            Return Await AddNVarCharField("CustomerDetails", "MerchantId", 50)
        Catch ex As Exception
            WriteErrorLog(ex, )
            Return False
        End Try
    End Function

    Private Async Function DisableCallCenter() As Task(Of Boolean)
        Try
            ' An aggregate Count always returns exactly one row, so the loop body runs once.
            Dim query = "Select Count(CallCenterTicketId) From Tickets Where CallCenterTicketId > 0"
            Using conn As New SqlConnection(ConnString(False))
                conn.Open()
                Using sqlCmd As New SqlCommand(query, conn)
                    Dim ccr = Await sqlCmd.ExecuteReaderAsync
                    While Await ccr.ReadAsync
                        ' A nonzero count means call-center tickets exist and the setting is left
                        ' alone; for example, 3 skips, while 0 turns CallCenterEnabled off.
                        If PosExtensions.Common.DbHelpers.IntOrDefault(ccr.Item(0)) Then Continue While
                        query = "Update LocationSettingsBoolean Set SettingValue = 0 Where SettingKey = 'CallCenterEnabled'"
                        Await mAdo.SqlExecuteAsync(query)
                    End While
                    ccr.Close()
                End Using
            End Using
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, )
            Return False
        End Try
    End Function
End Class
End Namespace
