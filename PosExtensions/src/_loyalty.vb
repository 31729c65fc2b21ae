' Builds a loyalty card's figures from the Tickets, LoyaltyCardTransactions, GiftCards and
' Customers tables, and returns them as a status object, a printable summary text, or receipt
' data. Each method runs its queries in sequence. Every query opens a fresh SqlConnection from
' ConnectionString.ConnString(False) and closes it before the next one starts. Accrued is the sum
' of LoyaltyCardBonus over settled, non-void tickets, redeemed is the sum of Amount over non-void
' LoyaltyCardTransactions, and remaining is accrued minus redeemed. Exceptions are logged through
' ErrorLog.WriteErrorLog and turned into Nothing or a fixed message instead of being rethrown.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.ModelsHelpers
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.Utilities

''' <summary>
''' Only Shared functions, with no fields, so nothing carries over between calls and callers need no
''' instance.
''' </summary>
Public Class _loyalty

    ''' <summary>
    ''' gets the loyalty card status
    ''' </summary>
    Public Shared Async Function LoyaltyCardStatus(loyaltyCardMethod As eLoyaltyCardMethod, loyaltyCardAmountBonus As Double,
                                                   loyaltyCardId As Int32, vatTax As Boolean) As Task(Of LoyaltyCard)
        ' Declared outside Try so Finally can close them; each query reassigns both, so Finally
        ' only sees the last reader and connection opened.
        Dim sqlCon As SqlConnection = Nothing
        Dim reader As SqlDataReader = Nothing
        Try
            ' Every field is preset so that a card with no matching rows still comes back with
            ' zeros and empty strings; DateIssued stays Now unless a GiftCards row replaces it.
            Dim loyaltyCard As New LoyaltyCard
            Dim cmdText As String = String.Empty
            Dim firstName As String = String.Empty
            Dim lastName As String = String.Empty
            With loyaltyCard
                .DateIssued = Now
                .LoyaltyCardId = loyaltyCardId
                .MoneyAccrued = 0
                .MoneyRedeemed = 0
                .OrdersTotal = 0
                .PointsAccrued = 0
                .PointsRedeemed = 0
                .Redeemed = String.Empty
                .Remaining = String.Empty
                .SoldByUserName = String.Empty
                .CustomerName = String.Empty
            End With
            'accrued and total
            cmdText =
                $"Select Sum(Subtotal+Tax1+Tax2+Tax3-Discount+GratuityAmount+SurchargeAmount+DeliveryCharge) As TotalSales, Sum(LoyaltyCardBonus) As AccruedAmount From Tickets Where (Void = 0) And (Settled <> 0) And LoyaltyCardId = {loyaltyCardId.ToString}"
            ' With vatTax the text "Tax1+Tax2+Tax3" is cut out, leaving "Subtotal+-Discount+...",
            ' which SQL reads as subtracting Discount, so the sales total then excludes the three
            ' tax columns.
            cmdText = If(vatTax, cmdText.Replace("Tax1+Tax2+Tax3", String.Empty), cmdText)
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            Dim sqlCom As SqlCommand = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            ' A SUM with no GROUP BY returns exactly one row even when nothing matches; the sums
            ' are then NULL, and DoubleOrDefault is given 0 as the default.
            While Await reader.ReadAsync
                loyaltyCard.OrdersTotal = DbHelpers.DoubleOrDefault(reader.Item("TotalSales"), 0)
                loyaltyCard.OrdersTotalText = FormatCurrency(loyaltyCard.OrdersTotal)
                loyaltyCard.MoneyAccrued = DbHelpers.DoubleOrDefault(reader.Item("AccruedAmount"), 0)
            End While
            reader.Close()
            sqlCon.Close()
            'points redeemed card history
            cmdText =
                $"Select Top 20 TicketId, Amount, TimeDateStamp, Sum(Amount) Over () As RedeemedTotal From LoyaltyCardTransactions Where (Void = 0) And (LoyaltyCardId = {loyaltyCardId.ToString}) Order By LoyaltyCardTransactionId Desc"
            ' The history list is newest first by LoyaltyCardTransactionId and holds at most 20
            ' entries.
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                Dim loyaltyCardRedeemedInfo As New LoyaltyCardRedeemedInfo
                With loyaltyCardRedeemedInfo
                    .AmountRedeemed = reader.Item("Amount")
                    .AmountRedeemedText = FormatCurrency(.AmountRedeemed) & " REDEEMED"
                    .DateTime = reader.Item("TimeDateStamp")
                    ' Date text is the short date followed by a 12-hour time, for example a 15:05
                    ' stamp gives "3:05 PM" after the date.
                    .DateTimeText = CDate(reader.Item("TimeDateStamp")).ToShortDateString & " " & Format(reader.Item("TimeDateStamp"), "h:mm tt")
                    .OrderId = reader.Item("TicketId")
                    .OrderIdText = "ORDER #" & .OrderId.ToString
                End With
                ' The total is summed over every non-void redemption, not only the 20 rows listed.
                loyaltyCard.MoneyRedeemed = DbHelpers.DoubleOrDefault(reader.Item("RedeemedTotal"), 0)
                loyaltyCard.LoyaltyCardRedeemedHistory.Add(loyaltyCardRedeemedInfo)
            End While
            reader.Close()
            sqlCon.Close()
            'loyalty card specifics
            cmdText =
                $"Select GiftCardStripe, UserId, TimeDateStamp From GiftCards Where GiftCardId = {loyaltyCardId.ToString}"
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                With loyaltyCard
                    ' A NULL TimeDateStamp falls back to Now, which is the same value as when no
                    ' row matches at all.
                    .DateIssued = DbHelpers.DateOrDefault(reader.Item("TimeDateStamp"), Now)
                    .DateIssuedText = .DateIssued.Value.ToShortDateString
                    .TrackData = DbHelpers.StringOrDefault(reader.Item("GiftCardStripe"), "-")
                    Dim userId As Int32 = DbHelpers.IntOrDefault(reader.Item("UserId"), 0)
                    ' Only a positive UserId triggers the awaited name lookup; 0, which is also
                    ' what a NULL gives here, shows "-".
                    .SoldByUserName = If(userId > 0, Await MiscUtilities.UserFullNameFirstLast(userId), "-")
                End With
            End While
            reader.Close()
            sqlCon.Close()
            'customer info
            cmdText =
                $"Select CustomerId, FirstName, LastName From Customers Where LoyaltyCardId = {loyaltyCardId.ToString}"
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                ' The first name gets a trailing space so "Ann" and "Lee" join as "Ann Lee", and a
                ' lone last name has no leading space.
                If DbHelpers.StringOrDefault(reader.Item("FirstName"), String.Empty).Length > 0 Then firstName = reader.Item("FirstName") + " "
                If DbHelpers.StringOrDefault(reader.Item("LastName"), String.Empty).Length > 0 Then lastName = reader.Item("LastName")
                loyaltyCard.CustomerName = firstName + lastName
            End While

            'cleanup
            reader.Close()
            sqlCom.Dispose()
            reader.Close()
            sqlCon.Close()
            sqlCon.Dispose()

            ' The Accrued, Redeemed and Remaining strings are filled only for PointsRedeemed. For
            ' example, accrued 25 and redeemed 10 give a Remaining of 15 in the current culture's
            ' currency format.
            If loyaltyCardMethod = eLoyaltyCardMethod.PointsRedeemed Then
                loyaltyCard.Accrued = FormatCurrency(loyaltyCard.MoneyAccrued)
                loyaltyCard.Redeemed = FormatCurrency(loyaltyCard.MoneyRedeemed)
                loyaltyCard.Remaining = FormatCurrency(loyaltyCard.MoneyAccrued - loyaltyCard.MoneyRedeemed)
            End If

            Return loyaltyCard
        Catch ex As Exception
            ' Any failure in any of the four queries yields Nothing, so callers must check for it
            ' before using the card.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally
            If reader IsNot Nothing Then reader.Close()
            If sqlCon IsNot Nothing Then sqlCon.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' prints the loyalty card summary
    ''' </summary>
    Public Shared Async Function PrintLoyaltyCardSummary(loyaltyCardId As Int32, loyaltyCardStripe As String) As Task(Of String)
        Dim sqlCon As SqlConnection = Nothing
        Dim reader As SqlDataReader = Nothing
        Try
            Dim printMessageInfo As String = ""
            Dim i As Int32
            'print store info
            For i = 1 To 5
                Dim value As String =
                        Trim(Await MiscUtilities.GetString("TicketTextTopLine" & i, ""))
                If Len(value) > 0 Then printMessageInfo += ReceiptPrinter.PrintStoreInfo(value)
            Next
            printMessageInfo += ReceiptPrinter.SingleUnderline & vbLf
            'gift card info
            Dim giftCardReceiptInfo As String = ""
            If InStr(giftCardReceiptInfo, "{LoyaltyCardId}") > 0 Then _
                giftCardReceiptInfo = giftCardReceiptInfo.Replace("{LoyaltyCardId}", loyaltyCardId)
            If InStr(giftCardReceiptInfo, "{LOYALTYCARDTRACK}") > 0 Then _
                giftCardReceiptInfo = giftCardReceiptInfo.Replace("{LOYALTYCARDTRACK}", loyaltyCardStripe)
            printMessageInfo += ReceiptPrinter.PrintStoreInfo(giftCardReceiptInfo)
            printMessageInfo += ReceiptPrinter.SingleUnderline & vbLf
            'get loyaltycard accrued
            Dim sql As String
            ' cost receives the accrued bonus total and paid receives the redeemed total; both
            ' stay 0 if their query returns no row.
            Dim cost As Double = 0
            Dim paid As Double = 0
            sql =
                "Select Sum(LoyaltyCardBonus) As TotalAmount From Tickets Where (Void = 0) And (Settled <> 0) And LoyaltyCardId = " &
                        loyaltyCardId
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            Dim sqlCom As SqlCommand = New SqlCommand(sql, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                ' Called without an explicit default, unlike the calls in LoyaltyCardStatus.
                cost = DbHelpers.DoubleOrDefault(reader.Item("TotalAmount"))
            End While
            'cleanup
            reader.Close()
            sqlCom.Dispose()
            sqlCon.Close()
            'get loyaltycard redeemed
            sql =
                "Select Sum(Amount) As TotalAmount From LoyaltyCardTransactions Where (Void = 0) And (LoyaltyCardId = " &
                        loyaltyCardId & ")"
            ' Redeemed here sums every non-void transaction, with no row limit.
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(sql, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                paid = DbHelpers.DoubleOrDefault(reader.Item("TotalAmount"))
            End While
            'cleanup
            reader.Close()
            sqlCom.Dispose()
            sqlCon.Close()
            'get loyaltycard summary
            printMessageInfo += vbLf & vbLf
            ' Each summary line is centered in a 40-character width. The labels are translated for
            ' the main window screen through _translations.TranStr.
            printMessageInfo +=
                MiniReportFormat.CenterLineRpt(
                    (Await _translations.TranStr(eScreenID.mainWindow, "CURRENT AS OF")) + " " +
                    Now.ToShortDateString + " " + Format(Now, "h:mm tt"),
                    40) &
                        vbLf
            printMessageInfo +=
                MiniReportFormat.CenterLineRpt((Await _translations.TranStr(eScreenID.mainWindow, "ACCRUED")) + " " + FormatCurrency(cost), 40) & vbLf
            printMessageInfo +=
                MiniReportFormat.CenterLineRpt((Await _translations.TranStr(eScreenID.mainWindow, "REDEEMED")) + " " + FormatCurrency(paid), 40) & vbLf
            ' When redemptions exceed the accrued bonus, cost minus paid is negative and prints in
            ' the currency's negative format.
            printMessageInfo +=
                MiniReportFormat.CenterLineRpt((Await _translations.TranStr(eScreenID.mainWindow, "REMAINING")) + " " + FormatCurrency(cost - paid), 40) & vbLf
            Return printMessageInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A fixed text is returned instead of throwing, so the caller always gets a printable
            ' string.
            Return "loyalty summary error"
        Finally
            If reader IsNot Nothing Then reader.Close()
            If sqlCon IsNot Nothing Then sqlCon.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' LOYALTY CARD RECEIPT INFO FOR GIFT CARD
    ''' </summary>
    Public Shared Async Function LoyaltyCardReceiptInfo(loyaltyCardId As Int32) As Task(Of LoyaltyCardReceiptInfo)
        ' As in LoyaltyCardStatus, the redeemed total sums every non-void redemption with no row
        ' limit.
        Dim sqlCon As SqlConnection = Nothing
        Dim reader As SqlDataReader = Nothing
        Try
            ' Only LoyaltyCardId is set up front. Accrued, Redeemed and TrackData are assigned
            ' only when their queries return a row.
            Dim receiptInfo As New LoyaltyCardReceiptInfo
            receiptInfo.LoyaltyCardId = loyaltyCardId
            Dim cmdText As String = String.Empty
            'accrued and total
            cmdText =
                $"Select Sum(LoyaltyCardBonus) As TotalAmount From Tickets Where (Void = 0) And (Settled <> 0) And LoyaltyCardId = {loyaltyCardId}"
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            Dim sqlCom As SqlCommand = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                receiptInfo.Accrued = DbHelpers.DoubleOrDefault(reader.Item("TotalAmount"))
            End While
            'cleanup
            reader.Close()
            sqlCom.Dispose()
            sqlCon.Close()
            'get loyaltycard redeemed
            cmdText =
                $"Select Sum(Amount) As TotalAmount From LoyaltyCardTransactions Where (Void = 0) And (LoyaltyCardId = {loyaltyCardId})"
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                receiptInfo.Redeemed = DbHelpers.DoubleOrDefault(reader.Item("TotalAmount"))
            End While
            'cleanup
            sqlCom.Dispose()
            reader.Close()
            sqlCon.Close()
            sqlCon.Dispose()
            'get loyaltycard info
            cmdText =
                $"Select GiftCardStripe From GiftCards Where GiftCardId = {loyaltyCardId}"
            ' TrackData comes from GiftCardStripe, with no explicit default given, and stays unset
            ' if no GiftCards row matches the id.
            sqlCon = New SqlConnection(ConnectionString.ConnString(False))
            sqlCon.Open()
            sqlCom = New SqlCommand(cmdText, sqlCon)
            reader = Await sqlCom.ExecuteReaderAsync()
            While Await reader.ReadAsync
                receiptInfo.TrackData = DbHelpers.StringOrDefault(reader.Item("GiftCardStripe"))
            End While
            'cleanup
            sqlCom.Dispose()
            reader.Close()
            sqlCon.Close()
            sqlCon.Dispose()

            Return receiptInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in LoyaltyCardStatus, a failure returns Nothing rather than a partly filled
            ' object.
            Return Nothing
        Finally
            If reader IsNot Nothing Then reader.Close()
            If sqlCon IsNot Nothing Then sqlCon.Dispose()
        End Try
    End Function

End Class
