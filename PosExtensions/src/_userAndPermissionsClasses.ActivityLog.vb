' Loads a user's activity log and checks whether a user can be deleted. LoadActivityLog builds a
' SQL query that joins logged employee actions to their definitions for one user within a date
' window adjusted by the business-day start time. It reads the rows asynchronously and turns each
' one into a display-ready record, using the caller's labels and action list. AllowDeleteEmployee
' counts references to the user across several Entity Framework tables in a fixed order. Both
' methods catch any exception, write it to the error log, and return a fallback value instead of
' throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers

Partial Public Class _userAndPermissionsClasses

    ''' <summary>
    ''' Returns the user's entries newest first. On any error it returns Nothing rather than an
    ''' empty list, so callers must check for Nothing before enumerating.
    ''' </summary>
    Public Shared Async Function LoadActivityLog(User As User, UserActionsList As List(Of DescriptionIntegerValuePair), SelectedUserAction As DescriptionIntegerValuePair,
                                            UserActionsStart As Date, UserActionsEnd As Date, _businessDayStartTime As Date, _stationText As String, _orderIdText As String) As Task(Of IEnumerable(Of UserAccessLogInfo))
        Try
            Dim UserActionsLogCollection As String = String.Empty
            Dim UserActionLogList As New List(Of UserAccessLogInfo)
            ' The window bounds come from the helpers as strings and are bound to @StartTime and
            ' @EndTime. Only the user id and action filter are put directly into the statement
            ' text.
            Dim StartTime As String = Utilities.DateTimeHelpers.CalculateStartTime(UserActionsStart, _businessDayStartTime)
            Dim EndTime As String = Utilities.DateTimeHelpers.CalculateEndTime(UserActionsEnd, _businessDayStartTime)
            UserActionsLogCollection = "SELECT EmployeeActions.ActionDescription, EmployeeActions.AuditAlert, EmployeeActions.ActionId, "
            UserActionsLogCollection &= "EmployeeActionsLog.TimeDateStamp, EmployeeActionsLog.TicketId, EmployeeActionsLog.EmployeeActionsLogId, "
            UserActionsLogCollection &= "EmployeeActionsLog.PosStationId "
            UserActionsLogCollection &= "FROM EmployeeActionsLog INNER JOIN EmployeeActions ON "
            UserActionsLogCollection &= "EmployeeActionsLog.ActionId = EmployeeActions.EmployeeActionId "
            UserActionsLogCollection &= "WHERE EmployeeActionsLog.UserId=" & User.UserId & " "
            UserActionsLogCollection &= "And  EmployeeActionsLog.TimeDateStamp between @StartTime And @EndTime"
            If SelectedUserAction IsNot Nothing Then
                ' Converting Value to Boolean means 0 adds no filter and returns every action,
                ' while any non-zero value narrows the query. For example, Value 5 appends " And
                ' EmployeeActions.ActionId = 5".
                If SelectedUserAction.Value Then UserActionsLogCollection &= " And EmployeeActions.ActionId = " & SelectedUserAction.Value
            End If

            ' The ordering is appended after the optional filter so that ORDER BY stays the last
            ' clause of the statement.
            UserActionsLogCollection &= " Order By EmployeeActionsLog.TimeDateStamp Desc"

            Using _conn As New SqlConnection(ConnectionString.ConnString(False))
                _conn.Open()
                Dim _sqlCommand As New SqlCommand(UserActionsLogCollection, _conn)
                _sqlCommand.Parameters.AddWithValue("@StartTime", StartTime)
                _sqlCommand.Parameters.AddWithValue("@EndTime", EndTime)
                Dim _reader As SqlDataReader = Await _sqlCommand.ExecuteReaderAsync

                While Await _reader.ReadAsync
                    Dim _tempUserAction As New UserAccessLogInfo()
                    With _tempUserAction
                        ' The second argument to each DbHelpers call is the fallback for that
                        ' column. The timestamp falls back to the current time, not 0.
                        .EmployeeActionsLogID = Common.DbHelpers.IntOrDefault(_reader("EmployeeActionsLogID"), 0)
                        .ActionID = Common.DbHelpers.IntOrDefault(_reader("ActionID"), 0)
                        .TicketId = Common.DbHelpers.IntOrDefault(_reader("TicketId"), 0)
                        .PosStationId = Common.DbHelpers.IntOrDefault(_reader("PosStationId"), 0)
                        .TimeDateStamp = Common.DbHelpers.DateOrDefault(_reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                        ' Looks up the action's description in the caller's list by ActionID. If
                        ' no pair has that value, FirstOrDefault leaves ActionText as Nothing.
                        .ActionText = (From x In UserActionsList Where x.Value = .ActionID Select x.Description).FirstOrDefault
                        .DateTimeText = Microsoft.VisualBasic.Strings.FormatDateTime(.TimeDateStamp, Microsoft.VisualBasic.DateFormat.GeneralDate)
                        ' The station label is always built, even when PosStationId fell back to
                        ' 0.
                        .StationIDText = _stationText & " " & .PosStationId
                        ' Only positive ticket ids produce text. For example, TicketId 42 with the
                        ' label "Order" gives "Order 42", while 0 gives an empty string.
                        .OrderIdText = (If(.TicketId > 0, _orderIdText & " " & .TicketId, ""))
                    End With
                    UserActionLogList.Add(_tempUserAction)
                End While
                _sqlCommand.Dispose()
                _reader.Close()
                _conn.Close()
                _conn.Dispose()
                Return UserActionLogList
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' Nothing signals failure to the caller. The exception has already been logged.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when no time sheet, ticket, price-changed ticket line, drawer reset or
    ''' business-day record refers to the user. It stops at the first table with a match.
    ''' </summary>
    Public Shared Async Function AllowDeleteEmployee(userId As Integer) As Task(Of Boolean)
        Try
            Using _appDbContext As New AppDBContext()
                Dim userid_ As Integer? = userId

                'we need to check each table to make sure there aren't any records that are associated with
                'this userId
                Dim timeSheetCount = Await _appDbContext.TimeSheet.Where(Function(x) x.UserId = userid_).CountAsync
                If timeSheetCount > 0 Then
                    Return False
                End If
                Dim ticketCount = Await _appDbContext.Tickets.Where(Function(x) x.UserId = userid_).CountAsync
                If ticketCount > 0 Then
                    Return False
                End If
                ' A ticket line whose price this user changed blocks deletion even when another user
                ' owns the ticket.
                Dim markedAsPriced = Await _appDbContext.TicketDetails.Where(Function(x) x.PriceChangeUserId = userid_).CountAsync
                If markedAsPriced > 0 Then
                    Return False
                End If
                Dim drawerResets = Await _appDbContext.DrawerResetLog.Where(Function(x) x.UserId = userid_).CountAsync
                If drawerResets > 0 Then
                    Return False
                End If
                Dim bdlCount = Await _appDbContext.BusinessDayLog.Where(Function(x) x.UserId = userid_).CountAsync

                If bdlCount > 0 Then
                    Return False
                End If


                ' This line is reached only when all five counts are zero.
                Return True
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' A failed check returns False, so an error blocks deletion rather than allowing it.
            Return False
        End Try
    End Function


End Class
