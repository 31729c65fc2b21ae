' Loads and saves customer account data for the point-of-sale extensions, using Entity Framework
' for account records and a raw SQL reader for the customer email list. SaveCustomerAccount
' inserts or updates an account and returns its key. CustomerAccountTransactions fetches one
' account's transactions in a date window and fills display-only text, colour and image properties
' on each row. GetEmails builds a checked, name-sorted list of customers whose email passes
' IsValidEmail. Every method logs exceptions through ErrorLog and returns 0 or Nothing instead of
' throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Linq
Imports GoogleApi.Entities.Maps.Places.QueryAutocomplete.Request
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports Microsoft.VisualBasic
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports PosExtensions.PosExtensions.Private

Partial Public Class _customerInfo

    Public Shared Async Function SaveCustomerAccount(CustomerAccount As CustomerAccount) As Task(Of Integer)

        Try

            '#######################################################
            Using DB As New AppDBContext

                ' A key of 0 means the account has not been stored yet, so it is added as a new
                ' row; any other key is treated as an existing row.
                If CustomerAccount.CustomerAccountId = 0 Then
                    DB.CustomerAccounts.Add(CustomerAccount)
                Else
                    ' Marking the detached entity as Modified attaches it and flags every
                    ' property, so all columns are written, not just the changed ones.
                    DB.Entry(CustomerAccount).State = EntityState.Modified
                End If

                Await DB.SaveChangesAsync()

                ' For an insert, SaveChangesAsync writes the database-generated key back into the
                ' entity, so the new id is returned; 0 means the save failed.
                Return CustomerAccount.CustomerAccountId

            End Using
            '########################################################

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function


    ''' <summary>
    ''' The window is inclusive at both ends, but only the end date is pushed to 23:59:59; an end of
    ''' 5 March 00:00 becomes 5 March 23:59:59, while the start keeps whatever time it carries.
    ''' </summary>
    Public Shared Async Function CustomerAccountTransactions(customerAccountId As Integer, transactionsStartDate As Date, transactionsEndDate As Date) As Task(Of IEnumerable(Of CustomerAccountTransaction))
        Try

            '///////////////////////////////////////////////////////////////////
            Dim transactionEnd As New Date(Year(transactionsEndDate), Month(transactionsEndDate), Day(transactionsEndDate),
                                           23, 59, 59)
            Using data As New AppDBContext
                Dim custTrans = Await data.CustomerAccountTransactions.Where(
                    Function(x) x.CustomerAccountId = customerAccountId AndAlso
                                x.TimeDateStamp >= transactionsStartDate AndAlso
                                x.TimeDateStamp <= transactionEnd).ToListAsync()

                For Each t In custTrans
                    ' Any row with a positive SaleAmount is shown as a red sale; every other row
                    ' is a dark green payment using DepositAmount.
                    t.TransactionTypeText = If(t.SaleAmount > 0,
                                               $"{FormatCurrency(t.SaleAmount)} Sale",
                                               $"{FormatCurrency(t.DepositAmount)} Payment")
                    t.BackgroundColor = If(t.SaleAmount > 0, "Red", "DarkGreen")
                    t.OrderIdText = $"Order #{t.TicketId}"
                    ' This awaits one name lookup per transaction, so a long window means many
                    ' sequential lookups.
                    t.CashierText = Await MiscUtilities.UserFullNameFirstLast(t.UserId)
                    t.TransactionDescription = $"#{t.TransactionId} {If(t.SaleAmount > 0, "Sale", "Payment")} {If(t.SaleAmount > 0, FormatCurrency(t.SaleAmount), FormatCurrency(t.DepositAmount))}"
                    t.ForegroundColor = If(t.SaleAmount > 0, "Red", "DarkGreen")
                    t.ImagePath = If(t.SaleAmount > 0, "/BackOffice;component/Images/Icons/Misc/remove.png", "/BackOffice;component/Images/Icons/Misc/add.png")
                    ' Len returns 0 for Nothing, so a missing reason shows as UNSPECIFIED REASON.
                    ' This text is set on every row, and only BorderBackgroundColor depends on
                    ' Void.
                    t.TransactionVoidText =
                        $"Transaction Voided ({If(Len(t.VoidReason) > 0, t.VoidReason, "UNSPECIFIED REASON")})"
                    t.BorderBackgroundColor = If(t.Void, "MistyRose", "Transparent")
                    t.TimeDateStampText =
                        $"{FormatDateTime(t.TimeDateStamp, DateFormat.ShortDate)} {FormatDateTime(t.TimeDateStamp, DateFormat.ShortTime)}"
                Next

                Return custTrans.ToList()
            End Using
            '///////////////////////////////////////////////////////////////////

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for Nothing, which signals a logged failure rather than an empty
            ' result.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetEmails() As Task(Of IEnumerable(Of CustomerNameEmailInfo))
        Try

            Dim dRow As SqlDataReader
            Dim sQry As String = ""

            Dim tmpCustomerInfos = New List(Of CustomerNameEmailInfo)

            '###############################################################################
            sQry = "Select CustomerId, LastName, FirstName, Email " &
                    "From Customers Where (Email Is Not Null) And (len(Email)>0) " &
                    "Order By Email"
            Using Cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
                Cn.Open()
                Using cmd As New SqlCommand(sQry, Cn)

                    dRow = Await cmd.ExecuteReaderAsync

                    While Await dRow.ReadAsync
                        Dim ci = New CustomerNameEmailInfo
                        ci.CustomerId = DbHelpers.IntOrDefault(dRow("CustomerId"), 0)
                        ci.CustomerName = DbHelpers.StringOrDefault(dRow("LastName"), "")
                        ' Trim removes the trailing space when the first name is empty, so last
                        ' name "A" with no first name gives "A".
                        ci.CustomerName = Trim(ci.CustomerName + " " +
                                               DbHelpers.StringOrDefault(dRow("FirstName"), ""))
                        ci.Email = DbHelpers.StringOrDefault(dRow("Email"), "").ToString()
                        ci.IsChecked = True
                        ci.IsOneTimeUse = False
                        ' The SQL only excludes null or empty emails; malformed addresses are
                        ' dropped here, after reading.
                        If IsValidEmail(ci.Email) Then tmpCustomerInfos.Add(ci)
                    End While
                    cmd.Dispose()
                    dRow.Close()
                    Cn.Close()
                    Cn.Dispose()
                End Using
            End Using
            '###############################################################################

            tmpCustomerInfos.Sort(
                Function(x, y) x.CustomerName.CompareTo(y.CustomerName))
            ' The sort above replaces the SQL email order with name order, using the
            ' culture-sensitive String.CompareTo.
            Return tmpCustomerInfos

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
