Imports PosExtensionsStandard
Imports System.Threading.Tasks

Partial Public Class ManagerViewModel


#Region "End Shift as well as dealing with backup intervals"


  Private Async Function EndShift() As Task
    Try


      Dim openOrders As IEnumerator(Of LormeTia.LiabilityReportOpenOrderInfo) = LiabilityReportOpenOrderInfos.GetEnumerator

      While openOrders.MoveNext
        Dim openOrderInfo As LormeTia.LiabilityReportOpenOrderInfo = openOrders.Current

        Dim orderTicket As LormeTia.Ticket = Await Dataservice.LoadOrder(openOrderInfo.OrderId)
        'Must reset the order Status to 2 in case the close out is done multiple times
        Await Dataservice.SqlExecute("Update Tickets Set OrderType = 2  Where TicketId = @key", New With {.key = openOrderInfo.OrderId})
      End While

      Await Dataservice.SetPromptVoidAmount(EndofDaySettings.PromptVoidAmount)
      Dim shiftStatus = Await Dataservice.EndShift()
      ' The permanent flag, shift log, end-of-day dates, backup and logout run only when the shift
      ' ends Good; otherwise nothing further changes.
      If shiftStatus = LormeTia.TransactionStatus.Good Then
        Await Dataservice.SqlExecute("Update Tickets Set Permanant = @key  Where OrderType = 2", New With {.key = True})

        ' The returned row id ties each per-employee log line below to this shift's totals row.
        Dim iLogRowId As Integer = Await Dataservice.LogEndShiftData(EndofDaySettings.TotalCash, EndofDaySettings.CreditTips, EndofDaySettings.TotalTips, EndofDaySettings.TotalCharges)
        For Each line As LormeTia.EndShiftLogInfo In EndShiftLogInfos
          Await Dataservice.LogEndShiftLogLine(iLogRowId, line.EmployeeId, line.ClassType, line.SalesCash, line.SalesCredit)
        Next

        Await Dataservice.SetEndOfDay(Date.Now)
        Await Dataservice.SetLastEndDay(Date.Now)
        Await Dataservice.LoadEndofDay()

        Await Dataservice.DSProcess.BackupTask("ShiftEnd")
        The_Main_ViewModel.AttendanceViewModel.EndOfDayLogout()
      End If

    Catch ex As Exception
      ' Any failure is logged and swallowed; steps already run are not undone.
      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
    End Try

  End Function
#End Region
End Class
