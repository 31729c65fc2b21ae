' Loads the card transactions that are still live and turns each row into a CreditCardTransaction
' carrying ready-made display strings and status colours. A live transaction is one not archived
' or voided, of type 1, 2 or 4, and joined to its ticket. Bar-tab rows have their amount replaced
' by the tab's order total. Two further lookups find the newest type-5 row for an order and auth
' number and return its record number or reference. Each lookup falls back to the value the caller
' passed in when nothing is found or a failure occurs. Each method opens its own connection from
' ConnectionString.ConnString(False) and shares no state with the others.
Imports System.Timers
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.OrderEntry
Imports PosExtensions.CreditCards
Imports LormeTia
Imports PosExtensions.OpenTickets
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Common
Imports PosExtensions.ExceptionHelpers

Partial Public Class CreditCards


    ''' <summary>
    ''' Returns the transactions newest first. vatTax is used only when recomputing bar-tab totals.
    ''' A userId of 0 lists every transaction with a nonzero user. Any exception is logged and
    ''' yields Nothing rather than an empty list, so callers must check for Nothing.
    ''' </summary>
    Public Shared Async Function CreditCardCurrentTransactionsList(vatTax As Boolean, userId As Integer) As Task(Of IEnumerable(Of CreditCardTransaction))
        Try
            Dim CreditCardTransactions As New List(Of CreditCardTransaction)
            Dim SqlText As String = ""
            SqlText = "Select CreditCardTransactions.TicketId, TroutD, CreditCardTransactions.BarTabId, CreditCardTransactions.UserId, TransactionTypeId, Card4, "
            SqlText += "CardIssuer, TransactionId, TxAmount, Gratuity, Captured, Tickets.UserId As ServerId, MPAcqRefData, MPRecordNo, TxAuthNo, TxReference, "
            SqlText += "CreditCardTransactions.XMLRequest, CreditCardTransactions.XMLResponse, CTroutD, PosStationId "
            SqlText += "FROM CreditCardTransactions INNER JOIN "
            SqlText += "Tickets ON CreditCardTransactions.TicketId = Tickets.TicketId "

            ' The "(CreditCardTransactions.UserId <> 0)" text must stay byte-for-byte identical,
            ' because the Replace below matches it literally. If it is edited, the per-user filter
            ' silently stops applying.
            SqlText += "WHERE (CreditCardTransactions.Archived = 0) AND (CreditCardTransactions.Void = 0)  AND (CreditCardTransactions.UserId <> 0)  AND "
            SqlText += "(CreditCardTransactions.TransactionTypeId = 4 OR "
            SqlText += "CreditCardTransactions.TransactionTypeId = 1 Or CreditCardTransactions.TransactionTypeId = 2) "
            SqlText += "Order By CreditCardTransactions.TransactionId Desc" ''Sql modified for now to show all,  not just true balance on credit card
            ' For userId 7 the clause becomes "(CreditCardTransactions.UserId = 7)". The value is
            ' an Integer, so only digits can enter the SQL.
            If userId <> 0 Then SqlText = Replace(SqlText, "(CreditCardTransactions.UserId <> 0)", "(CreditCardTransactions.UserId = " & userId & ")")
            ''Had to ctroutd to prevent duplicate column at Reader["TROUTD"]. I believe it was due to calling this class CreditCards as table has the same name. It added a 3 to the end

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(SqlText, cn)
                    Dim reader As SqlDataReader

                    reader = Await cmd.ExecuteReaderAsync()
                    While Await reader.ReadAsync()
                        Dim ct As New CreditCardTransaction
                        With ct
                            .OrderId = IntOrDefault(reader("TicketId"), 0)
                            ' Each *Text field puts its label first, then PadSpacesRowHeader
                            ' output sized against a 12-wide column, then the value, so the lines
                            ' align as rows on the card screen.
                            .OrderIdText = "ORDER" & PadSpacesRowHeader("ORDER", 12) & .OrderId.ToString
                            .TroutD = IntOrDefault(reader("TroutD"), 0)
                            .TroutDText = "TROUTD" & PadSpacesRowHeader("TROUTD", 12) & .TroutD.ToString
                            .BarTabId = IntOrDefault(reader("BarTabId"), 0)
                            .UserId = IntOrDefault(reader("UserId"), 0)
                            .Card4 = IntOrDefault(reader("Card4"), 0)
                            .CardIssuer = StringOrDefault(reader("CardIssuer"), "UnK")
                            .TransactionId = IntOrDefault(reader("TransactionId"), 0)
                            .TransactionIdText = "TRANS ID" & PadSpacesRowHeader("TRANS ID", 12) & .TransactionId.ToString
                            ' The card screen finds a listed transaction by the id typed or tapped under this name.
                            .TicketEntryId = .TransactionId
                            .TxAmount = DoubleOrDefault(reader("TxAmount"), 0)
                            .TransactionTypeId = IntOrDefault(reader("TransactionTypeId"), 0)
                            ' The type name drives the row label below; refunds and
                            ' pre-authorizations also get their own status text further down.
                            .TransactionTypeText = TransactionTypeNameFromID(.TransactionTypeId)

                            ' Bar-tab rows are labelled "BAR TAB" instead of the type name, and
                            ' Left caps the label at 12 characters to fit the column. This text is
                            ' built before TxAmount is replaced with the tab total, so it shows
                            ' the amount stored on the transaction.
                            .TransactionTypeAndAmountText = Left(If(.BarTabId = 0, .TransactionTypeText, "BAR TAB"), 12) & PadSpacesRowHeader(Left(If(.BarTabId = 0, .TransactionTypeText, "BAR TAB"), 12), 12) & FormatCurrency(.TxAmount)

                            .Gratuity = DoubleOrDefault(reader("Gratuity"), 0)
                            .GratuityText = "TIP" & PadSpacesRowHeader("TIP", 12) & FormatCurrency(.Gratuity)
                            .Captured = BoolOrDefault(reader("Captured"), False)
                            ' Black marks captured and dark red marks uncaptured; refunds override
                            ' this with violet below.
                            .CapturedBackgroundColor = If(.Captured, "Black", "DarkRed")
                            If .BarTabId <> 0 Then .TxAmount = Await GetOrderTotalByBarTabId(.BarTabId, vatTax)
                            ' The status text is chosen in order. Type 2 is always REFUND. A
                            ' captured row shows its tip, for example "$3.00 TIP", or "NO TIP"
                            ' when the gratuity is 0. An uncaptured row shows OPEN only for a
                            ' pre-authorization and NO TIP otherwise.
                            If .TransactionTypeId = 2 Then
                                .CapturedText = "REFUND"
                                .CapturedBackgroundColor = "DarkViolet"
                            Else

                                .CapturedText = If(.Captured = True, "CAPTURED", "OPEN")
                                If .Captured = True Then
                                    .CapturedText = If(.Gratuity > 0, FormatCurrency(.Gratuity) & " TIP", "NO TIP")
                                Else
                                    .CapturedText = If(.TransactionTypeId = CreditCardTransTypes.PreAuthorization, "OPEN", "NO TIP")
                                End If
                            End If
                            ' Card4 is read as an integer, so leading zeros are lost; PadLeft
                            ' restores them. For example, Card4 = 42 with issuer VISA gives "VISA
                            ' XXXXX 0042".
                            .CardIssuerAndNumberText = .CardIssuer & " XXXXX " & CStr(.Card4).PadLeft(4, "0"c)
                            .ServerId = IntOrDefault(reader("ServerId"), 0)
                            .ButtonVisible = True
                            .MPAcqRefData = StringOrDefault(reader("MPAcqRefData"), String.Empty)
                            .MPRecordNo = StringOrDefault(reader("MPRecordNo"), String.Empty)

                            .TxAuthNo = StringOrDefault(reader("TxAuthNo"), String.Empty)
                            .TxReference = StringOrDefault(reader("TxReference"), String.Empty)
                            .CTroutD = IntOrDefault(reader("CTroutD"), 0)
                            .CTroutDText = "AUTH CODE" & PadSpacesRowHeader("AUTH CODE", 12) & .TxAuthNo
                            ' A missing station defaults to 1 rather than 0.
                            .PosStationId = IntOrDefault(reader("PosStationId"), 1)
                            .PosStationIdText = "STATION" & PadSpacesRowHeader("STATION", 12) & .PosStationId.ToString
                            .XMLRequest = StringOrDefault(reader("XMLRequest"), String.Empty)
                            .XMLResponse = StringOrDefault(reader("XMLResponse"), String.Empty)
                        End With
                        CreditCardTransactions.Add(ct)

                    End While
                    reader.Close()
                End Using
            End Using

            ' Reaching here with no rows returns an empty list, which is distinct from the Nothing
            ' returned on failure.
            Return CreditCardTransactions
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CreditCardCurrentTransactionsList")
            Return Nothing
        End Try
    End Function


    Public Shared Async Function DatacapGetPostAuthRecordNumber(orderId As Integer, txAuthNo As String, originalRecordNumber As String) As Task(Of String)
        Try
            Dim sqlText As String = String.Empty
            Dim newRecordNumber As String = String.Empty

            sqlText = "Select Top 1 MPRecordNo From CreditCardTransactions Where TransactionTypeId = 5 And TicketId = " & orderId.ToString & " And TxAuthNo = @TxAuthNo Order By TransactionId Desc"
            ''Post auth rec # is record #. Auth code auth code.

            newRecordNumber = originalRecordNumber

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sqlText, cn)
                cmd.Parameters.AddWithValue("@TxAuthNo", txAuthNo.ToString)
                Dim reader As SqlDataReader

                reader = Await cmd.ExecuteReaderAsync
                ' Top 1 means this loop runs at most once. The StringOrDefault fallback keeps the
                ' original number when the column is null.
                While Await reader.ReadAsync
                    newRecordNumber = StringOrDefault(reader("MPRecordNo"), originalRecordNumber)
                End While
                cmd.Dispose()
                reader.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return newRecordNumber
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DatacapGetPostAuthRecordNumber")
            ' Returning the original number on error lets the caller continue with the record
            ' number it already holds.
            Return originalRecordNumber
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as the record-number method, but it returns TxReference. Here
    ''' originalRecordNumber is the reference value to fall back on when no type-5 row matches or an
    ''' error occurs.
    ''' </summary>
    Public Shared Async Function DatacapGetPostAuthReferenceNumber(orderId As Integer, txAuthNo As String, originalRecordNumber As String) As Task(Of String)
        Try
            Dim sqlText As String = String.Empty
            Dim newRefNo As String = String.Empty

            sqlText = "Select Top 1 TxReference From CreditCardTransactions Where TransactionTypeId = 5 And TicketId = " & orderId.ToString & " And TxAuthNo = @TxAuthNo Order By TransactionId Desc"
            ''Post auth rec # is record #. Auth code auth code.

            newRefNo = originalRecordNumber

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sqlText, cn)
                cmd.Parameters.AddWithValue("@TxAuthNo", txAuthNo.ToString)
                Dim reader As SqlDataReader

                reader = Await cmd.ExecuteReaderAsync
                ' At most one row arrives because of Top 1; a null TxReference keeps the fallback
                ' value.
                While Await reader.ReadAsync
                    newRefNo = StringOrDefault(reader("TxReference"), originalRecordNumber)
                End While
                cmd.Dispose()
                reader.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return newRefNo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DatacapGetPostAuthReferenceNumber")
            ' An error is logged and the caller's original value comes back, mirroring the
            ' record-number lookup.
            Return originalRecordNumber
        End Try
    End Function


End Class
