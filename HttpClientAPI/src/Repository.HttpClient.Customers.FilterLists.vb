' Wraps customer and delivery endpoints of a remote web API as async calls on the shared
' Repository class. Each method builds a GET URL from BaseAddress, checks the status code and
' streams the JSON body through the shared serializer into the result type. Any failure is logged
' through ErrorLog and replaced by a fallback value instead of being thrown, so callers never see
' exceptions from these calls.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

  Public Async Function CustomerFilterCombo() As Task(Of IEnumerable(Of DescriptionIntegerValuePair))
    Dim result As IEnumerable(Of DescriptionIntegerValuePair)

    Try
      ' Plain concatenation, so BaseAddress must already end with a slash for the route to form
      ' correctly.
      Using response = Await HttpClient.GetAsync(BaseAddress & "customers/CustomerFilterCombo")
        ' A non-success status throws here and lands in the Catch, so HTTP errors produce the
        ' empty fallback just like network or parse errors.
        response.EnsureSuccessStatusCode()
        ' Deserializing straight from the stream avoids buffering the whole body as a string; the
        ' nested readers are disposed in reverse order.
        Using stream = Await response.Content.ReadAsStreamAsync(), sr As New StreamReader(stream), reader As New JsonTextReader(sr)
          result = serializer.Deserialize(Of IEnumerable(Of DescriptionIntegerValuePair))(reader)
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' The empty list lets callers enumerate without a null check, but hides whether the call
      ' failed.
      result = New List(Of DescriptionIntegerValuePair)()
    End Try

    Return result
  End Function

  Public Async Function GetDeliveryZones(includeDisabled As Boolean) As Task(Of IEnumerable(Of DeliveryZone))
    Dim result As IEnumerable(Of DeliveryZone)

    Try
      ' VB turns the Boolean into text, e.g. True gives "includeDisabled=True".
      Dim parameters = "includeDisabled=" & includeDisabled

      Using response = Await HttpClient.GetAsync($"{BaseAddress}customers/GetDeliveryZones?{parameters}")
        response.EnsureSuccessStatusCode()
        Using stream = Await response.Content.ReadAsStreamAsync(), sr As New StreamReader(stream), reader As New JsonTextReader(sr)
          result = serializer.Deserialize(Of IEnumerable(Of DeliveryZone))(reader)
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      result = New List(Of DeliveryZone)()
    End Try

    Return result
  End Function

  Public Async Function CustomersListAll(recordCount As Integer) As Task(Of IEnumerable(Of CustomerNameAddressPhoneInfo))
    Dim result As IEnumerable(Of CustomerNameAddressPhoneInfo)

    Try
      Dim parameters = "recordCount=" & recordCount

      Using response = Await HttpClient.GetAsync($"{BaseAddress}customers/CustomersListAll?{parameters}")
        response.EnsureSuccessStatusCode()
        Using stream = Await response.Content.ReadAsStreamAsync(), sr As New StreamReader(stream), reader As New JsonTextReader(sr)
          result = serializer.Deserialize(Of IEnumerable(Of CustomerNameAddressPhoneInfo))(reader)
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      result = New List(Of CustomerNameAddressPhoneInfo)()
    End Try

    Return result
  End Function

  Public Async Function BlockUnblockCustomer(unblock As Boolean, customerId As Integer, reason As String) As Task(Of Boolean)
    Dim result As Boolean

    Try
      Dim parameters = "unblock=" & unblock
      parameters &= "&customerId=" & customerId
      ' Only the free-text reason is URL-encoded; the Boolean and Integer values cannot hold
      ' reserved characters.
      parameters &= "&reason=" & System.Net.WebUtility.UrlEncode(reason)

      Using response = Await HttpClient.GetAsync($"{BaseAddress}customers/BlockUnblockCustomer?{parameters}")
        response.EnsureSuccessStatusCode()
        Using stream = Await response.Content.ReadAsStreamAsync(), sr As New StreamReader(stream), reader As New JsonTextReader(sr)
          result = serializer.Deserialize(Of Boolean)(reader)
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' False here cannot be told apart from a server that answered False.
      result = False
    End Try

    Return result
  End Function

  Public Async Function UberEatsMarkOrderReady(orderId As String) As Task(Of String)
    Dim result As String

    Try
      Dim parameters = "orderId=" & orderId

      ' The route segment comes from GetAsyncMethodName rather than a literal.
      Using response = Await HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName("UberEatsMarkOrderReady") & "?" & parameters)
        response.EnsureSuccessStatusCode()
        Using stream = Await response.Content.ReadAsStreamAsync(), sr As New StreamReader(stream), reader As New JsonTextReader(sr)
          result = serializer.Deserialize(Of String)(reader)
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Callers must check for the "error - " prefix to detect failure, since no exception
      ' escapes.
      result = "error - " & ex.Message
    End Try

    Return result
  End Function

End Class
