' Decides whether a terminal must refresh its database by combining a server-side force flag with
' the age of its last recorded update. Any failure returns True, so errors lean toward updating.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Public Class _databaseSync
    Public Shared Async Function DatabaseUpdateRequired(posStationId As Integer) As Task(Of Boolean)
        Try
            Dim configuredHours As Integer = Await MiscUtilities.GetNumeric("DatabaseUpdateInterval", 0)
            Dim interval As Integer
            ' A setting of 0, or any value outside 1 to 72 hours, falls back to 4 hours.
            If configuredHours >= 1 And configuredHours <= 72 Then
                'Valid, in range
                interval = configuredHours
            Else
                interval = 4
            End If
            Dim sql As String = "Select ForceUpdate, TimeDateStamp From DBUpdateStatus Where TerminalId = @TerminalId"
            Dim dr As SqlDataReader = Nothing
            Dim con As SqlConnection = New SqlConnection(ConnString(False)) : con.Open() : Dim shellCmd As SqlCommand = New SqlCommand(sql, con)
            Try
                shellCmd.Parameters.AddWithValue("@TerminalId", posStationId)
                dr = Await shellCmd.ExecuteReaderAsync()
                Dim forceUpdate As Boolean
                While Await dr.ReadAsync
                    forceUpdate = dr("ForceUpdate")
                    ' DateDiff with "h" counts the hour boundaries crossed. With a 4-hour
                    ' interval, a stamp five hours old forces an update even when ForceUpdate is
                    ' false.
                    If DateDiff("h", dr("TimeDateStamp"), Now) >= interval Then
                        forceUpdate = True
                    End If
                End While
                dr.Close()
                con.Close() : con.Dispose() : shellCmd.Dispose()
                ' With no row for the terminal, the result stays False; with several rows, the
                ' last row read decides.
                Return forceUpdate
            Finally
                If dr IsNot Nothing Then dr.Close()
                shellCmd.Dispose() : con.Dispose()
            End Try
        Catch ex As Exception
            WriteErrorLog(ex) : Return True
        End Try
    End Function
End Class
