' Inserts one message for a recipient id that no other case uses and switches the current culture
' to a copy of the invariant culture whose week starts on Monday. It then checks that the listed
' message's timestamp text begins with the right weekday name. The culture is restored in Finally.
Imports System.Globalization
Imports PosExtensions

''' <summary>
''' A message's weekday is named right where the week starts on Monday.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function MessageWeekdayIsNamedRightWhereTheWeekStartsOnMonday() As Task
        ' 16 December 2026 is a Wednesday.
        Assert.Equal(1, Await mAdo.SqlExecuteAsync("Insert Into Messages (TimeDateStamp, SenderId, RecipientId, MessageSubject, MessageText, MessageRead) " &
                                                   "Values ('2026-12-16T15:05:00', 1, 8606, 'Shift', 'Swap', 0)"))
        ' Clone gives a writable copy, since the invariant culture itself is read-only.
        Dim mondayFirst = CType(CultureInfo.InvariantCulture.Clone(), CultureInfo)
        mondayFirst.DateTimeFormat.FirstDayOfWeek = DayOfWeek.Monday
        Dim before = CultureInfo.CurrentCulture
        CultureInfo.CurrentCulture = mondayFirst
        Try
            ' Single throws if the recipient has anything but this one message, so the id must
            ' stay unused elsewhere.
            Dim message = Assert.Single(Await _employeeMessages.EmployeeMessagesList(8606))
            Assert.StartsWith("Wednesday ", message.TimeDateStampTextNoBreak)
        Finally
            CultureInfo.CurrentCulture = before
        End Try
    End Function

End Class
