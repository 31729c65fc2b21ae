' Reads, sends, deletes and marks employee messages in a Messages table through SQL Server. The
' list method reads the newest rows, turns each into an EmployeeMessage with display text, the
' sender's name and an icon path chosen by read status, and can keep only unread ones. The other
' three methods each run one statement. All four log any exception and report failure only through
' their return value: Nothing, False, or nothing at all for delete and mark-read.
Option Strict On
Option Explicit On
Option Infer Off

Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.clsAdo
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports System.Data.Common
Imports Microsoft.VisualBasic

Public Class _employeeMessages
    ''' <summary>
    ''' XAML path geometry assigned as IconPathData to messages that have been read.
    ''' </summary>
    Const XamlPathMessageOpenIcon As String = "F1 M 15.144,22.4067L 4.37467,13.7427L 4.376,13.7427L 4.152,13.5627L 4.152,12.6866C 4.152,11.9907 4.716,11.4266 5.412,11.4266L 24.852,11.4266C 25.548,11.4266 26.112,11.9907 26.112,12.6866L 26.112,13.5627L 25.8893,13.7427M 30.168,12.2307C 30.144,11.9186 29.988,11.6187 29.724,11.4026L 15.912,0.278687C 15.684,0.0933228 15.408,0 15.1333,0C 14.8587,0 14.5867,0.0933228 14.364,0.278687L 0.54,11.4026C 0.264,11.6187 0.12,11.9307 0.084,12.2427C 0.036,12.4227 0,12.6027 0,12.7947L 0,13.7427L 0,25.5267C 0,25.7307 0.048,25.9227 0.096,26.1147L 6.18,21.5547C 6.552,21.2787 7.092,21.3506 7.368,21.7347C 7.644,22.1067 7.572,22.6467 7.2,22.9227L 1.248,27.3747C 1.476,27.4706 1.74,27.5306 2.004,27.5306L 28.26,27.5306C 28.524,27.5306 28.788,27.4706 29.016,27.3747L 23.0627,22.9227C 22.692,22.6467 22.62,22.1067 22.8947,21.7347C 23.184,21.3627 23.712,21.2787 24.084,21.5547L 30.168,26.1147C 30.216,25.9227 30.264,25.7307 30.264,25.5267L 30.264,13.7427L 30.264,12.7947C 30.264,12.6027 30.228,12.4106 30.168,12.2307 Z "
    ''' <summary>
    ''' XAML path geometry assigned as IconPathData to unread messages.
    ''' </summary>
    Const XamlPathMessageClosedIcon As String = "F1 M 22.2733,13.6795L 16.993,18.6893L 11.8087,13.7758L 1.8721,23.94L 32.162,23.94L 22.2733,13.6795 Z M 2.40015,0L 16.993,13.9203L 31.5859,0L 2.40015,0 Z M 24.1455,11.8972L 34.0341,22.1577L 34.0341,2.55191L 24.1455,11.8972 Z M 0,22.1577L 9.93661,11.9453L 0,2.55191L 0,22.1577 Z "
    ''' <summary>
    ''' Returns at most 20 messages, newest MessageId first, or Nothing if anything throws, so
    ''' callers must handle Nothing apart from an empty list.
    ''' </summary>
    Public Shared Async Function EmployeeMessagesList(UserId As Integer, Optional UnreadOnly As Boolean = False) As Task(Of IEnumerable(Of EmployeeMessage))
        Try
            Dim strSql As String = String.Empty
            Dim list As New List(Of EmployeeMessage)
            strSql = "Select Top 20 MessageId, TimeDateStamp, SenderId, RecipientId, MessageSubject, MessageText, MessageRead From Messages "
            ' A UserId of zero or less adds no Where clause, so the latest messages of every
            ' recipient are read.
            If UserId > 0 Then strSql &= "Where RecipientId = " & UserId.ToString
            strSql += "Order By MessageId Desc"
            Dim CurrentReader As SqlClient.SqlDataReader
            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using cmd As New SqlCommand(strSql, connection)
                    CurrentReader = Await cmd.ExecuteReaderAsync
                    Using CurrentReader
                        Dim msg As EmployeeMessage
                        Do While Await CurrentReader.ReadAsync
                            msg = New EmployeeMessage
                            With msg
                                .MessageID = IntOrDefault(CurrentReader("MessageId"))
                                ' Now is passed as the default value for the TimeDateStamp column.
                                .TimeDateStamp = DateOrDefault(CurrentReader("TimeDateStamp"), Now)
                                .TimeDateStampText = .TimeDateStamp.ToShortDateString & " " & .TimeDateStamp.ToShortTimeString
                                ' Weekday and WeekdayName both use Sunday as day 1, so the name matches
                                ' the date, e.g. "Tuesday 3:05 PM".
                                .TimeDateStampTextNoBreak = WeekdayName(Weekday(.TimeDateStamp), False, FirstDayOfWeek.Sunday) & " " & Format(.TimeDateStamp, "h:mm tt")
                                .SenderID = IntOrDefault(CurrentReader("SenderId"))
                                .RecipientID = IntOrDefault(CurrentReader("RecipientId"))
                                .MessageSubject = StringOrDefault(CurrentReader("MessageSubject"), "NO SUBJECT")
                                .MessageText = StringOrDefault(CurrentReader("MessageText"), "NO TEXT ENTERED")
                                .MessageRead = BoolOrDefault(CurrentReader("MessageRead"))
                                ' One awaited name lookup runs for each row while the reader is
                                ' still open.
                                .SenderName = Await UserFirstLastInitial(.SenderID)

                                'assign the path icon data according to message read status
                                If .MessageRead = False Then
                                    .IconPathData = XamlPathMessageClosedIcon
                                Else
                                    .IconPathData = XamlPathMessageOpenIcon
                                End If
                            End With
                            'if an unread flag was passed only add to list if msg unread
                            If Not UnreadOnly Or msg.MessageRead = False Then list.Add(msg)
                        Loop
                        cmd.Dispose()
                        CurrentReader.Close()
                        connection.Close()
                        connection.Dispose()
                        ' Returning from inside the Using blocks still disposes the reader,
                        ' command and connection on the way out.
                        Return list
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the insert runs without an exception and False after logging one; the
    ''' number of affected rows is not checked.
    ''' </summary>
    Shared Async Function SendMessage(msg As EmployeeMessage) As Task(Of Boolean)
        Try
            Dim strSql As String = String.Empty
            ' GetDate() stamps the row with the database server's clock rather than the client's,
            ' and every new message starts unread with MessageRead 0.
            strSql = "Insert Into Messages (TimeDateStamp,SenderId,RecipientId,MessageSubject,MessageText,MessageRead) " &
                "Values(GetDate(), @SenderId, @RecipientId, @MessageSubject, @MessageText, 0)"
            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                Await connection.OpenAsync()
                Using cmd As New SqlCommand(strSql, connection)
                    cmd.Parameters.AddWithValue("@SenderId", msg.SenderID)
                    cmd.Parameters.AddWithValue("@RecipientId", msg.RecipientID)
                    ' A Nothing subject or text becomes an empty string, so each parameter carries
                    ' a value.
                    cmd.Parameters.AddWithValue("@MessageSubject", If(msg.MessageSubject, String.Empty))
                    cmd.Parameters.AddWithValue("@MessageText", If(msg.MessageText, String.Empty))
                    Await cmd.ExecuteNonQueryAsync()
                End Using
            End Using
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Errors are logged and swallowed, so the caller cannot tell whether the row was removed.
    ''' </summary>
    Shared Async Function DeleteMessage(MessageID As Integer) As Task
        Try
            Dim strSql As String = String.Empty
            ' MessageID is an Integer, so the concatenated text holds only its digits.
            strSql = "Delete From Messages Where MessageID = " & MessageID
            Await mAdo.SqlExecuteAsync(strSql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Like DeleteMessage, failures are logged and not reported, and an ID that matches no row
    ''' changes nothing.
    ''' </summary>
    Shared Async Function SetMessageRead(MessageID As Integer) As Task
        Try
            Dim strSql As String = String.Empty
            ' Setting MessageRead to 1 makes EmployeeMessagesList show the open icon for this
            ' message and leave it out when UnreadOnly is True.
            strSql = "Update Messages Set MessageRead = 1 Where MessageID = " & MessageID
            Await mAdo.SqlExecuteAsync(strSql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
