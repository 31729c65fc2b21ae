Imports LormeTia.Enums
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Public Class _pmsLog

    'Returns the full path to the PMS log file, renaming the old log file if nessesary
    Public Shared Function pmsLogFileName() As String
        ' An empty return makes the caller's FileStream open fail, so that entry is lost and only
        ' the error is logged.
        Try
            Dim pmsLogFile As String = String.Empty

            'build log file path
            pmsLogFile = pmsLogFolder() & "pms.log"

            ' A log over 100000 bytes is renamed with a timestamp suffix, but the same path is
            ' still returned, so the next write starts a new file.
            If System.IO.File.Exists(pmsLogFile) Then    'check if log file exists
                'archive log file
                If (New IO.FileInfo(pmsLogFile)).Length > 100000 Then
                    'rename file
                    FileIO.FileSystem.RenameFile(pmsLogFile, pmsLogFile & "." & Year(Now) & Month(Now) & Day(Now) & Hour(Now) & Minute(Now) & Second(Now) & ".bak.log")
                End If
                'leave log file alone and use it
            End If

            Return pmsLogFile
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    'Returns the full path to the PMS log folder, creating the directory if nessesary
    Public Shared Function pmsLogFolder() As String
        Try
            Dim pmsLogFilePath As String = String.Empty

            'build log folder path
            pmsLogFilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\HotelInterface\"

            ' The built path ends in a backslash, which is trimmed for the directory check and
            ' create; callers append the file name straight onto the returned path.
            If Not System.IO.Directory.Exists(Left(pmsLogFilePath, Len(pmsLogFilePath) - 1)) Then  'if the path doesnt exist, create it
                System.IO.Directory.CreateDirectory(Left(pmsLogFilePath, Len(pmsLogFilePath) - 1))
            End If

            Return pmsLogFilePath
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    'write out to pms log file
    Public Shared Sub WritePMSLog(ByVal Action As PmsAction, ByVal IsResponse As Boolean, ByVal LogEntry As String)
        Dim LogFileSW As System.IO.StreamWriter = Nothing
        Dim LogFileFS As System.IO.FileStream = Nothing
        Try

            Dim LogFileName As String = pmsLogFileName()
            If System.IO.File.Exists(LogFileName) Then
                'Open existing log file
                LogFileFS = New System.IO.FileStream(LogFileName, IO.FileMode.Append, IO.FileAccess.Write)
            Else
                'create log file
                LogFileFS = New System.IO.FileStream(LogFileName, IO.FileMode.Create, IO.FileAccess.Write)
            End If

            'setup stream writer
            LogFileSW = New System.IO.StreamWriter(LogFileFS)

            'build the HEX line
            Dim strHEX As String = String.Empty
            ' A Nothing entry throws here, so nothing is written for it and only the error is
            ' logged.
            Dim bytMsg() As Char = LogEntry.ToString.ToCharArray
            Dim strTempHex As String = String.Empty
            For Each b In bytMsg
                ' Each character code as uppercase hex padded to two digits, e.g. ChrW(2) gives
                ' "02" and "A" gives "41"; codes above FF give more digits, and every value is
                ' followed by a space.
                strTempHex = Convert.ToString(Convert.ToInt32(b), 16).ToUpper
                If Len(strTempHex) = 1 Then strTempHex = "0" & strTempHex
                strHEX &= strTempHex
                strHEX &= " "
            Next

            'write blank line
            LogFileSW.WriteLine()

            'write date
            LogFileSW.WriteLine("DATE:   " & Now.ToString)

            'write action
            LogFileSW.WriteLine("TYPE:   " & Action.ToString.Replace("_", String.Empty).ToUpper)

            'write if response or request from pms
            LogFileSW.WriteLine("DESC:   " & If(IsResponse, "POS <-- PMS", "POS --> PMS"))

            'write hex message
            LogFileSW.WriteLine("HEX:    " & strHEX.ToString)

            'write ascii message
            LogFileSW.WriteLine("ASC:    " & LogEntry.ToString)

            'close log file
            LogFileSW.Close()
            ' The writer is closed first so its buffered lines are flushed to the stream before
            ' the stream closes.
            LogFileFS.Close()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        Finally
            If LogFileSW IsNot Nothing Then LogFileSW.Close()
            If LogFileFS IsNot Nothing Then LogFileFS.Close()
        End Try
    End Sub

End Class
