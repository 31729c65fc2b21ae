' Wraps the taxes endpoints: listing tax rates, posting one updated rate and fetching an alias for
' a tax part. Each method builds its route from BaseAddress, "taxes/" and GetAsyncMethodName,
' checks the status code, then streams the JSON body through the shared serializer. Failures are
' logged and replaced by a fallback value (an empty list, False or "T"), so errors come back to
' callers as ordinary values.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "HttpClient Call Taxes Endpoints"

    Public Async Function TaxRatesList() As Task(Of IEnumerable(Of Tax))
        Dim data As IEnumerable(Of Tax)
        Try
            ' The route suffix comes from GetAsyncMethodName, and no query string is sent.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "taxes/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(responseStream)
                    Using js As JsonTextReader = New JsonTextReader(reader)
                        ' Deserializing from the stream avoids first reading the whole body into a
                        ' string.
                        data = serializer.Deserialize(Of IEnumerable(Of Tax))(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On failure callers get an empty list rather than Nothing, so they can enumerate the
            ' result directly.
            data = New List(Of Tax)
        End Try
        Return data
    End Function

    Public Async Function UpdateTaxRate(tax As Tax) As Task(Of Boolean)
        Dim data As Boolean
        Try
            ' The whole Tax object is sent as the JSON body, and the server's Boolean reply
            ' becomes the result.
            Dim requestJson As String = JsonConvert.SerializeObject(tax)
            Dim content As New StringContent(requestJson, Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "taxes/" & GetAsyncMethodName(), content)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(responseStream)
                    Using js As JsonTextReader = New JsonTextReader(reader)
                        data = serializer.Deserialize(Of Boolean)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' False covers both a server-reported failure and any exception, so callers cannot
            ' tell these apart.
            data = False
        End Try
        Return data
    End Function

    Public Async Function GetTaxRateAlias(taxPart As Integer) As Task(Of String)
        Dim data As String
        Try
            ' taxPart is an Integer, so it needs no URL escaping; for example 2 gives
            ' "?taxPart=2".
            Dim args As String = "taxPart=" & taxPart
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "taxes/" & GetAsyncMethodName() & "?" & args)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(responseStream)
                    Using js As JsonTextReader = New JsonTextReader(reader)
                        data = serializer.Deserialize(Of String)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' "T" is the alias returned on any failure.
            data = "T"
        End Try
        Return data
    End Function

#End Region
End Class
