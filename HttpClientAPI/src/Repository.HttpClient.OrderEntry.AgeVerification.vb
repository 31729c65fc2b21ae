' Wraps the API's orderentry endpoints for age-verification methods and removed-item reasons. Each
' method sends a GET, or a POST with a JSON body, through the shared HttpClient at BaseAddress. It
' then checks for a success status and streams the reply through the shared serializer. Any
' exception, including a non-success status, is logged through ErrorLog and replaced by a neutral
' value rather than propagated: an empty list, 0 or False. The methods share no state beyond the
' client and serializer, so they can be called in any order.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function AgeVerificationMethods() As Task(Of IEnumerable(Of AgeVerificationMethod))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/AgeVerificationMethods")
            ' EnsureSuccessStatusCode throws on a non-2xx status, so an error body is never
            ' deserialized. The catch then returns an empty list instead.
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of AgeVerificationMethod))(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of AgeVerificationMethod)
        End Try
    End Function

    Public Async Function InsertAgeVerificationMethodAndReturnID(ageVerificationMethod As AgeVerificationMethod) As Task(Of Integer)
        Try
            ' The whole object is serialized as the request body and sent as UTF-8 with an
            ' application/json content type.
            Dim convertedJSON As String = JsonConvert.SerializeObject(ageVerificationMethod)
            Dim httpContent As New StringContent(convertedJSON, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "orderentry/InsertAgeVerificationMethodAndReturnID", httpContent)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        ' The reply is read as a bare JSON integer. The catch also returns 0, so a
                        ' 0 result looks the same as a failure to the caller.
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Async Function UpdateAgeVerificationMethod(ageVerificationMethod As AgeVerificationMethod) As Task(Of Boolean)
        Try
            Dim convertedJSON As String = JsonConvert.SerializeObject(ageVerificationMethod)
            Dim httpContent As New StringContent(convertedJSON, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "orderentry/UpdateAgeVerificationMethod", httpContent)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        ' False covers both a false reply from the server and any HTTP or parse
                        ' error caught below.
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function RemovedItemReasonsList(Optional storeId As String = "", Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of RemovedItemReason))
        Try
            ' storeId is appended as given. With the defaults the query becomes
            ' "storeId=&isBackOffice=False", because VB concatenation renders the Boolean as
            ' "False" or "True".
            Dim param As String = "storeId=" & storeId
            param &= "&isBackOffice=" & isBackOffice
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/RemovedItemReasonsList?" & param)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of RemovedItemReason))(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RemovedItemReason)
        End Try
    End Function

End Class
