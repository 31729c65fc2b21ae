' Asks the server's creditcards endpoint for a record number, given an order id, an authorization
' number and an original record number, and reads the reply as a JSON string. It uses the class's
' shared HttpClient, BaseAddress and serializer, and any failure is logged and returned as the
' text "error" instead of being thrown.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks

Imports LormeTia
Imports Newtonsoft.Json

Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function DatacapGetRecordNumber(orderId As Integer, txAuthNo As String, originalRecordNumber As String) As Task(Of String)
        Try
            Dim params As String = "orderId=" & orderId

            ' The If() turns a null value into an empty parameter, since Uri.EscapeDataString
            ' throws on null, and escaping stops a "&" or "=" in the value from splitting the
            ' query.
            params = params & "&txAuthNo=" & Uri.EscapeDataString(If(txAuthNo, String.Empty))
            params = params & "&originalRecordNumber=" & Uri.EscapeDataString(If(originalRecordNumber, String.Empty))

            ' NameOf makes the path segment match this method's name, so renaming the method
            ' changes the URL it calls.
            Using response = Await HttpClient.GetAsync(BaseAddress & "creditcards/" & NameOf(DatacapGetRecordNumber) & "?" & params)
                ' A non-success status throws here and ends in the Catch.
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()

                    Using sr = New StreamReader(stream)

                        Using reader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of String)(reader)

                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DatacapGetRecordNumber")
            ' Callers get this text instead of an exception, so they must check for it.
            Return "error"
        Finally

        End Try
    End Function

End Class
