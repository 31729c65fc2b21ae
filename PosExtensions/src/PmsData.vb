' Records a hotel room charge for an order and returns its new identifier. The PMS sent and
' response texts have their spaces swapped for marker strings, and every value is built into one
' Insert run through mAdo. A separate connection then reads back the highest RoomChargeId for the
' same user and terminal. A result of 0 means that query found no row or an exception was caught
' and logged.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Public Class PmsData
    Public Shared Async Function RoomChargeInsertAndReturnId(orderId As Integer, roomNumber As String, folio As String, folioNumber As Integer, amount As Double, gratuityAmount As Double, pmsResponse As String, pmsSent As String, userId As Integer, posStationId As Integer) As Task(Of Integer)
        Try
            Dim RoomChargeId As Integer = 0
            ' Four-space runs are replaced before three-space runs and single spaces, so a shorter
            ' pattern never splits a longer run; for example, five spaces become the four-space
            ' marker followed by the single-space marker.
            pmsResponse = pmsResponse.Replace("    ", "YYYYY")
            pmsSent = pmsSent.Replace("    ", "XXXXX")
            pmsResponse = pmsResponse.Replace("   ", "7AE114D")
            pmsSent = pmsSent.Replace("   ", "8FB7C22")
            pmsResponse = pmsResponse.Replace(" ", "4132")
            pmsSent = pmsSent.Replace(" ", "5143")
            Dim sqlString As String = "Insert Into RoomCharges(TicketId, RoomNum, Folio, FolioNumber, TxAmount, GratuityAmount, TimeDateStamp, "
            sqlString &= "PMSResponse, PMSSent, TerminalId, UserId, Void, Archived) Values ("
            ' Str writes the Double amounts with a period as the decimal separator whatever the
            ' locale, and text values have single quotes doubled so they stay within their
            ' literals.
            sqlString &= orderId.ToString & ", " &
                        "'" & roomNumber.ToString.Replace("'", "''") & "', " &
                        "'" & folio.ToString.Replace("'", "''") & "', " &
                        folioNumber.ToString & ", " &
                        Str(amount) & ", " &
                        Str(gratuityAmount) & ", " &
                        "GetDate(), " &
                        "'" & pmsResponse.Replace("'", "''") & "', " &
                        "'" & pmsSent.Replace("'", "''") & "', " &
                        posStationId.ToString & ", " &
                        userId.ToString & ", " &
                        "0, " & "0)"
            Await mAdo.SqlExecuteAsync(sqlString)
            ' The newest row for this user and terminal is taken as the one just inserted.
            sqlString = "Select Top 1 RoomChargeId From RoomCharges Where UserId = " & userId.ToString & " And TerminalId = " & posStationId.ToString & " Order By RoomChargeId Desc"
            Using connection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                connection.Open()
                Dim cmd2 As New SqlCommand(sqlString, connection)
                Dim myReader2 As SqlDataReader = Await cmd2.ExecuteReaderAsync
                While Await myReader2.ReadAsync
                    RoomChargeId = Convert.ToInt32(myReader2.Item("RoomChargeId"))
                End While
                cmd2.Dispose() 'clean up
                myReader2.Close()
                connection.Close()
                connection.Dispose() 'clean up
            End Using
            Return RoomChargeId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
