' Works out business-day and business-week boundaries from a configured start-of-day time, and
' formats dates as text. Start times take the calendar date from one value and the hour and minute
' from the business-day start; end times add 86399 seconds, one second short of a day, to that
' start. GetBusinessDayStartTime reads the start time from the database so callers can pass it
' into the Calculate methods. Every method catches exceptions, logs them and returns a fallback
' value instead of throwing.
Imports Microsoft.VisualBasic

Namespace Utilities
    Public Class DateTimeHelpers
        Public Shared Function CalculateEndTime(endDate As DateTime, businessDayStartTime As DateTime) As String
            Try
                ' Example: a start of 6:30 on day D becomes 6:30:00 on D, and adding 86399 seconds
                ' gives 6:29:59 on day D+1.
                endDate = DateAdd("s", 86399, New Date(Year(endDate), Month(endDate), Day(endDate), Hour(businessDayStartTime), Minute(businessDayStartTime), 0))
                ' StandardDate drops the seconds, so the example above comes back as text showing
                ' 6:29.
                Return StandardDate(New Date(Year(endDate), Month(endDate), Day(endDate), Hour(endDate), Minute(endDate), Second(endDate)).ToString())
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateEndTime", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 20)

                ' The fallback uses today's date and the current hour and minute in place of the
                ' business-day start.
                endDate = DateAdd("s", 86399, New Date(Year(Now), Month(Now), Day(Now), Hour(Now), Minute(Now), 0))
                Return StandardDate(New Date(Year(endDate), Month(endDate), Day(endDate), Hour(endDate), Minute(endDate), Second(endDate)).ToString())
            End Try
        End Function
        Public Shared Function CalculateEndTimeLocal(endDate As String, businessDayStartTime As DateTime) As String
            Try
                ' CalculateStartTimeLocal returns text, which DateAdd converts back to a Date; the
                ' result is then converted to a culture-formatted string by the return type, not
                ' by StandardDate.
                Return DateAdd("s", 86399, CalculateStartTimeLocal(CDate(endDate), businessDayStartTime))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateEndTimeLocal", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 31)
                Return DateAdd("s", 86399, CalculateStartTimeLocal(Now, Now))
            End Try
        End Function
        Public Shared Function CalculateStartTime(startDate As DateTime, businessDayStartTime As DateTime) As String
            Try
                ' Only the hour and minute come from businessDayStartTime; seconds are forced to
                ' zero.
                Return StandardDate(New Date(Year(startDate), Month(startDate), Day(startDate), Hour(businessDayStartTime), Minute(businessDayStartTime), 0).ToString())
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateStartTime", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 40)

                Return StandardDate(New Date(Year(Now), Month(Now), Day(Now), Hour(Now), Minute(Now), 0).ToString())
            End Try
        End Function
        Public Shared Function CalculateStartTimeLocal(startDate As Date, businessDayStartTime As DateTime) As String
            Try
                ' Unlike CalculateStartTime, this uses the default culture ToString, so the text
                ' includes seconds.
                Return New Date(Year(startDate), Month(startDate), Day(startDate), Hour(businessDayStartTime), Minute(businessDayStartTime), 0).ToString()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateStartTimeLocal", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 49)
                Return New Date(Year(Now), Month(Now), Day(Now), Hour(Now), Minute(Now), 0).ToString()
            End Try
        End Function
        ''' <summary>
        ''' Steps back from the given date by 0 to 6 days until its abbreviated day name ("ddd",
        ''' culture dependent) equals weekEndingDay. Offset 0 is tried first, so a date already on
        ''' that day returns itself.
        ''' </summary>
        Public Shared Function CalculateWeekStartingDate(dateString As String, weekEndingDay As String) As Date
            Try
                Dim dayOffset As Integer
                Dim num As Integer
                For num = 0 To 6
                    dayOffset = 0 - num
                    If Format(DateAdd("d", dayOffset, dateString), "ddd") = weekEndingDay Then
                        Return DateAdd("d", dayOffset, dateString)
                    End If
                Next
                ' Reached only when no name matched; dayOffset is then -6, so the date six days
                ' earlier is returned.
                Return DateAdd("d", dayOffset, dateString)
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateWeekStartingDate", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 68)
                Return Now
            End Try
        End Function

        Public Shared Function GetShortTimeString(shortTimeString As DateTime) As String
            Try
                ' Removes seconds from the culture's long time pattern, for example "h:mm:ss tt"
                ' becomes "h:mm tt"; the next line handles a single-digit "s".
                Dim formatString As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern.Replace(":ss", String.Empty)
                formatString = formatString.Replace(":s", String.Empty)
                Return shortTimeString.ToString(formatString)
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetShortTimeString", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 110)
                Return shortTimeString
            End Try
        End Function
        Public Shared Function LastDayOfMonth(queryDate As DateTime) As Integer
            Try
                ' Day 0 of the following month rolls back to the last day of the queried month;
                ' for December, month 13 rolls into the next January, so day 0 is December 31.
                Return Day(DateSerial(Year(queryDate), Month(queryDate) + 1, 0))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "LastDayOfMonth", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 119)
                Return 1
            End Try
        End Function
        Public Shared Function StandardDate(x As Object) As String
            Try
                Dim minutes As String = CStr(Minute(CDate(x)))
                ' Only minutes are padded; month, day and the 24-hour hour are not, so 9:05 PM
                ' gives "21:05".
                If Len(minutes) = 1 Then minutes = "0" & minutes
                Return Month(CDate(x)) & "/" & Day(CDate(x)) & "/" & Year(CDate(x)) & " " & Hour(CDate(x)) & ":" & minutes
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "StandardDate", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 131)
                Return String.Empty
            End Try
        End Function
        Public Shared Async Function BusinessWeekStartDay() As Task(Of String)
            Try
                ' WeekdayName accepts only 1 to 7, so a stored 0 or negative value passes this
                ' check but throws, and the catch returns the same day-1 name as values above 7.
                If Await MiscUtilities.GetNumeric("BusinessWeekStartDay", 0) <= 7 Then
                    Return WeekdayName(CInt(CStr(Await MiscUtilities.GetNumeric("BusinessWeekStartDay", 0))), True)
                Else
                    Return WeekdayName(1, True)
                End If
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "BusinessWeekStartDay", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 144)
                Return WeekdayName(1, True)
            End Try
        End Function
        Public Shared Async Function GetBusinessDayStartTime() As Task(Of Date)
            ' Default used when no row exists or the stored value is not a date.
            Dim startTime As Date = #8:00:00 AM#
            Try
                Dim commandString As String = "Select SettingValue From LocationSettingsTime Where SettingKey = 'BusinessDayStart'"
                Using sqlconn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                    sqlconn.Open()

                    Dim sqlComm As New SqlClient.SqlCommand(commandString, sqlconn)

                    Using myReader As SqlClient.SqlDataReader = Await sqlComm.ExecuteReaderAsync
                        ' If several rows match, the last valid value wins.
                        While Await myReader.ReadAsync

                            If Not IsDBNull(myReader("SettingValue")) AndAlso IsDate(myReader("SettingValue")) Then
                                ' Round-tripping through the short time format discards seconds.
                                startTime = Convert.ToDateTime(FormatDateTime(Convert.ToDateTime(myReader("SettingValue")), DateFormat.ShortTime))
                            End If

                        End While
                        myReader.Close()
                    End Using
                    sqlComm.Dispose()
                    sqlconn.Close()
                    sqlconn.Dispose()
                End Using

                Return startTime

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetBusinessDayStartTime", "C:\Users\PosUser\Desktop\Source\.Net Projects\PosExtensionsShared\Utilities\DateTimeHelpers.vb", 98)

                ' The error fallback is noon, which differs from the 8:00 AM default used when no
                ' setting is found.
                Return #12:00:00 PM#
            End Try

        End Function

    End Class
End Namespace
