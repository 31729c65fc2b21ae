' Wraps three refund endpoints of the web API. One posts a refund as JSON and reads back an
' integer, and two fetch integer ids for refund payouts. Each call checks the status, deserializes
' the body with the shared serializer and returns 0 after logging any exception.
Imports System.Net.Http
Imports System.Text
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function SaveRefund(refund As Refund) As Task(Of Integer)

        Try
            ' The request body is built by JsonConvert rather than by the shared serializer that
            ' reads responses, so that serializer's settings do not shape what is sent.
            Dim str As String = JsonConvert.SerializeObject(refund)
            Dim content As New StringContent(str, Encoding.UTF8, "application/json")
            Dim respo = Await HttpClient.PostAsync(BaseAddress & "refunds/SaveRefund", content)
            respo.EnsureSuccessStatusCode()
            Using myStream = Await respo.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(myStream)
                    Using jr As New JsonTextReader(sr)
                        Dim result = serializer.Deserialize(Of Integer)(jr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

        ' Reached only after a logged exception, so callers cannot tell this 0 from a real 0
        ' returned by the API.
        Return 0
    End Function

    Public Async Function RefundPayoutReasonId() As Task(Of Integer)

        Try
            ' The path is appended directly to BaseAddress, and no separator is added between
            ' them.
            Dim respo = Await HttpClient.GetAsync(BaseAddress & "refunds/RefundPayoutReasonId")
            respo.EnsureSuccessStatusCode()
            Using myStream = Await respo.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(myStream)
                    Using jr As New JsonTextReader(sr)
                        Dim result = serializer.Deserialize(Of Integer)(jr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

        ' As in SaveRefund, 0 means either a logged failure or a 0 sent by the API.
        Return 0
    End Function

    Public Async Function RefundPayoutVendorId() As Task(Of Integer)

        Try
            Dim respo = Await HttpClient.GetAsync(BaseAddress & "refunds/RefundPayoutVendorId")
            respo.EnsureSuccessStatusCode()
            Using myStream = Await respo.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(myStream)
                    Using jr As New JsonTextReader(sr)
                        Dim result = serializer.Deserialize(Of Integer)(jr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

        ' As above, a failed call and a real 0 look the same to the caller.
        Return 0
    End Function



End Class
