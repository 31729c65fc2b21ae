' Runs the end-of-day close: it can void open orders and rebuild the end-of-day info, collects the
' mini reports flagged for auto-print, records the close on the server, and then prints, saves and
' may email the combined report text. Report strings carry a "{LogId}" placeholder until the
' server returns the new end-of-day id. After that, each copy gets a centered log-id line in its
' place. Drawer reset reports go into the main report or only into the saved and emailed text,
' depending on settings. Finally the screen changes, menu counters may be cleared, and a
' GetOrdersMessage is broadcast.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports Syncfusion.XForms.PopupLayout
Imports PosExtensions
Imports System.Threading.Tasks
Imports System.Collections.ObjectModel
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic

Partial Public Class ManagerViewModel
    Inherits BaseViewModel
    Private Async Function RunEndOfDay() As Task
        Try

            Dim drawerResetReportList As List(Of DrawerResetLog)
            Dim reportList As New List(Of String)
            Dim reports As String
            Dim emailEndOfDayReport As Boolean = Await GetBooleanSetting("EndOfDayEmailReport")
            Dim emailIncludesDrawerResets As Boolean = Await GetBooleanSetting("EndOfDayEmailIncludeDrawerResetReports")
            Dim reportIncludesDrawerResets As Boolean = Await GetBooleanSetting("EndOfDayReportIncludeDrawerResetReports")
            reports = String.Empty
            Dim eodString = PosExtensions.MiniReportFormat.CenterLineRpt("____________________________________", 40)
            ' The end-of-day id only exists after the RunEndOfDay call below, so texts are tagged
            ' with this marker now and the marker is replaced when printing and saving.
            Dim logId = "{LogId}"

#Region "RULES FOR DECLINED ORDERS"
            ' EndOfDayInfo is rebuilt only in this branch; when the flag is off, the RunEndOfDay
            ' call below sends whatever EndOfDayInfo already holds.
            If endOfDayVoidOpenOrders Then
                VoidOrdersToPrint = New ObservableCollection(Of Integer)
                For Each orderId In Await HttpClient.EndOfDayOrdersToVoid
                    Await HttpClient.VoidOrder(orderId, CurrentUser.UserId)
                    VoidOrdersToPrint.Add(orderId)
                Next
                ' Receipts are printed only after every void has been sent, so a failed void
                ' throws to the outer Catch before anything prints.
                If printOrderAfterVoid = True Then
                    If VoidOrdersToPrint.Count > 0 Then
                        For Each orderId In VoidOrdersToPrint
                            Await PrintCustomerReceipt(orderId, False, False, False, False, False, "", True)
                        Next
                    End If
                End If

                Dim endOfDayParams = Await GetCreateEndOfDayReportParamsDTO()
                EndOfDayInfo = Await HttpClient.EndOfDay(endOfDayParams)
            End If
#End Region

#Region "RULES FOR PRINTING END OF DAY REPORTS"
            Dim mini = ManagerReportsList.Where(Function(x) x.AutoPrintEndOfDay = True)

            For Each report In mini
                ' The report window runs from seven days before now up to now, and both dates are
                ' passed as strings.
                report.ReportText = Await HttpClient.GetMiniReportText(report.ReportId, DateAdd("d", -7, Now()).ToString, Now.ToString, Now.ToString, VatTax, True, False)
                If report.ReportText IsNot Nothing Then
                    ' reportList holds the texts printed one by one, while reports builds the
                    ' single text that is saved and emailed, with a separator line before each
                    ' entry.
                    reportList.Add(String.Concat(report.ReportText, logId))
                    reports &= String.Concat(vbCr, eodString, vbCr, report.ReportText, logId)
                End If
            Next

#End Region
            lastEndOfDayID = Await HttpClient.RunEndOfDay(EndOfDayInfo)
            EndOfDayInfo.EndOfDayID = lastEndOfDayID
            EndOfDayInfo.EndOfDayReport = String.Concat(EndOfDayInfo.EndOfDayReport, logId)

#Region "ADD DRAWR RESET REPORTS"
            ' This inner Try logs drawer-reset failures so that printing, saving and emailing
            ' still happen.
            Try
                If (emailIncludesDrawerResets = True OrElse reportIncludesDrawerResets = True) Then
                    Dim drawerResetReports As String = ""
                    drawerResetReportList = DirectCast(Await HttpClient.GetDrawerResetLogs(lastEndOfDayID), List(Of DrawerResetLog))
                    If drawerResetReportList IsNot Nothing Then
                        For Each report In drawerResetReportList
                            drawerResetReports &= report.TextReport & vbCr
                        Next

                        ' Text appended to EndOfDayReport also reaches reports when the two are
                        ' joined below, so it is printed, saved and emailed.
                        If reportIncludesDrawerResets = True Then
                            EndOfDayInfo.EndOfDayReport &=
                           vbCr & eodString & vbCr &
                            drawerResetReports
                        End If

                        ' The resets are added here only when the earlier branch skipped them, so
                        ' they never appear twice in the saved text.
                        If reportIncludesDrawerResets = False AndAlso emailIncludesDrawerResets = True Then
                            reports &= vbCr & eodString & drawerResetReports
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
#End Region

            ' Suppression affects only printing, because the main report is still joined into the
            ' saved and emailed text below.
            If suppressPrintEndOfDayReport = False Then reportList.Add(EndOfDayInfo.EndOfDayReport)
            Dim eodLogDataReport = vbNewLine & PosExtensions.MiniReportFormat.CenterLineRpt("End Of Day Log Id " & lastEndOfDayID & vbCr, 40)
            For Each report In reportList
                PosExtensions.MiniReportFormat.PrintMiniReport(report.Replace("{LogId}", eodLogDataReport), "Manager EOD Report")
            Next
            ' The main report comes first, followed by the mini reports and any email-only drawer
            ' resets. Replace fills in every remaining placeholder.
            reports = String.Concat(EndOfDayInfo.EndOfDayReport, reports).Replace("{LogId}", eodLogDataReport)
            EndOfDayInfo.EndOfDayReport = reports
            Await HttpClient.SaveEndOfDayReport(EndOfDayInfo)

            If showEndOfDayEventWeather Then
                Me.HeaderText = TT_ENDOFDAY.ToString & " " & TT_NOTES
                Me.EndOfDayInfo.WeatherVisible = True
                _activeScreen = eScreens.Weather
            Else
                Await MainButtonClicked("ENDOFDAY")
            End If

            ' With a debugger attached, the email is sent whatever the setting says, and it goes
            ' to the registry's development recipient.
            If (emailEndOfDayReport = True OrElse Debugger.IsAttached = True) Then
                Dim dto As New EmailEndOfDayReportDTO
                Dim emailSubject As String = String.Concat(TT_ENDOFDAY, " ", TT_REPORTS, " ")
                emailSubject &= FormatDateTime(Now, DateFormat.ShortDate) & " " & FormatDateTime(Now, DateFormat.ShortTime)
                dto.EmailSubject = emailSubject
                dto.ReportText = reports
                Dim devEmail As String
                If Debugger.IsAttached Then
                    devEmail = RegistryHelpers.RegRead("Development", "RecipientEmail")
                Else
                    devEmail = Await GetStringSetting("EndOfDayReportEmailRecipients")
                End If
                dto.Recipients = devEmail
                Await HttpClient.SendEmailEndOfDayReports(dto)
            End If

            ' Counters are cleared only after the close has been recorded and saved.
            If Await GetBooleanSetting("MenuItemCountersDeleteAtEndOfDay") Then
                Await HttpClient.ClearMenuItemCounters()
            End If

            ' Listeners receive the message so they reload orders after voids and the close.
            WeakReferenceMessenger.Default.Send(New GetOrdersMessage)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
