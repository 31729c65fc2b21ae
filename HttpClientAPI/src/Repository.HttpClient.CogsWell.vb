' Part of Repository that asks the cogswell endpoint, named by GetAsyncMethodName, to upload a
' sales mix from a starting order id, and returns the server's string reply.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

  Public Async Function CogsWellUploadSalesMix(startingOrderId As Integer) As Task(Of String)
    Dim result As String
    Try
      ' The starting order id goes into the query string, so 500 sends "?startingOrderId=500".
      Dim response = Await HttpClient.GetAsync($"{BaseAddress}cogswell/{GetAsyncMethodName()}?startingOrderId={startingOrderId}")
      response.EnsureSuccessStatusCode()
      Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
        Using sr As IO.StreamReader = New IO.StreamReader(stream)
          Using jsonTextReader As Newtonsoft.Json.JsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
            result = serializer.Deserialize(Of String)(jsonTextReader)
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' On any failure, the exception text is logged and then returned in place of the server
      ' reply.
      result = ex.Message
    End Try

    Return result
  End Function
End Class
