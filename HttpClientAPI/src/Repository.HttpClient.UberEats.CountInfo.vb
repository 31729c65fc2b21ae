' Part of Repository that fetches Uber Eats order count info from the ubereats endpoint named by
' GetAsyncMethodName. It returns the deserialized result, or Nothing after logging any failure.
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository

  Public Async Function UberEatsGetOrderCount() As Task(Of UberEatsOrderCountInfo)
    Dim result As UberEatsOrderCountInfo
    Try
      Dim response = Await HttpClient.GetAsync($"{BaseAddress}ubereats/{GetAsyncMethodName()}")
      response.EnsureSuccessStatusCode()
      Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
        Using sr As IO.StreamReader = New IO.StreamReader(stream)
          Using jsonTextReader As Newtonsoft.Json.JsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
            result = serializer.Deserialize(Of UberEatsOrderCountInfo)(jsonTextReader)
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Any failure gives Nothing, whether a network error, a non-success status or bad JSON, so
      ' callers must check for it before use.
      result = Nothing
    End Try

    Return result
  End Function
End Class
