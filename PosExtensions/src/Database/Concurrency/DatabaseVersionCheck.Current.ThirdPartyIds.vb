' Schema upgrade steps for the DatabaseVersionCheck partial class. They add a 50-character
' ThirdPartyId text column to several tables and an Archived flag to TimeSheet and InventoryUsage,
' then set that flag on existing rows. Each step catches its own exception and writes it to the
' error log, so one failed step does not stop the caller. A separate lookup maps an old customer
' id to its CustomerDetailsId.
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Manager.EndOfDay
Imports PosExtensions.Utilities.MiscUtilities
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    'Tickets Update
    Private Async Function AddTicketsThirdPartyIdField() As Task
        ' Errors are logged and swallowed here and in the sibling steps, so the version check goes
        ' on after a failed column add.
        Try
            Await AddNVarCharField("Tickets", "ThirdPartyId", 50)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    'Users Update
    Private Async Function AddUsersThirdPartyIdField() As Task
        Try
            Await AddNVarCharField("Users", "ThirdPartyId", 50)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetNewCustomerId(oldCustomerId As Integer) As Task(Of Integer)
        Try
            Dim returnValue As Integer = 0
            ' Rows are matched on the old CustomerId; the loop keeps the id from the last row
            ' read, and no match leaves 0.
            Dim commandText = "Select CustomerDetailsId From CustomerDetails Where CustomerId = " & oldCustomerId
            Using cn As New SqlClient.SqlConnection(ConnString(False))
                cn.Open()
                Using cm As New SqlClient.SqlCommand(commandText, cn)
                    Dim dr = Await cm.ExecuteReaderAsync()
                    Do While Await dr.ReadAsync
                        returnValue = IntOrDefault(dr("CustomerDetailsId"), 0)
                    Loop
                    dr.Close()
                    Return returnValue
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failure also returns 0, the same value as not found.
            Return 0
        End Try
    End Function

    'Permissions Update
    Private Async Function AddPermissionsThirdPartyIdField() As Task
        Try
            Await AddNVarCharField("Permissions", "ThirdPartyId", 50)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    'TimeSheet Update
    Private Async Function AddTimeSheetThirdPartyIdField() As Task
        Try
            Await AddNVarCharField("TimeSheet", "ThirdPartyId", 50)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTimeSheetArchivedField() As Task
        Try
            ' Call-center installs get neither the column nor the backfill.
            If StartupParameters.IsCallCenter() Then
                Return
            End If
            Await AddBooleanField("TimeSheet", "Archived")
            Dim lastEndOfDayDate = Await ManagerEndOfDay.GetLastEndOfDay()
            Dim lastEndOfDayDateStr = MakeUSDateNoDateChar(lastEndOfDayDate.LastEndOfDayDate).ToString
            ' A closed shift that started before the last end-of-day date counts as archived.
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set Archived = 1 Where ShiftStart < '" & lastEndOfDayDateStr & "' And ShiftEnd Is Not Null")
            ' Shifts started after that date, or still open, stay unarchived.
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set Archived = 0 Where ShiftStart > '" & lastEndOfDayDateStr & "' Or ShiftEnd Is Null")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddInventoryUsageArchivedField() As Task
        Try
            If StartupParameters.IsCallCenter() Then
                Return
            End If
            Await AddBooleanField("InventoryUsage", "Archived")
            ' Every existing usage row is marked archived right after the column is added.
            Await mAdo.SqlExecuteAsync("Update InventoryUsage Set Archived = 1")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
