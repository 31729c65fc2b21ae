' Wraps the rewards endpoints of the remote service. Each method builds a URL under the rewards/
' path, sends the request through HttpClient, and reads the JSON reply with the class's
' serializer. Any exception, including a non-success status, is logged and turned into an empty or
' zero result instead of being thrown to the caller.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers
Imports System.Net.Http


Partial Public Class Repository
    Public Async Function GetRewardsRules() As Task(Of IEnumerable(Of RewardsRule))
        Dim result As IEnumerable(Of RewardsRule)
        Try
            ' A non-success status makes EnsureSuccessStatusCode throw, which lands in the Catch
            ' below, so callers get an empty list rather than an exception.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "rewards/" & GetAsyncMethodName(NameOf(GetRewardsRules)))
            response.EnsureSuccessStatusCode()
            ' The reply is deserialized straight from a JsonTextReader over the response stream
            ' rather than first being read into a string, and the three Using resources are
            ' disposed together when the block ends.
            Using sr As Stream = Await response.Content.ReadAsStreamAsync(),
                  sw As StreamReader = New StreamReader(sr),
                  jtr As JsonTextReader = New JsonTextReader(sw)
                result = serializer.Deserialize(Of IEnumerable(Of RewardsRule))(jtr)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A new empty list is returned on failure, so callers can enumerate the result without
            ' a null check.
            Return New List(Of RewardsRule)
        End Try
        Return result
    End Function

    Public Async Function AddRewardsRule(rewardsRule As RewardsRule) As Task(Of Integer)
        Dim result As Integer
        Try
            ' The rule is sent as a UTF-8 JSON body, and the reply is expected to be a single JSON
            ' integer.
            Dim json = JsonConvert.SerializeObject(rewardsRule)
            Dim httpContent As New StringContent(json, Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "rewards/" & GetAsyncMethodName(NameOf(AddRewardsRule)), httpContent)
            response.EnsureSuccessStatusCode()
            Using sr As Stream = Await response.Content.ReadAsStreamAsync(),
                  sw As StreamReader = New StreamReader(sr),
                  jtr As JsonTextReader = New JsonTextReader(sw)
                result = serializer.Deserialize(Of Int32)(jtr)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for an Integer, so a failed call returns 0 and cannot be told
            ' apart from a server reply of 0.
            Return Nothing
        End Try
        Return result
    End Function

    Public Async Function DeleteRewardsRule(rewardsRule As RewardsRule) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim json = JsonConvert.SerializeObject(rewardsRule)
            Dim httpContent As New StringContent(json, Text.Encoding.UTF8, "application/json")
            ' Deletion also uses POST with the whole serialized rule as the body, not an HTTP
            ' DELETE.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "rewards/" & GetAsyncMethodName(NameOf(DeleteRewardsRule)), httpContent)
            response.EnsureSuccessStatusCode()
            Using sr As Stream = Await response.Content.ReadAsStreamAsync(),
                  sw As StreamReader = New StreamReader(sr),
                  jtr As JsonTextReader = New JsonTextReader(sw)
                result = serializer.Deserialize(Of Int32)(jtr)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in AddRewardsRule, any failure yields 0.
            Return Nothing
        End Try
        Return result
    End Function

End Class
