' Fetches order and chart data from the server with GET requests and turns each JSON response body
' into a typed result. Each method builds a query string from its arguments and appends it, after
' a route, to BaseAddress. It then checks the status code and streams the body through a
' JsonTextReader into the shared serializer. Any failure is logged and replaced by a fallback
' value instead of being thrown, so callers cannot tell a failed request from a genuine false,
' empty or missing result. Routes are appended with no separator, so BaseAddress has to end in a
' slash.
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

   Public Async Function OrderHasPrepTickets(ByVal orderId As Integer) As Task(Of Boolean)
      Try

         ' An Integer concatenates as plain digits, for example "orderId=42", so the value needs
         ' no URL encoding.
         Dim Options As String = "orderId=" & orderId
         Using WResponse As Net.Http.HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "orders/OrderHasPrepTickets?" & Options)
            ' A status outside the 2xx range throws here and lands in the Catch, so a server error
            ' also yields False.
            WResponse.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await WResponse.Content.ReadAsStreamAsync()
               Using Reader As New System.IO.StreamReader(stream)
                  ' Deserializing straight from the stream avoids buffering the whole body into a
                  ' string first.
                  Using jsonReader As New JsonTextReader(Reader)
                     Return Me.serializer.Deserialize(Of Boolean)(jsonReader)
                  End Using
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         ' False covers both "no prep tickets" and "request failed", and only the error log tells
         ' them apart.
         Return False
      End Try
   End Function

   Public Async Function OrderHasSignatureSlips(ByVal orderId As Integer) As Task(Of Boolean)
      Try

         ' Same request pattern as OrderHasPrepTickets, with only the route changed.
         Dim Options As String = "orderId=" & orderId
         Using WResponse As Net.Http.HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "orders/OrderHasSignatureSlips?" & Options)
            WResponse.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await WResponse.Content.ReadAsStreamAsync()
               Using Reader As New System.IO.StreamReader(stream)
                  Using jsonReader As New JsonTextReader(Reader)
                     Return Me.serializer.Deserialize(Of Boolean)(jsonReader)
                  End Using
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         Return False
      End Try
   End Function
   Public Async Function ChartSalesByServerData(ByVal vatTax As Boolean, ByVal reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByServerInfo))
      Try

         ' Booleans concatenate as "True" or "False", giving for example
         ' "vatTax=True&reportsIncludeGratuities=False", so the server must parse that capitalised
         ' text.
         Dim Options As String = "vatTax=" & vatTax
         Options &= "&reportsIncludeGratuities=" & reportsIncludeGratuities
         Using WResponse As Net.Http.HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "charts/ChartSalesByServerData?" & Options)
            WResponse.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await WResponse.Content.ReadAsStreamAsync()
               Using Reader As New System.IO.StreamReader(stream)
                  Using jsonReader As New JsonTextReader(Reader)
                     ' A body of JSON null deserializes to Nothing here, so callers can still get
                     ' Nothing even though the failure path returns a list.
                     Return Me.serializer.Deserialize(Of IEnumerable(Of ChartSalesByServerInfo))(jsonReader)
                  End Using
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         ' On failure an empty list is returned, so callers can enumerate it without checking for
         ' Nothing.
         Return New List(Of ChartSalesByServerInfo)
      End Try
   End Function
   Public Async Function GetTransaction(ByVal transactionId As Integer) As Task(Of Transaction)
      Try

         Dim Options As String = "transactionId=" & transactionId
         Using WResponse As Net.Http.HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "orders/GetTransaction?" & Options)
            WResponse.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await WResponse.Content.ReadAsStreamAsync()
               Using Reader As New System.IO.StreamReader(stream)
                  Using jsonReader As New JsonTextReader(Reader)
                     Return Me.serializer.Deserialize(Of Transaction)(jsonReader)
                  End Using
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         ' Nothing signals both a failed request and a null body, so callers must check for it
         ' before use.
         Return Nothing
      End Try
   End Function
   Public Async Function GetRoomCharge(ByVal roomChargeId As Integer) As Task(Of RoomCharge)
      Try

         Dim Options As String = "roomChargeId=" & roomChargeId
         Using WResponse As Net.Http.HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "orders/GetRoomCharge?" & Options)
            WResponse.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await WResponse.Content.ReadAsStreamAsync()
               Using Reader As New System.IO.StreamReader(stream)
                  Using jsonReader As New JsonTextReader(Reader)
                     Return Me.serializer.Deserialize(Of RoomCharge)(jsonReader)
                  End Using
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         ' As in GetTransaction, a failure yields Nothing, so callers must test the result before
         ' reading its fields.
         Return Nothing
      End Try
   End Function


End Class
