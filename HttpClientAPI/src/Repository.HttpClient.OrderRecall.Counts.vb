' Fetches order-recall figures from a web API: the count of scheduled orders, the count of voided
' orders and the list of void reasons. Each method sends a GET through the shared HttpClient to a
' path appended to BaseAddress. It then streams the JSON body into the shared serializer. On any
' failure it logs the exception under the method's name and returns a fallback instead of
' throwing.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    ''' <summary>
    ''' Returns 0 both when the server reports zero and when the request or parsing fails, so
    ''' callers cannot tell an outage from an empty schedule.
    ''' </summary>
    Public Async Function ScheduledOrderCount() As Task(Of Integer)

        Dim total As Integer


        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderrecall/ScheduledOrderCount")
            ' Any non-success status becomes an exception here, so it reaches the Catch block and
            ' yields 0 instead of an error body being parsed as a number.
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        total = serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception

            ex.WriteErrorLog("ScheduledOrderCount")
            Return 0

        End Try


        Return total

    End Function


    ''' <summary>
    ''' Follows the same request, parse and fallback steps as ScheduledOrderCount against the
    ''' voidorderscount path, so a failure also collapses to 0.
    ''' </summary>
    Public Async Function VoidOrdersCount() As Task(Of Integer)

        Dim total As Integer


        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderrecall/voidorderscount")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        total = serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception

            ex.WriteErrorLog("VoidOrdersCount")
            Return 0

        End Try


        Return total

    End Function

    Public Async Function GetVoidReasons() As Task(Of IEnumerable(Of VoidReason))

        Dim records As IEnumerable(Of VoidReason)

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderrecall/voidreasons")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        records = serializer.Deserialize(Of IEnumerable(Of VoidReason))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception

            ex.WriteErrorLog("GetVoidReasons")
            ' An empty list instead of Nothing lets callers enumerate the result without a null
            ' check, even after a failure.
            Return New List(Of VoidReason)

        End Try

        Return records

    End Function
End Class
