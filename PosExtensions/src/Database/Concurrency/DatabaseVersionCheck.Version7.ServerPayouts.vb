' Applies one database version's upgrade steps, each a private async method of the partial class.
' Each step wraps its work in Try/Catch and writes any exception to the error log under its own
' method name instead of rethrowing. Statements without results go through mAdo, while reads open
' their own SqlConnection from the connection string.
Imports System.Data.SqlClient
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Common
Imports SettingsHelpers

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck

        ''' <summary>
        ''' Inserts the gratuity payout reason, reads back the highest PaidOutReasonId as the new
        ''' row's id, and stores it in the ServerGratuityPayoutReasonId numeric setting.
        ''' </summary>
        Private Async Function AddServerPayoutReasons() As Task
            Try
                Const sql As String = "Insert Into PaidOutReasons (ButtonPosition, PaidOutReason) Values (1, 'Server Non-Cash Gratuity Disbursement')"
                Await mAdo.SqlExecuteAsync(sql)

                ' If the select returns no row, id keeps its default of 0 and the setting is
                ' updated to 0.
                Dim id As Integer
                Dim reader As SqlDataReader

                Const sqlSelect As String = "Select Top 1 PaidOutReasonId From PaidOutReasons Order By PaidOutReasonId Desc"

                Using connection As New SqlConnection(ConnectionString.ConnString(False))
                    connection.Open()

                    Using command As New SqlCommand(sqlSelect, connection)
                        reader = Await command.ExecuteReaderAsync()
                        Using reader

                            ' Top 1 returns at most one row, so this loop assigns id once at most.
                            Do While Await reader.ReadAsync()
                                id = CInt(reader("PaidOutReasonId"))
                            Loop

                            command.Dispose()
                            reader.Close()
                            connection.Close()
                            connection.Dispose()
                        End Using
                    End Using
                End Using

                Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set SettingValue = " & id & " Where SettingKey = 'ServerGratuityPayoutReasonId'")
            Catch ex As Exception
                ex.WriteErrorLog(NameOf(AddServerPayoutReasons))
            End Try

        End Function

        ''' <summary>
        ''' Reads every ticket with a positive CustomerId and maps it to a customer-details id
        ''' through _customerInfo. It builds one update per ticket and runs the updates after the
        ''' reader and its connection are closed.
        ''' </summary>
        Private Async Function ConvertTicketsTableCustomerIdToCustomerDetailsId() As Task

            Try
                Dim reader As SqlDataReader
                Dim custId As Integer
                Dim ticketId As Integer
                ' Buffering the updates lets the read loop finish before any ticket row is changed
                ' through mAdo.
                Dim sqlQueries As New List(Of String)

                Using connection As New SqlConnection(ConnectionString.ConnString(False))

                    Const sql As String = "Select TicketId, CustomerId From Tickets Where CustomerId > 0"
                    connection.Open()
                    Using command As New SqlCommand(sql, connection)
                        reader = Await command.ExecuteReaderAsync()

                        Do While Await reader.ReadAsync()

                            Dim customerId As Integer = DbHelpers.IntOrDefault(reader("CustomerId"), 0)
                            ticketId = DbHelpers.IntOrDefault(reader("TicketId"), 0)
                            custId = Await _customerInfo.CustomerDetailsIdFromCustomerId(customerId)

                            Dim sqlText As String = "Update Tickets Set CustomerDetailsId = " & custId & " Where TicketId = " & ticketId.ToString()
                            sqlQueries.Add(sqlText)

                            ' Each statement is sent to listeners as a ProgramConcurrencyMessage
                            ' here when it is built, and again just before it runs.
                            WeakReferenceMessenger.Default.Send(New StandardMessages.ProgramConcurrencyMessage() With {
                                           .Message = sqlText
                                           })
                        Loop

                        reader.Close()
                    End Using
                End Using

                ' If an update throws, control jumps to the Catch. Earlier updates stay applied
                ' and the remaining ones never run.
                For Each sqlIndex In sqlQueries
                    WeakReferenceMessenger.Default.Send(New StandardMessages.ProgramConcurrencyMessage() With {
                                   .Message = sqlIndex
                                   })
                    Await mAdo.SqlExecuteAsync(sqlIndex)
                Next


            Catch ex As Exception
                ex.WriteErrorLog(NameOf(ConvertTicketsTableCustomerIdToCustomerDetailsId))
            End Try

        End Function

        ''' <summary>
        ''' Adds the column, then its default of 1, then sets existing rows to 1, because a default
        ''' added after the column only covers later inserts.
        ''' </summary>
        Private Async Function AddSplitEvenTicketDetailsField() As Task
            Try
                Await AddIntegerField("TicketDetails", "SplitEvenQty")
                Await AddIntegerFieldDefaultValue("TicketDetails", "SplitEvenQty", 1)
                Await mAdo.SqlExecuteAsync("Update TicketDetails Set SplitEvenQty = 1")
            Catch ex As Exception
                ex.WriteErrorLog(NameOf(AddSplitEvenTicketDetailsField))
            End Try
        End Function

        ''' <summary>
        ''' Uses the same add, default and backfill order for SRMStatus on Tickets and for the
        ''' boolean SRMCounterMode on OrderTypes, both set to 0.
        ''' </summary>
        Private Async Function AddSrmFields() As Task
            Try
                Await AddIntegerField("Tickets", "SRMStatus")
                Await AddIntegerFieldDefaultValue("Tickets", "SRMStatus", 0)
                Await AddBooleanField("OrderTypes", "SRMCounterMode")
                Await AddIntegerFieldDefaultValue("OrderTypes", "SRMCounterMode", 0)
                Await mAdo.SqlExecuteAsync("Update Tickets Set SRMStatus = 0")
                Await mAdo.SqlExecuteAsync("Update OrderTypes Set SRMCounterMode = 0")

            Catch ex As Exception
                ex.WriteErrorLog(NameOf(AddSrmFields))
            End Try

        End Function

    End Class
End Namespace
