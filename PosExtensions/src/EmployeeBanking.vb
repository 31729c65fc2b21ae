' Holds the data access for employee banking: recording and voiding cash deposits, summarising
' deposits and liabilities per employee, and logging end-of-shift events. Server and driver
' deposits live in two tables of the same shape, and most queries are built against the server
' table and then rewritten with a string replace of "Server" by "Driver" when the driver flag is
' set. Deposits stay visible in the list and totals until they are voided, archived or flagged
' EndShift, and EndShiftUpdateDeposits is what sets that flag when a shift closes. Every public
' method catches its own exceptions, writes them to ErrorLog and returns a sentinel (0, False or
' Nothing) instead of throwing.
Imports LormeTia
Imports PosExtensions.Utilities
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic

Public Class EmployeeBanking

    ''' <summary>
    ''' Vector path markup for the icons on list rows; the code gives this one to driver deposits,
    ''' driver banking rows and driver end-shift logs, and XamlPathDineInIcon to the matching server
    ''' rows.
    ''' </summary>
    Public Const XamlPathDeliveryIcon As String = "M28.59,10.781h-2.242c-0.129,0-0.244,0.053-0.333,0.133c-0.716-1.143-1.457-2.058-2.032-2.633c-2-2-14-2-16,0C7.41,8.854,6.674,9.763,5.961,10.898c-0.086-0.069-0.19-0.117-0.309-0.117H3.41c-0.275,0-0.5,0.225-0.5,0.5v1.008c0,0.275,0.221,0.542,0.491,0.594l1.359,0.259c-1.174,2.619-1.866,5.877-0.778,9.14v1.938c0,0.553,0.14,1,0.313,1h2.562c0.173,0,0.313-0.447,0.313-1v-1.584c2.298,0.219,5.551,0.459,8.812,0.459c3.232,0,6.521-0.235,8.814-0.453v1.578c0,0.553,0.141,1,0.312,1h2.562c0.172,0,0.312-0.447,0.312-1l-0.002-1.938c1.087-3.261,0.397-6.516-0.775-9.134l1.392-0.265c0.271-0.052,0.491-0.318,0.491-0.594v-1.008C29.09,11.006,28.865,10.781,28.59,10.781zM7.107,18.906c-1.001,0-1.812-0.812-1.812-1.812s0.812-1.812,1.812-1.812s1.812,0.812,1.812,1.812S8.108,18.906,7.107,18.906zM5.583,13.716c0.96-2.197,2.296-3.917,3.106-4.728c0.585-0.585,3.34-1.207,7.293-1.207c3.953,0,6.708,0.622,7.293,1.207c0.811,0.811,2.146,2.53,3.106,4.728c-2.133,0.236-6.286-0.31-10.399-0.31S7.716,13.952,5.583,13.716zM24.857,18.906c-1.001,0-1.812-0.812-1.812-1.812s0.812-1.812,1.812-1.812s1.812,0.812,1.812,1.812S25.858,18.906,24.857,18.906z"
    Public Const XamlPathDineInIcon As String = "F1 M 35.2943,127.137L 35.9844,65.2384C 25.1888,58.0874 32,21.7657 33.1523,14.7227C 34.2943,7.6732 39.3268,0.0326691 42.0495,0.056015C 44.7617,0.0769196 48.6367,0.744827 48.5873,6.70576L 47.5782,127.242C 47.5495,130.637 44.7813,133.359 41.3842,133.332C 37.9922,133.303 35.2657,130.538 35.2943,127.137 Z M 6.51813,126.899L 7.34106,49.2553C 2.92316,49.2201 0.75,43.9571 0,40.1499L 2.67438,1.52588e-005L 6.29425,32.4077L 9.68481,0.0560455L 13.2995,32.4663L 17.4648,0.121231L 20.306,32.5249L 24.4661,0.179794L 26.4623,40.3712C 25.6588,44.1655 23.7096,49.392 19.2798,49.3555L 18.8099,127C 18.7813,130.397 16.0014,133.12 12.6107,133.091C 9.21866,133.063 6.49078,130.296 6.51813,126.899 Z "

    ''' <summary>
    ''' Writes one EndShiftLog row through the entity context and returns its generated key, so
    ''' callers can tell a failed save by the 0 that the catch returns.
    ''' </summary>
    Public Shared Async Function SaveEndShift(EndShiftInfo As LormeTia.EndShiftLogInfo) As Task(Of Integer)
        Try
            Using _AppDbContext As New AppDBContext
                Dim EndShift As New EndShiftLog
                ' A new log always starts unarchived and not tied to a drawer reset, whatever the
                ' incoming info holds for those fields.
                EndShift.Archived = False
                EndShift.CashDrawerId = EndShiftInfo.CashDrawerId
                EndShift.DepositsOffset = EndShiftInfo.DepositsOffset
                EndShift.DrawerReset = False
                EndShift.DrawerResetId = 0
                EndShift.IsDriver = EndShiftInfo.IsDriver
                EndShift.ManagerID = EndShiftInfo.ManagerID
                EndShift.TerminalId = EndShiftInfo.PosStationId
                EndShift.TextReport = EndShiftInfo.TextReport
                ' Stamped with the local machine clock, unlike the deposit inserts, which take the
                ' database server's GetDate().
                EndShift.TimeDateStamp = Now
                EndShift.UserId = EndShiftInfo.UserId
                _AppDbContext.EndShiftLog.Add(EndShift)
                Await _AppDbContext.SaveChangesAsync
                ' The key is read after SaveChangesAsync has completed, because the entity only
                ' receives its database-generated ID once the insert has run.
                Return EndShift.EndShiftLogID
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Void Deposit
    ''' </summary>
    ''' <param name="deposit"></param>
    ''' <returns></returns>
    Public Shared Async Function VoidDeposit(deposit As EmployeeBankDepositInfo) As Task(Of Boolean)
        Try
            Dim sql As String
            ' Voiding only sets the flag and keeps the row; DepositsList and
            ' DepositsTotalByUserAndPosStationId both filter on Void = 0, so a voided deposit
            ' drops out of both.
            sql = "Update ServerDeposits Set Void = 1 Where ServerDepositId = " & deposit.ServerDepositId
            If deposit.IsDriverDeposit = True Then
                ' The replace rewrites both the table name and the key column, so "ServerDeposits
                ' ... ServerDepositId = 7" becomes "DriverDeposits ... DriverDepositId = 7".
                sql = sql.Replace("Server", "Driver")
            End If
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Inserts one deposit row for the user, terminal and drawer in the given info, and returns
    ''' True once the statement has run.
    ''' </summary>
    Public Shared Async Function AddDeposit(deposit As LormeTia.EmployeeBankDepositInfo) As Task(Of Boolean)
        Try
            Dim sql As String = String.Empty
            With deposit
                sql = "Insert into ServerDeposits (UserId, TerminalId, CashDrawerId, Archived, DrawerReset, Amount, Void, TimeDateStamp, EndShift) "
                sql = sql & "Values("
                sql = sql & .UserInfo.UserId.ToString & ", "
                sql = sql & .PosStationId.ToString & ", "
                sql = sql & .CashDrawerId.ToString & ", "
                ' The values go in the order of the column list: Archived, DrawerReset, Amount,
                ' Void, TimeDateStamp, EndShift. Every flag is 0, so a new deposit shows up at
                ' once in the open-deposit list and in the totals.
                sql = sql & "0, "
                sql = sql & "0, "
                ' Str always writes a period as the decimal separator, whatever the current
                ' culture, and puts a leading space before positive numbers. 12.5 becomes " 12.5",
                ' which SQL reads as a number.
                sql = sql & Str(.Amount) & ", "
                sql = sql & "0, "
                sql = sql & "GetDate(), "
                sql = sql & "0"
                sql = sql & ")"
            End With
            If deposit.IsDriverDeposit = True Then
                ' Only the table name holds "Server" here, so the same column list lands in
                ' DriverDeposits.
                sql = sql.Replace("Server", "Driver")
            End If
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Deposits List
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function DepositsList() As Task(Of IEnumerable(Of EmployeeBankDepositInfo))
        ' Builds one combined list of open deposits, server rows first and driver rows after, both
        ' read over a single connection. On any error it returns Nothing instead of an empty list.
        Try
            Dim sql As String
            Dim dr As SqlDataReader
            Dim depositsListResult As New List(Of EmployeeBankDepositInfo)
            Dim DepositInfo As EmployeeBankDepositInfo
            sql = String.Empty
            ' An open deposit is one that has not been voided, closed by an end shift or archived;
            ' DrawerReset is not filtered here, unlike in the totals query.
            sql = "Select * From ServerDeposits Where (Void = 0) And (EndShift = 0) And (Archived = 0)"
            Using _connection As New SqlConnection(ConnectionString.ConnString(False))
                _connection.Open()
                Dim _cmd As New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync()
                Do While Await dr.ReadAsync()
                    DepositInfo = New EmployeeBankDepositInfo
                    With DepositInfo
                        .IsDriverDeposit = False
                        .DepositTypeText = "SERVER DEPOSIT"
                        .ServerDepositId = DbHelpers.IntOrDefault(dr("ServerDepositId"), 0)
                        .UserId = DbHelpers.IntOrDefault(dr("UserId"), 0)
                        ' Each row triggers its own user lookup, so the number of awaited calls
                        ' grows with the number of deposits.
                        .UserInfo = Await _userAndPermissionsClasses.UserById(.UserId)
                        ' A NULL terminal or drawer falls back to 1, not 0.
                        .PosStationId = DbHelpers.IntOrDefault(dr("TerminalId"), 1)
                        .CashDrawerId = DbHelpers.IntOrDefault(dr("CashDrawerId"), 1)
                        .Archived = DbHelpers.BoolOrDefault(dr("Archived"), False)
                        .DrawerReset = DbHelpers.BoolOrDefault(dr("DrawerReset"), False)
                        .Amount = DbHelpers.DoubleOrDefault(dr("Amount"), 0)
                        .Void = DbHelpers.BoolOrDefault(dr("Void"), False)
                        .TimeDateStamp = DbHelpers.DateOrDefault(dr("TimeDateStamp"), Now)
                        ' A stamp of 3 March at 14:05 gives the culture's short date followed by
                        ' "2:05 PM"; the "h" format drops the leading zero on the hour.
                        .TimeDateStampText = .TimeDateStamp.ToShortDateString() & " " & Format(.TimeDateStamp, "h:mm tt")
                        .EndShift = DbHelpers.BoolOrDefault(dr("EndShift"), False)
                        .IconPathData = XamlPathDineInIcon
                        ' A fresh GUID is made on every read, so the same deposit gets a different
                        ' DepositGuid each time the list is loaded.
                        .DepositGuid = Guid.NewGuid.ToString
                    End With
                    depositsListResult.Add(DepositInfo)
                Loop
                ' The first reader has to be closed before the second command runs, because a
                ' connection allows only one open reader unless multiple active result sets are
                ' enabled.
                dr.Close()
                sql = "Select * From DriverDeposits Where (Void = 0) And (EndShift = 0) And (Archived = 0)"
                _cmd = New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync
                Do While Await dr.ReadAsync()
                    DepositInfo = New EmployeeBankDepositInfo
                    With DepositInfo
                        .IsDriverDeposit = True
                        .DepositTypeText = "DRIVER DEPOSIT"
                        ' For driver rows, the ServerDepositId property holds the DriverDepositID.
                        ' VoidDeposit depends on this, together with IsDriverDeposit, to target
                        ' the right table.
                        .ServerDepositId = DbHelpers.IntOrDefault(dr("DriverDepositID"), 0)
                        .UserId = DbHelpers.IntOrDefault(dr("UserId"), 0)
                        .UserInfo = Await _userAndPermissionsClasses.UserById(.UserId)
                        .PosStationId = DbHelpers.IntOrDefault(dr("TerminalId"), 1)
                        .CashDrawerId = DbHelpers.IntOrDefault(dr("CashDrawerId"), 1)
                        .Archived = DbHelpers.BoolOrDefault(dr("Archived"), False)
                        .DrawerReset = DbHelpers.BoolOrDefault(dr("DrawerReset"), False)
                        .Amount = DbHelpers.DoubleOrDefault(dr("Amount"), 0)
                        .Void = DbHelpers.BoolOrDefault(dr("Void"), False)
                        .TimeDateStamp = DbHelpers.DateOrDefault(dr("TimeDateStamp"), Now)
                        .TimeDateStampText = .TimeDateStamp.ToShortDateString() & " " & Format(.TimeDateStamp, "h:mm tt")
                        .EndShift = DbHelpers.BoolOrDefault(dr("EndShift"), False)
                        .IconPathData = XamlPathDeliveryIcon
                        .DepositGuid = Guid.NewGuid.ToString
                    End With
                    depositsListResult.Add(DepositInfo)
                Loop
                _cmd.Dispose()
                dr.Close()
                _connection.Close()
                _connection.Dispose()
                Return depositsListResult
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the sum of open deposits for one user on one terminal and drawer. It returns 0 both
    ''' when nothing matches and when an error occurs.
    ''' </summary>
    Public Shared Async Function DepositsTotalByUserAndPosStationId(UserId As Integer, PosStationId As Integer, CashDrawerId As Integer, IsDriver As Boolean) As Task(Of Double)
        Try
            Dim sql As String
            sql = String.Empty
            Dim dr As SqlDataReader
            Dim DepositsTotal As Double
            DepositsTotal = 0
            ' Unlike the list query, this one also leaves out rows with DrawerReset set, so a
            ' deposit can appear in the list yet be missing from this total.
            sql = "Select Sum([Amount]) As SumOfDeposits From ServerDeposits Where " &
                "(Void = 0) And (EndShift = 0) And (Archived = 0) And (DrawerReset = 0) And " &
                    "(UserId = " & UserId.ToString & ") And (TerminalId = " & PosStationId.ToString & ") And (CashDrawerId = " & CashDrawerId.ToString & ")"
            If IsDriver = True Then
                sql = sql.Replace("Server", "Driver")
            End If
            Using _connection As New SqlConnection(ConnectionString.ConnString(False))
                _connection.Open()
                Dim _cmd As New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync()
                Do While Await dr.ReadAsync()
                    ' SUM with no matching rows still gives back a single row holding NULL, and
                    ' the default argument of 0 covers that case. The loop therefore runs once at
                    ' most.
                    DepositsTotal = DbHelpers.DoubleOrDefault(dr("SumOfDeposits"), 0)
                Loop
                dr.Close()
                _cmd.Dispose()
                dr.Close()
                _connection.Close()
                _connection.Dispose()
                Return DepositsTotal
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Builds one row per employee who has outstanding work: servers with live tickets, then
    ''' drivers with live deliveries. Each row carries a freshly computed liability report. The
    ''' combined list is sorted by last name, and Nothing is returned on error.
    ''' </summary>
    Public Shared Async Function EmployeeBankingList(serverPermissionId As Integer,
                                                     driverPermissionId As Integer,
                                                     vatTax As Boolean,
                                                     maximumDepositAmountText As String,
                                                     miniReportHeaderText As MiniReportHeaderText) As Task(Of IEnumerable(Of EmployeeBankingInfo))
        Try
            Dim sql As String
            Dim dr As SqlDataReader
            Dim EmployeeBankingFinalList As New List(Of EmployeeBankingInfo)
            Dim EmployeeBankingInfo As EmployeeBankingInfo
            Dim EmployeeBank As New List(Of EmployeeBankingInfo)
            sql = String.Empty
            sql = "SELECT Users.UserId "
            sql = sql & "FROM Permissions INNER JOIN ((Users INNER JOIN PermissionMapping ON Users.UserId = PermissionMapping.UserId) "
            sql = sql & "INNER JOIN Tickets ON Users.UserId = Tickets.UserId) ON Permissions.PermissionId = PermissionMapping.PermissionId "
            ' A ticket counts when it is neither void nor archived, and when it either has no
            ' delay or its delay time has already passed.
            sql = sql & "Where Tickets.Void=0 AND Tickets.Archived=0 And (Tickets.DelayOrder = 0 Or (Tickets.DelayOrder<>0 And Tickets.DelayOrderDateTime<=GetDate())) "
            ' A value of 0 or less skips the permission filter, so every user with a qualifying
            ' ticket is included, whatever permission they hold.
            If serverPermissionId > 0 Then
                sql = sql & " And PermissionMapping.PermissionId = " & serverPermissionId.ToString
            End If
            ' Grouping reduces the result to one row per user, however many tickets or permission
            ' mappings that user has.
            sql = sql & " GROUP BY Users.UserId"
            If vatTax = True Then
                sql = sql.Replace("+Tickets.Tax1+Tickets.Tax2+Tickets.Tax3", String.Empty)
            End If
            Using _connection As New SqlConnection(ConnectionString.ConnString(False))
                _connection.Open()
                Dim _cmd As New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync()
                Do While Await dr.ReadAsync()
                    EmployeeBankingInfo = New EmployeeBankingInfo
                    With EmployeeBankingInfo
                        .User = Await _userAndPermissionsClasses.UserById(dr("UserId"))
                        Dim serverLiabilityReport As New ServerLiabilityReport(miniReportHeaderText)
                        ' Each server row runs its own liability report, so loading this list
                        ' costs one report per listed employee.
                        .LiabilityReport = Await serverLiabilityReport.ServerLiabilityReportInfo(dr("UserId"))
                        .IconPathData = XamlPathDineInIcon
                        .EmployeeTypeText = Await _translations.TranStr(Enums.eScreenID.GlobalTran, "SERVER")
                        .IsDriver = False
                        .UserGuid = Guid.NewGuid.ToString
                        .DeliveryFieldsVisible = False
                        ' With the label "Max" and a liability of 25, the text becomes "Max "
                        ' followed by 25 in the current culture's currency format, for example
                        ' "Max $25.00".
                        .MaximumDepositAmountText = maximumDepositAmountText & " " & FormatCurrency(.LiabilityReport.Liability)
                    End With
                    EmployeeBank.Add(EmployeeBankingInfo)
                Loop
                dr.Close()
                ' Drivers qualify through deliveries that are neither void nor archived, on
                ' tickets that are neither void nor archived. A user who also qualified as a
                ' server gets a second, separate row.
                sql = "Select Deliveries.UserId "
                sql = sql & "From  ((Deliveries INNER JOIN Users ON Deliveries.UserId = Users.UserId) INNER JOIN Tickets ON Deliveries.TicketId = Tickets.TicketId) INNER JOIN PermissionMapping ON Users.UserId = PermissionMapping.UserId "
                sql = sql & "Where Tickets.Void=0 AND Tickets.Archived=0 AND Deliveries.Void=0 "
                sql = sql & "And Deliveries.Archived=0"
                If driverPermissionId > 0 Then
                    sql = sql & " And PermissionMapping.PermissionId = " & driverPermissionId.ToString
                End If
                sql = sql & " GROUP BY Deliveries.UserId"
                If vatTax = True Then
                    sql = sql.Replace("+Tickets.Tax1+Tickets.Tax2+Tickets.Tax3", String.Empty)
                End If
                _cmd = New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync()
                Do While Await dr.ReadAsync()
                    EmployeeBankingInfo = New EmployeeBankingInfo
                    With EmployeeBankingInfo
                        .User = Await _userAndPermissionsClasses.UserById(dr("UserId"))
                        Dim driverLiabilityReport As New DriverLiabilityReport
                        ' Unlike the server report, the driver report receives the vatTax flag and
                        ' the header text as call arguments rather than through its constructor.
                        .LiabilityReport = Await driverLiabilityReport.DriverLiabilityReportInfo(dr("UserId"), vatTax, miniReportHeaderText)
                        .IconPathData = XamlPathDeliveryIcon
                        .EmployeeTypeText = Await _translations.TranStr(Enums.eScreenID.GlobalTran, "DRIVER")
                        .IsDriver = True
                        .UserGuid = Guid.NewGuid.ToString
                        .DeliveryFieldsVisible = False
                        .MaximumDepositAmountText = maximumDepositAmountText & " " & FormatCurrency(.LiabilityReport.Liability)
                    End With
                    EmployeeBank.Add(EmployeeBankingInfo)
                Loop
                ' Sorting by last name mixes servers and drivers together. List.Sort is not
                ' stable, so rows that share a last name can come back in any order.
                EmployeeBank.Sort(Function(x, y) x.User.LastName.CompareTo(y.User.LastName))
                For Each EmployeeBankingInfo In EmployeeBank
                    EmployeeBankingFinalList.Add(EmployeeBankingInfo)
                Next
                _cmd.Dispose()
                dr.Close()
                _connection.Close()
                _connection.Dispose()
                Return EmployeeBankingFinalList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Load End Shift Logs List
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function EndShiftLogsList() As Task(Of IEnumerable(Of EndShiftLogInfo))
        Try
            Dim sql As String
            Dim dr As SqlDataReader
            Dim EndShiftInfo As EndShiftLogInfo
            Dim endShiftLogsListResult As New List(Of EndShiftLogInfo)
            ' Loads every end-shift log that is not archived, adding display text for the employee
            ' type, the user and manager names and the time.
            sql = "Select * From EndShiftLog Where (Archived = 0)"
            Using _connection As New SqlConnection(ConnectionString.ConnString(False))
                _connection.Open()
                Dim _cmd As New SqlCommand(sql, _connection)
                dr = Await _cmd.ExecuteReaderAsync()
                Do While Await dr.ReadAsync()
                    EndShiftInfo = New EndShiftLogInfo
                    With EndShiftInfo
                        ' The fields are assigned straight from the reader without NULL handling,
                        ' so a NULL in any of these columns throws, and the catch then returns
                        ' Nothing for the whole list.
                        .EndShiftLogID = dr("EndShiftLogID")
                        .Archived = dr("Archived")
                        .IsDriver = dr("IsDriver")
                        .IconPathData = If(.IsDriver = True, XamlPathDeliveryIcon, XamlPathDineInIcon)
                        With EndShiftInfo
                            Dim employeeTypeScreen As String = If(.IsDriver, Await _translations.TranStr(Enums.eScreenID.GlobalTran, "DRIVER"), Await _translations.TranStr(Enums.eScreenID.GlobalTran, "SERVER"))
                            .EmployeeTypeText = employeeTypeScreen
                        End With
                        .ManagerID = dr("ManagerID")
                        .TextReport = dr("TextReport")
                        .TimeDateStamp = dr("TimeDateStamp")
                        .UserId = dr("UserId")
                        .UserNameText = Await MiscUtilities.UserFullNameFirstLast(dr("UserId"))
                        .ManagerNameText = Await MiscUtilities.UserFullNameFirstLast(dr("ManagerID"))
                        ' This uses "hh", which pads the hour (9:05 gives "09:05 AM"), while the
                        ' deposit lists use an unpadded "h".
                        EndShiftInfo.TimeDateStampText = CDate(dr("TimeDateStamp")).ToShortDateString() & " " & Format(dr("TimeDateStamp"), "hh:mm tt")
                        .PosStationId = dr("TerminalId")
                        .CashDrawerId = dr("CashDrawerId")
                    End With
                    endShiftLogsListResult.Add(EndShiftInfo)
                Loop
                _cmd.Dispose()
                dr.Close()
                _connection.Close()
                _connection.Dispose()
                Return endShiftLogsListResult
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Archives every delivery row on the given ticket. Archived deliveries no longer qualify a
    ''' driver in EmployeeBankingList.
    ''' </summary>
    Public Shared Async Function EndShiftUpdateDeliveries(orderId As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = "Update Deliveries Set Archived = 1 Where TicketId = " & orderId.ToString
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Flags the user's deposits as closed by an end shift. From then on they are left out of
    ''' DepositsList and DepositsTotalByUserAndPosStationId, both of which filter on EndShift = 0.
    ''' </summary>
    Public Shared Async Function EndShiftUpdateDeposits(UserId As Integer, IsDriver As Boolean) As Task(Of Boolean)
        Try
            Dim sql As String
            sql = String.Empty
            ' The update matches on UserId alone, so it flags that user's deposits on every
            ' terminal and drawer, including rows that are already voided or archived.
            sql = sql & "Update ServerDeposits Set EndShift = 1 Where UserId = " & UserId.ToString
            If IsDriver = True Then
                sql = sql.Replace("Server", "Driver")
            End If
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


End Class
