' Builds and prints gift card status slips, and handles an order timer tick. CardStatusCloudReport
' turns a Card into a plain-text slip, joining lines with line feeds. PrintGiftCard does not use
' that method: it gets a ready-made report from the HTTP client and passes it to the mini-report
' printer. Every method logs exceptions through ErrorLog instead of passing them on.
Imports System.Threading.Tasks
Imports NormeVia.ViewModels.Base
Imports CloudClient
Imports Newtonsoft.Json.Linq
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers

Namespace ViewModels.Base
    Partial Public MustInherit Class BaseViewModel
        Inherits CommunityToolkit.Mvvm.ComponentModel.ObservableObject

        ''' <summary>
        ''' Builds the slip by appending to one string. If anything throws, it logs the error and
        ''' returns a fixed message, so callers always get a string back.
        ''' </summary>
        Public Async Function CardStatusCloudReport(card As Card, giftCardsNeverExpire As Boolean) As Task(Of String)
            Try
				Dim rpt As String = String.Empty
				' Caps how many transactions are listed. For example, with 12 transactions and a
				' setting of 10, a "(10 MOST RECENT TRANSACTIONS)" note is added and only the
				' newest 10 are printed.
				Dim cnt As Double = Await GetNumericSetting("GiftCardStatusReportTransactionCount")
				Dim balnc As Double
                Dim lineCount As Integer
				' Carriage returns in the header become line feeds, so the whole slip uses a
				' single line terminator.
				rpt &= MiniReportHeader(Dataservice.MiniReportHeaderText, TT_GIFTCARDSTATUS) _
				.Replace(vbCr, ChrW(10))
                rpt &= ChrW(10)
                ' Adds up to five store text lines. Settings that are blank or only whitespace are
                ' skipped because of the Trim.
                For idx = 1 To 5
                    Dim ts As String = Trim(Await GetStringSetting("TicketTextTopLine" & idx))
                    If Len(ts) > 0 Then rpt &= PrintStoreInfo(ts)
                Next
                rpt &= PrintStoreInfo("GIFT CARD #" & card.TrackData) & ChrW(10)
                If card.Deactivated Then
                    rpt &= PrintStoreInfo("DEACTIVATED")
                    rpt &= ChrW(10)
                End If

                rpt &= ExpandLineRpt("   ISSUED:", card.DateIssued.ToString()) & ChrW(10)
                ' The expiry line is left out when gift cards are set never to expire.
                If Not giftCardsNeverExpire Then rpt &= ExpandLineRpt("   EXPIRES:", FormatDateTime(card.Expires, DateFormat.ShortDate)) & ChrW(10)

                ' Only active cards show a balance. Deactivated cards get the DEACTIVATED marker
                ' above instead.
                If card.Deactivated = False Then rpt &= ExpandLineRpt("   BALANCE:", FormatCurrency(card.GiftCardAvailableBalance)) & ChrW(10)


                rpt &= ChrW(10) & ChrW(10)

                ' The history heading appears only when transactions exist. With none, the loop
                ' below adds nothing.
                If card.GiftCardTransactions.Count > 0 Then
                    rpt &= CenterLineRpt("TRANSACTION HISTORY") & ChrW(10)
                    If card.GiftCardTransactions.Count > cnt Then
                        rpt &= CenterLineRpt("(" & cnt & " MOST RECENT TRANSACTIONS)") & ChrW(10)
                    End If
                    rpt &= ChrW(10)
                End If

                ' Sorting newest first lets Take keep the most recent entries, so entry (1) is
                ' always the latest.
                Dim gtes = card.GiftCardTransactions.OrderByDescending(Function(x) x.DateTimeStamp).Take(cnt)

                For Each gte In gtes
                        lineCount += 1
                        ' Any type other than Sale prints as ADD VALUE with a plus sign; sales
                        ' print with a minus sign.
                        If gte.TransactionType = GiftCardTransactionType.Sale Then
                            ' SALE
                            rpt &= ExpandLineRpt("   (" & lineCount.ToString & ") SALE",
                                             FormatDateTime(gte.DateTimeStamp, DateFormat.ShortDate).ToString & " " & Format(gte.DateTimeStamp, "h:mm tt")) & ChrW(10)
                            rpt &= ExpandLineRpt("        ORDER #" & gte.OrderId, "-" & FormatCurrency(gte.Amount)) & ChrW(10)
                            balnc -= gte.Amount
                        Else
                            ' ADD VALUE
                            rpt &= ExpandLineRpt("   (" & lineCount.ToString & ") ADD VALUE",
                                             FormatDateTime(gte.DateTimeStamp, DateFormat.ShortDate).ToString & " " & Format(gte.DateTimeStamp, "h:mm tt")) & ChrW(10)
                            rpt &= ExpandLineRpt("        ORDER #" & gte.OrderId, "+" & FormatCurrency(gte.Amount)) & ChrW(10)
                            balnc += gte.Amount
                        End If
                        rpt &= ChrW(10)
                    Next


                rpt &= ChrW(10) & ChrW(10)

                If card.Deactivated Then
                    rpt &= PrintStoreInfo("CARD DEACTIVATED")
                End If

                rpt &= CenterLineRpt("CURRENT AS OF " _
                        & FormatDateTime(Now, DateFormat.ShortDate).ToString _
                        & " " & Format(Now, "h:mm tt")) & ChrW(10)

				Return rpt
			Catch ex As Exception
				ErrorLog.WriteErrorLog(ex)
				Return "status report error"
			End Try
		End Function

        ''' <summary>
        ''' An Async Sub cannot be awaited by its caller, so exceptions are caught and logged here
        ''' rather than escaping the handler.
        ''' </summary>
        Private Async Sub OrdersTimerTimer_Tick(sender As Object, e As EventArgs)

            Try
                Await GetUberEatsOrderCount()

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub


        Private Async Function GetUberEatsOrderCount() As Task


        End Function

        ''' <summary>
        ''' Prints the status slip of the store's own gift card of this track, as the data service
        ''' writes it (issued, expiry, start and current amounts, transactions).
        ''' </summary>
        Public Async Function PrintGiftCard(id As String) As Task
            Try
                ' The never-expire setting is read first, then the report is fetched and printed.
                ' Failures are logged and nothing is reported to the caller.
                MiniReportFormat.PrintMiniReport(Await HttpClient.GiftCardStatusReport(id, Await GetBooleanSetting("GiftCardsNeverExpire")), "gift card status")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
