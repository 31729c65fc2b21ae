Imports PosExtensionsStandard
Imports System.Threading.Tasks

Partial Public Class ManagerViewModel


#Region "End Shift as well as dealing with backup intervals"


  ''' <summary>
  ''' Ends the shift of the employee selected in the banking list: the deliveries of the open
  ''' orders on the employee's liability report are archived, the employee's deposits are closed,
  ''' and the shift is logged with the report text, which is printed when the setting for servers
  ''' or drivers asks for it.
  ''' </summary>
  Private Async Function EndShift() As Task
    Try
      Dim employee As LormeTia.EmployeeBankingInfo = EmployeeBankingSelectedUserInfo

      Dim openOrders As IEnumerator(Of LormeTia.LiabilityReportOpenOrderInfo) = employee.LiabilityReport.OpenOrders.GetEnumerator

      While openOrders.MoveNext
        Dim openOrderInfo As LormeTia.LiabilityReportOpenOrderInfo = openOrders.Current

        'Archives the order's delivery, so a second close out finds it done
        Await HttpClient.EndShiftUpdateDeliveries(openOrderInfo.OrderId)
        'Must reset the order Status to 2 in case the close out is done multiple times
        Await Dataservice.SqlExecute("Update Tickets Set OrderType = 2  Where TicketId = @key", New With {.key = openOrderInfo.OrderId})
      End While

      ' The permanent flag, the shift log and the report run only when the deposits were closed;
      ' otherwise nothing further changes.
      If Await HttpClient.EndShiftUpdateDeposits(employee.User.UserId, employee.IsDriver) Then
        Await Dataservice.SqlExecute("Update Tickets Set Permanant = @key  Where OrderType = 2", New With {.key = True})
        Await HttpClient.SaveEndShift(New LormeTia.EndShiftLogInfo With {.UserId = employee.User.UserId, .IsDriver = employee.IsDriver,
                                      .ManagerID = CurrentUser.UserId, .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId(),
                                      .TextReport = employee.LiabilityReport.Report, .TimeDateStamp = Date.Now})

        If If(employee.IsDriver, _endShiftPrintDriverReport, _endShiftPrintServerReport) Then
          PosExtensions.MiniReportFormat.PrintMiniReport(employee.LiabilityReport.Report, "end shift report")
        End If
      End If

    Catch ex As Exception
      ' Any failure is logged and swallowed; steps already run are not undone.
      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
    End Try

  End Function
#End Region
End Class
