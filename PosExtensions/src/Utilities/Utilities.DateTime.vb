' Formats dates as month/day/year hour:minute text for SQL and tests whether the current local
' time falls inside a daily window or on a configured weekday. Each method catches its own
' exceptions, writes them to ErrorLog and returns a fallback (the input unchanged, or False)
' instead of throwing.
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Utilities
    Public Class MiscUtilities
        ''' <summary>
        ''' Returns non-date input unchanged. For a date it puts DatabaseRoutines.DateChar on both
        ''' sides of month/day/year hour:minute. Parts are not zero-padded and seconds are dropped,
        ''' so month 3, day 7, hour 9, minute 5 gives 3/7/&lt;year&gt; 9:5 between the delimiters.
        ''' </summary>
        Public Shared Function MakeUSDate(ByVal x As Object)

            Try
                If Not IsDate(x) Then Return x
                Return DatabaseRoutines.DateChar & Month(x) & "/" & Day(x) & "/" & Year(x) & " " & Hour(x) & ":" & Minute(x) & DatabaseRoutines.DateChar
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "MakeUSDate")
                Return x
            End Try

        End Function
        ''' <summary>
        ''' Same text as MakeUSDate, but without the DateChar delimiters.
        ''' </summary>
        Public Shared Function MakeUSDateNoDateChar(ByVal x As Object)

            Try
                If Not IsDate(x) Then Return x
                Return Month(x) & "/" & Day(x) & "/" & Year(x) & " " & Hour(x) & ":" & Minute(x)
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "MakeUSDateNoDateChar")
                Return x
            End Try

        End Function
        ''' <summary>
        ''' Compares the current time of day, cut to whole minutes, with the half-open window from
        ''' minTime up to maxTime. Equal bounds mean the whole day. When minTime is later than
        ''' maxTime the window wraps past midnight: with 22:00 to 02:00, both 23:30 and 01:59 match
        ''' but 02:00 does not. A time outside the window falls through to the function's default
        ''' result, False.
        ''' </summary>
        Public Shared Function IsInTimeRange(minTime As TimeSpan, maxTime As TimeSpan) As Boolean
            Try
                Dim time As DateTime = New DateTime(Year(Now), Month(Now), Day(Now), Hour(Now), Minute(Now), 0)

                If minTime = maxTime Then Return True

                If minTime > maxTime Then
                    If time.TimeOfDay >= minTime OrElse time.TimeOfDay < maxTime Then
                        Return True
                    End If
                Else
                    If time.TimeOfDay >= minTime AndAlso time.TimeOfDay < maxTime Then
                        Return True
                    End If
                End If

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsInTimeRange")
                Return False
            End Try

        End Function
        ''' <summary>
        ''' DayOfWeek uses Weekday numbering with Sunday as 1 and Saturday as 7, and 0 means any
        ''' day. For a window that crosses midnight, a time before TimeOff counts toward the day the
        ''' window started on. For example, with DayOfWeek 6 and the window 20:00 to 02:00, 01:00 on
        ''' day 7 matches, and a window starting on day 7 carries over to day 1.
        ''' </summary>
        Public Shared Function IsSameDayOfWeekWithNextDayFix(DayOfWeek As Integer, TimeOn As TimeSpan, TimeOff As TimeSpan) As Boolean
            Try
                If DayOfWeek = 0 Then Return True

                ' Equal times, or an off time later than the on time, means the window stays
                ' within one day, so only today's weekday matters.
                If TimeOn = TimeOff = True Or (TimeOff > TimeOn) = True Then
                    Return (Weekday(Now, FirstDayOfWeek.Sunday) = DayOfWeek)
                End If

                Dim timeNow As TimeSpan = New TimeSpan(Hour(Now), Minute(Now), 0)
                Dim nextDayOfWeek = 0

                Dim endTime As TimeSpan = New TimeSpan(Hour(Now), Minute(Now), 0)

                If (TimeOff < TimeOn) = True AndAlso endTime < TimeOff Then
                    ' Wraps Saturday (7) to Sunday (1).
                    nextDayOfWeek = If(DayOfWeek <> 7, DayOfWeek + 1, 1)
                    Return (Weekday(Now, FirstDayOfWeek.Sunday) = nextDayOfWeek)
                End If

                Return (Weekday(Now, FirstDayOfWeek.Sunday) = DayOfWeek)

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsSameDayOfWeekWithNextDayFix")
                Return False
            End Try

        End Function
    End Class
End Namespace
