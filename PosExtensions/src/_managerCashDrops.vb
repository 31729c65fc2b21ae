' Reads, deletes and inserts rows of the CashDrops table. CashDropsList opens its own connection
' and turns each unarchived row into a CashDropInfo with display texts and a looked-up user name.
' The delete and add methods each send one statement through mAdo.SqlExecuteAsync. Every method
' catches any exception, logs it and reports failure as Nothing or False instead of throwing. The
' class keeps no state, so calls need no order.
Imports SettingsHelpers
Imports LormeTia
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Public Class _managerCashDrops
    Public Shared Async Function CashDropsList() As Task(Of IEnumerable(Of CashDropInfo))
        Try
            Dim cmdText As String = String.Empty
            Dim rtnList As New List(Of CashDropInfo)

            ' Only unarchived rows are read, and with no Order By the rows come in whatever order
            ' the database returns them.
            cmdText = "Select TimeDateStamp, Amount, UserId, CashDrawerId, TerminalId, CashDropId, DrawerReset From CashDrops Where Archived = 0"
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(cmdText, cn)
                    Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                        Do While Await rdr.ReadAsync
                            Dim cd As New CashDropInfo
                            With cd
                                .Amount = rdr("Amount")
                                .CashDrawerID = rdr("CashDrawerId")
                                .CashDropID = rdr("CashDropId")
                                .PosStationID = rdr("TerminalId")
                                .TimeDateStamp = CDate(rdr("TimeDateStamp"))
                                .UserId = rdr("UserId")
                                .PosStationIdText = "POS STATION " & .PosStationID.ToString
                                .CashDrawerIDText = "CASH DRAWER " & .CashDrawerID.ToString
                                ' One awaited name lookup runs per row while the reader is still
                                ' open.
                                .UserNameText = Await MiscUtilities.UserFullName(.UserId)
                                .DrawerReset = CBool(rdr("DrawerReset"))
                                ' A drop with DrawerReset true gets AllowDelete false.
                                .AllowDelete = Not .DrawerReset
                                ' The "hh:mm tt" pattern gives 12-hour time, so 14:05 shows as
                                ' 02:05 PM after the short date.
                                .TimeDateStampText = CDate(rdr("TimeDateStamp")).ToShortDateString & " " & Format(rdr("TimeDateStamp"), "hh:mm tt")
                            End With
                            rtnList.Add(cd)
                        Loop
                        cmd.Dispose()
                        rdr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return rtnList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing marks a failure, while a query that finds no rows returns an empty list.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function DeleteCashDrop(cashDropId As Integer) As Task(Of Boolean)
        Try
            ' True only means the call raised no exception.
            Await mAdo.SqlExecuteAsync("Delete From CashDrops Where CashDropId = " & cashDropId.ToString)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function AddCashDrop(cashDrop As CashDropInfo) As Task(Of Boolean)
        Try
            With cashDrop
                ' New drops always start with DrawerReset and Archived at 0 and take the server
                ' time from GetDate(). Str writes a period as the decimal point, so 12.5 becomes "
                ' 12.5".
                Await mAdo.SqlExecuteAsync("Insert Into CashDrops (UserId,TerminalId,CashDrawerId,Amount,DrawerReset,Archived,TimeDateStamp) Values (" & .UserId.ToString & ", " & .PosStationId.ToString & ", " & .CashDrawerId.ToString & ", " & Str(.Amount) & ", " & "0, " & "0, " & "GetDate()" & ")")
            End With
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
