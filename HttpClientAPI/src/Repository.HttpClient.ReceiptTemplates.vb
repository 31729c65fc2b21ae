' Requests the receipt templates from the server's receipttemplates route and deserializes the
' JSON array directly from the response stream, without first reading it into a string. Errors,
' including a non-success status raised by EnsureSuccessStatusCode, are logged and replaced by an
' empty list.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function GetReceiptTemplates() As Task(Of IEnumerable(Of ReceiptTemplate))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "receipttemplates/GetReceiptTemplates")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                        reader = New StreamReader(stream),
                        jreader = New JsonTextReader(reader)

                Return serializer.Deserialize(Of IEnumerable(Of ReceiptTemplate))(jreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, GetAsyncMethodName())
            Return New List(Of ReceiptTemplate)
        End Try
    End Function

End Class
