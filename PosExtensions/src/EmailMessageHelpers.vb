' Stores outgoing email messages and tracks whether each has been sent. A caller inserts a message
' and keeps the returned id, later reads every message whose IsSent is False, and marks each one
' sent by that id. Every method opens its own short-lived AppDBContext and logs failures,
' reporting them as 0 or Nothing instead of throwing.
Imports LormeTia
Imports System.Data.Entity
Imports System.Threading.Tasks
Imports SettingsHelpers

Public Class EmailMessageHelpers

    Public Shared Async Function InsertEmailMessage(emailMessage As EmailMessage) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                emailMessage.TimeStamp = Now
                emailMessage.RowGuid = Guid.NewGuid
                db.EmailMessages.Add(emailMessage)
                Await db.SaveChangesAsync()
                Return emailMessage.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function GetUnsentEmailMessages() As Task(Of IEnumerable(Of EmailMessage))
        Try
            Using db As New AppDBContext
                Return Await db.EmailMessages.Where(Function(X) X.IsSent = False).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdateEmailMessageSentStatus(id As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' If no row has this id, record is Nothing, the next line throws, and the Catch
                ' returns 0 instead of the id.
                Dim record = Await db.EmailMessages.Where(Function(x) x.Id = id).FirstOrDefaultAsync
                record.IsSent = True
                Await db.SaveChangesAsync
                Return id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
