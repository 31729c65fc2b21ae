' Searches customers by a free-text query with a GET request, and streams the JSON array in the
' reply into CustomerSearchResult objects. It relies on the partial Repository class's shared
' HttpClient, BaseAddress and serializer members. Any failure is logged and returns an empty list.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensionsStandard

Partial Public Class Repository


    Public Async Function GetCustomersListSearchResultsByNameAndPhone(searchQuery As String) As Task(Of IEnumerable(Of CustomerSearchResult))
        ' A null query becomes empty and is escaped so that it stays one parameter, e.g. "Ann &
        ' Co" is sent as "Ann%20%26%20Co".
        Dim parameters As String = "searchQuery=" + Uri.EscapeDataString(If(searchQuery, String.Empty))
        Try
            ' The route segment is this method's own name through NameOf, so renaming the method
            ' changes the requested URL.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + $"customers/{NameOf(GetCustomersListSearchResultsByNameAndPhone)}" + "?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of CustomerSearchResult))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A non-success status, thrown by EnsureSuccessStatusCode, also ends here, so callers
            ' get an empty list instead of an exception.
            Return New List(Of CustomerSearchResult)
        End Try

    End Function
End Class
