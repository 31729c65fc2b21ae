' Three upgrade steps, each returning True on success or logging the exception and returning
' False. The online-ordering step opens its own connection and reads a ticket count, while the
' other two send a single statement through the shared mAdo helper.
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports SettingsHelpers.ErrorLog
Imports SettingsHelpers.RegistryHelpers

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck
        ''' <summary>
        ''' A Count query yields one row, so the loop body runs once. The OnlineOrderingEnabled
        ''' registry value is set to "0" only when no ticket has a positive WebOrderId; otherwise
        ''' the registry is left untouched.
        ''' </summary>
        Private Async Function DisableOnlineOrdering() As Task(Of Boolean)
            Try
                Dim sql = "Select Count(WebOrderId) From Tickets Where WebOrderId > 0"

                Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                    cn.Open()
                    Using cmd As New SqlCommand(sql, cn)
                        Dim rd = Await cmd.ExecuteReaderAsync()
                        While Await rd.ReadAsync()
                            If PosExtensions.Common.DbHelpers.IntOrDefault(rd(0), 0) = 0 Then
                                SettingsHelpers.RegistryHelpers.RegWrite("DataService", "OnlineOrderingEnabled", "0")
                            End If
                        End While
                        rd.Close()
                    End Using
                End Using

                Return True
            Catch ex As Exception
                WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function AddTransactionDetailsManagerReport() As Task(Of Boolean)
            Try
                ' Adds report 21 as disabled (Disable = 1) and unsynced, with an empty StoreId and
                ' a new GUID for RowGuid on every call.
                Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName,ButtonPosition,ButtonImageId, AutoPrintEndOfDay,Disable,RowGuid,IsSynced,StoreId) Values (" &
                                           "21, N'TRANSACTION DETAILS', 21, 21, 0, 1, '" & Guid.NewGuid().ToString() & "', 0, N'')")

                Return True
            Catch ex As Exception
                WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Async Function AddDatacapDevicesTable() As Task(Of Boolean)
            Try
                ' If the table already exists, the statement throws, and the step returns False
                ' after logging.
                Await mAdo.SqlExecuteAsync("Create Table DatacapDevices (Id Int Identity Primary Key, SerialNumber NVarChar(50), Description NVarChar(50), IpAddress NVarChar(20))")

                Return True
            Catch ex As Exception
                WriteErrorLog(ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
