' Applies schema changes to the point-of-sale database: permission columns, an Uber Eats order id
' on Tickets, a wider CustomerName, a Datacap transaction log table and a disabled transaction
' button. Each step runs SQL through the shared mAdo helper or the class's field helpers. Every
' step catches any exception and writes it to the error log instead of rethrowing, so a failed
' step does not propagate to the caller.
#If SQLSERVER Then
Imports System.Data.SqlClient
#ElseIf XADONET Then
Imports Plugin.Xamarin.AdoNet
#ElseIf Not GRPC Then
Imports XSharp.Data
#End If
Imports PosExtensions.My.Resources
Imports System.Windows.Forms
Imports SettingsHelpers.ErrorLog

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck

#Const PosOne = True
#Const PosOneFive = True

#If PosOne Then

        Private Async Function AddUberEatsPermission() As Task
            Try
                Await AddBooleanField("Permissions", "AllowUberEats")
                ' Runs only if the column was added without error, and grants the permission to
                ' every existing Permissions row.
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowUberEats = 1")

            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddTicketsUberEatsOrderIdField() As Task
            Try
                Await AddNVarCharField("Tickets", "UberEatsOrderId", 50)
            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function IncreaseTicketsCustomerNameSize() As Task
            Try
                ' Widens the column to nvarchar(100).
                Await mAdo.SqlExecuteAsync("Alter Table Tickets Alter Column CustomerName nvarchar(100);")
            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddDatacapTransactionLogTable() As Task

            Try
                ' The old CreditCardsXmlLogs table is dropped before the new log table is created.
                If Await TableExists("CreditCardsXmlLogs") Then
                    Await DropTable("CreditCardsXmlLogs")
                End If
                ' There is no existence check here, so running this step a second time fails and
                ' is only logged.
                Await mAdo.SqlExecuteAsync("Create Table DatacapTransactionLog(Id Int Identity Primary Key, TicketId Int, TransactionType NVarChar(50), " &
                                      "Approved Bit, XmlRequest NVarChar(Max), XmlResponse NVarChar(Max), PosStationId Int, UserId Int, " &
                                      "RowGuid UniqueIdentifier Not Null Default NewId(), TimeStamp DateTime2(7), IsSynced Bit Default 0, " &
                                      "StoreId NVarChar(36) )")

            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddUberEatsTransactionButton() As Task
            Try
                ' Inserts the button with Disable = 1 and an empty StoreId. There is no duplicate
                ' check, so each run adds another row.
                Await mAdo.SqlExecuteAsync("Insert Into uiTransactionButtons (ButtonPosition, Description, ButtonCaption, Disable, ButtonImageId, RowGuid, IsSynced, StoreId) " &
                                           "Values (0, 'UBER EATS', 'UBER EATS', 1, 0, NewId(), 0, '')")
            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function DropPermissionsAllowQuantityAdjustColumn() As Task
            Try
                Await DropColumn("Permissions", "AllowQuantityAdjust")
            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddCustomPaymentMethodPermission() As Task
            Try
                Await AddBooleanField("Permissions", "AllowCustomPaymentMethod")
                ' Follows the same add-then-grant pattern as the Uber Eats permission.
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowCustomPaymentMethod = 1")

            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

#End If

    End Class

End Namespace
