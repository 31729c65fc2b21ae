' Collects error and diagnostic reports and sends them to App Center crash tracking, a remote HTTP
' endpoint, and a text log under the user's roaming application-data folder. The instance
' WriteErrorLog builds error reports as multi-line text and passes them to App Center and
' PostError. WriteDebugLog sends diagnostic messages to the local log, opening it, appending one
' block and closing it again. ErrorLogFolder supplies the folder for both log-name functions, and
' each of them moves its file to a timestamped backup once it passes a size limit. Every public
' entry point catches its own exceptions, so logging does not throw back into the caller.
Option Strict On
Imports System.IO

Public Class ErrorLog

    ''' <summary>
    ''' Writer state shared by OpenFile, WriteErrorLogDebug and CloseFile; it belongs to one
    ''' instance, so WriteDebugLog makes a fresh instance for each message rather than sharing an
    ''' open stream.
    ''' </summary>
    Dim _fileStream As FileStream
    Dim _streamWriter As StreamWriter

    Public Shared Sub WriteErrorLogJson(productName As String, productVersion As String, errDesc As String, errStackTrace As String, errNum As Long, innerException As String, exc As Exception, <System.Runtime.CompilerServices.CallerMemberName>
                           Optional memberName As String = "", <System.Runtime.CompilerServices.CallerFilePath>
                           Optional sourceFilePath As String = "", <System.Runtime.CompilerServices.CallerLineNumber>
                           Optional sourceLineNumber As Integer = 0)

    End Sub

    ''' <summary>
    ''' Returns the path of the JSON error file and creates it empty if it is absent. Past 250000
    ''' bytes, the current file is moved to a backup and a new empty file takes its place; the
    ''' backup name joins year, month, day, hour, minute, second and millisecond with no separators
    ''' or zero padding.
    ''' </summary>
    Public Shared Function ErrorsLogFileNameJson() As String

        Try
            Dim errorsFileName As String = ErrorLogFolder() & "errors.json"
            ' Is the file too big?
            If File.Exists(errorsFileName) Then
                Dim errorsFileInfo As New FileInfo(errorsFileName)
                If errorsFileInfo.Length > 250000 Then
                    ' Backup errors.json and start a new one
                    Dim bakFileName As String = errorsFileName & "." & DateTime.Now.Year & DateTime.Now.Month & DateTime.Now.Day & DateTime.Now.Hour & DateTime.Now.Minute & DateTime.Now.Second & DateTime.Now.Millisecond & ".bak.json"
                    File.Move(ErrorLogFolder() & "errors.json", bakFileName)
                    Dim fileWriter As StreamWriter

                    fileWriter = File.CreateText(errorsFileName)
                    fileWriter.Close()
                End If
            Else
                Dim fileWriter As StreamWriter

                fileWriter = File.CreateText(errorsFileName)
                fileWriter.Close()
            End If
            Return errorsFileName
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends only the exception to App Center crash tracking; the caller-info arguments are not
    ''' used here, and a failed send is ignored.
    ''' </summary>
    Public Shared Sub WriteErrorLog(exc As Exception, <System.Runtime.CompilerServices.CallerMemberName>
                           Optional memberName As String = "", <System.Runtime.CompilerServices.CallerFilePath>
                           Optional sourceFilePath As String = "", <System.Runtime.CompilerServices.CallerLineNumber>
                           Optional sourceLineNumber As Integer = 0)

        Try
            Microsoft.AppCenter.Crashes.Crashes.TrackError(exc)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a plain-text report with one labelled line per field after two leading line breaks,
    ''' then sends the exception to App Center and the text to PostError; nothing is written to the
    ''' local log file. The inner exception, member, path, line number and stack trace lines appear
    ''' only when their values are non-empty or positive.
    ''' </summary>
    Public Sub WriteErrorLog(productName As String, productVersion As String, errDesc As String, errStackTrace As String, errNum As Long, innerException As String, exc As Exception, <System.Runtime.CompilerServices.CallerMemberName>
                           Optional memberName As String = "", <System.Runtime.CompilerServices.CallerFilePath>
                           Optional sourceFilePath As String = "", <System.Runtime.CompilerServices.CallerLineNumber>
                           Optional sourceLineNumber As Integer = 0)

        Try
            Dim errorMessage As String = " " & vbCrLf & vbCrLf
            errorMessage &= String.Format("{0} {1}", Microsoft.VisualBasic.Strings.Replace(Microsoft.VisualBasic.Strings.Replace(productName, ".99", ""), ", Culture=neutral, PublicKeyToken=null", ""), vbCrLf)
            errorMessage &= String.Format("Time: {0}{1}", DateTime.Now, vbCrLf)
            errorMessage &= String.Format("OS: {0}{1}", WindowsVersion, vbCrLf)
            errorMessage &= String.Format("Err Num: {0}{1}", errNum, vbCrLf)
            errorMessage &= String.Format("Err Desc: {0}{1}", errDesc, vbCrLf)
            If innerException IsNot Nothing AndAlso innerException.Length > 0 Then errorMessage &= String.Format("Inner Exc: {0}{1}", innerException, vbCrLf)
            If Microsoft.VisualBasic.Strings.Len(memberName) > 0 Then errorMessage &= String.Format("Target Site: {0}{1}", memberName, vbCrLf)
            ' A fixed local folder prefix is shortened to "." so that paths in the report are
            ' relative; the stack trace below gets the same replacement.
            If Microsoft.VisualBasic.Strings.Len(sourceFilePath) > 0 Then errorMessage &= String.Format("Path: {0}{1}", Microsoft.VisualBasic.Strings.Replace(sourceFilePath, "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects", "."), vbCrLf)
            If sourceLineNumber > 0 Then errorMessage &= String.Format("Line Number: {0}{1}", sourceLineNumber, vbCrLf)

            If Microsoft.VisualBasic.Strings.Len(errStackTrace) > 0 Then errorMessage &= String.Format("Stack Trace: {0}{1}", Microsoft.VisualBasic.Strings.Replace(errStackTrace, "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects", "."), vbCrLf)
            ' Log errors to AppCenter 
            Microsoft.AppCenter.Crashes.Crashes.TrackError(exc)

            PostError(errorMessage)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the local log for appending and creates it when it is missing. ErrorsLogFileName may
    ''' first move a large file aside, in which case the Create branch starts a fresh one. If
    ''' anything fails, the fields keep their earlier values.
    ''' </summary>
    Private Sub OpenFile()
        Try
            Dim errorsFileName As String = ErrorsLogFileName()

            If File.Exists(errorsFileName) Then
                _fileStream = New FileStream(errorsFileName, FileMode.Append, FileAccess.Write)
            Else
                _fileStream = New FileStream(errorsFileName, FileMode.Create, FileAccess.Write)
            End If

            _streamWriter = New StreamWriter(_fileStream)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes the writer before the stream so that its buffered text is flushed to the file.
    ''' </summary>
    Private Sub CloseFile()
        Try
            _streamWriter.Close()
            _streamWriter.Dispose()
            _fileStream.Close()
            _fileStream.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the local log path and moves the file to a backup once it exceeds 100000 bytes.
    ''' Unlike the JSON variant, the backup name has no milliseconds and no new file is created
    ''' here; OpenFile creates it on the next write.
    ''' </summary>
    Public Function ErrorsLogFileName() As String
        Try
            Dim errorsFileName As String = ErrorLogFolder() & "amigoposerrors.log"
            ' Is the file too big?
            If File.Exists(errorsFileName) Then
                Dim errorsFileInfo As New FileInfo(errorsFileName)
                If errorsFileInfo.Length > 100000 Then
                    ' Backup the log and start a new one
                    Dim bakFileName As String = errorsFileName & "." & DateTime.Now.Year & DateTime.Now.Month & DateTime.Now.Day & DateTime.Now.Hour & DateTime.Now.Minute & DateTime.Now.Second & ".bak.log"
                    File.Move(ErrorLogFolder() & "amigoposerrors.log", bakFileName)
                End If
            End If

            Return errorsFileName
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Masks the password in a connection string. The builder matches keys without regard to case,
    ''' so "PWD=" is found too, and every occurrence of the password text is replaced:
    ''' "Server=s;Password=abc" becomes "Server=s;Password=*****". A string the builder cannot parse
    ''' yields an empty string, and one with no password is returned unchanged.
    ''' </summary>
    Public Function CleanConnString(ByVal strConnString As String) As String

        Try
            Dim strPwd As String = ""
            Dim builder As New System.Data.Common.DbConnectionStringBuilder()
            builder.ConnectionString = strConnString
            Dim pwd As Object = Nothing
            If builder.TryGetValue("Password", pwd) OrElse builder.TryGetValue("Pwd", pwd) Then strPwd = CStr(pwd)
            If strPwd.Length = 0 Then Return strConnString
            Return strConnString.Replace(strPwd, "*****")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ErrorLogFolder() As String
        Try
            ' The trailing backslash lets callers append file names directly; it is cut off only
            ' for the existence check and the creation below.
            Dim logFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\ErrorLog\"

            If Not Directory.Exists(Microsoft.VisualBasic.Strings.Left(logFolder, logFolder.Length - 1)) Then

                Directory.CreateDirectory(Microsoft.VisualBasic.Strings.Left(logFolder, logFolder.Length - 1))

            End If

            Return logFolder
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Reports a failed query to WriteErrorLogJson, along with the caller information it received.
    ''' The SQL text is prefixed into the description, and the stack trace is passed empty with
    ''' error number 0.
    ''' </summary>
    Public Shared Sub WriteErrorLogSql(exc As Exception, sql As String, <System.Runtime.CompilerServices.CallerMemberName>
                           Optional memberName As String = "", <System.Runtime.CompilerServices.CallerFilePath>
                           Optional sourceFilePath As String = "", <System.Runtime.CompilerServices.CallerLineNumber>
                           Optional sourceLineNumber As Integer = 0)

        Try
            ' Any failure here, such as a host with no entry assembly, is caught and nothing is
            ' reported.
            Dim productName As String = System.Reflection.Assembly.GetEntryAssembly().FullName
            Dim productVersion As String = System.Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString().Replace(".99", "")
            Dim innerException As String = ""
            WriteErrorLogJson(productName, productVersion, "Sql query error: " & sql, "", 0, innerException, exc, memberName, sourceFilePath, sourceLineNumber)
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub WriteDebugLog(diagnosticMessage As String)

        Try
            Dim errLog As New ErrorLog
            errLog.WriteErrorLogDebug(diagnosticMessage)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps the message between "+++" lines with a marker saying it is not an error, then appends
    ''' it with a full open, write and close cycle on each call. If OpenFile failed, the writer is
    ''' Nothing and the resulting exception is caught, so the message is not written.
    ''' </summary>
    Private Sub WriteErrorLogDebug(diagnosticMessage As String)
        Dim errorMessage As String = String.Empty
        Try


            errorMessage += "+++" & vbCrLf
            errorMessage &= "DIAGNOSTIC MESSAGE - NOT AN ERROR" & vbCrLf
            errorMessage &= diagnosticMessage & vbCrLf
            errorMessage += "+++" & vbCrLf

            OpenFile()
            _streamWriter.WriteLine(errorMessage)
            CloseFile()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Assigning to the function name sets the return value. If OSVersion.ToString throws,
    ''' VersionString is tried next, and if that throws too the result is Nothing.
    ''' </summary>
    Private Shared Function WindowsVersion() As String
        Try
            WindowsVersion = System.Environment.OSVersion.ToString()
        Catch ex As Exception
            Try
                WindowsVersion = System.Environment.OSVersion.VersionString
            Catch ex2 As Exception
            End Try
        End Try
    End Function

    Private Function PostError(value As String) As Boolean
        Try
            Using httpClient As New Net.Http.HttpClient()
                ' The whole report, including its line breaks, is escaped into a single
                ' query-string value of a GET request.
                Dim requestUri As New Uri("http://cloud.example/api/errorlog/saveerror?value=" & Uri.EscapeDataString(value))

                ' Result blocks the calling thread until the request completes; a network failure
                ' or timeout surfaces as an exception and returns False.
                Using response As Net.Http.HttpResponseMessage = httpClient.GetAsync(requestUri).Result
                End Using
            End Using

            ' GetAsync is waited for, so True means the endpoint answered, not that it
            ' accepted the entry.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
