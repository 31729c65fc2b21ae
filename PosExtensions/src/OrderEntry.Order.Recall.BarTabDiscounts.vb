' Reads bar tabs and discount-log entries from SQL Server and maps each row into BarTab or
' DiscountsLog objects. Each function opens its own connection and builds its query by appending
' the integer id. The query passes through DatabaseRoutines.CleanSql, and rows are read
' asynchronously, with every column going through an OrDefault helper with a fallback value.
' GetDiscountsLog awaits DiscountNameFromId once per row, while GetDiscountsLogCustomerReceipt
' gets the print text from a join in its single query. The public functions log any exception and
' return Nothing rather than throwing, so callers must check for Nothing.
Imports LormeTia
Imports System.Linq
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common
Imports Microsoft.VisualBasic

Partial Public Class OrderEntry

    ''' <summary>
    ''' Looks up one tab by BarTabId. If several rows match, each pass of the loop overwrites the
    ''' same object, so the last row wins. When no row matches, a placeholder tab is returned
    ''' instead of Nothing.
    ''' </summary>
    Public Shared Async Function GetBarTab(BarTabId As Integer) As Task(Of BarTab)
        Try

            Dim output As BarTab
            Dim sqlText As String = String.Empty
            Dim dr As SqlDataReader

            output = New BarTab
            sqlText = "Select * From BarTabs Where BarTabId=" & BarTabId.ToString()

            Using sqlConn As New SqlConnection(ConnectionString.ConnString())
                sqlConn.Open()
                Dim Comm As New SqlCommand(DatabaseRoutines.CleanSql(sqlText), sqlConn)
                dr = Await Comm.ExecuteReaderAsync
                If dr.HasRows Then

                    Do While Await dr.ReadAsync
                        With output
                            .BarTabId = IntOrDefault(dr("BarTabId"), 0)
                            .CustomerName = StringOrDefault(dr("CustomerName"), "NO NAME")
                            .PreAuthTransactionId = IntOrDefault(dr("PreAuthTransactionId"), 0)
                            ' These two heights split a row between a warning and a caption. With
                            ' a pre-auth transaction they are 0.5 and 0.5. Without one they are 0
                            ' and 1, so the caption takes the whole row.
                            .PreAuthOverrideWarningRowHeight = If(.PreAuthTransactionId > 0, 0.5, 0)
                            .OverrideButtonCaptionRowHeight = If(.PreAuthTransactionId > 0, 0.5, 1)
                            ' The tab type comes only from the pre-auth id: zero means NameOnly,
                            ' anything else means PreAuth.
                            .BarTabTypeID = If(.PreAuthTransactionId = 0, eBarTabTypeID.NameOnly, eBarTabTypeID.PreAuth)
                            .TimeDateStamp = DateOrDefault(dr("TimeDateStamp"), Now)
                            .TicketId = IntOrDefault(dr("TicketId"), 0)
                            .Amount = DoubleOrDefault(dr("Amount"), 0.00)
                            .BarTabNumber = DoubleOrDefault(dr("BarTabNumber"), 0.00)
                            .Hide = BoolOrDefault(dr("Hide"), False)
                        End With
                    Loop

                Else

                    ' The placeholder matches what a row without a pre-auth would produce. The
                    ' difference is Hide, which is True here, while a read row falls back to
                    ' False.
                    With output
                        .BarTabId = 0
                        .CustomerName = "NO NAME"
                        .PreAuthTransactionId = 0
                        .PreAuthOverrideWarningRowHeight = 0
                        .OverrideButtonCaptionRowHeight = 1
                        .BarTabTypeID = eBarTabTypeID.NameOnly
                        .TimeDateStamp = Now()
                        .TicketId = 0
                        .Amount = 0.00
                        .BarTabNumber = 0.00
                        .Hide = True
                    End With

                End If

                ' The reader is closed before the connection. If an exception skips these lines,
                ' the Using block still disposes the connection.
                dr.Close()
                Comm.Dispose()
                sqlConn.Close()

            End Using

            Return output

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns one DiscountsLog per DiscountsLog row whose TicketId equals orderId. The result is
    ''' an empty list when the order has no discounts and Nothing on any error.
    ''' </summary>
    Public Shared Async Function GetDiscountsLog(orderId As Integer) As System.Threading.Tasks.Task(Of IEnumerable(Of DiscountsLog))
        Try
            Dim output As New List(Of DiscountsLog)
            Dim discountsLogItem As DiscountsLog
            Dim sqlText As String = ""
            Dim dr As SqlDataReader

            sqlText = "Select DiscountLogId, DiscountId, TicketId, TotalItems, TotalAmount, TaxRateId, UserId "
            sqlText = sqlText & "From DiscountsLog Where TicketId=" & orderId

            Using conn As New SqlConnection(ConnectionString.ConnString())
                conn.Open()
                Dim cmd As New SqlCommand(DatabaseRoutines.CleanSql(sqlText), conn)
                dr = Await cmd.ExecuteReaderAsync()

                Do While Await dr.ReadAsync()
                    discountsLogItem = New DiscountsLog
                    With discountsLogItem
                        .DiscountLogId = IntOrDefault(dr("DiscountLogId"), 0)
                        .DiscountId = IntOrDefault(dr("DiscountId"), 0)
                        .TaxRateId = IntOrDefault(dr("TaxRateID"), 0)
                        .TicketId = IntOrDefault(dr("TicketId"), 0)
                        .TotalAmount = DoubleOrDefault(dr("TotalAmount"), 0.00)
                        .TotalItems = IntOrDefault(dr("TotalItems"), 0)
                        .UserId = IntOrDefault(dr("UserId"), 0)
                        ' This awaits a separate query on a new connection while this reader is
                        ' still open. An order with three discounts therefore costs four round
                        ' trips. An exception there is caught by this function's Catch.
                        .PrintText = Await DiscountNameFromId(IntOrDefault(.DiscountId, 0))
                    End With
                    output.Add(discountsLogItem)
                Loop
                dr.Close()
                cmd.Dispose()
                conn.Close()
            End Using

            Return output

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)

            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Returns the PrintText of the discount, or the last one read if several rows match. If no row
    ''' matches, output is never assigned and Nothing is returned. There is no Try here, so errors
    ''' surface in the caller.
    ''' </summary>
    Private Shared Async Function DiscountNameFromId(discountId As Integer) As System.Threading.Tasks.Task(Of String)

        Dim output As String
        Dim sqlText As String = ""
        Dim dr As SqlDataReader

        sqlText = "Select PrintText From Discounts Where DiscountId=" & discountId

        Using sqlConn As New SqlConnection(ConnectionString.ConnString())
            sqlConn.Open()
            Dim sqlComm As New SqlCommand(DatabaseRoutines.CleanSql(sqlText), sqlConn)
            dr = Await sqlComm.ExecuteReaderAsync
            If dr.HasRows Then
                Do While Await dr.ReadAsync
                    With dr
                        output = .Item("PrintText")
                    End With
                Loop
            End If
            dr.Close()
            sqlComm.Dispose()
            sqlConn.Close()
        End Using

        Return output

    End Function

    ''' <summary>
    ''' Fills the same fields as GetDiscountsLog but takes PrintText from a join in a single query,
    ''' avoiding one lookup per discount. The result is an empty list when nothing matches and
    ''' Nothing on error.
    ''' </summary>
    Public Shared Async Function GetDiscountsLogCustomerReceipt(orderId As Integer) As System.Threading.Tasks.Task(Of IEnumerable(Of DiscountsLog))

        Try
            Dim output As List(Of DiscountsLog)
            Dim tableItem As DiscountsLog
            Dim sqlText As String
            Dim dr As SqlDataReader
            output = New List(Of DiscountsLog)

            sqlText = "Select Discounts.DiscountName, Discounts.PrintText, DiscountsLog.* From DiscountsLog "
            ' The left join keeps log rows whose DiscountId has no Discounts row. For those rows
            ' PrintText comes back null and is handed to StringOrDefault.
            sqlText = sqlText & "Left Join Discounts ON DiscountsLog.DiscountId = Discounts.DiscountId Where TicketId = " & orderId
            Using sqlConn As New SqlConnection(ConnectionString.ConnString())
                sqlConn.Open()
                Dim sqlComm As New SqlCommand(DatabaseRoutines.CleanSql(sqlText), sqlConn)
                dr = Await sqlComm.ExecuteReaderAsync

                Do While Await dr.ReadAsync
                    tableItem = New DiscountsLog
                    With dr
                        tableItem.DiscountLogId = IntOrDefault(.Item("DiscountLogId"), 0)
                        tableItem.DiscountId = IntOrDefault(.Item("DiscountId"), 0)
                        tableItem.TaxRateId = IntOrDefault(.Item("TaxRateID"), 0)
                        tableItem.TicketId = IntOrDefault(.Item("TicketId"), 0)
                        tableItem.TotalAmount = DoubleOrDefault(.Item("TotalAmount"), 0.00)
                        tableItem.TotalItems = IntOrDefault(.Item("TotalItems"), 0)
                        tableItem.UserId = IntOrDefault(.Item("UserId"), 0)
                        tableItem.PrintText = StringOrDefault(.Item("PrintText"), 0)
                    End With
                    output.Add(tableItem)
                Loop
                dr.Close()
                sqlComm.Dispose()
                sqlConn.Close()
            End Using

            Return output

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)

            Return Nothing

        End Try

    End Function

End Class
