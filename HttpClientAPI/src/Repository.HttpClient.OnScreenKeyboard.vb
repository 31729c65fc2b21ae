' Calls the server's on-screen keyboard routes: a GET fetches the word filter list, and a JSON
' POST saves one filter and returns an integer. Both follow one pattern: a non-success status
' throws, the catch logs it, and the caller gets a neutral value (an empty list or 0) instead of
' an exception.
Imports LormeTia
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

    Public Async Function GetWordFilters() As Task(Of IEnumerable(Of WordFilter))
        Dim rtn As IEnumerable(Of WordFilter)
        Try
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "onscreenkeyboard/GetWordFilters")
            response.EnsureSuccessStatusCode()
            ' The reply is deserialized straight from the response stream through the shared
            ' serializer field, so the JSON is never held as one string.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        rtn = serializer.Deserialize(Of IEnumerable(Of WordFilter))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' After a failure, callers get a list they can enumerate without a null check. A reply
            ' that is JSON null never reaches this line, so in that case rtn stays Nothing.
            rtn = New List(Of WordFilter)
        End Try
        Return rtn
    End Function
    Public Async Function SaveWordFilter(wordFilter As WordFilter) As Task(Of Integer)
        Dim rtn As Integer
        Try
            Dim postBodyJson As String = JsonConvert.SerializeObject(wordFilter)
            Dim postBody As New StringContent(postBodyJson, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await Me.HttpClient.PostAsync(Me.BaseAddress & "onscreenkeyboard/SaveWordFilter", postBody)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        rtn = serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' A 0 here cannot be told apart from a server that really answered 0.
            ErrorLog.WriteErrorLog(ex)
            rtn = 0
        End Try
        Return rtn
    End Function


End Class
