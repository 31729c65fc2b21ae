' Asks the inventory endpoint to return every item of an order to stock and reads back a JSON
' boolean, with a non-success status or any other exception logged and reported as False.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Partial Public Class Repository

    Public Async Function ReturnAllItemsToInventory(orderId As Integer) As Task(Of Boolean)
        Try
            Dim query = "orderId=" & orderId
            ' The order id is an Integer, so it needs no escaping in the query string.
            Dim response = Await Me.HttpClient.GetAsync(BaseAddress & "inventory/ReturnAllItemsToInventory?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ReturnAllItemsToInventory")
            Return False
        End Try
    End Function


End Class
