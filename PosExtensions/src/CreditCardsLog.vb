' Finds where the credit card log lives and records Datacap transaction log entries in the app
' database. ccLogFileName gets its folder from CCLogFolder, which creates the folder under the
' user's application data when it is absent. Each database method opens its own AppDBContext, logs
' any exception and returns Nothing.
Imports System.Data.Entity
Imports System.IO
Imports LormeTia
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports SettingsHelpers

Public Class CreditCardsLog
    Public Shared Function ccLogFileName() As String
        Try
            Dim logFileName As String = String.Empty
            logFileName = CCLogFolder() & "creditcards.log"
            If File.Exists(logFileName) Then
                Dim len As Integer = CType((New FileInfo(logFileName).Length), Int32)
                ' Over 100000 bytes, the old log is renamed aside so the returned name starts a
                ' new file; year through second are joined without padding or separators.
                If len > 100000 Then
                    'save off large log
                    FileIO.FileSystem.RenameFile(logFileName, logFileName & "." & Year(Now()) & Month(Now()) & Day(Now()) & Hour(Now()) & Minute(Now()) & Second(Now()) & ".bak.log")
                End If
            End If
            Return logFileName
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ccLogFileName")
            Return String.Empty
        End Try
    End Function
    Public Shared Function CCLogFolder() As String
        Try
            Dim logFolder As String = String.Empty
            logFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\CreditCards\"
            ' Left drops the trailing backslash so the directory test and creation use the folder
            ' path itself.
            If Not Directory.Exists(Left(logFolder, Len(logFolder) - 1)) Then
                Directory.CreateDirectory(Left(logFolder, Len(logFolder) - 1))
            End If
            Return logFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CCLogFolder")
            Return String.Empty
        End Try
    End Function
    Public Shared Sub WriteCCLog(ByVal LogEntry As String)
        ' Does nothing for mobile
    End Sub
    Public Shared Async Function AddDatacapTransactionLogEntry(datacapTransactionLogInfo As DatacapTransactionLogInfo) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                db.DatacapTransactionLog.Add(datacapTransactionLogInfo)
                Await db.SaveChangesAsync()
                ' Entity Framework fills a store-generated Id during SaveChangesAsync, so it is
                ' read only after the save.
                Return datacapTransactionLogInfo.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddDatacapTransactionLogEntry")
            ' In a function returning Integer, Nothing becomes 0.
            Return Nothing
        End Try
    End Function
    Public Shared Async Function GetDatacapTransactionLog(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of DatacapTransactionLogInfo))
        Try
            Using db As New AppDBContext
                ' Both date bounds are inclusive.
                Return Await db.DatacapTransactionLog.Where(Function(x) x.TimeStamp >= startDate AndAlso x.TimeStamp <= endDate).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetDatacapTransactionLog")
            Return Nothing
        End Try

    End Function
End Class
