' Three shared report loaders turn caller-supplied SQL into lists of typed report rows: employee
' summaries, non-cash gratuity transactions, and items removed by users. Each one opens its own
' SqlConnection from SettingsHelpers.ConnectionString.ConnString(False) and runs the query text
' exactly as given. It reads rows one at a time and maps named columns onto a new info object
' through the OrDefault helpers. Every method returns the whole list once the reader finishes. On
' any exception it writes to ErrorLog and returns Nothing, so callers must tell a failure
' (Nothing) apart from a query that matched no rows (an empty list).
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Partial Public Class StandardReports

#Region "Get Data"

    ''' <summary>
    ''' Loads one EmployeesSummaryReportInfo per result row. The sql must return every column named
    ''' below, because the reader looks each one up by name.
    ''' </summary>
    Public Shared Async Function EmployeesSummaryReport(sql As String) As Task(Of IEnumerable(Of EmployeesSummaryReportInfo))
        ' load data from sql
        Dim dt As New List(Of EmployeesSummaryReportInfo)
        ' add try catch
        Try
            ' A new connection is made on every call, so nothing is shared between report calls.
            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()

            ' build command
            Dim cmd1 As New SqlCommand(sql, conn)

            ' The sql string goes to the server unchanged, so the caller builds the whole
            ' statement, filters included.
            Dim ReportInfoReader = Await cmd1.ExecuteReaderAsync

            While Await ReportInfoReader.ReadAsync
                Dim reportInfoItem As New EmployeesSummaryReportInfo
                With reportInfoItem
                    ' Looking up a column that is missing from the result set throws
                    ' IndexOutOfRangeException. The Catch below handles it, and the rows already
                    ' read are thrown away because the method then returns Nothing.
                    .LastName = StringOrDefault(ReportInfoReader("LastName"), "")
                    .FirstName = StringOrDefault(ReportInfoReader("FirstName"), "")
                    .MiddleName = StringOrDefault(ReportInfoReader("MiddleName"), "")
                    ' The SQL column is named "Disable", not "Disabled", so any query alias has to
                    ' match this spelling.
                    .Disabled = BoolOrDefault(ReportInfoReader("Disable"), False)
                    ' The fallback passed here is the time the row is mapped, not a fixed date, so
                    ' rows in one report can get slightly different fallback values.
                    .DateHired = DateOrDefault(ReportInfoReader("DateHired"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserName = StringOrDefault(ReportInfoReader("UserName"), "")
                    .LoginId = IntOrDefault(ReportInfoReader("LoginId"), 0)
                    .UserId = IntOrDefault(ReportInfoReader("UserId"), 0)
                    .CardTrackData = StringOrDefault(ReportInfoReader("CardTrackData"), "")
                    .DriverLicenseId = StringOrDefault(ReportInfoReader("DriverLicenseId"), "")
                    ' The expiry dates for the driver license and the insurance are kept as text,
                    ' with no date parsing.
                    .DriverLicenseExpires = StringOrDefault(ReportInfoReader("DriverLicenseExpires"), "")
                    .AutoInsuranceCompany = StringOrDefault(ReportInfoReader("AutoInsuranceCompany"), "")
                    .AutoInsuranceId = StringOrDefault(ReportInfoReader("AutoInsuranceId"), "")
                    .AutoInsuranceExpires = StringOrDefault(ReportInfoReader("AutoInsuranceExpires"), "")
                    .PayRateId = IntOrDefault(ReportInfoReader("PayRateId"), 0)
                    .ScheduleMandatory = BoolOrDefault(ReportInfoReader("ScheduleMandatory"), False)
                    .TimeClockMandatory = BoolOrDefault(ReportInfoReader("TimeClockMandatory"), False)
                    ' The column "StreetAddress" fills AddressStreet, so the query must use the
                    ' column name and not the property name.
                    .AddressStreet = StringOrDefault(ReportInfoReader("StreetAddress"), "")
                    .AddressLine2 = StringOrDefault(ReportInfoReader("AddressLine2"), "")
                    .City = StringOrDefault(ReportInfoReader("City"), "")
                    .Region = StringOrDefault(ReportInfoReader("Region"), "")
                    .PostalCode = StringOrDefault(ReportInfoReader("PostalCode"), "")
                    .Phone = StringOrDefault(ReportInfoReader("Phone"), "")
                    .Birthdate = DateOrDefault(ReportInfoReader("BirthDate"), Microsoft.VisualBasic.DateAndTime.Now)
                    .NationalIdNumber = StringOrDefault(ReportInfoReader("NationalIdNumber"), "")
                    .Released = BoolOrDefault(ReportInfoReader("Released"), False)
                    .DateReleased = DateOrDefault(ReportInfoReader("DateReleased"), Microsoft.VisualBasic.DateAndTime.Now)
                    .ReasonReleased = StringOrDefault(ReportInfoReader("ReasonReleased"), "")
                    .LanguageId = IntOrDefault(ReportInfoReader("LanguageId"), 0)
                    .Notes = StringOrDefault(ReportInfoReader("Notes"), "")
                End With
                ' Rows are appended in reader order, so any ORDER BY in the sql carries through to
                ' the report.
                dt.Add(reportInfoItem)
            End While

            cmd1.Dispose()
            ' The reader is closed before the connection it depends on is closed.
            ReportInfoReader.Close()

            conn.Close()
            conn.Dispose()

            ' The returned list is already filled in memory, so callers can enumerate it after the
            ' connection has been disposed.
            Return dt

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        ' This line runs only after an exception has been logged.
        Return Nothing

    End Function

    ''' <summary>
    ''' Loads one NonCashGratuitiesReportInfo per row. It uses the same connect, read, map and
    ''' log-on-error sequence as the employee loader.
    ''' </summary>
    Public Shared Async Function NonCashGratuitiesReport(sql As String) As Task(Of IEnumerable(Of NonCashGratuitiesReportInfo))
        ' load data from sql
        Dim dt As New List(Of NonCashGratuitiesReportInfo)
        ' add try catch
        Try
            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()

            ' build command
            Dim cmd1 As New SqlCommand(sql, conn)

            Dim ReportInfoReader = Await cmd1.ExecuteReaderAsync

            While Await ReportInfoReader.ReadAsync
                Dim reportInfoItem As New NonCashGratuitiesReportInfo
                With reportInfoItem
                    ' TicketTotal and Amount both fall back to zero when the helper substitutes
                    ' its default.
                    .TicketTotal = DoubleOrDefault(ReportInfoReader("TicketTotal"), 0D)
                    .TransactionType = StringOrDefault(ReportInfoReader("TransactionType"), "")
                    .Amount = DoubleOrDefault(ReportInfoReader("Amount"), 0D)
                    .LastName = StringOrDefault(ReportInfoReader("LastName"), "")
                    .FirstName = StringOrDefault(ReportInfoReader("FirstName"), "")
                    .MiddleName = StringOrDefault(ReportInfoReader("MiddleName"), "")
                    .TransactionId = IntOrDefault(ReportInfoReader("TransactionId"), 0)
                    .TicketId = IntOrDefault(ReportInfoReader("TicketId"), 0)
                    .OrderType = StringOrDefault(ReportInfoReader("OrderType"), "")
                    ' As in the other loaders, the fallback timestamp is the current time when the
                    ' row is read.
                    .TimeDateStamp = DateOrDefault(ReportInfoReader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserId = IntOrDefault(ReportInfoReader("UserId"), 0)
                End With
                dt.Add(reportInfoItem)
            End While

            cmd1.Dispose()
            ReportInfoReader.Close()

            conn.Close()
            conn.Dispose()

            ' A query with no matching rows gives an empty list here, not Nothing.
            Return dt

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Loads one RemovedItemsByUserReportInfo per row. The sql must return UserId, the name fields,
    ''' the item details, the reason and the timestamp columns that are read below.
    ''' </summary>
    Public Shared Async Function RemovedItemsByUserReport(sql As String) As Task(Of IEnumerable(Of RemovedItemsByUserReportInfo))
        ' load data from sql
        Dim dt As New List(Of RemovedItemsByUserReportInfo)
        ' add try catch
        Try
            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()

            ' build command
            Dim cmd1 As New SqlCommand(sql, conn)

            Dim ReportInfoReader = Await cmd1.ExecuteReaderAsync

            While Await ReportInfoReader.ReadAsync
                Dim reportInfoItem As New RemovedItemsByUserReportInfo
                With reportInfoItem
                    .UserId = IntOrDefault(ReportInfoReader("UserId"), 0)
                    .LastName = StringOrDefault(ReportInfoReader("LastName"), "")
                    .FirstName = StringOrDefault(ReportInfoReader("FirstName"), "")
                    .ItemName = StringOrDefault(ReportInfoReader("ItemName"), "")
                    .ItemTypeDescription = StringOrDefault(ReportInfoReader("ItemTypeDescription"), "")
                    ' The price falls back to zero, so a row with a missing price still appears in
                    ' the list with a zero amount.
                    .Price = DoubleOrDefault(ReportInfoReader("Price"), 0D)
                    .RemovedItemReason = StringOrDefault(ReportInfoReader("RemovedItemReason"), "")
                    .TimeDateStamp = DateOrDefault(ReportInfoReader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                End With
                dt.Add(reportInfoItem)
            End While

            cmd1.Dispose()
            ReportInfoReader.Close()

            conn.Close()
            conn.Dispose()

            Return dt

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        ' Callers need to check for Nothing before enumerating, since a failed query lands here
        ' after logging.
        Return Nothing

    End Function

#End Region

End Class
