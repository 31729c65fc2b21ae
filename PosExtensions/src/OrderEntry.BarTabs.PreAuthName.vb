' Shared async helpers on OrderEntry that read and change bar-tab data in the database. Reads open
' their own connection from ConnectionString.ConnString(False), build the SQL by appending the
' integer id, and scan rows with an async reader, while writes go through mAdo.SqlExecuteAsync.
' Every method catches its own exceptions, logs them with ErrorLog.WriteErrorLog, and returns
' False, an empty string or nothing. A caller therefore cannot tell a failed query from a negative
' answer. CancelBarTab runs three statements in a fixed order, all keyed by ticket id.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports System.Threading.Tasks

Partial Public Class OrderEntry

    ''' <summary>
    ''' Matches on the bar tab id and transaction type 4, and returns True at the first row whose
    ''' BarTabId is positive. For example, id 17 with such a row gives True. Id 0 can match rows,
    ''' but 0 &gt; 0 fails, so the result stays False.
    ''' </summary>
    Public Shared Async Function BarTabPreAuthExists(ByVal BarTabId As Integer) As Task(Of Boolean)

        'Check the database for a pre-auth associated with this bartab.
        Try

            Dim Sql As String
            Dim Result As Boolean = False

            Sql = "Select BarTabId From CreditCardTransactions Where TransactionTypeId = 4 And BarTabId = " & BarTabId.ToString

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cm As New SqlCommand(Sql, cn)
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync
                        Do While Await dr.ReadAsync
                            If dr("BarTabId") > 0 Then
                                Result = True
                                ' One positive row settles the answer, so the remaining rows are
                                ' not read.
                                Exit Do
                            End If
                        Loop
                        cm.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return Result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Doubling each single quote keeps the name inside the SQL string literal, so "Joe's" is sent
    ''' as 'Joe''s'. A failure is only logged, and the caller gets no sign of it.
    ''' </summary>
    Public Shared Async Function BarTabUpdateName(ByVal barTabId As Integer, ByVal barTabName As String) As Task

        Try

            Await mAdo.SqlExecuteAsync("Update BarTabs Set CustomerName = '" & Replace(barTabName, "'", "''") & "' Where BarTabId = " & barTabId.ToString)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' No matching row leaves the result as String.Empty. If several rows match, each read
    ''' overwrites the result, so the last row read wins.
    ''' </summary>
    Public Shared Async Function GetBarTabName(ByVal barTabId As Integer) As Task(Of String)

        Try

            Dim Sql As String
            Dim Result As String = String.Empty

            Sql = "SELECT CustomerName From BarTabs Where BarTabId = " & barTabId
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cm As New SqlCommand(Sql, cn)
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync
                        Do While Await dr.ReadAsync
                            ' String.Empty is the fallback handed to DbHelpers.StringOrDefault for
                            ' this column.
                            Result = DbHelpers.StringOrDefault(dr("CustomerName"), String.Empty)
                        Loop
                        cm.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return Result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Looks the tab up by ticket id, not by bar tab id. A ticket with no bar-tab row yields False.
    ''' </summary>
    Public Shared Async Function IsPreAuthBarTab(ByVal orderId As Integer) As Task(Of Boolean)

        Try

            Dim Sql As String = String.Empty
            Dim Result As Boolean = False

            Sql = "Select Top 1 PreAuthTransactionId From BarTabs Where TicketId = " & orderId.ToString & " Order By TicketId Desc"

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cm As New SqlCommand(Sql, cn)
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync
                        Do While Await dr.ReadAsync
                            ' A value mapped to 0 by IntOrDefault counts as no pre-auth. For
                            ' example, 352 gives True and 0 gives False.
                            Dim val As Integer = DbHelpers.IntOrDefault(dr("PreAuthTransactionId"), 0)
                            Result = (val > 0)
                        Loop
                        cm.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return Result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The card transactions are detached before the bar tab row is deleted, so they survive
    ''' without a link to a tab. The method returns True only if all three statements finish. If a
    ''' later one throws, the earlier changes stay applied and it returns False.
    ''' </summary>
    Public Shared Async Function CancelBarTab(ByVal orderId As Integer) As Task(Of Boolean)

        Try

            'First, clear the credit card transaction
            'We are intentionally not deleting the transaction, as it contains important data that could be
            'required later. The credit card transaction stores that information. Itemization is not as
            'important, at this point the most important thing is that the money was taken through the 
            'correct merchant account. This is essential for chargebacks.
            Dim Sql As String = String.Empty
            Sql = "Update CreditCardTransactions Set BarTabId = 0 Where TicketId =" & orderId
            Await mAdo.SqlExecuteAsync(Sql)

            'Now delete the bar tab from the bar tabs table.
            Sql = "Delete From BarTabs Where TicketId = " & orderId
            Await mAdo.SqlExecuteAsync(Sql)

            'Now update the ticket.
            Sql = "Update Tickets Set OrderTypeId = 2, BarTabId = 0 Where TicketId =" & orderId
            Await mAdo.SqlExecuteAsync(Sql)

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

End Class
