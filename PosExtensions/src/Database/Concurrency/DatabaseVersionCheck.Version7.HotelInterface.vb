' Two version-7 database checks run against the database given by ConnString(False). One looks up
' the id of the 'Hotel Interface' location setting type. The other finds the highest ticket id and
' deletes bar tabs that point past it. Both log any exception through WriteErrorLog instead of
' throwing it.
Imports System.Threading.Tasks
Imports PosExtensions.Database.Concurrency
Imports PosExtensions.Database.DataResources
Imports PosExtensions.Database.Validator
Imports PosExtensions.Database.Validators
Imports PosExtensions.DynamicPropertyValidator
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region "Database Version 7 Checks"

    ''' <summary>
    ''' Returns the id from the last row read, or 0 when no row matches or the query fails, so a
    ''' caller cannot tell those cases apart by the result.
    ''' </summary>
    Private Async Function HotelInterfaceSettingIndex() As Task(Of Integer)
        Try
            Dim locationSettingTypeId As Integer = 0
            Dim sql As String = "Select LocationSettingsTypeId From LocationSettingsTypes Where SettingTypeDesc = 'Hotel Interface'"
            Using conn As New SqlClient.SqlConnection(ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)
                    Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' If several rows share the description, the last one read wins.
                        While Await dr.ReadAsync()
                            locationSettingTypeId = CInt(dr("LocationSettingsTypeId"))
                        End While
                        cmd.Dispose()
                        dr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return locationSettingTypeId
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Private Async Function InvalidBarTabCheck() As Task
        Try
            ' ticketId stays 0 when Tickets is empty, so the delete then removes every bar tab
            ' whose TicketId is above 0.
            Dim ticketId As Integer = 0
            Dim sql As String = "Select Top 1 TicketId From Tickets Order By TicketId Desc"
            Using conn As New SqlClient.SqlConnection(ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)
                    Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dr.ReadAsync()
                            ticketId = CInt(dr("TicketId"))
                        End While
                        cmd.Dispose()
                        dr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            ' Example: if the newest ticket is 500, bar tabs with TicketId 501 or higher are
            ' deleted. If the ticket query throws, this delete is skipped.
            sql = "Delete From BarTabs Where TicketId > " & ticketId
            Await SqlExecuteAsync(sql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
#End Region

End Class
End Namespace
