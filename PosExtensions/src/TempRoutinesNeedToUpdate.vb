' Looks up single values from the database by id: the seating chart of a ticket, the text of a
' void reason, and the refund reason that a refund points to through its reason id. Each lookup
' opens its own connection, runs one parameterized query and reads every returned row. It keeps
' the last non-null value it sees. Any exception is logged and turned into a default of 0 or an
' empty string. All of this code is compiled only when the STDLIB symbol is defined.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common

Public Module TempRoutinesNeedToUpdate

#Region "Temp Funcitons moved Common StdLib only"
#If STDLIB Then

    Public Function GetPrinterCodePage(ByVal bParam As Boolean) As Integer
        'moved from PrintingHelpers

    End Function

    ''' <summary>
    ''' The result is 0 when no ticket matches, when SeatingChartId is null, and when the query
    ''' throws, so callers cannot tell these cases apart.
    ''' </summary>
    Public Async Function GetSeatingChartId(ByVal orderId As Integer) As Task(Of Integer)
        'moved from SeatingFunctions
        'causes a circular reference
        Try
            Dim sql As String = "SELECT SeatingChartId From Tickets Where TicketId = @TicketId"
            Dim sd As SqlDataReader
            Dim cmd As SqlCommand
            Using sqlConn As New SqlConnection(ConnectionString.ConnString)
                ' Starting at 0 makes a missing or null value come back as 0.
                Dim seatingChartId As Integer = 0
                sqlConn.Open()
                cmd = New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@TicketId", orderId)
                sd = Await cmd.ExecuteReaderAsync
                ' If several rows match, a later non-null value overwrites an earlier one.
                While Await sd.ReadAsync
                    If DbHelpers.IsDBNullStd(sd("SeatingChartId")) = False Then seatingChartId = CInt(sd("SeatingChartId"))
                End While
                cmd.Dispose()
                sd.Close()
                sqlConn.Close()
                sqlConn.Dispose()
                ' Returning inside Using still disposes the connection on exit, so the explicit
                ' calls above only repeat that cleanup.
                Return seatingChartId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string for an unknown id, a null VoidReason, or a failed query.
    ''' </summary>
    Public Async Function VoidReasonFromId(ByVal voidReasonId As Integer) As Task(Of String)
        'Moved from GenOptions
        Dim reason As String = String.Empty
        Try
            Dim sql As String = "Select VoidReason From VoidReasons Where VoidReasonId = @VoidReasonId"
            Dim sd As SqlDataReader
            Dim cmd As SqlCommand
            Using sqlConn As New SqlConnection(ConnectionString.ConnString)
                sqlConn.Open()
                cmd = New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@VoidReasonId", voidReasonId)
                sd = Await cmd.ExecuteReaderAsync
                While Await sd.ReadAsync
                    If DbHelpers.IsDBNullStd(sd("VoidReason")) = False Then reason = CStr(sd("VoidReason"))
                End While
                cmd.Dispose()
                sd.Close()
                sqlConn.Close()
                sqlConn.Dispose()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
        Return reason
    End Function

    Public Async Function RefundReasonFromRefundId(ByVal refundId As Integer) As Task(Of String)
        'moved from RefundFunctions
        Dim refundReason As String = String.Empty
        ' Because of the inner join, a refund whose RefundReasonId has no RefundReasons row gives
        ' an empty string, just as a missing refund does.
        Dim sql As String = "Select RefundReasons.RefundReason From Refunds Inner Join RefundReasons "
        sql &= "On Refunds.RefundReasonId = RefundReasons.RefundReasonId Where Refunds.RefundId = @RefundId"
        Try
            Dim sd As SqlDataReader
            Dim cmd As SqlCommand
            Using sqlConn As New SqlConnection(ConnectionString.ConnString)
                sqlConn.Open()
                cmd = New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@RefundId", refundId)
                sd = Await cmd.ExecuteReaderAsync
                While Await sd.ReadAsync
                    If DbHelpers.IsDBNullStd(sd("RefundReason")) = False Then refundReason = CStr(sd("RefundReason"))
                End While
                cmd.Dispose()
                sd.Close()
                sqlConn.Close()
                sqlConn.Dispose()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A logged failure looks the same to the caller as a refund with no reason.
            Return String.Empty
        End Try
        Return refundReason
    End Function

#End If
#End Region

End Module
