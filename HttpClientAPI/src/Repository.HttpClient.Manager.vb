' Calls the "manager/" endpoints: two GET requests that fetch lists and one JSON POST update, all
' through the class's shared HttpClient, BaseAddress and serializer. Each response must have a
' success status. Its body is then streamed through Newtonsoft's JsonTextReader and deserialized
' to the declared return type. Failures are logged with ErrorLog and replaced by a fallback value
' that differs per method: Nothing, an empty list, or 0.
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetManagerReportsList() As Task(Of IEnumerable(Of ManagerMiniReportInfo))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/managerreportslist")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        ' Returning inside the Using blocks still disposes the reader chain and
                        ' stream. A JSON null body yields Nothing here as well.
                        Return serializer.Deserialize(Of IEnumerable(Of ManagerMiniReportInfo))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetManagerReportsList), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Manager.vb", 23)
            ' Unlike EventPricingList, failure here returns Nothing, so callers must check before
            ' enumerating.
            Return Nothing
        End Try
    End Function
    Public Async Function EventPricingList() As Task(Of IEnumerable(Of EventPricing))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/EventPricingList")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of EventPricing))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(EventPricingList), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Manager.vb", 43)
            ' An empty list on failure lets callers enumerate without a null check.
            Return New List(Of EventPricing)
        End Try
    End Function
    Public Async Function UpdateEventPricing(eventPricing As EventPricing) As Task(Of Integer)
        Try
            ' The body is built with JsonConvert's default settings, not the shared serializer, so
            ' settings configured on that serializer do not apply to the request.
            Dim json = JsonConvert.SerializeObject(eventPricing)
            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress & "manager/UpdateEventPricing", content)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader = New System.IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        ' The server's JSON integer reply is returned unchanged.
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UpdateEventPricing), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Manager.vb", 65)
            ' Because 0 is the failure value, callers cannot tell a failure from a server reply of
            ' 0.
            Return 0
        End Try
    End Function

End Class
