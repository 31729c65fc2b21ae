' Inventory calls on Repository that fetch the adjustment reasons, fetch one item's unit cost and
' insert an item. Each sends a request under BaseAddress's inventory path and throws on a
' non-success status. It then reads the JSON body through the shared serializer field. On any
' exception it logs the error and returns a fallback value instead of throwing.
Imports System.Net.Http
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository

  Public Async Function GetInventoryAdjustReasons() As Task(Of IEnumerable(Of InventoryAdjustReason))
    Dim result As IEnumerable(Of InventoryAdjustReason)
    Try
      Dim response = Await HttpClient.GetAsync($"{BaseAddress}inventory/GetInventoryAdjustReasons")
      response.EnsureSuccessStatusCode()
      Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
        Using sr As IO.StreamReader = New IO.StreamReader(stream)
          Using jsonTextReader As Newtonsoft.Json.JsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
            result = serializer.Deserialize(Of IEnumerable(Of InventoryAdjustReason))(jsonTextReader)
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' An empty list is returned rather than Nothing, so callers can still loop over the result
      ' after a failed request.
      result = New List(Of InventoryAdjustReason)
    End Try

    Return result
  End Function

  Public Async Function GetInventoryItemUnitCost(inventoryItemId As Integer) As Task(Of Double)
    Dim result As Double
    Try
      Dim parameters As String = $"inventoryItemId={inventoryItemId}"
      ' The item id goes in the query string, so id 42 requests
      ' inventory/GetInventoryItemUnitCost?inventoryItemId=42.
      Dim response = Await HttpClient.GetAsync($"{BaseAddress}inventory/GetInventoryItemUnitCost?{parameters}")
      response.EnsureSuccessStatusCode()
      Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
        Using sr As IO.StreamReader = New IO.StreamReader(stream)
          Using jsonTextReader As Newtonsoft.Json.JsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
            result = serializer.Deserialize(Of Double)(jsonTextReader)
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' A failure gives 0, which is the same value a real zero cost would return.
      result = 0R
    End Try

    Return result
  End Function


  Public Async Function InsertInventoryItem(inventoryItem As Inventory) As Task(Of Integer)
    Dim result As Integer
    Try
      ' The item is written with JsonConvert's default settings, not with the serializer field
      ' that reads the reply.
      Dim data = Newtonsoft.Json.JsonConvert.SerializeObject(inventoryItem)
      Dim stringContent As New StringContent(data, System.Text.Encoding.UTF8, "application/json")
      Dim response = Await HttpClient.PostAsync($"{BaseAddress}inventory/InsertInventoryItem", stringContent)
      response.EnsureSuccessStatusCode()
      Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
        Using sr As IO.StreamReader = New IO.StreamReader(stream)
          Using jsonTextReader As Newtonsoft.Json.JsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
            result = serializer.Deserialize(Of Integer)(jsonTextReader)
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' On failure, 0 is returned in place of the integer the server would have sent back.
      result = 0
    End Try

    Return result
  End Function
End Class
