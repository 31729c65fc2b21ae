' Supplies business-day times by reading the "BusinessDayStart" setting asynchronously, then
' passing it to DateTimeHelpers or taking its hour. Failures are logged, not thrown.
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Friend Class QuickBooksDateTimeHelpers
    Public Shared Async Function CalculateStartTime(ByVal startDate As Date) As Task(Of String)
        Try
            Return DateTimeHelpers.CalculateStartTime(startDate, Await MiscUtilities.GetTimeSetting("BusinessDayStart"))
        Catch ex As Exception
            ' After logging, control falls off the end, so the task completes with Nothing instead
            ' of a string.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function CalculateEndTime(ByVal endDate As Date) As Task(Of String)
        Try
            Return DateTimeHelpers.CalculateEndTime(endDate, Await MiscUtilities.GetTimeSetting("BusinessDayStart"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function GetStartHour() As Task(Of Integer)
        Try
            Return Hour(Await MiscUtilities.GetTimeSetting("BusinessDayStart"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Zero is the fallback hour when the setting cannot be read.
            Return 0
        End Try
    End Function
End Class
