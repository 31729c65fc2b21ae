' Reads the SevenShifts integration settings and queries the database for SevenShifts log rows and
' for tickets and time-sheet entries that have no ThirdPartyId yet. Each query method opens its
' own AppDBContext in a Using block, so calls share no context or state and need no set order.
' Failures are written to ErrorLog and become a fallback value (Nothing, False or 0) instead of
' being thrown. The count and ID methods come in pairs with identical filters, so a count tells a
' caller how many rows remain beyond a batch taken with maxCount.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Text.Json
Imports LormeTia

Namespace SevenShifts

    Public Class SevenShiftsData

        ''' <summary>
        ''' Each setting is awaited one after another, passing a fallback as the second argument. If
        ''' any read throws, the whole result is Nothing rather than a partly filled object, so
        ''' callers must check for Nothing.
        ''' </summary>
        Public Shared Async Function GetSevenShiftsSettings() As Task(Of SevenShiftsSettingsInfo)
            Try
                Dim sevenShiftsSettingsInfo As New SevenShiftsSettingsInfo

                sevenShiftsSettingsInfo.SevenShiftsEnabled = Await GetBool("SevenShiftsEnabled", False)
                sevenShiftsSettingsInfo.SevenShiftsApiEndpoint = Await GetString("SevenShiftsApiEndpoint", "")
                sevenShiftsSettingsInfo.SevenShiftsAccessToken = Await GetString("SevenShiftsAccessToken", "")
                sevenShiftsSettingsInfo.SevenShiftsCompanyId = Await GetString("SevenShiftsCompanyId", "")
                sevenShiftsSettingsInfo.SevenShiftsLocationId = Await GetString("SevenShiftsLocationId", "")
                sevenShiftsSettingsInfo.SevenShiftsTimePunchEnabled = Await GetBool("SevenShiftsTimePunchEnabled", False)
                sevenShiftsSettingsInfo.SevenShiftsPaidBreaks = Await GetBool("SevenShiftsPaidBreaks", False)
                sevenShiftsSettingsInfo.SevenShiftsScheduleEnforcementEnabled = Await GetBool("SevenShiftsScheduleEnforcementEnabled", False)
                sevenShiftsSettingsInfo.SevenShiftsNotificationsEnabled = Await GetBool("SevenShiftsNotificationsEnabled", False)
                sevenShiftsSettingsInfo.SevenShiftsLoggingEnabled = Await GetBool("SevenShiftsLoggingEnabled", False)
                ' CInt rounds a fractional value half to even, so 2.5 becomes 2. A value outside
                ' the Integer range throws, which lands in the Catch and makes the method return
                ' Nothing.
                sevenShiftsSettingsInfo.SevenShiftsScheduleGracePeriod = CInt(Await GetNumeric("SevenShiftsScheduleGracePeriod", 0))

                Return sevenShiftsSettingsInfo

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns True only after SaveChangesAsync completes. Any failure in Add or the save is
        ''' logged and reported as False.
        ''' </summary>
        Public Shared Async Function SaveSevenShiftsLog(sevenShiftsLogInfo As SevenShiftsLogInfo) As Task(Of Boolean)
            Try
                Using db As New AppDBContext
                    db.SevenShiftsLog.Add(sevenShiftsLogInfo)
                    Await db.SaveChangesAsync
                End Using

                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Public Shared Async Function GetSevenShiftsLog(startDate As DateTime, endDate As DateTime) As Task(Of IEnumerable(Of SevenShiftsLogInfo))
            Try
                Using db As New AppDBContext
                    ' Both date bounds are inclusive, and rows come back newest first by Id. An
                    ' empty range gives an empty list, while an error gives Nothing.
                    Dim log = Await db.SevenShiftsLog.Where(Function(x) x.TimeStamp >= startDate And x.TimeStamp <= endDate).OrderByDescending(Function(x) x.Id).ToListAsync

                    Return log
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

        Public Shared Async Function SevenShiftsUnsentOrdersCount(startDate As DateTime, endDate As DateTime) As Task(Of Integer)
            Try
                Using db As New AppDBContext

                    ' A ticket counts as unsent when ThirdPartyId is null or an empty string. The
                    ' ordering has no effect on the count. A return of 0 can mean either no
                    ' matches or a logged error.
                    Dim unsentOrdersCount = Await db.Tickets.Where(Function(x) (x.ThirdPartyId Is Nothing OrElse x.ThirdPartyId = "") AndAlso x.TimeDateStamp >= startDate AndAlso x.TimeDateStamp <= endDate).OrderByDescending(Function(x) x.TicketId).CountAsync

                    Return unsentOrdersCount
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        Public Shared Async Function SevenShiftsUnsentOrders(startDate As DateTime, endDate As DateTime, maxCount As Integer) As Task(Of IEnumerable(Of Integer))
            Try
                Using db As New AppDBContext

                    ' Sorting descending before Take keeps the highest TicketIds. For example,
                    ' with 120 matches and maxCount 50, the 50 highest IDs are returned and 70
                    ' remain.
                    Dim unsentOrdersIds = Await db.Tickets.Where(Function(x) (x.ThirdPartyId Is Nothing OrElse x.ThirdPartyId = "") AndAlso x.TimeDateStamp >= startDate AndAlso x.TimeDateStamp <= endDate).OrderByDescending(Function(x) x.TicketId).Select(Function(x) x.TicketId).Take(maxCount).ToListAsync

                    Return unsentOrdersIds
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

        Public Shared Async Function SevenShiftsUnsentTimeSheetEntriesCount(startDate As DateTime, endDate As DateTime) As Task(Of Integer)
            Try
                Using db As New AppDBContext

                    ' Only clocked-out entries are counted. The range is tested on ShiftStart, so
                    ' a shift that starts inside the range but ends after endDate still counts.
                    Dim unsentTimeSheetEntriesCount = Await db.TimeSheet.Where(Function(x) (x.ThirdPartyId Is Nothing OrElse x.ThirdPartyId = "") AndAlso x.ShiftStart >= startDate AndAlso x.ShiftStart <= endDate AndAlso x.IsClockedOut).OrderByDescending(Function(x) x.TimeSheetID).CountAsync

                    Return unsentTimeSheetEntriesCount
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        Public Shared Async Function SevenShiftsUnsentTimeSheetEntries(startDate As DateTime, endDate As DateTime, maxCount As Integer) As Task(Of IEnumerable(Of Integer))
            Try
                Using db As New AppDBContext
                    ' This uses the same filter as the count above. It returns up to maxCount of
                    ' the highest TimeSheetIDs, and an empty list when maxCount is 0.
                    Dim unsentTimeSheetEntriesIds = Await db.TimeSheet.Where(Function(x) (x.ThirdPartyId Is Nothing OrElse x.ThirdPartyId = "") AndAlso x.ShiftStart >= startDate AndAlso x.ShiftStart <= endDate AndAlso x.IsClockedOut).OrderByDescending(Function(x) x.TimeSheetID).Select(Function(x) x.TimeSheetID).Take(maxCount).ToListAsync

                    Return unsentTimeSheetEntriesIds
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
