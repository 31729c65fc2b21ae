' Builds two sections of a drawer-reset mini report: deposits applied to orders, and the driver
' deposits for a cash drawer on a terminal. Each section is a heading centered to 40 columns,
' indented amount lines and a dashed separator, each line ended with vbCr. Both functions return
' an empty string when there is nothing to show or after logging an exception, so that section is
' simply left out.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace Manager.DrawerReset
    Partial Public Class ManagerCashDrawers
        Private Shared Async Function DrawerDepositsOffsetReport(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)
            Try
                Dim rpt As String = String.Empty

                Dim depositOffset = Await DepositsOffset(cashDrawerId, posStationId)
                ' Only a positive offset produces a section; zero or a negative value returns the
                ' empty report.
                If depositOffset <= 0.0 Then Return rpt

                rpt &= vbCr & MiniReportFormat.CenterLineRpt("DEPOSITS APPLIED TO ORDERS (-)", 40) & vbCr
                rpt &= MiniReportFormat.ExpandLineRpt("   ", FormatCurrency(Math.Abs(depositOffset))) & vbCr
                rpt &= MiniReportFormat.DashedLineRpt() & vbCr

                Return rpt
            Catch ex As Exception
                ' The failure is logged and the section is dropped instead of the error reaching
                ' the caller.
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        Private Shared Async Function DrawerDriverDepositsReport(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)
            Try
                Dim rpt As String = String.Empty

                ' Only rows not archived and not yet cleared by an end of shift or a drawer reset
                ' are counted.
                Dim q As String = "SELECT Amount, UserId FROM DriverDeposits Where ((Archived=0) And (EndShift = 0) And (DrawerReset=0) And "
                q &= "((CashDrawerId) = @CashDrawerId) And ((TerminalId) = @TerminalId)) "

                Using cn As New SqlConnection(ConnectionString.ConnString)
                    cn.Open()
                    Using cmd As New SqlCommand(q, cn)
                        cmd.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                        cmd.Parameters.AddWithValue("@TerminalId", posStationId)

                        Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync

                            ' The heading and separator are written only when at least one deposit
                            ' row exists.
                            If dr.HasRows Then
                                rpt &= vbCr & MiniReportFormat.CenterLineRpt("DRIVER DEPOSITS (+)", 40) & vbCr
                                Do While Await dr.ReadAsync
                                    ' Each row becomes one line: the driver's label from UserId on
                                    ' the left, the currency-formatted amount on the right.
                                    rpt &= MiniReportFormat.ExpandLineRpt("   " & Await MiscUtilities.UserFirstLastInitial(dr("UserId")), FormatCurrency(dr("Amount"))) & vbCr
                                Loop

                                rpt &= MiniReportFormat.DashedLineRpt() & vbCr
                            End If
                            cmd.Dispose()
                            dr.Close()
                            cn.Close()
                            cn.Dispose()
                        End Using
                    End Using
                End Using

                Return rpt

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
