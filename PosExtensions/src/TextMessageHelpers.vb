' Adds a TextMessage through a short-lived AppDBContext and returns its TextMessageId as read
' after SaveChangesAsync, or 0 when anything throws.
Imports LormeTia
Imports SettingsHelpers

Public Class TextMessageHelpers
    Public Shared Async Function SaveTextMessage(textMessage As TextMessage) As Task(Of Integer)

        Try

            Using db As New AppDBContext()
                db.TextMessages.Add(textMessage)
                Await db.SaveChangesAsync()

                Return textMessage.TextMessageId

            End Using


        Catch ex As Exception
            ex.WriteErrorLog()

            Return 0

        End Try
    End Function
End Class
