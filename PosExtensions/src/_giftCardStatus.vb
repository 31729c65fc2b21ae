' Builds a plain-text gift card status receipt from the local SQL database. The receipt holds
' header lines from settings, the card number, issue and expiry dates, the start and current
' balances, a numbered list of non-void transactions and an "as of" timestamp. The public report
' function calls four private helpers in turn, then runs its own history query. Each helper opens
' its own connection and runs one parameterized query keyed on the card stripe. Each helper also
' catches its own errors, logs them and returns 0 or a fixed error text, so a failed lookup
' appears inside the report instead of aborting it.
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.GiftCardUtilities
Imports PosExtensions.Utilities

Public Class _giftCardStatus

    ''' <summary>
    ''' Returns the balance as total added value minus total sale amount over the card's non-void
    ''' transactions. For example, adds of 50 and 25 with one sale of 30 give 75 - 30 = 45. The
    ''' aggregate yields one row even when nothing matches, with NULL sums, so the result then comes
    ''' from DoubleOrDefault with 0 as its fallback.
    ''' </summary>
    Private Shared Async Function GetGiftCardCurrentValueLocal(giftCardStripe As String) As Task(Of Double)
        Try
            Dim mySqlDataReader As SqlDataReader
            Dim sSql As String
            Dim dCurrentValue As Double

            dCurrentValue = 0

            sSql = "Select Sum([AddValueAmount])-Sum([SaleAmount]) AS CurrentAmount From GiftCardTransactions Where Void = 0 And GiftCardStripe = @GiftCardStripe"

            Using mySqlConnection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mySqlConnection.Open()
                Using mySqlCommand As New SqlCommand(sSql, mySqlConnection)
                    ' A Nothing stripe is sent as an empty string so the parameter always carries
                    ' a value; that matches no card rather than failing.
                    mySqlCommand.Parameters.AddWithValue("@GiftCardStripe", If(giftCardStripe, ""))
                    mySqlDataReader = Await mySqlCommand.ExecuteReaderAsync()
                    While Await mySqlDataReader.ReadAsync
                        ' The aggregate yields a single row, so this loop body runs once.
                        dCurrentValue = DoubleOrDefault(mySqlDataReader("CurrentAmount"), 0)
                    End While
                    mySqlDataReader.Close()
                End Using
            End Using

            Return dCurrentValue
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, which on the receipt looks the same as an empty card; the
            ' exception is only visible in the error log.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' When the never-expire flag is set, returns the translated "NEVER" without touching the
    ''' database. Otherwise reads the card's Expires column and formats it as a short date. The
    ''' fallback text is kept when no card row matches or the column is NULL.
    ''' </summary>
    Private Shared Async Function GetGiftCardDateExpires(giftCardStripe As String, giftCardsNeverExpire As Boolean) As Task(Of String)
        Try
            Dim mySqlDataReader As SqlDataReader
            Dim sSql As String
            Dim sExpirationDate As String

            sExpirationDate = "Error Retrieving Expiration Date"

            If giftCardsNeverExpire Then
                Return Await _translations.TranStr(LormeTia.Enums.eScreenID.shrink, "NEVER")
            End If

            sSql = "Select Expires From GiftCards Where GiftCardStripe = @GiftCardStripe"

            Using mySqlConnection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mySqlConnection.Open()
                Using mySqlCommand As New SqlCommand(sSql, mySqlConnection)
                    mySqlCommand.Parameters.AddWithValue("@GiftCardStripe", If(giftCardStripe, ""))
                    mySqlDataReader = Await mySqlCommand.ExecuteReaderAsync
                    While Await mySqlDataReader.ReadAsync
                        Dim dD As Date
                        ' The NULL check must come before the Date assignment, because converting
                        ' DBNull to Date throws and would turn the result into the catch-block
                        ' text.
                        If Not IsDBNullStd(mySqlDataReader("Expires")) Then
                            dD = mySqlDataReader("Expires")
                            ' ToShortDateString follows the current culture, so the printed format
                            ' depends on the machine's regional settings.
                            sExpirationDate = dD.ToShortDateString
                        End If
                    End While
                    mySqlDataReader.Close()
                End Using
            End Using

            Return sExpirationDate
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "Error Retrieving Expiration Date"
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the expiry lookup, using the card row's TimeDateStamp as the issue date. The
    ''' fallback text remains when no row matches or the stamp is NULL.
    ''' </summary>
    Private Shared Async Function GetGiftCardDateIssued(giftCardStripe As String) As Task(Of String)
        Try
            Dim mySqlDataReader As SqlDataReader
            Dim sSql As String
            Dim sIssueDate As String

            sIssueDate = "Error Retrieving Issue Date"

            sSql = "Select TimeDateStamp From GiftCards Where GiftCardStripe = @GiftCardStripe"

            Using mySqlConnection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mySqlConnection.Open()
                Using mySqlCommand As New SqlCommand(sSql, mySqlConnection)
                    mySqlCommand.Parameters.AddWithValue("@GiftCardStripe", If(giftCardStripe, ""))
                    mySqlDataReader = Await mySqlCommand.ExecuteReaderAsync()
                    While Await mySqlDataReader.ReadAsync
                        Dim dD As Date
                        If Not IsDBNullStd(mySqlDataReader("TimeDateStamp")) Then
                            dD = mySqlDataReader("TimeDateStamp")
                            sIssueDate = dD.ToShortDateString
                        End If
                    End While
                    mySqlDataReader.Close()
                End Using
            End Using

            Return sIssueDate
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "Error Retrieving Issue Date"
        End Try
    End Function

    ''' <summary>
    ''' Finds the card's starting value among its positive, non-void add-value rows. Rows come back
    ''' by TransactionId descending, and the loop overwrites the value on every row, so the one kept
    ''' is the lowest TransactionId. For example, ids 9 (20) and 3 (50) read as 20 then 50,
    ''' returning 50. With no such rows it returns 0.
    ''' </summary>
    Private Shared Async Function GetGiftCardStartValueLocal(GiftCardStripe As String) As Task(Of Double)
        Try
            Dim mySqlDataReader As SqlDataReader
            Dim sSql As String
            Dim dStartAmount As Double

            dStartAmount = 0

            sSql = "Select GiftCardTransactions.TransactionId, GiftCardTransactions.AddValueAmount From GiftCardTransactions Where (AddValueAmount>0) " & _
                   "And (Void = 0) And (GiftCardStripe = @GiftCardStripe) Order By GiftCardTransactions.TransactionId Desc"

            Using mySqlConnection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mySqlConnection.Open()
                Using mySqlCommand As New SqlCommand(sSql, mySqlConnection)
                    mySqlCommand.Parameters.AddWithValue("@GiftCardStripe", If(GiftCardStripe, ""))
                    mySqlDataReader = Await mySqlCommand.ExecuteReaderAsync()
                    While Await mySqlDataReader.ReadAsync
                        dStartAmount = DoubleOrDefault(mySqlDataReader("AddValueAmount"), 0)
                    End While
                    mySqlDataReader.Close()
                End Using
            End Using

            Return dStartAmount
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Assembles the whole receipt as one string with ChrW(10) line breaks; the caller is
    ''' responsible for printing it. Any exception in its own steps is logged and replaced by a
    ''' short error text, discarding the partial report.
    ''' </summary>
    Public Shared Async Function GiftCardStatusReport(giftCardStripe As String, giftCardsNeverExpire As Boolean) As Task(Of String)
        Try
            Dim sRpt As String
            Dim dTransactionTotal As Double

            sRpt = ""

            dTransactionTotal = 0

            '------------      Header     ------------
            Dim iLine As Integer = 1
            Dim sLine As String
            ' Reads settings TicketTextTopLine1 through TicketTextTopLine5 in order. Lines that
            ' are empty after trimming are skipped, so unused header slots leave no blank lines.
            Do While iLine <= 5
                sLine = Await Utilities.MiscUtilities.GetString("TicketTextTopLine" & iLine, "")
                sLine = Trim(sLine)
                If Len(sLine) > 0 Then
                    sRpt = sRpt & ReceiptPrinter.PrintStoreInfo(sLine)
                End If
                iLine += 1
            Loop
            sRpt = sRpt & ReceiptPrinter.SingleUnderline() & ChrW(10)

            '------------  Issued On  ------------
            sRpt = sRpt & ReceiptPrinter.PrintStoreInfo(Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "GIFT CARD") & " #" & giftCardStripe)
            sRpt = sRpt & ReceiptPrinter.SingleUnderline() & ChrW(10)
            ' Helper failures show up here as their error text or 0, not as an exception.
            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "ISSUED") & ":", Await GetGiftCardDateIssued(giftCardStripe)) & ChrW(10)

            '-----------  Expires  -----------
            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "EXPIRES") & ":", Await GetGiftCardDateExpires(giftCardStripe, giftCardsNeverExpire)) & ChrW(10)

            '----------  StartDollars  -----------
            Dim dStartDollars As Double
            dStartDollars = Await GetGiftCardStartValueLocal(giftCardStripe)
            ' FormatCurrency uses the current culture's currency symbol and decimal places.
            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "START AMOUNT") & ":", FormatCurrency(dStartDollars)) & ChrW(10)

            '-------------  currentDollars  ------------
            Dim dCurrentDollars As Double
            dCurrentDollars = Await GetGiftCardCurrentValueLocal(giftCardStripe)
            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "CURRENT AMOUNT") & ":", FormatCurrency(dCurrentDollars)) & ChrW(10)

            '-------------  History  ----------
            sRpt = sRpt & ChrW(10) & ChrW(10)
            Dim mySqlDataReader As SqlDataReader
            Dim sSql As String
            ' The history lists every non-void transaction for the card, highest TicketId first.
            sSql = "Select * From GiftCardTransactions Where Void = 0 And GiftCardStripe = @GiftCardStripe Order By TicketId Desc"

            Using mySqlConnection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mySqlConnection.Open()
                Using mySqlCommand As New SqlCommand(sSql, mySqlConnection)
                    mySqlCommand.Parameters.AddWithValue("@GiftCardStripe", If(giftCardStripe, ""))
                    mySqlDataReader = Await mySqlCommand.ExecuteReaderAsync
                    ' The heading is printed only when at least one transaction exists, so a card
                    ' with no history shows just the blank spacer lines.
                    If mySqlDataReader.HasRows Then
                        sRpt = sRpt & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "TRANSACTION HISTORY"), 40) & ChrW(10) & ChrW(10)
                    End If

                    ' iLine is reused from the header loop and must be reset here so the first
                    ' history entry is numbered (1).
                    iLine = 0
                    While Await mySqlDataReader.ReadAsync
                        iLine += 1
                        ' A row counts as a sale only when SaleAmount is positive. Every other row
                        ' is printed as an add value with its AddValueAmount, including one where
                        ' both amounts are zero.
                        If CDbl(mySqlDataReader("SaleAmount")) > 0 Then
                            '---Buying Item. sale amount > 0---
                            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" (" & iLine.ToString & ") " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "SALE"), CDate(mySqlDataReader("TimeDateStamp")).ToShortDateString & " " & Format(mySqlDataReader("TimeDateStamp"), "h:mm tt")) & ChrW(10)
                            sRpt = sRpt & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "ORDER") & " #" & IntOrDefault(mySqlDataReader("TicketId"), 0), "-" & FormatCurrency(mySqlDataReader("SaleAmount"))) & ChrW(10)
                            dTransactionTotal = dTransactionTotal - CDbl(mySqlDataReader("SaleAmount"))
                        Else
                            '---Adding value to card. Add value amount > 0---
                            sRpt = sRpt & MiniReportFormat.ExpandLineRpt(" (" & iLine.ToString & ") " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "ADD VALUE"), CDate(mySqlDataReader("TimeDateStamp")).ToShortDateString & " " & Format(mySqlDataReader("TimeDateStamp"), "h:mm tt")) & ChrW(10)
                            sRpt = sRpt & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "ORDER") & " #" & IntOrDefault(mySqlDataReader("TicketId"), 0), "+" & FormatCurrency(mySqlDataReader("AddValueAmount"))) & ChrW(10)
                            dTransactionTotal = dTransactionTotal + CDbl(mySqlDataReader("AddValueAmount"))
                        End If
                        ' A blank line separates each two-line transaction entry from the next.
                        sRpt = sRpt & ChrW(10)
                    End While
                    mySqlDataReader.Close()
                End Using
            End Using

            sRpt = sRpt & ChrW(10) & ChrW(10)

            '  as of - current time and date
            sRpt = sRpt & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(LormeTia.Enums.eScreenID.Common, "CURRENT AS OF") & " " & Now.ToShortDateString & " " & Format(Now, "h:mm tt"), 40) & ChrW(10)

            Return sRpt
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "status report error"
        End Try
    End Function

End Class
