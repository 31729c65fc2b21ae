' Runs inventory operations over HTTP. Each method sends a GET to a route under BaseAddress &
' "inventory/" and streams the JSON reply through the shared serializer. Every method wraps the
' whole exchange in a Try, so a network error, a non-success status or a JSON error is logged
' through ErrorLog and replaced by a fallback value instead of propagating. Boolean methods fall
' back to False and list methods to an empty List.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function ReturnItemsToInventory(ticketDetailsId As Integer, Optional deleteUsageEntry As Boolean = False, Optional ticketId As Integer = 0) As Task(Of Boolean)
        Try
            ' VB concatenation renders the Boolean as True or False and the integers as decimals,
            ' so ReturnItemsToInventory(42) sends
            ' ticketDetailsID=42&deleteUsageEntry=False&ticketId=0. The optional ticketId is sent
            ' every time, as 0 when omitted.
            Dim queryString As String = "ticketDetailsID=" & ticketDetailsId & "&deleteUsageEntry=" & deleteUsageEntry & "&ticketId=" & ticketId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/ReturnItemsToInventory?" & queryString)
            ' A non-success status throws here and lands in the Catch, so an HTTP error produces
            ' the same False as a server reply of false.
            response.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the JsonTextReader, StreamReader and stream even
            ' though Return runs inside them.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using jtr = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A False result here cannot be told apart from a genuine false reply by the server.
            Return False
        End Try
    End Function

    Public Async Function InventoryUsageTicketDetailsMatch(ticketDetailsId As Integer) As Task(Of Boolean)
        Try
            Dim queryString As String = "ticketDetailsID=" & ticketDetailsId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryUsageTicketDetailsMatch?" & queryString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using jtr = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' This uses the same fallback, so a failed request reads as a False answer to the
            ' check.
            Return False
        End Try
    End Function

    Public Async Function GetInventoryList() As Task(Of IEnumerable(Of Inventory))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryList")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using jtr = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of Inventory))(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing lets callers enumerate the result after a failure
            ' without a null check.
            Return New List(Of Inventory)
        End Try
    End Function
    Public Async Function GetInventoryCategoriesList() As Task(Of IEnumerable(Of InventoryCategory))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryCategoriesList")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using jtr = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of InventoryCategory))(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' This fallback matches GetInventoryList, so a failed call looks like an empty
            ' category list.
            Return New List(Of InventoryCategory)
        End Try
    End Function

    Public Async Function GetInventoryUnitsList() As Task(Of IEnumerable(Of InventoryUnit))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryUnitsList")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using jtr = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of InventoryUnit))(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Units follow the same rule, so an empty list may mean either no units or a failed
            ' request.
            Return New List(Of InventoryUnit)
        End Try
    End Function

End Class
