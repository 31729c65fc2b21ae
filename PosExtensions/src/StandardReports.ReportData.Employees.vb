Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Partial Public Class StandardReports

#Region "Get Data"

    ''' <summary>
    ''' Runs the caller's query and turns each row into an employee record. Returns an empty list
    ''' when no rows match, and Nothing when any step throws, after the error is logged, so callers
    ''' must handle both results.
    ''' </summary>
    Public Shared Async Function EmployeesSummaryReport(sql As String) As Task(Of IEnumerable(Of EmployeesSummaryReportInfo))
        ' load data from sql
        Dim dt As New List(Of EmployeesSummaryReportInfo)
        ' add try catch
        Try
            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()

            ' build command
            Dim cmd1 As New SqlCommand(sql, conn)

            Dim ReportInfoReader = Await cmd1.ExecuteReaderAsync

            While Await ReportInfoReader.ReadAsync
                Dim reportInfoItem As New EmployeesSummaryReportInfo
                With reportInfoItem
                    ' The query must return every column read below by name. If one is absent, the
                    ' reader throws and the whole call returns Nothing rather than a partial list.
                    .LastName = IsStringNullOrEmpty(ReportInfoReader("LastName"), "")
                    .FirstName = IsStringNullOrEmpty(ReportInfoReader("FirstName"), "")
                    .MiddleName = IsStringNullOrEmpty(ReportInfoReader("MiddleName"), "")
                    .Disabled = IsBoolNullOrEmpty(ReportInfoReader("Disable"), False)
                    ' A null hire date becomes the current time at the moment the row is read.
                    ' Rows without a date therefore show when the report ran, and two such rows
                    ' may differ slightly.
                    .DateHired = IsDateNullOrEmpty(ReportInfoReader("DateHired"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserName = IsStringNullOrEmpty(ReportInfoReader("UserName"), "")
                    ' Null ids come back as 0, so a zero id cannot be told apart from a missing
                    ' one.
                    .LoginId = IsIntNullOrEmpty(ReportInfoReader("LoginId"), 0)
                    .UserId = IsIntNullOrEmpty(ReportInfoReader("UserId"), 0)
                    .CardTrackData = IsStringNullOrEmpty(ReportInfoReader("CardTrackData"), "")
                    .DriverLicenseId = IsStringNullOrEmpty(ReportInfoReader("DriverLicenseId"), "")
                    .DriverLicenseExpires = IsStringNullOrEmpty(ReportInfoReader("DriverLicenseExpires"), "")
                    .AutoInsuranceCompany = IsStringNullOrEmpty(ReportInfoReader("AutoInsuranceCompany"), "")
                    .AutoInsuranceId = IsStringNullOrEmpty(ReportInfoReader("AutoInsuranceId"), "")
                    .AutoInsuranceExpires = IsStringNullOrEmpty(ReportInfoReader("AutoInsuranceExpires"), "")
                    .PayRateId = IsIntNullOrEmpty(ReportInfoReader("PayRateId"), 0)
                    .ScheduleMandatory = IsBoolNullOrEmpty(ReportInfoReader("ScheduleMandatory"), False)
                    .TimeClockMandatory = IsBoolNullOrEmpty(ReportInfoReader("TimeClockMandatory"), False)
                    .AddressStreet = IsStringNullOrEmpty(ReportInfoReader("StreetAddress"), "")
                    .AddressLine2 = IsStringNullOrEmpty(ReportInfoReader("AddressLine2"), "")
                    .City = IsStringNullOrEmpty(ReportInfoReader("City"), "")
                    .Region = IsStringNullOrEmpty(ReportInfoReader("Region"), "")
                    .PostalCode = IsStringNullOrEmpty(ReportInfoReader("PostalCode"), "")
                    .Phone = IsStringNullOrEmpty(ReportInfoReader("Phone"), "")
                    .Birthdate = IsDateNullOrEmpty(ReportInfoReader("BirthDate"), Microsoft.VisualBasic.DateAndTime.Now)
                    .NationalIdNumber = IsStringNullOrEmpty(ReportInfoReader("NationalIdNumber"), "")
                    .Released = IsBoolNullOrEmpty(ReportInfoReader("Released"), False)
                    ' A null release date also reads as the current time, so this date alone does
                    ' not show whether the employee was released. The Released flag carries that.
                    .DateReleased = IsDateNullOrEmpty(ReportInfoReader("DateReleased"), Microsoft.VisualBasic.DateAndTime.Now)
                    .ReasonReleased = IsStringNullOrEmpty(ReportInfoReader("ReasonReleased"), "")
                    .LanguageId = IsIntNullOrEmpty(ReportInfoReader("LanguageId"), 0)
                    .Notes = IsStringNullOrEmpty(ReportInfoReader("Notes"), "")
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

        Return Nothing

    End Function

    ''' <summary>
    ''' Works like the employee report: an empty list for no rows, and Nothing after a logged
    ''' exception. Null ticket totals and amounts read as zero, so a zero tip may mean the value was
    ''' missing.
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
                    .TicketTotal = IsDoubleNullOrEmpty(ReportInfoReader("TicketTotal"), 0D)
                    .TransactionType = IsStringNullOrEmpty(ReportInfoReader("TransactionType"), "")
                    .Amount = IsDoubleNullOrEmpty(ReportInfoReader("Amount"), 0D)
                    .LastName = IsStringNullOrEmpty(ReportInfoReader("LastName"), "")
                    .FirstName = IsStringNullOrEmpty(ReportInfoReader("FirstName"), "")
                    .MiddleName = IsStringNullOrEmpty(ReportInfoReader("MiddleName"), "")
                    .TransactionId = IsIntNullOrEmpty(ReportInfoReader("TransactionId"), 0)
                    .TicketId = IsIntNullOrEmpty(ReportInfoReader("TicketId"), 0)
                    .OrderType = IsStringNullOrEmpty(ReportInfoReader("OrderType"), "")
                    ' A null time stamp becomes the time this row was read, so ordering or
                    ' filtering by it after loading can mix real and substituted times.
                    .TimeDateStamp = IsDateNullOrEmpty(ReportInfoReader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserId = IsIntNullOrEmpty(ReportInfoReader("UserId"), 0)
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

        Return Nothing

    End Function

    ''' <summary>
    ''' Works like the other reports: every column read below must be in the result set, null prices
    ''' read as zero, and any exception is logged and returns Nothing.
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
                    .UserId = IsIntNullOrEmpty(ReportInfoReader("UserId"), 0)
                    .LastName = IsStringNullOrEmpty(ReportInfoReader("LastName"), "")
                    .FirstName = IsStringNullOrEmpty(ReportInfoReader("FirstName"), "")
                    .ItemName = IsStringNullOrEmpty(ReportInfoReader("ItemName"), "")
                    .ItemTypeDescription = IsStringNullOrEmpty(ReportInfoReader("ItemTypeDescription"), "")
                    .Price = IsDoubleNullOrEmpty(ReportInfoReader("Price"), 0D)
                    .RemovedItemReason = IsStringNullOrEmpty(ReportInfoReader("RemovedItemReason"), "")
                    .TimeDateStamp = IsDateNullOrEmpty(ReportInfoReader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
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

        Return Nothing

    End Function

#End Region

End Class
