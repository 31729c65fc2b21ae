' Loads order data for settlement from a web API: the ticket for an order and that order's
' pre-authorisation status. Both methods build a query string from their arguments and send a GET
' through the shared HttpClient. They then deserialize the JSON body with the shared serializer.
' Any failure is logged under the method name and replaced by a newly constructed default object.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http


Partial Public Class Repository


    Public Async Function LoadOrderToSettle(ByVal orderId As Integer, ByVal vatTax As Boolean) As Task(Of Ticket)

        Dim ticket As Ticket

        Try

            Dim query As String = "orderId=" & orderId
            ' The Boolean is concatenated in its string form, so orderId 42 with vatTax True gives
            ' the query orderId=42&vatTax=True.
            query &= "&vatTax=" & vatTax

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orders/loadordertosettle?" & query)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        ticket = serializer.Deserialize(Of Ticket)(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception

            ex.WriteErrorLog("LoadOrderToSettle")
            ' A new Ticket stands in for a failed load, so callers always get an object but cannot
            ' tell it from a real empty ticket.
            Return New Ticket

        End Try


        Return ticket

    End Function


    Public Async Function PreAuthStatus(ByVal orderId As Integer) As Task(Of OrderPreAuthStatus)

        Dim status As OrderPreAuthStatus

        Try

            Dim query As String = "orderId=" & orderId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orders/PreAuthStatus?" & query)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        status = serializer.Deserialize(Of OrderPreAuthStatus)(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception

            ex.WriteErrorLog("PreAuthStatus")
            Return New OrderPreAuthStatus

        End Try


        Return status

    End Function



End Class
