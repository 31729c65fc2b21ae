' Requests a sequence number from the credit-card endpoint and reads the JSON body as a single
' string through the shared serializer. On any failure, such as a non-success status, a network
' error or a parse error, the exception is logged and a fixed fallback string is returned in its
' place.
Imports System.Threading.Tasks
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetSequenceNumber() As Task(Of String)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "creditcards/getsequencenumber")
            ' Turns a non-success status into an exception, so the catch block returns the
            ' fallback instead.
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "0010010000"
        End Try
    End Function

End Class
