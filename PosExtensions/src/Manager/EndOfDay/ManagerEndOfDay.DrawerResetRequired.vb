' Checks before end of day whether any cash drawer still holds sales that have not been reset, and
' lists which station and drawer pairs need it. A single query returns the distinct TerminalId and
' CashDrawerId pairs from type 1 transactions that are not reset, archived or voided and have a
' nonzero drawer. Those rows fill an EndOfDayDrawerResetRequiredInfo, whose flag is True exactly
' when at least one row came back.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay
#Region "End Of Day Drawer Reset Required"
    Private Shared Async Function EndOfDayDrawerResetRequired() As Task(Of EndOfDayDrawerResetRequiredInfo)
        Try
            Dim loadData As String = String.Empty
            Dim drawerResetRequiredInfo As EndOfDayDrawerResetRequiredInfo = New EndOfDayDrawerResetRequiredInfo
            ' CashDrawerId <> 0 leaves out transactions with no drawer, so such a sale never by
            ' itself makes a reset required.
            loadData =
            "Select Distinct TerminalId, CashDrawerId " &
            "From Transactions " &
            "Where (TransactionTypeId = 1) And (DrawerReset = 0) And (Archived = 0) And " &
            "(Void = 0) And (CashDrawerId <> 0) Order By CashDrawerId"
            Using tCon As SqlConnection = New SqlConnection(ConnString(False))
                tCon.Open()
                Using tCmd As SqlCommand = New SqlCommand(loadData, tCon)
                    Using reader As SqlDataReader = Await tCmd.ExecuteReaderAsync
                        With reader
                            If .HasRows = True Then
                                ' The flag is set before any row is read, so one matching
                                ' transaction is enough to make it True.
                                drawerResetRequiredInfo.DrawerResetRequired = True
                                Do While Await reader.ReadAsync
                                    Dim idAlreadyExist As Boolean = False
                                    Dim stationCashDrawer_id As PosStationCashDrawerIdPair = New PosStationCashDrawerIdPair
                                    stationCashDrawer_id.PosStationId = CType(.Item("TerminalId"), Integer)
                                    stationCashDrawer_id.CashDrawerId = CType(.Item("CashDrawerId"), Integer)
                                    ' A pair counts as already present only when both ids match,
                                    ' so station 2 with drawer 5 and station 3 with drawer 5 are
                                    ' both kept, while a second 2/5 row adds nothing.
                                    For Each cashDrawerId As PosStationCashDrawerIdPair In drawerResetRequiredInfo.PosStationCashDrawerId
                                        If cashDrawerId.CashDrawerId = stationCashDrawer_id.CashDrawerId And cashDrawerId.PosStationId =
                                        stationCashDrawer_id.PosStationId Then
                                            idAlreadyExist = True
                                            Exit For
                                        End If
                                    Next
                                    If idAlreadyExist = False Then drawerResetRequiredInfo.PosStationCashDrawerId.Add(stationCashDrawer_id)
                                Loop
                            Else
                                ' With no rows the flag is False and the pair list is left as the
                                ' constructor made it.
                                drawerResetRequiredInfo.DrawerResetRequired = False
                            End If
                        End With
                        With tCmd
                            .Dispose()
                        End With
                        With reader
                            .Close()
                        End With
                        With tCon
                            .Close()
                            .Dispose()
                        End With
                    End Using
                End Using
            End Using
            Return drawerResetRequiredInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any failure the result says a reset is needed, so end of day does not go ahead
            ' without the drawers having been checked.
            Return New EndOfDayDrawerResetRequiredInfo With {.DrawerResetRequired = True}
        End Try
    End Function
#End Region

End Class
End Namespace
