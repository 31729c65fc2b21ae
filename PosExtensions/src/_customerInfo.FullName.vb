' Looks up customer names and recent house-account transactions with parameterized SQL queries and
' turns the rows into display text for the caller. Each method opens its own connection from the
' configured connection string and reads every returned row through an async data reader. It
' builds its result in memory before returning it. Any exception is written to the error log and
' replaced by a return value instead of being raised, so callers must check the result rather than
' catch. The transaction method takes its sale, payment and order words from the caller, so its
' labels use whatever wording is passed in.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class _customerInfo

    ''' <summary>
    ''' Returns the newest 25 non-voided transactions for one account, highest TransactionId first,
    ''' with the display text, colours and icon already set.
    ''' </summary>
    Private Shared Async Function GetCustomerAccountTransactionsInfo(customerAccountId As Integer, saleText As String, paymentText As String, OrderText As String) As Task(Of IEnumerable(Of CustomerAccountTransaction))

        Try

            Dim sSql As String = String.Empty
            Dim result As New List(Of CustomerAccountTransaction)

            ' Top 25 with Order By TransactionId Desc keeps the 25 highest ids, so an account
            ' holding ids 1 to 40 returns 40 down to 16. Voided rows are dropped here, before any
            ' field is mapped.
            sSql = "Select Top 25 * From CustomerAccountTransactions Where (Void=0) And CustomerAccountId = @CustomerAccountId Order By TransactionId Desc"

            Using conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                conn.Open()

                Dim cmd As New SqlCommand(sSql, conn)
                cmd.Parameters.AddWithValue("@CustomerAccountId", customerAccountId)

                Dim dr = Await cmd.ExecuteReaderAsync
                ' When HasRows is false, mapping is skipped entirely, but the reader and
                ' connection are still closed below.
                If dr.HasRows Then
                    Do While Await dr.ReadAsync
                        Dim transaction As New CustomerAccountTransaction
                        With transaction
                            .TransactionId = DbHelpers.IntOrDefault(dr("TransactionId"))
                            .CustomerAccountId = DbHelpers.IntOrDefault(dr("CustomerAccountId"))
                            .CustomerId = DbHelpers.IntOrDefault(dr("CustomerId"))
                            .SaleAmount = DbHelpers.DoubleOrDefault(dr("SaleAmount"))
                            .DepositAmount = DbHelpers.DoubleOrDefault(dr("DepositAmount"))
                            .UserId = DbHelpers.IntOrDefault(dr("UserId"))
                            .OrderId = DbHelpers.IntOrDefault(dr("TicketId"))
                            .TimeDateStamp = DbHelpers.DateOrDefault(dr("TimeDateStamp"))
                            ' A null stamp gives the default date here; the text is set again
                            ' below.
                            .TimeDateStampText = FormatDateTime(.TimeDateStamp.GetValueOrDefault, DateFormat.ShortDate) & " " & .TimeDateStamp.GetValueOrDefault.ToShortTimeString
                            .Void = DbHelpers.BoolOrDefault(dr("Void"))
                            .VoidReason = DbHelpers.StringOrDefault(dr("VoidReason"))
                            ' The sign of SaleAmount picks the kind of row. With a US-dollar
                            ' culture, SaleAmount 12.50 gives "$12.50 " plus saleText, while
                            ' SaleAmount 0 with DepositAmount 20 gives "$20.00 " plus paymentText.
                            ' The colours and icon below follow the same test.
                            .TransactionTypeText = If(.SaleAmount > 0, FormatCurrency(.SaleAmount) & " " & saleText, FormatCurrency(.DepositAmount) & " " & paymentText)
                            .BackgroundColor = If(.SaleAmount > 0, "Red", "DarkGreen")
                            .OrderIdText = OrderText & " #" & .OrderId.ToString
                            ' Awaits one more lookup per row, up to 25 per call; a null UserId is
                            ' passed as 0.
                            .CashierText = Await MiscUtilities.UserFullNameFirstLast(.UserId.GetValueOrDefault)
                            ' With TransactionId 41, saleText "Sale" and SaleAmount 12.5, this
                            ' reads "#41 Sale $12.50" in a US-dollar culture. The amount shown is
                            ' DepositAmount whenever SaleAmount is not positive.
                            .TransactionDescription = "#" & .TransactionId.ToString & " " & If(.SaleAmount > 0, saleText, paymentText) & " " & If(.SaleAmount > 0, FormatCurrency(.SaleAmount), FormatCurrency(.DepositAmount))
                            .ForegroundColor = If(.SaleAmount > 0, "Red", "DarkGreen")
                            .ImagePath = If(.SaleAmount > 0, "/BackOffice;component/Images/Icons/Misc/remove.png", "/BackOffice;component/Images/Icons/Misc/add.png")
                            ' Len returns 0 for Nothing, so a null VoidReason and an empty one
                            ' both give "Transaction Voided (UNSPECIFIED REASON)".
                            .TransactionVoidText = "Transaction Voided (" & If(Len(.VoidReason) > 0, .VoidReason.ToString, "UNSPECIFIED REASON") & ")"
                            .BorderBackgroundColor = If(.Void, "MistyRose", "Transparent")
                            ' This final assignment replaces the text set earlier, so the time
                            ' part uses FormatDateTime's short time, which is hours and minutes in
                            ' 24-hour form.
                            .TimeDateStampText = FormatDateTime(.TimeDateStamp.GetValueOrDefault, DateFormat.ShortDate) & " " & FormatDateTime(.TimeDateStamp.GetValueOrDefault, DateFormat.ShortTime)
                        End With
                        result.Add(transaction)
                    Loop
                End If
                cmd.Dispose()
                dr.Close()
                conn.Close()
                conn.Dispose()
            End Using

            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must tell Nothing (a failure) from an empty list (no matching rows).
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The name is looked up by CustomerId and each part is trimmed. LastName " Smith " with
    ''' FirstName "Ann" gives "Smith Ann", while a customer with only a last name gives "Smith "
    ''' with its trailing space kept.
    ''' </summary>
    Public Shared Async Function GetCustomerFullName(customerId As Integer) As Task(Of String)
        Try

            Dim result As String = String.Empty

            Dim sFirstName As String = String.Empty
            Dim sLastName As String = String.Empty

            Dim sSql As String = "Select LastName, FirstName From Customers Where CustomerId = @CustomerId"

            Using conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                conn.Open()
                Dim cmd As New SqlCommand(sSql, conn)
                cmd.Parameters.AddWithValue("@CustomerId", customerId)
                Dim dr = Await cmd.ExecuteReaderAsync
                Do While Await dr.ReadAsync
                    sFirstName = DbHelpers.StringOrDefault(dr("FirstName"))
                    sLastName = DbHelpers.StringOrDefault(dr("LastName"))
                    ' Builds "Last First", and any further matching rows are appended to the same
                    ' string.
                    If Len(sLastName) > 0 Then result &= Trim(sLastName) & " "
                    If Len(sFirstName) > 0 Then result &= Trim(sFirstName)
                Loop
                cmd.Dispose()
                dr.Close()
                conn.Close()
                conn.Dispose()
            End Using

            ' No matching row or only blank names yields "-", while a failure yields an empty
            ' string, so callers can tell the two apart.
            If Len(Trim(result)) = 0 Then result = "-"

            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Resolves the name through CustomerDetails, so an id with no joined customer gives "-".
    ''' </summary>
    Public Shared Async Function CustomerFullNameFromCustomerDetailsId(customerDetailsId As Integer) As Task(Of String)
        Try

            Dim sFirstName As String = String.Empty
            Dim sLastName As String = String.Empty

            Dim result As String = String.Empty

            Dim sSql As String = "Select Customers.LastName, Customers.FirstName From CustomerDetails Inner Join Customers On CustomerDetails.CustomerId = Customers.CustomerId "
            sSql &= "Where CustomerDetails.CustomerDetailsId = @CustomerDetailsId"

            Using conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                conn.Open()
                Dim cmd As New SqlCommand(sSql, conn)
                cmd.Parameters.AddWithValue("@CustomerDetailsId", customerDetailsId)
                Dim dr = Await cmd.ExecuteReaderAsync
                Do While Await dr.ReadAsync
                    sFirstName = DbHelpers.StringOrDefault(dr("FirstName"))
                    sLastName = DbHelpers.StringOrDefault(dr("LastName"))
                    ' Keeps at most 10 characters of the last name, or of the first name only when the
                    ' last name is empty, plus a trailing space; "Montgomery-Smith" becomes
                    ' "Montgomery ".
                    If Len(sLastName) > 0 Then result &= Left(Trim(sLastName), 10) & " " Else result &= Left(Trim(sFirstName), 10) & " "
                Loop
                cmd.Dispose()
                dr.Close()
                conn.Close()
                conn.Dispose()
            End Using

            ' Trim lets a result made only of separator spaces count as empty, so a row with both
            ' names blank adds just " " and ends as "-".
            If Len(Trim(result)) = 0 Then result = "-"

            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty string here marks a failure, because a lookup that completes always returns
            ' at least "-".
            Return String.Empty
        End Try

    End Function

End Class
