' Fetches one field of original card data from the creditcards endpoint by building a query
' string, sending a GET, and reading the JSON body as a single string. Any failure is logged and
' reported as the literal "error".
Imports System.IO
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ExtensionMethods

Partial Public Class Repository

  Public Async Function GetOriginalCardData(txTRoutD As String, fieldName As String) As Task(Of String)
    Try
      Dim parameters As String = "txTRoutD=" & txTRoutD
      parameters &= "&fieldName=" & fieldName

      Using resp = Await HttpClient.GetAsync(Me.BaseAddress & "creditcards/GetOriginalCardData?" & parameters)
        resp.EnsureSuccessStatusCode()
        Using strm = Await resp.Content.ReadAsStreamAsync
          Using sr = New StreamReader(strm)
            Using reader = New JsonTextReader(sr)
              Return serializer.Deserialize(Of String)(reader)
            End Using
          End Using
        End Using
      End Using

    Catch ex As Exception
      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
      ' Callers must compare the result against "error" to tell a failure apart from a real field
      ' value.
      Return "error"
    End Try

  End Function

End Class
