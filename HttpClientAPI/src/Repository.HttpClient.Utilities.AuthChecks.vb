' Calls a remote web API's utilities routes for yes/no checks on bar tabs and orders, posts a
' no-sale log entry and fetches report definitions. Each method builds a URL from the shared
' BaseAddress, sends it through the shared HttpClient and streams the JSON reply through the
' shared serializer. Any exception is logged and replaced by a default of False, 0 or an empty
' list, so callers never see an exception.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports System.Text
Imports Newtonsoft.Json
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    ''' <summary>
    ''' Returns False both when the service answers false and when the request or parsing fails, so
    ''' False does not prove the pre-auth is absent.
    ''' </summary>
    Public Async Function BarTabPreAuthExists(barTabId As Integer) As Task(Of Boolean)

        Try
            Dim parameters$ = $"barTabId={barTabId}"
            ' The route segment comes from GetAsyncMethodName() rather than a literal, so the path
            ' depends on that helper. The integer id needs no URL escaping.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{GetAsyncMethodName()}?{parameters}")
            ' Turns any non-2xx status into an exception, which the Catch logs before returning
            ' False.
            response.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the reader and the stream even though Return exits
            ' from inside them.
            Using contentStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(contentStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function BarTabPostAuthExists(barTabId As Integer) As Task(Of Boolean)

        Try
            Dim parameters$ = $"barTabId={barTabId}"
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{GetAsyncMethodName()}?{parameters}")
            response.EnsureSuccessStatusCode()
            Using contentStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(contentStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function OrderHasTransactions(orderId As Integer) As Task(Of Boolean)

        Try
            Dim parameters$ = $"orderId={orderId}"
            ' Unlike the two bar-tab checks, this route name is written literally.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}utilities/OrderHasTransactions?{parameters}")
            response.EnsureSuccessStatusCode()
            Using contentStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(contentStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function SaveNoSaleLogEntry(noSaleLog As NoSaleLog) As Task(Of Integer)

        Try
            ' The request is built with JsonConvert's default settings, but the reply is read with
            ' the shared serializer, so the two may not use the same settings.
            Dim jsonString = JsonConvert.SerializeObject(noSaleLog)
            Dim content = New StringContent(jsonString, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}utilities/SaveNoSaleLogEntry", content)
            response.EnsureSuccessStatusCode()
            Using contentStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(contentStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A reply of 0 from the server looks the same as this failure value.
            Return 0
        End Try

    End Function

    Public Async Function ReportDefinitions() As Task(Of IEnumerable(Of ReportDefinition))

        Try
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{GetAsyncMethodName()}")
            response.EnsureSuccessStatusCode()
            Using contentStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(contentStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        ' A JSON null body returns Nothing, while a failure returns an empty list.
                        Return serializer.Deserialize(Of IEnumerable(Of ReportDefinition))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return New List(Of ReportDefinition)
        End Try

    End Function

End Class
