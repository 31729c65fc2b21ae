' Runs caller-supplied SQL against the database and turns each result row into a report object for
' three credit card reports. Each function opens its own connection, reads rows asynchronously,
' maps named columns through the DbHelpers fallback functions, and returns the whole list once the
' reader is exhausted. Nothing is shared between the functions, so they can be called in any
' order. A failure anywhere is logged and reported to the caller as Nothing rather than as an
' exception.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common.DbHelpers
Imports LormeTia

Partial Public Class StandardReports

    ''' <summary>
    ''' The sql text runs verbatim as the command text, so the caller builds the whole query. It
    ''' must return every column named below; a missing column makes the reader indexer throw
    ''' IndexOutOfRangeException, which lands in the Catch and yields Nothing.
    ''' </summary>
    Public Shared Async Function CreditCardTransactionsByOrderIdReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsByOrderIDReportInfo))

        Try
            ' Rows are collected into memory so the result stays usable after the connection and
            ' reader are disposed. A query with no rows returns this list empty, not Nothing.
            Dim trans As New List(Of CreditCardTransactionsByOrderIDReportInfo)

            Using con As New SqlConnection(ConnectionString.ConnString(False))
                con.Open()
                Using cmd As New SqlCommand(sql, con)

                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                        ' One info object is produced per row, in the order the query returns
                        ' them.
                        While Await reader.ReadAsync()

                            Dim i As New CreditCardTransactionsByOrderIDReportInfo

                            i.TicketId = IntOrDefault(reader("TicketId"), 0)
                            i.TicketTotal = DoubleOrDefault(reader("TicketTotal"), 0)
                            i.CCTransactionType = StringOrDefault(reader("CCTransactionType"), "")
                            i.TransactionId = IntOrDefault(reader("TransactionId"), 0)
                            ' A null or unusable timestamp falls back to the moment the row is
                            ' read, not to a fixed date. Such rows will therefore look recent in
                            ' any date sorting or filtering.
                            i.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                            i.TxResult = StringOrDefault(reader("TxResult"), "")
                            i.TxAuthNo = StringOrDefault(reader("TxAuthNo"), "")
                            i.TxReference = StringOrDefault(reader("TxReference"), "")
                            i.TxSeqNo = StringOrDefault(reader("TxSeqNo"), "")
                            i.Swiped = BoolOrDefault(reader("Swiped"), False)
                            i.CardIssuer = StringOrDefault(reader("CardIssuer"), "")
                            i.CardMember = StringOrDefault(reader("CardMember"), "")
                            i.TxAmount = DoubleOrDefault(reader("TxAmount"), 0)
                            i.Gratuity = DoubleOrDefault(reader("Gratuity"), 0)
                            i.Card4 = IntOrDefault(reader("Card4"), 0)
                            i.BarTabId = IntOrDefault(reader("BarTabId"), 0)
                            ' Void is read as an integer and treated as a flag. Any nonzero value
                            ' (1 or -1) becomes True, while 0 or the 0 fallback becomes False.
                            i.Void = IntOrDefault(reader("Void"), 0) <> 0
                            trans.Add(i)
                        End While
                        cmd.Dispose()
                        reader.Close()
                        con.Close()
                        con.Dispose()
                        ' The list is already complete when this returns, so leaving the Using
                        ' blocks only releases database resources.
                        Return trans
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing signals failure, while an empty list signals no matching rows. Callers must
            ' check for Nothing before enumerating.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' This uses the same column set and mapping as CreditCardTransactionsByOrderIdReport but fills
    ''' CreditCardVoidsByOrderIDReportInfo. Which rows count as voids is decided only by the
    ''' supplied query; a change to one mapping usually needs mirroring in the other.
    ''' </summary>
    Public Shared Async Function CreditCardVoidsByOrderIdReport(sql As String) As Task(Of IEnumerable(Of CreditCardVoidsByOrderIDReportInfo))

        Try
            Dim trans As New List(Of CreditCardVoidsByOrderIDReportInfo)

            Using con As New SqlConnection(ConnectionString.ConnString(False))
                con.Open()
                Using cmd As New SqlCommand(sql, con)

                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                        While Await reader.ReadAsync()

                            Dim i As New CreditCardVoidsByOrderIDReportInfo

                            i.TicketId = IntOrDefault(reader("TicketId"), 0)
                            i.TicketTotal = DoubleOrDefault(reader("TicketTotal"), 0)
                            i.CCTransactionType = StringOrDefault(reader("CCTransactionType"), "")
                            i.TransactionId = IntOrDefault(reader("TransactionId"), 0)
                            ' This uses the same current-time fallback as the transactions report,
                            ' so voids with no stored timestamp take the time of reading.
                            i.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                            i.TxResult = StringOrDefault(reader("TxResult"), "")
                            i.TxAuthNo = StringOrDefault(reader("TxAuthNo"), "")
                            i.TxReference = StringOrDefault(reader("TxReference"), "")
                            i.TxSeqNo = StringOrDefault(reader("TxSeqNo"), "")
                            i.Swiped = BoolOrDefault(reader("Swiped"), False)
                            i.CardIssuer = StringOrDefault(reader("CardIssuer"), "")
                            i.CardMember = StringOrDefault(reader("CardMember"), "")
                            i.TxAmount = DoubleOrDefault(reader("TxAmount"), 0)
                            i.Gratuity = DoubleOrDefault(reader("Gratuity"), 0)
                            i.Card4 = IntOrDefault(reader("Card4"), 0)
                            i.BarTabId = IntOrDefault(reader("BarTabId"), 0)
                            ' Any nonzero Void value maps to True here too.
                            i.Void = IntOrDefault(reader("Void"), 0) <> 0
                            trans.Add(i)
                        End While
                        cmd.Dispose()
                        reader.Close()
                        con.Close()
                        con.Dispose()
                        Return trans
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The error is logged before Nothing is returned, so the exception itself is not
            ' passed on to the caller.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The summary reads a smaller column set: TicketTotal, TxAuthNo, TxReference, BarTabId and
    ''' Void are not read. The query therefore only needs the twelve columns mapped below, and those
    ''' fields keep their defaults on each object.
    ''' </summary>
    Public Shared Async Function CreditCardTransactionsSummaryReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsSummaryReportInfo))

        Try
            Dim trans As New List(Of CreditCardTransactionsSummaryReportInfo)

            Using con As New SqlConnection(ConnectionString.ConnString(False))
                con.Open()
                Using cmd As New SqlCommand(sql, con)

                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                        While Await reader.ReadAsync()

                            Dim i As New CreditCardTransactionsSummaryReportInfo

                            i.TicketId = IntOrDefault(reader("TicketId"), 0)
                            i.CCTransactionType = StringOrDefault(reader("CCTransactionType"), "")
                            i.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                            i.TxResult = StringOrDefault(reader("TxResult"), "")
                            i.TxSeqNo = StringOrDefault(reader("TxSeqNo"), "")
                            i.Swiped = BoolOrDefault(reader("Swiped"), False)
                            i.CardIssuer = StringOrDefault(reader("CardIssuer"), "")
                            i.CardMember = StringOrDefault(reader("CardMember"), "")
                            i.TxAmount = DoubleOrDefault(reader("TxAmount"), 0)
                            i.Gratuity = DoubleOrDefault(reader("Gratuity"), 0)
                            i.Card4 = IntOrDefault(reader("Card4"), 0)
                            ' TransactionId is read last here, but reader access is by column
                            ' name, so the column order in the query does not matter.
                            i.TransactionId = IntOrDefault(reader("TransactionId"), 0)
                            trans.Add(i)
                        End While
                        cmd.Dispose()
                        reader.Close()
                        con.Close()
                        con.Dispose()
                        Return trans
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The failure behaviour matches the other two reports: the error is logged and Nothing
            ' is returned instead of a partial list.
            Return Nothing
        End Try
    End Function

End Class
