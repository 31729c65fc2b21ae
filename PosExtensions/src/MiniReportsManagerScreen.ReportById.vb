' Turns a numeric report id into finished report text. GetReportManager stores the VAT flag on the
' screen, runs the report method that matches the id, and puts a header in front of the result.
' The header is built from the screen's headerText and two translated captions. Each report method
' yields a MiniReportInfo, and its ReportText is appended after a carriage return. An id with no
' case and an exception both end in Nothing, so a caller cannot tell them apart by the return
' value alone.
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports LormeTia
Imports SettingsHelpers
Imports System.Net.Sockets
Imports System.Security.Cryptography

Partial Public Class MiniReportsManagerScreen

    ''' <summary>
    ''' Each case has the same shape: await the report, then await two TranStr lookups that use
    ''' English phrases as keys under the ReportsV2 screen id, then join header and body with vbCr.
    ''' For example, reportId 9 gives a header titled with the translation of "ORDER VOIDS REPORT"
    ''' and subtitled "CURRENT SALES", then a carriage return, then the voids text. The report
    ''' finishes before any caption is translated, because r is assigned in the statement before the
    ''' Return.
    ''' </summary>
    Public Async Function GetReportManager(ByVal reportId As Integer, ByVal bVatTax As Boolean) As Task(Of String)
        Try
            ' vatTax is a field of the screen, not an argument to the report methods. It is set
            ' before the Select so that any report that reads it sees this call's flag. Two
            ' overlapping calls with different flags share the same field.
            vatTax = bVatTax
            ' Only the listed ids produce output. Ids such as 2, 4, 14, or anything above 26 match
            ' no case and leave the Select. Control then reaches the end of the function, which
            ' returns Nothing as the default String.
            Select Case reportId
                Case 1
                    Dim r As MiniReportInfo = Await RunInventory()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "INVENTORY REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES - INVENTORY USAGE")) & vbCr & r.ReportText

                Case 3 'current sales - by server
                    Dim r As MiniReportInfo = Await BarSalesReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "BAR ITEM SALES"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES - BY SERVER")) & vbCr & r.ReportText

                Case 5 'current business day
                    Dim r As MiniReportInfo = Await TimeSheetReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "TIME SHEET ACTIVITY"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 6 'item sales
                    Dim r As MiniReportInfo = Await ItemSalesReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "ITEM SALES REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES - BY ITEM TYPE")) & vbCr & r.ReportText

                Case 7 'credit card detail report
                    Dim r As MiniReportInfo = Await CreditCardDetailReport()
                    ' The backslash in the subtitle is a literal character, because VB strings
                    ' have no escape sequences. Case 15 reuses the same key, so both reports share
                    ' one translation.
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "CREDIT CARD TRANSACTION REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "COUNT\TOTALS INCLUDE GRATUITIES")) & vbCr & r.ReportText

                Case 8 'preauth report
                    Dim r As MiniReportInfo = Await PreAuthReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "OPEN PREAUTH REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES")) & vbCr & r.ReportText

                Case 9 'voids report
                    Dim r As MiniReportInfo = Await VoidsReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "ORDER VOIDS REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES")) & vbCr & r.ReportText

                Case 10 'non cash gratuities
                    Dim r As MiniReportInfo = Await NonCashGratuitiesReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "NON CASH TIPS REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES")) & vbCr & r.ReportText

                Case 11 'non cash gratuities detail
                    Dim r As MiniReportInfo = Await NonCashGratuitiesDetailReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "NON CASH TIPS DETAIL REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES")) & vbCr & r.ReportText

                Case 12 'credit card tip detail
                    Dim r As MiniReportInfo = Await CreditCardGratuitiesReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "CREDIT CARD TIPS DETAIL REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT SALES")) & vbCr & r.ReportText

                Case 13 'inventory low stock
                    Dim r As MiniReportInfo = Await InventoryLowStock()
                    ' Unlike every other case, the low-stock report passes String.Empty as the
                    ' subtitle and omits the vbCr, so its body follows the header directly.
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "INVENTORY LOW STOCK"), String.Empty) & r.ReportText

                Case 15 'credit card total report
                    Dim r As MiniReportInfo = Await CreditCardTotalsReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "CREDIT CARD TOTALS REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "COUNT\TOTALS INCLUDE GRATUITIES")) & vbCr & r.ReportText

                Case 16
                    Dim r As MiniReportInfo = Await MandatoryGratuities()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "MANDATORY GRATUITIES REPORT"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 17
                    Dim r As MiniReportInfo = Await CompsByItemType()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "COMPS BY ITEM TYPE"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 18
                    Dim r As MiniReportInfo = Await LineItemDiscounts()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "LINE ITEM DISCOUNTS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 19
                    Dim r As MiniReportInfo = Await PriceChanges()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "PRICE CHANGES"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 20
                    Dim r As MiniReportInfo = Await RefundsReport()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "REFUNDS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 21
                    Dim r As MiniReportInfo = Await TransactionDetails()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "TRANSACTION DETAILS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 22
                    Dim r As MiniReportInfo = Await DeliveryChargeDetails()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "DELIVERY CHARGE DETAILS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 23
                    Dim r As MiniReportInfo = Await GratuityDetails()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "MANDATORY GRATUITY DETAILS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 24
                    Dim r As MiniReportInfo = Await SurchargeDetails()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "SURCHARGE DETAILS"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 25
                    Dim r As MiniReportInfo = Await MiniReportsManagerScreen.InventoryShrinkage()
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "INVENTORY SHRINKAGE"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

                Case 26
                    ' This is the only report taken from MiniReports and given arguments: True,
                    ' plus the current date-time converted with CStr, which formats it in the
                    ' current culture. Now is read twice, so the two strings can differ if the
                    ' clock ticks between the reads. The header still labels the result as the
                    ' current business day.
                    Dim r As MiniReportInfo = Await MiniReports.PermissionOverridesLog(True, CStr(DateAndTime.Now()), CStr(DateAndTime.Now()))
                    Return MiniReportFormat.MiniReportHeader(headerText, Await _translations.TranStr(eScreenID.ReportsV2, "PERMISSION OVERRIDES"), Await _translations.TranStr(eScreenID.ReportsV2, "CURRENT BUSINESS DAY")) & vbCr & r.ReportText

            End Select
        Catch ex As Exception
            ' Any exception from a report method or a translation lookup is logged and swallowed
            ' here. No partial text is returned, so callers must handle Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
