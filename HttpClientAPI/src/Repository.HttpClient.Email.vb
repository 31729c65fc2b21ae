Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports AmigoPosExtensions
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    ''' <summary>
    ''' Any failure, including a non-success HTTP status, is logged and returns 0, so callers cannot
    ''' tell a failed insert from a service reply of 0.
    ''' </summary>
    Public Async Function InsertEmailMessage(ByVal emailMessage As LormeTia.EmailMessage) _
        As Task(Of Integer)
        Try

            Dim requestContent = JsonConvert.SerializeObject(emailMessage)
            Dim c = New StringContent(requestContent, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "email/" & GetAsyncMethodName("InsertEmailMessage"), c)

            ' Throws on a non-success status so the Catch below logs it the same way as a network
            ' error.
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "InsertEmailMessage")
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' On any failure this returns an empty list, which looks the same as having no unsent
    ''' messages.
    ''' </summary>
    Public Async Function GetUnsentEmailMessages() As Task(Of IEnumerable(Of LormeTia.EmailMessage))

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "email/" & GetAsyncMethodName("GetUnsentEmailMessages"))

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.EmailMessage))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "GetUnsentEmailMessages")
            Return New List(Of LormeTia.EmailMessage)
        End Try

    End Function

    ''' <summary>
    ''' The id goes in the query string of a GET request; 0 is returned on any failure.
    ''' </summary>
    Public Async Function UpdateEmailMessageSentStatus(ByVal id As Integer) As Task(Of Integer)
        Try

            Dim query As String

            ' An Integer needs no URL encoding; id 42 gives "id=42".
            query = "id=" & id

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "email/" & GetAsyncMethodName("UpdateEmailMessageSentStatus") & "?" & query)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "UpdateEmailMessageSentStatus")
            Return 0
        End Try
    End Function

#Disable Warning IDE1006 ' Naming Styles
End Class
#Enable Warning IDE1006 ' Naming Styles
