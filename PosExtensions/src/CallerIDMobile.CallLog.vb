Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports SettingsHelpers

Partial Public Class CallerIdMobile

    ''' <summary>
    ''' Logs a message from the caller ID box in CallerIdEntries when the box is set to save calls:
    ''' the text as received, and as the phone number the longest run of 7 or more digits in it
    ''' ("-" when there is none). The message carries no separate name or line here, so the name
    ''' is "-" and the line 1, as GetCallerIdLog shows missing values.
    ''' </summary>
    Private Sub ProcessCallerIdBoxString(received As String)
        Try
            If received Is Nothing OrElse Not callerIDBoxSettings.SaveCalls Then Return

            Dim phone As String = Regex.Matches(received, "\d{7,}").Cast(Of Match).Select(Function(x) x.Value).OrderByDescending(Function(x) x.Length).FirstOrDefault()

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlCommand("Insert Into CallerIdEntries (CallerIdName, CallerIDLine, CallerIdPhone, CallerIDString, TimeDateStamp) Values (@Name, @Line, @Phone, @Text, @Stamp)", connection)
                    command.Parameters.AddWithValue("@Name", "-")
                    command.Parameters.AddWithValue("@Line", 1)
                    command.Parameters.AddWithValue("@Phone", If(phone, "-"))
                    command.Parameters.AddWithValue("@Text", received)
                    command.Parameters.AddWithValue("@Stamp", Now)
                    command.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
