Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    ''' <summary>
    ''' Any failure is logged and yields an empty list, which looks the same as a user with no
    ''' messages.
    ''' </summary>
    Public Async Function EmployeeMessagesList(ByVal userId As Integer, Optional ByVal unreadOnly As Boolean = False) As Task(Of IEnumerable(Of LormeTia.EmployeeMessage))

        Try

            Dim queryString As String

            ' Concatenating a Boolean writes "True" or "False"; userId 7 with the default gives
            ' "userId=7&unreadOnly=False".
            queryString = "userId=" & userId
            queryString &= "&unreadOnly=" & unreadOnly

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "employeemessages/EmployeeMessagesList?" & queryString)

            response.EnsureSuccessStatusCode()

            ' The Using blocks release the response stream even when deserialization throws.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.EmployeeMessage))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "EmployeeMessagesList")
            Return New List(Of LormeTia.EmployeeMessage)
        End Try

    End Function

    ''' <summary>
    ''' False covers both a failed request and a service reply of False; the failure itself reaches
    ''' only the error log.
    ''' </summary>
    Public Async Function SendMessage(ByVal message As LormeTia.EmployeeMessage) As Task(Of Boolean)
        Try

            Dim requestContent = JsonConvert.SerializeObject(message)
            Dim c = New StringContent(requestContent, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "employeemessages/" & GetAsyncMethodName("SendMessage"), c)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "SendMessage")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts the user's unread messages. A failure reads as 0, the same as no unread messages.
    ''' </summary>
    Public Async Function UnreadMessagesCount(ByVal userId As Integer) As Task(Of Integer)
        Try

            Dim queryString As String = "userId=" & userId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "employeemessages/" & GetAsyncMethodName() & "?" & queryString)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "UnreadMessagesCount")
            Return 0
        End Try
    End Function

#Disable Warning IDE1006 ' Naming Styles
End Class
#Enable Warning IDE1006 ' Naming Styles
