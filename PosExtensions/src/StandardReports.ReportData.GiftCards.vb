' Runs caller-supplied SQL against the database given by ConnectionString.ConnString(False) and
' turns each result row into a typed gift card report record. All three methods follow the same
' steps: open a connection, execute the text as a command, read rows asynchronously, map named
' columns through Common.DbHelpers with fallback values, and collect the records in a list. The
' transactions and voids reports read the same seven columns and differ only in their record type,
' so the SQL passed in decides which rows each returns. Any exception is logged through ErrorLog
' and reaches the caller as Nothing rather than an empty list.
Imports System.Data.Common
Imports SettingsHelpers
Imports LormeTia
Imports Microsoft.VisualBasic


Partial Public Class StandardReports

#Region "Gift Cards"

    ''' <summary>
    ''' Returns one record per row, an empty list when the query yields no rows, and Nothing when
    ''' anything throws, so callers must check for Nothing separately from an empty result.
    ''' </summary>
    Public Shared Async Function GiftCardSummaryActiveReport(sql As String) As Task(Of IEnumerable(Of GiftCardSummaryActiveReportInfo))
        Try
            Dim addRow As GiftCardSummaryActiveReportInfo
            Dim rowList As New List(Of GiftCardSummaryActiveReportInfo)
            ' The connection opens synchronously, while execution and each row read are awaited.
            Using Conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Conn.Open()
                Using MAx As New SqlClient.SqlCommand(sql, Conn)
                    Using rs As SqlClient.SqlDataReader = Await MAx.ExecuteReaderAsync()
                        While Await rs.ReadAsync()
                            addRow = New GiftCardSummaryActiveReportInfo


                            ' Columns are looked up by name, so the query must return GiftCardID,
                            ' GiftCardStripe, SoldBy, CurrentValue, Disabled, Expires and SoldOn;
                            ' a missing column makes the reader throw, which ends in the Catch and
                            ' a Nothing result.
                            addRow.GiftCardID = Common.DbHelpers.IntOrDefault(rs("GiftCardID"), 0)
                            addRow.GiftCardStripe = Common.DbHelpers.StringOrDefault(rs("GiftCardStripe"), "")
                            addRow.SoldBy = Common.DbHelpers.StringOrDefault(rs("SoldBy"), "")
                            addRow.CurrentValue = Common.DbHelpers.DoubleOrDefault(rs("CurrentValue"), 0.0)
                            addRow.Disabled = Common.DbHelpers.BoolOrDefault(rs("Disabled"), False)
                            ' The date fallback is the time of reading, so a row whose Expires or
                            ' SoldOn falls back shows the moment the report ran rather than a
                            ' blank date.
                            addRow.Expires = Common.DbHelpers.DateOrDefault(rs("Expires"), DateAndTime.Now)
                            addRow.SoldOn = Common.DbHelpers.DateOrDefault(rs("SoldOn"), DateAndTime.Now)

                            rowList.Add(addRow)

                        End While
                        ' These closes run only after the loop has read every row; the enclosing
                        ' Using blocks dispose the same objects again when they exit.
                        MAx.Dispose()
                        rs.Close()
                        Conn.Close()
                        Conn.Dispose()
                    End Using
                End Using
            End Using


            Return rowList
        Catch ex As Exception
            ' The exception is logged here and not rethrown, so callers see only the Nothing
            ' result.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Expects TransactionId, TimeDateStamp, GiftCardStripe, TicketId, Cashier, AddValueAmount and
    ''' SaleAmount columns; the same mapping is repeated in GiftCardTransactionsVoidsReport, so a
    ''' column change must be made in both.
    ''' </summary>
    Public Shared Async Function GiftCardTransactionsReport(sql As String) As Task(Of IEnumerable(Of GiftCardTransactionsReportInfo))
        Try
            Dim addRow As GiftCardTransactionsReportInfo
            Dim rowList As New List(Of GiftCardTransactionsReportInfo)
            Using Conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Conn.Open()
                Using MAx As New SqlClient.SqlCommand(sql, Conn)
                    Using rs As SqlClient.SqlDataReader = Await MAx.ExecuteReaderAsync()
                        While Await rs.ReadAsync()
                            addRow = New GiftCardTransactionsReportInfo

                            addRow.TransactionId = Common.DbHelpers.IntOrDefault(rs("TransactionId"), 0)
                            ' A transaction whose TimeDateStamp falls back appears to have
                            ' happened when the report ran.
                            addRow.TimeDateStamp = Common.DbHelpers.DateOrDefault(rs("TimeDateStamp"), DateAndTime.Now)
                            addRow.GiftCardStripe = Common.DbHelpers.StringOrDefault(rs("GiftCardStripe"), "")
                            ' TicketId and both amounts fall back to zero, so a fallback row reads
                            ' as ticket 0 with no value added or spent.
                            addRow.TicketId = Common.DbHelpers.IntOrDefault(rs("TicketId"), 0)
                            addRow.Cashier = Common.DbHelpers.StringOrDefault(rs("Cashier"), "")
                            addRow.AddValueAmount = Common.DbHelpers.DoubleOrDefault(rs("AddValueAmount"), 0.0)
                            addRow.SaleAmount = Common.DbHelpers.DoubleOrDefault(rs("SaleAmount"), 0.0)


                            rowList.Add(addRow)

                        End While
                        MAx.Dispose()
                        rs.Close()
                        Conn.Close()
                        Conn.Dispose()
                    End Using
                End Using
            End Using


            Return rowList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same mapping and return rules as GiftCardTransactionsReport, only with a different record
    ''' type; which rows count as voids is decided entirely by the sql argument.
    ''' </summary>
    Public Shared Async Function GiftCardTransactionsVoidsReport(sql As String) As Task(Of IEnumerable(Of GiftCardTransactionsVoidsReportInfo))
        Try
            Dim addRow As GiftCardTransactionsVoidsReportInfo
            Dim rowList As New List(Of GiftCardTransactionsVoidsReportInfo)
            Using Conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Conn.Open()
                Using MAx As New SqlClient.SqlCommand(sql, Conn)
                    Using rs As SqlClient.SqlDataReader = Await MAx.ExecuteReaderAsync()
                        While Await rs.ReadAsync()
                            addRow = New GiftCardTransactionsVoidsReportInfo

                            addRow.TransactionId = Common.DbHelpers.IntOrDefault(rs("TransactionId"), 0)
                            addRow.TimeDateStamp = Common.DbHelpers.DateOrDefault(rs("TimeDateStamp"), DateAndTime.Now)
                            addRow.GiftCardStripe = Common.DbHelpers.StringOrDefault(rs("GiftCardStripe"), "")
                            addRow.TicketId = Common.DbHelpers.IntOrDefault(rs("TicketId"), 0)
                            addRow.Cashier = Common.DbHelpers.StringOrDefault(rs("Cashier"), "")
                            addRow.AddValueAmount = Common.DbHelpers.DoubleOrDefault(rs("AddValueAmount"), 0.0)
                            addRow.SaleAmount = Common.DbHelpers.DoubleOrDefault(rs("SaleAmount"), 0.0)


                            rowList.Add(addRow)

                        End While
                        MAx.Dispose()
                        rs.Close()
                        Conn.Close()
                        Conn.Dispose()
                    End Using
                End Using
            End Using


            Return rowList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

#End Region

End Class
