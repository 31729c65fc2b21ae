' Serves time-clock lookups against the TimeSheet table and returns the driver liability report as
' text. Two lookups use the AppDBContext entity context, and one runs a parameterized SqlCommand
' on ConnectionString.ConnString(False). Each shared method opens and disposes its own connection
' or context, so the methods share no state and can be called in any order. Each method catches
' its exceptions, writes them to ErrorLog and returns a fallback value instead of throwing.
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports SettingsHelpers
Imports System.Drawing.Printing
Imports System.IO.Ports

Namespace TimeClock
    Partial Public Class TimeClock


        ''' <summary>
        ''' Returns the ThirdPartyId of the time sheet with this id. It returns Nothing when no row
        ''' matches, and also when the query fails, because the Catch logs the error without
        ''' returning a value.
        ''' </summary>
        Public Shared Async Function GetTimeSheetThirdPartyId(ByVal timeSheetId As Integer) As Task(Of String)
            Try

                Using _db As New AppDBContext

                    Dim r = Await _db.TimeSheet.Where(Function(x) x.TimeSheetID = timeSheetId).Select(Function(x) x.ThirdPartyId).FirstOrDefaultAsync
                    Return r
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function
        Public Shared Async Function UserClockInDateTime(ByVal userId As Integer) As Task(Of Date)
            Try
                ' This is the default result. If the user has no shift whose ShiftEnd is null, the
                ' current time comes back as the clock-in time.
                Dim now As Date = Microsoft.VisualBasic.DateAndTime.Now
                Dim str As String = "Select ShiftStart From TimeSheet Where ShiftEnd Is Null And UserId = @UserId"
                Using myConn As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                    myConn.Open()
                    Using myComm As SqlCommand = New SqlCommand(str, myConn)
                        myComm.Parameters.AddWithValue("@UserId", userId)
                        Using dr As SqlDataReader = Await myComm.ExecuteReaderAsync
                            ' Each row overwrites now, so with several open shifts the last row
                            ' read wins. The query has no ORDER BY, so which row that is depends
                            ' on the order the server returns.
                            Do While Await dr.ReadAsync
                                now = Convert.ToDateTime(dr("ShiftStart"))
                            Loop
                            myComm.Dispose()
                            dr.Close()
                            myConn.Close()
                            myConn.Dispose()
                            Return now
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' Errors also yield the current time, so callers cannot tell a failed lookup from
                ' a fresh clock-in.
                Return Microsoft.VisualBasic.DateAndTime.Now
            End Try
        End Function
        Public Shared Async Function TimeSheetEntriesExist(ByVal permissionId As Integer) As Task(Of Boolean)
            Try
                Using _context As New AppDBContext
                    ' Counts every row for the permission. For example, 0 rows gives False and 3
                    ' rows gives True.
                    Dim c = Await _context.TimeSheet.Where(Function(x) x.PermissionId = permissionId).CountAsync

                    Return c > 0
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' A failed count reports True, so callers act as if entries exist.
                Return True
            End Try
        End Function

        Public Shared Async Function DriverLiabilityReport(ByVal userId As Integer, ByVal vatTax As Boolean, ByVal miniReportHeaderText As MiniReportHeaderText) As Task(Of String)

            Try
                Dim dll As New DriverLiabilityReport
                Dim d = Await dll.DriverLiabilityReportInfo(userId, vatTax, miniReportHeaderText)
                ' Only the Report text is passed back. Any failure yields the literal "Error"
                ' instead.
                Return d.Report
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return "Error"
            End Try

        End Function
    End Class
End Namespace
