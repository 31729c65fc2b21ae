' Schema and data upgrade steps for the database version check. Each step is an async function
' that runs SQL through mAdo, or through an AppDBContext in the last step, and returns True on
' success. On any exception a step writes it to ErrorLog and returns False instead of throwing, so
' the caller decides how to handle a failed step. The permission steps add a Boolean column
' through AddBooleanField before they update it. The UPDATE would fail if the column did not yet
' exist.
Option Strict On

Imports System.Data.SqlClient
Imports LormeTia
Imports Newtonsoft.Json.Linq
Imports SettingsHelpers
Imports PosExtensions.Database.Sql.SchemaUtilities
Imports PosExtensions.Database.Sql.SchemaUtilities.TableFields
Imports PosExtensions.JKN
Imports PosExtensions.Utilities
Imports PosExtensions.ComboItems
Imports PosExtensions.PaymentTerminals
Imports PosExtensions.PaymentTerminals.Debug
Imports PosExtensions.ServiceObjects
Imports PosExtensions.ServiceObjects.MEDITECH
Imports PosExtensions.SoftKeys.ButtonEvents

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck


        Private Async Function AddTableManagementPermission() As Task(Of Boolean)
            Try
                Await AddBooleanField("Permissions", "AllowTableManagement")
                ' There is no Where clause, so every existing Permissions row gets table
                ' management enabled. Rows added later depend on the column's default.
                Dim updateQuery As String = "Update Permissions Set AllowTableManagement = 1"
                Await mAdo.SqlExecuteAsync(updateQuery)
                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function AddCallCenterMessagesButtonSetting() As Task(Of Boolean)
            Try
                ' The button goes in at position 9 with Disable = 1, so it starts hidden. SQL
                ' Server's NewId() generates the RowGuid on the server, and IsSynced = 0 marks the
                ' row as not yet synced.
                Dim query As String = "Insert Into uiTransactionButtons (ButtonPosition, Description, ButtonCaption, Disable, ButtonImageId, RowGuid, IsSynced, StoreId) " &
                    "Values (9, 'CALL CENTER MESSAGES', 'CALL CENTER MESSAGES', 1, 0, NewId(), 0, '')"
                Await mAdo.SqlExecuteAsync(query)
                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function AddCallCenterMessagesPermission() As Task(Of Boolean)
            Try
                Await AddBooleanField("Permissions", "AllowCallCenterMessages")
                ' As with table management, every existing permission row is switched on.
                Dim updateQuery As String = "Update Permissions Set AllowCallCenterMessages = 1"
                Await mAdo.SqlExecuteAsync(updateQuery)
                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function PrepPrinters1112NullValueFix() As Task(Of Boolean)
            Try
                ' The four updates run one at a time with no surrounding transaction. If a later
                ' one throws, the earlier ones stay applied and the step still returns False.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set Prep11 = 0 Where Prep11 Is Null")
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set Prep12 = 0 Where Prep12 Is Null")
                Await mAdo.SqlExecuteAsync("Update BarMenu Set Prep11 = 0 Where Prep11 Is Null")
                Await mAdo.SqlExecuteAsync("Update BarMenu Set Prep12 = 0 Where Prep12 Is Null")
                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function AddTabletReceiptPrintersTable() As Task(Of Boolean)
            Try
                ' The table is created with raw SQL before the context writes to it, because the
                ' seeding below expects the table to exist. The column defaults for IsSynced and
                ' RowGuid are not relied on, since each seeded row sets both values explicitly.
                Dim query As String = "Create Table DataServiceReceiptPrinters (Id Int Identity Primary Key, PrinterId Int, PrinterName NVarChar(255), " &
                    "IsEnabled Bit, StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())"
                Await mAdo.SqlExecuteAsync(query)

                ' Ten rows are seeded. PrinterId 1 is always enabled. PrinterId 2 follows
                ' ReceiptPrinter2Enabled. PrinterIds 3 through 10 are disabled and have empty
                ' names.
                Using context As New AppDBContext
                    Dim receiptPrinter1 As New DataServiceReceiptPrinter
                    receiptPrinter1.PrinterId = 1
                    receiptPrinter1.PrinterName = ReceiptPrinter.GetReceiptPrinterName(1)
                    receiptPrinter1.IsEnabled = True
                    ' The StoreId setting is read again for each row, so all ten seeded rows share
                    ' the same value.
                    receiptPrinter1.StoreId = Await GetString("StoreId", "")
                    receiptPrinter1.IsSynced = False
                    receiptPrinter1.RowGuid = Guid.NewGuid
                    context.DataServiceReceiptPrinters.Add(receiptPrinter1)

                    Dim receiptPrinter2 As New DataServiceReceiptPrinter
                    receiptPrinter2.PrinterId = 2
                    receiptPrinter2.PrinterName = ReceiptPrinter.GetReceiptPrinterName(2)
                    receiptPrinter2.IsEnabled = ReceiptPrinter.ReceiptPrinter2Enabled
                    receiptPrinter2.StoreId = Await GetString("StoreId", "")
                    receiptPrinter2.IsSynced = False
                    receiptPrinter2.RowGuid = Guid.NewGuid
                    context.DataServiceReceiptPrinters.Add(receiptPrinter2)

                    For i = 3 To 10
                        Dim receiptPrinter As New DataServiceReceiptPrinter
                        receiptPrinter.PrinterId = i
                        receiptPrinter.PrinterName = ""
                        receiptPrinter.IsEnabled = False
                        receiptPrinter.StoreId = Await GetString("StoreId", "")
                        receiptPrinter.IsSynced = False
                        receiptPrinter.RowGuid = Guid.NewGuid
                        context.DataServiceReceiptPrinters.Add(receiptPrinter)
                    Next

                    ' All ten rows are written in one synchronous SaveChanges call. If it throws,
                    ' the table created above remains with no rows, and the step returns False.
                    context.SaveChanges()
                End Using

                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function


    End Class
End Namespace
