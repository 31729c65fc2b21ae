' Wraps settings endpoints of the remote service. Each method builds its URL from BaseAddress,
' "settings/" and the name returned by GetAsyncMethodName, then sends a GET or a JSON POST. It
' checks the status and streams the JSON response through the shared serializer. Any exception,
' including a non-success status, is logged through ErrorLog and turned into a fallback value (an
' empty settings object, False, or an empty list) instead of being thrown to the caller.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.ExtensionMethods

Partial Public Class Repository

  Public Async Function RewardsSettings() As Task(Of RewardsServiceSettings)
    Try

      Using resp = Await HttpClient.GetAsync(Me.BaseAddress & "settings/" & GetAsyncMethodName())
        ' EnsureSuccessStatusCode throws on a non-2xx status, which sends server errors into the
        ' Catch path below.
        resp.EnsureSuccessStatusCode()
        Using strm = Await resp.Content.ReadAsStreamAsync
          Using sr = New StreamReader(strm)
            Using reader = New JsonTextReader(sr)
              Return serializer.Deserialize(Of RewardsServiceSettings)(reader)
            End Using
          End Using
        End Using
      End Using

    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      ' A default-constructed object is returned instead of Nothing, so callers get a non-null
      ' settings instance even when the call fails.
      Return New RewardsServiceSettings()
    End Try
  End Function

  ''' <summary>
  ''' Updates the RevenueCenter Properties
  ''' </summary>
  Public Async Function UpdateRevenueCenter(revenueCenter As RevenueCenter) As Task(Of Boolean)
    Try
      ' The whole RevenueCenter is serialized with JsonConvert's default settings rather than the
      ' shared serializer. It is then posted as a UTF-8 JSON body.
      Dim ser As String = JsonConvert.SerializeObject(revenueCenter)
      Dim postBody = New StringContent(ser, Encoding.UTF8, "application/json")

      Using resp = Await HttpClient.PostAsync(Me.BaseAddress & "settings/" & GetAsyncMethodName(), postBody)
        resp.EnsureSuccessStatusCode()
        Using strm = Await resp.Content.ReadAsStreamAsync
          Using sr = New StreamReader(strm)
            Using reader = New JsonTextReader(sr)
              ' The server's reply is read as a JSON boolean, and a False here looks the same to
              ' callers as the False returned from the Catch.
              Dim result = serializer.Deserialize(Of Boolean)(reader)
              Return result
            End Using
          End Using
        End Using
      End Using
    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      Return False
    End Try
  End Function

  Public Async Function UpdateVoidReason(voidReason As VoidReason) As Task(Of Boolean)

    Try
      Dim ser As String = JsonConvert.SerializeObject(voidReason)
      Dim postBody = New StringContent(ser, Encoding.UTF8, "application/json")

      Using resp = Await HttpClient.PostAsync(Me.BaseAddress & "settings/" & GetAsyncMethodName(), postBody)
        resp.EnsureSuccessStatusCode()
        Using strm = Await resp.Content.ReadAsStreamAsync
          Using sr = New StreamReader(strm)
            Using reader = New JsonTextReader(sr)
              Dim result = serializer.Deserialize(Of Boolean)(reader)
              Return result
            End Using
          End Using
        End Using
      End Using
    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      Return False
    End Try

  End Function

  Public Async Function GetVoidReasons(storeId As String, includeHidden As Boolean) As Task(Of IEnumerable(Of VoidReason))
    Try

      Dim parameters As String = "storeId=" & storeId
      ' Concatenating a Boolean puts "True" or "False" into the query string.
      parameters &= "&includeHidden=" & includeHidden

      Using resp = Await HttpClient.GetAsync(Me.BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)
        resp.EnsureSuccessStatusCode()
        Using strm = Await resp.Content.ReadAsStreamAsync
          Using sr = New StreamReader(strm)
            Using reader = New JsonTextReader(sr)
              Return serializer.Deserialize(Of IEnumerable(Of VoidReason))(reader)
            End Using
          End Using
        End Using
      End Using
    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      ' An empty list rather than Nothing lets callers enumerate the result without a null check.
      Return New List(Of VoidReason)
    End Try
  End Function

End Class
