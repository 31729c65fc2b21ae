' Fetches one integer for an order from the bartabs GetBarTabTroutD endpoint by streaming the JSON
' response body through the shared serializer.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Public Class Repository

    Public Async Function GetBarTabTroutD(orderId As Int32) As Task(Of Int32)
        Try
            ' An Int32 concatenates as plain digits, so orderId 42 sends "orderId=42".
            Dim querystring = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "bartabs/GetBarTabTroutD?" & querystring)
            response.EnsureSuccessStatusCode()
            Dim stream = Await response.Content.ReadAsStreamAsync()
            Using (stream)
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of Int32)(jsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure is logged and reported as 0, including a non-success status thrown by
            ' EnsureSuccessStatusCode and bad JSON, so callers cannot tell a real 0 from an error.
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
