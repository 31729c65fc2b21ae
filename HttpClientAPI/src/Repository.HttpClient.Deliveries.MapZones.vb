' Calls delivery and Uber Eats endpoints under BaseAddress on the shared HttpClient and turns each
' JSON reply into a typed result with the shared serializer. Every method follows the same path:
' build the URL or request body, send it, throw on a non-success status, then deserialize the
' response stream. No exception leaves these methods. Each catch logs through ErrorLog and returns
' a fallback value, so callers cannot tell a failed call from an empty or negative answer.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports SettingsHelpers.Settings
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function GetDeliveryMapSettings() As Task(Of DeliveryMapSettings)

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/getdeliverymapsettings")
            ' Throws for any non-2xx status, which sends control straight to the catch and its
            ' fallback.
            response.EnsureSuccessStatusCode()

            ' The body is read through a JsonTextReader over the stream rather than into a string
            ' first. The nested Using blocks dispose the reader chain in reverse order when Return
            ' leaves them.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of DeliveryMapSettings)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The fallback is a default-constructed settings object rather than Nothing, so
            ' callers can read its members without a null check.
            Return New DeliveryMapSettings()
        End Try

    End Function

    Public Async Function UpdateDeliveryZone(deliveryZone As DeliveryZone) As Task(Of Boolean)

        Try

            ' The request body is written by JsonConvert with its default settings, not by the
            ' shared serializer that reads the reply.
            Dim content = JsonConvert.SerializeObject(deliveryZone)
            Dim byteContent As New StringContent(content, Encoding.UTF8, "application/json")

            ' The endpoint segment comes from GetAsyncMethodName("UpdateDeliveryZone") rather than
            ' a literal path.
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "deliveries/" + GetAsyncMethodName("UpdateDeliveryZone"), byteContent)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a server answer of false and any failed request.
            Return False
        End Try

    End Function

    Public Async Function GetDeliveryZones() As Task(Of IEnumerable(Of DeliveryZone))

        Try

            ' VB string concatenation turns the Boolean into the text "False", so the query ends
            ' in isBackOffice=False.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/deliveryzoneslist?isBackOffice=" & False)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of DeliveryZone))(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list is returned rather than Nothing, so callers can enumerate the result
            ' without a null check.
            Return New List(Of DeliveryZone)()
        End Try

    End Function

    Public Async Function CheckInAndSettleDeliveryCash(orderId As Integer, userId As Integer, vatTax As Boolean, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean, posStationId As Integer, cashDiscountRate As Double) As Task(Of Boolean)

        Try

            ' Booleans concatenate as "True" or "False". The rate is formatted with
            ' InvariantCulture, so 0.05 is sent as "0.05" even where the current culture would
            ' write "0,05".
            Dim arguments As String = "orderId=" & orderId : arguments += "&userId=" & userId : arguments += "&vatTax=" & vatTax : arguments += "&autoSettleFractionalBalance=" & autoSettleFractionalBalance : arguments += "&autoSettleOrdersWithNoTransactions=" & autoSettleOrdersWithNoTransactions : arguments += "&posStationId=" & posStationId : arguments += "&cashDiscountRate=" & cashDiscountRate.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/CheckInAndSettleDeliveryCash?" + arguments)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function UberEatsGetOrdersList(state As String, status As String) As Task(Of String)

        Try

            Dim arguments As String = "state=" + state : arguments += "&status=" + status
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "ubereats/" + GetAsyncMethodName("UberEatsGetOrdersList") + "?" + arguments)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(reader)
                        ' The reply is expected to be a JSON string value, and its text is
                        ' returned unparsed.
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failure is reported as text starting "error - " followed by the exception message,
            ' so callers must check that prefix to tell it apart from real data.
            Return "error - " + ex.Message
        End Try

    End Function

End Class
