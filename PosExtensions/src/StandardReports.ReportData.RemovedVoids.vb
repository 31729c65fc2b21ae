' Runs caller-supplied SQL and turns each result row into a typed report object for three reports:
' removed items by order type, voids, and card transactions by server. Each shared async function
' opens its own connection from ConnectionString.ConnString(False), reads the rows one at a time,
' passes each named column through an OrDefault helper, and adds the new object to a list. The
' functions share no state. Any exception is logged through WriteErrorLog under the function's own
' name, and the function then returns Nothing instead of rethrowing, so callers must check for
' Nothing as well as for an empty list.
Imports LormeTia
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Common

Partial Public Class StandardReports

    ''' <summary>
    ''' The sql text runs exactly as given, so its result set must include every column name read
    ''' below; a missing column makes rdr.Item throw, and the call then returns Nothing, not a
    ''' partial list.
    ''' </summary>
    Public Shared Async Function RemovedItemsByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of RemovedItemsByOrderTypeReportInfo))
        Try

            Dim info As New List(Of RemovedItemsByOrderTypeReportInfo)

            ' Return sits inside Using, so the connection is disposed again after the explicit
            ' Close and Dispose below; a second Dispose on a SqlConnection has no further effect.
            Using conn = New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim comm = New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader

                rdr = Await comm.ExecuteReaderAsync

                ' A query that returns no rows skips the loop and returns an empty list, not
                ' Nothing.
                Do While Await rdr.ReadAsync()
                    Dim rii As New RemovedItemsByOrderTypeReportInfo

                    rii.ItemTypeDescription = StringOrDefault(rdr.Item("ItemTypeDescription"), "")
                    rii.Price = DoubleOrDefault(rdr.Item("Price"), 0)
                    rii.RemovedItemReason = StringOrDefault(rdr.Item("RemovedItemReason"), "")
                    ' Each helper is given a fallback as its second argument; a null timestamp is
                    ' given Now, so that row carries the time the report ran.
                    rii.TimeDateStamp = DateOrDefault(rdr.Item("TimeDateStamp"), Now)
                    rii.ItemName = StringOrDefault(rdr.Item("ItemName"), "")
                    rii.OrderType = StringOrDefault(rdr.Item("OrderType"), "")

                    info.Add(rii)
                Loop

                comm.Dispose()
                rdr.Close()

                conn.Close()
                conn.Dispose()

                Return info
            End Using

        Catch ex As Exception

            WriteErrorLog(ex, "RemovedItemsByOrderTypeReport")

            ' Nothing marks any failure, including a connection that cannot be opened.
            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Reads rows the same way as the removed-items report, but the query must also supply
    ''' LastName, FirstName, UserId, TerminalId, Subtotal and Tax.
    ''' </summary>
    Public Shared Async Function VoidsReport(sql As String) As Task(Of IEnumerable(Of VoidsReportInfo))

        Try

            Dim info As New List(Of VoidsReportInfo)

            Using conn = New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim comm = New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await comm.ExecuteReaderAsync

                Do While Await rdr.ReadAsync()
                    Dim vi As New VoidsReportInfo
                    vi.VoidReason = StringOrDefault(rdr.Item("VoidReason"), "")
                    vi.TicketId = IntOrDefault(rdr.Item("TicketId"), 0)
                    vi.TimeDateStamp = DateOrDefault(rdr.Item("TimeDateStamp"), Now)
                    ' Joins the last name, a space and the first name, then trims the result. For
                    ' example, an empty LastName with FirstName "Ann" gives " Ann", which trims to
                    ' "Ann". If both names are empty, the result is "".
                    vi.FullName = Trim(StringOrDefault(rdr.Item("LastName"), "") & " " & StringOrDefault(rdr.Item("FirstName"), ""))
                    vi.UserId = IntOrDefault(rdr.Item("UserId"), 0)
                    vi.OrderType = StringOrDefault(rdr.Item("OrderType"), "")
                    vi.TerminalId = IntOrDefault(rdr.Item("TerminalId"), 0)
                    vi.Subtotal = DoubleOrDefault(rdr.Item("Subtotal"), 0)
                    vi.Tax = DoubleOrDefault(rdr.Item("Tax"), 0)
                    info.Add(vi)
                Loop

                comm.Dispose()
                rdr.Close()

                conn.Close()
                conn.Dispose()

                Return info
            End Using

        Catch ex As Exception

            WriteErrorLog(ex, "VoidsReport")

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' The query must supply all twenty columns read below; Void is read as an integer, while
    ''' Swiped is read as a boolean.
    ''' </summary>
    Public Shared Async Function CreditCardTransactionsByServerReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsByServerReportInfo))
        Try

            Dim info As New List(Of CreditCardTransactionsByServerReportInfo)

            Using conn = New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim comm = New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await comm.ExecuteReaderAsync

                Do While Await rdr.ReadAsync()
                    Dim ci As New CreditCardTransactionsByServerReportInfo
                    ci.TicketId = IntOrDefault(rdr.Item("TicketId"), 0)
                    ci.TicketTotal = DoubleOrDefault(rdr.Item("TicketTotal"), 0)
                    ci.CCTransactionType = StringOrDefault(rdr.Item("CCTransactionType"), "")
                    ci.TransactionId = IntOrDefault(rdr.Item("TransactionId"), 0)
                    ci.TimeDateStamp = DateOrDefault(rdr.Item("TimeDateStamp"), Now)
                    ci.TxResult = StringOrDefault(rdr.Item("TxResult"), "")
                    ci.TxAuthNo = StringOrDefault(rdr.Item("TxAuthNo"), "")
                    ci.TxReference = StringOrDefault(rdr.Item("TxReference"), "")
                    ci.TxSeqNo = StringOrDefault(rdr.Item("TxSeqNo"), "")
                    ci.Swiped = BoolOrDefault(rdr.Item("Swiped"), False)
                    ci.CardIssuer = StringOrDefault(rdr.Item("CardIssuer"), "")
                    ci.CardMember = StringOrDefault(rdr.Item("CardMember"), "")
                    ci.TxAmount = DoubleOrDefault(rdr.Item("TxAmount"), 0)
                    ci.Gratuity = DoubleOrDefault(rdr.Item("Gratuity"), 0)
                    ' Card4 is held as an integer, which cannot keep leading zeros, so a source
                    ' value of 0042 becomes 42.
                    ci.Card4 = IntOrDefault(rdr.Item("Card4"), 0)
                    ci.BarTabId = IntOrDefault(rdr.Item("BarTabId"), 0)
                    ci.Void = IntOrDefault(rdr.Item("Void"), 0)
                    ci.FirstName = StringOrDefault(rdr.Item("FirstName"), "")
                    ' The first and last names stay in separate fields here; VoidsReport joins
                    ' them into FullName.
                    ci.LastName = StringOrDefault(rdr.Item("LastName"), "")
                    ci.UserId = IntOrDefault(rdr.Item("UserId"), 0)


                    info.Add(ci)
                Loop

                comm.Dispose()
                rdr.Close()

                conn.Close()
                conn.Dispose()

                Return info
            End Using

        Catch ex As Exception

            WriteErrorLog(ex, "CreditCardTransactionsByServerReport")

            Return Nothing

        End Try

    End Function


End Class
