' Decides whether the end-of-day button is shown and builds the message explaining why not. Three
' independent checks, each switched on by its own disable flag, hide the button for open
' preauthorizations, a required drawer reset or open orders, and each adds a bullet line to the
' message. The message is visible exactly when the button is hidden.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ManagerViewModel

#Region "Private Properties"
#End Region
    Private Sub SetEndOfDayButtonVisibility()
        Try
            With EndOfDayInfo
                .EndOfDayButtonVisible = True
                If disableEndOfDayOpenPreauth And .OpenPreAuthCount > 0 Then
                    ' This first check assigns the message instead of appending to it, and its
                    ' count chooses the singular or plural label.
                    .EndOfDayDisabledMessageText = "●" & TT_CAPTURE & " " & .OpenPreAuthCount.ToString & " " & If(.OpenPreAuthCount = 1, TT_OPENPREAUTH, TT_OPENPREAUTHS) & vbNewLine
                    .EndOfDayButtonVisible = False
                End If

                If disableEndOfDayDrawerResetRequired And .DrawerResetRequiredInfo.DrawerResetRequired Then
                    .EndOfDayButtonVisible = False
                    .EndOfDayDisabledMessageText &= "●" & TT_RESETREQUIRED & " "
                    ' The station and drawer list is added only when the pair collection exists;
                    ' each pair ends with "/".
                    If Not IsNothing(.DrawerResetRequiredInfo.PosStationCashDrawerId) Then
                        .EndOfDayDisabledMessageText &= TT_AT & " "
                        For Each CashDrawer As PosStationCashDrawerIdPair In .DrawerResetRequiredInfo.PosStationCashDrawerId
                            .EndOfDayDisabledMessageText &= " " & TT_STAT & " " & CashDrawer.PosStationId.ToString & " " & TT_DRW & " " & CashDrawer.CashDrawerId.ToString & "/"
                        Next
                    End If
                    ' Drops the last character, either the trailing "/" after the drawer list or
                    ' the trailing space when no list follows, then ends the line; a single pair
                    ' of station 1 and drawer 2 ends in "2/" and loses the slash.
                    .EndOfDayDisabledMessageText = Left(.EndOfDayDisabledMessageText, Len(.EndOfDayDisabledMessageText) - 1) & vbNewLine
                End If

                If disableEndOfDayOpenTickets And .OpenOrdersCount > 0 Then
                    .EndOfDayDisabledMessageText &= "●" & TT_SETTLE & " " & .OpenOrdersCount.ToString & " " & If(.OpenOrdersCount = 1, TT_OPENORDER, TT_OPENORDERS)
                    .EndOfDayButtonVisible = False
                End If
                ' The message shows exactly when some check hid the button.
                .EndOfDayDisabledMessageVisible = Not .EndOfDayButtonVisible
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
End Class
