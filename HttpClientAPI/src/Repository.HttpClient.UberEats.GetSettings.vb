' Loads the UberEats settings record from the server's ubereats route, whose final segment comes
' from GetAsyncMethodName, and deserializes it from the response stream. Unlike the calls that
' return lists, any failure is logged and yields Nothing, so callers must check for a missing
' result.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports PosExtensions

Partial Public Class Repository

    Public Async Function GetUberEatsSettings() As Task(Of UberEats.Models.UberEatsSettingsInfo)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                        reader = New StreamReader(stream),
                        jreader = New JsonTextReader(reader)

                Return serializer.Deserialize(Of UberEats.Models.UberEatsSettingsInfo)(jreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, GetAsyncMethodName)
            Return Nothing
        End Try
    End Function

End Class
