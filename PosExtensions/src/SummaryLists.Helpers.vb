' Builds the date range used by back-office summaries and checks whether a drawer reset already
' has a count recorded. FormatSummaryDates merges the chosen days with the business-day start
' time. DrawerCountExists queries DrawerCounts. Both log any exception and return a fallback
' instead of throwing.
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers

Public Class BackOfficeSummary

End Class
Public Class BackOfficeSummaryHelpers
    Public Shared Function FormatSummaryDates(startDate As Date, endDate As Date,
                                              businessDateStartTime As Date) As SummaryDates
        Try
            ' The start keeps the business-day start hour and minute with zero seconds, so 3 Mar
            ' with a 06:30 start gives 3 Mar 06:30:00; the end is always 23:59:59 on the end day,
            ' whatever the start time.
            Dim sDates As New SummaryDates With {
                .StartDate = New Date(startDate.Year, startDate.Month, startDate.Day, businessDateStartTime.Hour,
                                      businessDateStartTime.Minute, 0),
                .EndDate = New Date(endDate.Year, endDate.Month, endDate.Day, 23, 59, 59),
                .strStartDateLocal = DateTimeHelpers.CalculateStartTimeLocal(startDate, businessDateStartTime),
                .strEndDateLocal = DateTimeHelpers.CalculateEndTimeLocal(endDate, businessDateStartTime),
                .strStartDateUS = DatabaseRoutines.DateChar() & DateTimeHelpers.CalculateStartTime(startDate, businessDateStartTime) & DatabaseRoutines.DateChar(),
                .strEndDateUS = DatabaseRoutines.DateChar() & DateTimeHelpers.CalculateEndTime(endDate, businessDateStartTime) & DatabaseRoutines.DateChar()
            }
            Return sDates
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers receive Nothing on failure, so they must check the result before reading any
            ' field.
            Return Nothing
        End Try
    End Function
    Public Shared Async Function DrawerCountExists(DrawerResetId As Integer) As Task(Of Boolean)
        Try
            Dim cnString As String = String.Empty
            Dim dr As SqlClient.SqlDataReader
            Dim hasRows As Boolean = False

            cnString = "Select DrawerCountId From DrawerCounts Where DrawerResetId = @DrawerResetId"
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd = New SqlClient.SqlCommand(cnString, cn)
                cmd.Parameters.AddWithValue("@DrawerResetId", DrawerResetId)
                dr = Await cmd.ExecuteReaderAsync
                ' Only whether any row matches is read and no values are fetched, so one matching
                ' count or several both give True.
                hasRows = dr.HasRows
                dr.Close()
                cn.Close()
            End Using
            Return hasRows
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed query reads the same as no count existing.
            Return False
        End Try
    End Function

End Class
