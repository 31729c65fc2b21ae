' Asks a cogswell endpoint for an integer through the shared HttpClient and serializer, and logs
' the error and returns 0 on any failure.
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository
    Public Async Function CogsWellOrdersNotSynced() As Task(Of Integer)
        Dim result As Integer
        Try
            ' The route segment after "cogswell/" is whatever GetAsyncMethodName returns, not a
            ' literal, so that result decides the endpoint that is called.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "cogswell/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using s = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(s)
                    Using jreader = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of Integer)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            result = 0
        End Try

        Return result
    End Function
End Class
