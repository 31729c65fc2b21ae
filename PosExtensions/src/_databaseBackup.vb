' Reads database backup settings from the Database section of stored settings and turns them into
' typed values. Each function falls back to a default when its value is missing, non-numeric or
' unreadable. The functions are independent, and each logs any error it catches.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Public Class _databaseBackup
    Public Shared Function DBBackupMethod() As eDBBackupMethod
        Try
            Dim retValue As String = String.Empty
            retValue = RegRead("Database", "DatabaseBackupMethod")
            If IsNumeric(retValue) Then
                ' Select Case compares the text numerically: "1" gives endofday, "2" gives
                ' drawerreset, and any other number, such as "3", gives none.
                Select Case retValue
                    Case 1
                        Return eDBBackupMethod.endofday
                    Case 2
                        Return eDBBackupMethod.drawerreset
                    Case Else
                        Return eDBBackupMethod.none
                End Select
            Else
                Return eDBBackupMethod.none
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
            Return eDBBackupMethod.none
        End Try
    End Function
    Public Shared Function DBBackupScheduledInterval() As Integer
        Try
            Dim retValue As String = String.Empty
            retValue = RegRead("Database", "DatabaseBackupScheduleInterval")
            If IsNumeric(retValue) Then
                Return retValue
            Else
                Return 720
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 720
        End Try
    End Function
    Public Shared Function GetBackupAgeMinutes() As Integer
        Try
            Dim retValue As String = String.Empty
            ' Passing through ToLongDateString keeps only the date, so the age counts from
            ' midnight of the recorded day. A backup at 15:00 yesterday checked at 09:00 today
            ' gives 1980 minutes.
            Dim lastBackup As Date = CDate(RegRead("Database", "LastBackupDateTime")).ToLongDateString
            Return DateDiff("n", lastBackup, Now)
        Catch ex As Exception
            WriteErrorLog(ex)
            ' An unreadable or missing date yields 720, the same value that
            ' DBBackupScheduledInterval uses as its default.
            Return 720
        End Try
    End Function
    Public Shared Function LastDBBackupPath() As String
        Try
            Dim retValue As String = String.Empty
            retValue = RegRead("Database", "LastBackupPath")
            Return retValue
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
End Class
