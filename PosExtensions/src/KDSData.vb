' Builds a settings object for the kitchen display screens from stored key values, and reads up to
' 500 order log rows for one display through the Entity Framework context. Both methods are
' shared, hold no state and can be called in any order. On any exception each writes to the error
' log and returns Nothing, so callers must check for Nothing before use.
Imports LormeTia
Imports System.Data.Entity
Imports PosExtensions.Utilities
Imports SettingsHelpers

Public Class KDSData
    ''' <summary>
    ''' The lookups are awaited one after another, so one failing key stops the rest and the caller
    ''' gets Nothing rather than a partly filled object.
    ''' </summary>
    Public Shared Async Function GetKDSSettings() As Task(Of KDSSettings)
        Try
            Dim set1 As New KDSSettings

            With set1
                .IsEnabled = Await GetBool("IsEnabled")
                .RemoteDisplayScreenRefreshDisableInterval = Await GetNumeric("RemoteDisplayScreenRefreshDisableInterval")
                .RemoteDisplayScreenRefreshInterval = Await GetNumeric("RemoteDisplayScreenRefreshInterval")
                .RemoteDisplaysInUse = Await GetNumeric("RemoteDisplaysInUse")
                .RemoteDisplayDefaultSound = Await GetNumeric("RemoteDisplayDefaultSound")
                .RemoteDisplayWarningAlertMinutes = Await GetNumeric("RemoteDisplayWarningAlertMinutes")
                .RemoteDisplayLateAlertMinutes = Await GetNumeric("RemoteDisplayLateAlertMinutes")
                .RemoteDisplayLateColor = Await GetString("RemoteDisplayLateColor")
                .RemoteDisplayLateTextColor = Await GetString("RemoteDisplayLateTextColor")
                .RemoteDisplayMenuItemColor = Await GetString("RemoteDisplayMenuItemColor")
                .RemoteDisplayOptionalColor = Await GetString("RemoteDisplayOptionalColor")
                .RemoteDisplayScreenColor = Await GetString("RemoteDisplayScreenColor")
                .RemoteDisplaySummaryColor = Await GetString("RemoteDisplaySummaryColor")
                .RemoteDisplaySummaryTextColor = Await GetString("RemoteDisplaySummaryTextColor")
                .RemoteDisplayWarningColor = Await GetString("RemoteDisplayWarningColor")
                .RemoteDisplayWarningTextColor = Await GetString("RemoteDisplayWarningTextColor")

                .EmailSMSTriggerOnOrderBumped = Await GetNumeric("EmailSMSTriggerOnOrderBumped")
                .EmailSMSTriggerOnOrderBumpedMessageBody = Await GetString("EmailSMSTriggerOnOrderBumpedMessageBody")
                .EmailSMSTriggerOnOrderBumpedMessageSubject = Await GetString("EmailSMSTriggerOnOrderBumpedMessageSubject")
            End With
            Return set1
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    Public Shared Async Function GetKDSOrders(ByVal remoteDisplayId As Integer) As Task(Of IEnumerable(Of RemoteDisplayLog))
        Try
            Using db As New AppDBContext()
                ' Sorting by TicketId and then RemoteDisplayLogId keeps each ticket's rows
                ' together. Take(500) applies after the sort, so if a display has 600 rows, the
                ' 100 with the highest ticket order are dropped.
                Dim oRDOrders = Await db.RemoteDisplayLog.
                    Where(Function(x) x.RemoteDisplayId = remoteDisplayId).
                    OrderBy(Function(x) x.TicketId).ThenBy(Function(x) x.RemoteDisplayLogId).
                    Take(500).ToListAsync
                ' ToListAsync has already loaded the rows, so the list can still be read after the
                ' context is disposed.
                Return oRDOrders
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing means the query failed. A display with no rows gets an empty list instead.
            Return Nothing
        End Try
    End Function

End Class
