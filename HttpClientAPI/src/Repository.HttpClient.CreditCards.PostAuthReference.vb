' Requests the post-authorization reference number for an order, from the same three values as the
' record-number lookup but on its own route, and returns the JSON string reply or "error" after
' logging any failure.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports LormeTia
Imports SettingsHelpers
Imports HttpClientAPI.HaveExtensions

Partial Public Class Repository

#Region "Credit Cards"
    'DatacapGetPostAuthReferenceNumber
    Public Async Function DatacapGetPostAuthReferenceNumber(orderId As Integer,
                                                        txAuthNo As String,
                                                        originalRecordNumber As String) As Task(Of String)
        Try
            Dim qs As String = "orderId=" & orderId
            ' EscapeDataString throws on Nothing, so a missing value is sent as an empty parameter
            ' such as txAuthNo=. Spaces become %20 here, not +, so "A 1" is sent as A%201.
            qs &= "&txAuthNo=" & System.Uri.EscapeDataString(If(txAuthNo, String.Empty))
            qs &= "&originalRecordNumber=" & System.Uri.EscapeDataString(If(originalRecordNumber, String.Empty))

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "creditcards/DatacapGetPostAuthReferenceNumber?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function
#End Region

End Class
