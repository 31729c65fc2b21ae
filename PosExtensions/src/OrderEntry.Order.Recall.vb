' Three shared async queries read ticket and seating data from the POS database. One reads a table
' caption with parameterized SQL; two count tickets through an Entity Framework context. Each
' method catches any exception, logs it and returns a fallback value ("Error" or 0) instead of
' rethrowing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry
    ''' <summary>
    ''' Get Seating Chart Details name from Id
    ''' </summary>
    ''' <param name="seatingChartDetailsId"></param>
    ''' <returns>Task(Of String)</returns>
    Public Shared Async Function GetSeatingChartNameFromId(seatingChartDetailsId As Integer) As Task(Of String)
        Dim retVal = "Error"
        Try
            ' The argument is matched against the SeatingChartId column.
            Dim strSQL = "Select TableCaption From SeatingChartDetails Where SeatingChartId = @SeatingChartId"

            Using connPos As New SqlConnection(ConnectionString.ConnString(False))
                connPos.Open()
                Using cmdPos As New SqlCommand(strSQL, connPos)
                    cmdPos.Parameters.AddWithValue("@SeatingChartId", seatingChartDetailsId)
                    Using readerPos As SqlDataReader = Await cmdPos.ExecuteReaderAsync()
                        ' If several rows match, each pass overwrites retVal, so the last row read
                        ' wins; no rows leaves "Error".
                        While Await readerPos.ReadAsync
                            ' A NULL caption also yields "Error".
                            retVal = If(Not DbHelpers.IsDBNullStd(readerPos("TableCaption")), readerPos("TableCaption"), "Error")
                        End While
                        cmdPos.Dispose()
                        readerPos.Close()
                        connPos.Close()
                        connPos.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "Error"
        End Try
        Return retVal
    End Function

    Public Shared Async Function ScheduledOrderCount() As Task(Of Integer)
        Try
            Using entity = New AppDBContext
                ' The count runs in the database and covers delayed tickets that are neither
                ' archived nor voided.
                Return Await entity.Tickets.Where(Function(x) x.DelayOrder.Value = True AndAlso x.Archived.Value = False AndAlso Not x.Void.Value).CountAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function VoidOrdersCount() As Task(Of Integer)
        Try
            Using entity = New AppDBContext
                ' Unlike ScheduledOrderCount, the delay flag is not checked here.
                Return Await entity.Tickets.Where(Function(x) x.Void.Value = True AndAlso x.Archived.Value = False).CountAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
