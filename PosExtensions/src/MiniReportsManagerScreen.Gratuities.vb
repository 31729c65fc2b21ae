' Builds two plain-text gratuity reports from tickets that are neither void nor archived, each
' returned as a MiniReportInfo holding the report text and the SQL used. Each report first reads
' the users who have gratuities on one connection. For each such user it then runs a parameterised
' detail query on a second connection, because the user reader stays open on the first. Lines are
' laid out through MiniReportFormat and labels go through _translations. On any exception the
' error is logged and Nothing is returned.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class MiniReportsManagerScreen

#Region "Gratuities"

    ''' <summary>
    ''' Shows all workers and total gratuities with breakdown 
    ''' of the total mandatory gratuities in the current shift
    ''' </summary>    
    Public Async Function MandatoryGratuities() As Threading.Tasks.Task(Of MiniReportInfo)
        ' Declared outside the Try so the Catch block can dispose whichever connections were
        ' already created.
        Dim ConGrat As SqlClient.SqlConnection = Nothing
        Dim ConTickets As SqlClient.SqlConnection = Nothing
        Try
            ' Created here rather than left as Nothing so that SQLCmd.Dispose after the loop still
            ' has an object when no user has a gratuity.
            Dim SQLCmd As New SqlClient.SqlCommand
            Dim GratCmd As SqlClient.SqlCommand
            Dim ReadGrat As SqlClient.SqlDataReader
            Dim ReadTickets As SqlClient.SqlDataReader
            Dim RptText As String
            Dim GratSql As String
            Dim TicketsSql As String
            Dim CntTickets As Integer
            Dim TotalGratuity As Double
            Dim AllTotalGratuity As Double

            RptText = String.Empty
            AllTotalGratuity = 0
            TotalGratuity = 0
            TicketsSql = String.Empty

            ' Gratuity comes from the ticket-level GratuityAmount, and DISTINCT gives one row per
            ' user.
            GratSql = "SELECT DISTINCT UserId From Tickets Where GratuityAmount > 0 And Void = 0 And Archived = 0"

            ConGrat = New SqlClient.SqlConnection(ConnectionString.ConnString(False))

            ConGrat.Open()

            ConTickets = New SqlClient.SqlConnection(ConnectionString.ConnString(False))

            ConTickets.Open()
            GratCmd = New SqlClient.SqlCommand(GratSql, ConGrat)
            ReadGrat = Await GratCmd.ExecuteReaderAsync()

            ' One pass per user; the ticket reader opened inside must be closed before the next
            ' pass, since ConTickets can hold only one open reader.
            Do While ReadGrat.Read()

                TicketsSql = "SELECT TicketId, GratuityAmount, UserId From Tickets Where GratuityAmount > 0 And Void = 0 And Archived = 0 " & _
                        " And UserId = @UserId"

                SQLCmd = New SqlClient.SqlCommand(TicketsSql, ConTickets)
                SQLCmd.Parameters.AddWithValue("@UserId", ReadGrat("UserId"))

                ReadTickets = Await SQLCmd.ExecuteReaderAsync()

                If ReadTickets.HasRows Then

                    ' Reset per user; it numbers each ticket line and makes the user's name print
                    ' once, above their first ticket.
                    CntTickets = 0

                    Do While ReadTickets.Read()

                        CntTickets += 1

                        If CntTickets = 1 Then
                            ' The user's full name is centred on a 40-character line.
                            RptText = RptText & MiniReportFormat.CenterLineRpt(Await MiscUtilities.UserFullName(ReadTickets("UserId")), 40) & vbCrLf

                        End If

                        RptText = RptText & MiniReportFormat. _
                            ExpandLineRpt("   (" & CntTickets.ToString & ") " & Await _translations.TranStr(eScreenID.Order, "ORDER") & " " & ReadTickets("TicketId"),
                            FormatNumber(ReadTickets("GratuityAmount"), 2)) & vbCrLf
                        ' Accumulates this user's subtotal, which is added to the grand total and
                        ' reset after the ticket loop.
                        TotalGratuity += ReadTickets("GratuityAmount")

                    Loop

                    RptText = RptText & MiniReportFormat.
                                       ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.Order, "TOTAL") & " (" & CntTickets.ToString & "):  " _
                                        & FormatNumber(TotalGratuity, 2)) & vbCrLf
                End If

                ' Example: one user with tickets of 10.00 and 5.50 gives a subtotal of 15.50, and
                ' a second user with 4.00 brings the grand total to 19.50.
                AllTotalGratuity = AllTotalGratuity + TotalGratuity
                TotalGratuity = 0
                ReadTickets.Close()

            Loop

            ' The all-employees line is written only when some gratuity was found, so with no
            ' matching tickets the report text stays empty.
            If AllTotalGratuity > 0 Then

                RptText = RptText & MiniReportFormat.DashedLineRpt() & vbCrLf
                RptText = RptText & MiniReportFormat.
                                    ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.Order, "ALL EMPLOYEES") & ":  " &
                                    FormatCurrency(AllTotalGratuity)) & vbCrLf & vbCrLf
            End If

            ReadGrat.Close()
            GratCmd.Dispose()
            ConGrat.Close()
            ConGrat.Dispose()
            SQLCmd.Dispose()
            ConTickets.Close()
            ConTickets.Dispose()

            ' Sql joins the user query with the per-user ticket query; TicketsSql is still empty
            ' when no user row was read.
            Return New MiniReportInfo With {.Sql = GratSql & vbCrLf & TicketsSql, .ReportText = RptText}

        Catch ex As Exception
            ' Callers receive Nothing rather than a partial report when any step fails.
            ErrorLog.WriteErrorLog(ex)
            If ConGrat IsNot Nothing Then ConGrat.Dispose()
            If ConTickets IsNot Nothing Then ConTickets.Dispose()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows all workers and total gratuities with breakdown 
    ''' of the non-cash gratuities in the current shift
    ''' </summary>    
    Public Async Function NonCashGratuitiesDetailReport() As Threading.Tasks.Task(Of MiniReportInfo)
        Dim ConGrat As SqlClient.SqlConnection = Nothing
        Dim ConTickets As SqlClient.SqlConnection = Nothing
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            Dim ReadGrat As SqlClient.SqlDataReader
            Dim ReadTickets As SqlClient.SqlDataReader
            Dim RptText As String
            Dim GratSql As String
            Dim TotalGratuity As Double

            RptText = String.Empty

            ' Unlike the first report, gratuity here comes from Transactions rows, and both the
            ' ticket and the transaction must be unvoided and unarchived; GROUP BY yields one row
            ' per user.
            GratSql = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId WHERE "
            GratSql = GratSql & "(((Transactions.GratuityAmount)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) "
            GratSql = GratSql & "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"

            ConGrat = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            ConGrat.Open()

            Dim GratCmd As New SqlClient.SqlCommand(GratSql, ConGrat)

            ConTickets = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            ConTickets.Open()

            ' Built before the loop so the Dispose after it has an object even when there are no
            ' users; each user pass replaces it with a new command.
            SQLCmd = New SqlClient.SqlCommand(GratSql, ConTickets)

            ReadGrat = Await GratCmd.ExecuteReaderAsync

            If ReadGrat.HasRows Then

                Do While Await ReadGrat.ReadAsync()

                    ' GratSql is overwritten with the detail query, so the returned Sql shows the
                    ' user query only when no user row was read.
                    GratSql = "SELECT TransactionTypes.TransactionType, Tickets.UserId, Transactions.GratuityAmount, Transactions.TicketId "
                    GratSql &= "FROM TransactionTypes INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) "
                    GratSql &= "ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                    GratSql &= "WHERE (((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) And ((Transactions.Void)=0) "
                    GratSql &= "And ((Tickets.UserId)= @UserId) And ((Transactions.GratuityAmount)>0))"

                    SQLCmd = New SqlClient.SqlCommand(GratSql, ConTickets)
                    SQLCmd.Parameters.AddWithValue("@UserId", ReadGrat("UserId"))
                    ReadTickets = Await SQLCmd.ExecuteReaderAsync()

                    If ReadTickets.HasRows Then

                        ' The header comes from the outer reader because it names the user, not a
                        ' transaction: the name in upper case on the left and the user number on
                        ' the right.
                        Dim User = Await MiscUtilities.UserFullNameFirstLast(ReadGrat("UserId"))
                        RptText = RptText & MiniReportFormat.ExpandLineRpt( _
                            "  " & UCase(User), "USER #" & ReadGrat("UserId")) & vbCrLf
                        ' Reset per user so each TOTAL line covers only that user's transactions.
                        TotalGratuity = 0

                        Do While ReadTickets.Read()

                            ' One line per gratuity transaction, with the transaction type passed
                            ' through translation, so a ticket with several such transactions
                            ' appears several times.
                            RptText = RptText & MiniReportFormat. _
                                ExpandLineRpt("    " & UCase(Await _translations.TranStr(eScreenID.Order, "Order") & " " & ReadTickets("TicketId") & " - " & Await _translations.TranStr(eScreenID.Order, ReadTickets("TransactionType"))),
                                FormatCurrency(ReadTickets("GratuityAmount"))) & vbCrLf
                            TotalGratuity = TotalGratuity + ReadTickets("GratuityAmount")

                        Loop
                        RptText = RptText & MiniReportFormat. _
                            ExpandLineRpt(String.Empty, Await _translations.TranStr(eScreenID.Order, "TOTAL") & ": " & FormatCurrency(TotalGratuity)) & vbCrLf & vbCrLf
                    End If
                    ' Closed on every pass, including when it has no rows, so ConTickets is free
                    ' for the next user's reader.
                    ReadTickets.Close()

                Loop
            End If

            ReadGrat.Close()
            GratCmd.Dispose()
            ConGrat.Close()
            ConGrat.Dispose()
            SQLCmd.Dispose()
            ConTickets.Close()
            ConTickets.Dispose()
            ' Trailing line breaks are added even when the report has no user sections.
            RptText = RptText & vbCr & vbCrLf

            Return New MiniReportInfo With {.Sql = GratSql, .ReportText = RptText}

        Catch ex As Exception
            ' As in the first report, a failure yields Nothing after logging and disposing the
            ' open connections.
            ErrorLog.WriteErrorLog(ex)
            If ConGrat IsNot Nothing Then ConGrat.Dispose()
            If ConTickets IsNot Nothing Then ConTickets.Dispose()
            Return Nothing
        End Try
    End Function

#End Region

End Class
