' Reads two lookup tables from SQL Server: the choices of web-order ready times and the web-order
' statuses. Each table is returned as a list sorted by ButtonPosition. Both functions follow the
' same path: open a fresh connection from ConnString(False), read the rows asynchronously, skip
' any row without a description, and replace other null columns with defaults. No state is shared
' between calls. On any exception the error is logged and Nothing is returned, so callers must
' treat Nothing as a failure, which is different from an empty list.
Imports PosExtensions.Common.DbHelpers
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Public Class _webOrderStatus
    Public Shared Async Function WebOrderReadyTimeList() As Task(Of IEnumerable(Of WebOrderReadyTime))
        Try
            Dim sql As String = String.Empty
            Dim myWebOrderReadyTimeList As New List(Of WebOrderReadyTime)

            ' Sorting by ButtonPosition makes the list order match the button layout. In SQL
            ' Server, null positions sort first and are then stored as 0 below.
            sql = "Select WebOrderReadyTimeId, WebOrderReadyTimeDesc, MinutesOffset, " &
            "ButtonPosition From WebOrderReadyTime Order By ButtonPosition Asc"

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Dim sqlCmd As New SqlCommand(sql, connection)
                Using sdr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
                    While Await sdr.ReadAsync()
                        ' A row with a null description is dropped entirely, so a table whose
                        ' descriptions are all null gives an empty list rather than Nothing.
                        If Not IsDBNullStd(sdr("WebOrderReadyTimeDesc")) Then
                            Dim myWebOrderReadyTime As New WebOrderReadyTime
                            ' The Id is not checked for null, so a null Id makes the conversion
                            ' fail. That sends control to the Catch and discards every row already
                            ' read.
                            myWebOrderReadyTime.WebOrderReadyTimeId = sdr("WebOrderReadyTimeId")
                            myWebOrderReadyTime.WebOrderReadyTimeDesc = If(Not IsDBNullStd(sdr("WebOrderReadyTimeDesc")), sdr("WebOrderReadyTimeDesc"), "ERROR")
                            ' A null offset becomes 0 minutes.
                            myWebOrderReadyTime.MinutesOffset = If(Not IsDBNullStd(sdr("MinutesOffset")), sdr("MinutesOffset"), 0)
                            myWebOrderReadyTime.ButtonPosition = If(Not IsDBNullStd(sdr("ButtonPosition")), sdr("ButtonPosition"), 0)
                            myWebOrderReadyTimeList.Add(myWebOrderReadyTime)
                        End If
                    End While
                    sqlCmd.Dispose()
                    sdr.Close()
                    connection.Close()
                    connection.Dispose()
                End Using
            End Using
            Return myWebOrderReadyTimeList
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' Nothing, not an empty list, is how callers can tell that the read failed.
            Return Nothing
        End Try
    End Function
    Public Shared Async Function WebOrderStatusList() As Task(Of IEnumerable(Of WebOrderStatus))
        Try
            Dim sql As String = String.Empty
            Dim myWebOrderStatusList As New List(Of WebOrderStatus)

            sql = "Select WebOrderStatusId, WebOrderStatusDesc, SendEmail, SendSMS, " &
            "CheckIn, ButtonPosition From WebOrderStatus Order By ButtonPosition Asc"

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Dim sqlCmd As New SqlCommand(sql, connection)
                Using sdr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
                    While Await sdr.ReadAsync()
                        ' The same rule applies here: a status without a description never reaches
                        ' the list.
                        If Not IsDBNullStd(sdr("WebOrderStatusDesc")) Then
                            Dim myWebOrderStatus As New WebOrderStatus
                            myWebOrderStatus.WebOrderStatusId = sdr("WebOrderStatusId")
                            myWebOrderStatus.WebOrderStatusDesc = If(Not IsDBNullStd(sdr("WebOrderStatusDesc")), sdr("WebOrderStatusDesc"), "ERROR")
                            ' A null flag becomes False, so that status sends no email or SMS and
                            ' is not treated as a check-in.
                            myWebOrderStatus.SendEmail = If(Not IsDBNullStd(sdr("SendEmail")), sdr("SendEmail"), False)
                            myWebOrderStatus.SendSMS = If(Not IsDBNullStd(sdr("SendSMS")), sdr("SendSMS"), False)
                            myWebOrderStatus.CheckIn = If(Not IsDBNullStd(sdr("CheckIn")), sdr("CheckIn"), False)
                            myWebOrderStatus.ButtonPosition = If(Not IsDBNullStd(sdr("ButtonPosition")), sdr("ButtonPosition"), 0)
                            myWebOrderStatusList.Add(myWebOrderStatus)
                        End If
                    End While
                    sqlCmd.Dispose()
                    sdr.Close()
                    connection.Close()
                    connection.Dispose()
                End Using
            End Using
            Return myWebOrderStatusList
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' The failure result is Nothing, matching WebOrderReadyTimeList.
            Return Nothing
        End Try
    End Function
End Class
