' Sends order-entry price-rule and split requests as UTF-8 JSON POST bodies and reads each JSON
' reply through the shared serializer. Every method follows the same path: it serializes the
' argument with JsonConvert, posts it to a path under BaseAddress, throws on a non-success status,
' then stream-deserializes the body into the return type. No exception leaves these methods; each
' one is logged under the method's name and replaced by a default result for that return type.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Text
Imports LormeTia
Imports PosExtensionsStandard
Imports SettingsHelpers
Partial Class Repository
    Public Async Function DeletePriceRule(priceRule As PriceRule) As Task(Of Boolean)
        Try
            ' The request body uses JsonConvert's default settings, while the reply is read with
            ' the shared serializer instance, so the two directions need not use the same
            ' settings.
            Dim jsonPriceruleObject = JsonConvert.SerializeObject(priceRule)
            Dim content = New StringContent(jsonPriceruleObject, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}orderentry/deletepricerule", content)
            ' A non-2xx status throws here, and the Catch turns that into a False result.
            response.EnsureSuccessStatusCode
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader As StreamReader = New StreamReader(stream),
            reader As JsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of Boolean)(reader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeletePriceRule")
            ' False covers both a server reply of false and any failure, so callers cannot tell
            ' the two apart.
            Return False
        End Try
    End Function
    Public Async Function GetActivePriceRuleId(dto As PriceRuleDTO) As Task(Of Integer)
        Try
            Dim jsonPriceruleDTO = JsonConvert.SerializeObject(dto)
            Dim content = New StringContent(jsonPriceruleDTO, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}orderentry/getactivepriceruleid", content)
            response.EnsureSuccessStatusCode
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader As StreamReader = New StreamReader(stream),
            reader As JsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of Integer)(reader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetActivePriceRuleId")
            ' Nothing converts to 0 for an Integer, so a failed lookup returns 0 rather than
            ' raising.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The whole list is sent in one request, serialized as a single JSON array.
    ''' </summary>
    Public Async Function SplitByGuest(dto As List(Of SubmitOrderDTO)) As Task(Of IEnumerable(Of Integer))
        Try
            Dim jsonDTO = JsonConvert.SerializeObject(dto)
            Dim content = New StringContent(jsonDTO, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}orderentry/splitbyguest", content)
            response.EnsureSuccessStatusCode
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader As StreamReader = New StreamReader(stream),
            reader As JsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of IEnumerable(Of Integer))(reader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SplitByGuest")
            ' Here Nothing is a null reference rather than an empty sequence, so callers must
            ' check for it before enumerating.
            Return Nothing
        End Try
    End Function
    Public Async Function SplitByItem(dto As SplitByItemDTO) As Task(Of IEnumerable(Of Integer))
        Try
            Dim jsonDTO = JsonConvert.SerializeObject(dto)
            Dim content = New StringContent(jsonDTO, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}orderentry/splitbyitem", content)
            response.EnsureSuccessStatusCode
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader As StreamReader = New StreamReader(stream),
            reader As JsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of IEnumerable(Of Integer))(reader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SplitByItem")
            ' As in SplitByGuest, any failure yields a null reference rather than an empty
            ' sequence.
            Return Nothing
        End Try
    End Function
End Class
