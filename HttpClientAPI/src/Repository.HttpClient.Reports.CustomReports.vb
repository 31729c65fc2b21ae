' Sends report and credit-card requests to a web API through the shared HttpClient and
' BaseAddress, and parses each JSON reply with the shared serializer. Arguments go out either as a
' JSON body or as a query string. Every method follows the same order: send the request, call
' EnsureSuccessStatusCode, then read the reply, so a non-success status throws before any body is
' parsed. Any exception is logged through SettingsHelpers.ErrorLog and replaced with a fallback
' value for that method instead of reaching the caller.
Option Strict On
Option Explicit On

Imports System.Net.Http
Imports System.Text
Imports SettingsHelpers
Imports PosExtensions
Imports Newtonsoft.Json
Imports LormeTia

Partial Public Class Repository

    ''' <summary>
    ''' Posts a report name, SQL text and two dates to the reports route named by GetAsyncMethodName
    ''' and returns the reply as an untyped Object. Both dates default to 1 January 2015 because
    ''' optional parameters need compile-time constants.
    ''' </summary>
    Public Async Function ReportRecordSource(ByVal reportName As String, ByVal sql As String, Optional ByVal queryDate As Date = #1/1/2015#, Optional ByVal businessDayStartTime As Date = #1/1/2015#) As Task(Of Object)

        Try

            Dim reportRecordSourceDTO = New ReportRecordSourceDTO With {.ReportName = reportName, .Sql = sql,
                                                                        .QueryDate = queryDate, .BusinessDayStartTime = businessDayStartTime}

            Dim content = New StringContent(JsonConvert.SerializeObject(reportRecordSourceDTO), Encoding.UTF8, "application/json")

            ' ConfigureAwait(False) lets the method continue without returning to the caller's
            ' synchronization context.
            Dim responseMessage = Await HttpClient.PostAsync(BaseAddress + "reports/" + GetAsyncMethodName, content).ConfigureAwait(False)

            responseMessage.EnsureSuccessStatusCode()

            Using responseStream = Await responseMessage.Content.ReadAsStreamAsync()

                Using streamReader = New IO.StreamReader(responseStream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        ' JsonTextReader parses straight from the stream instead of first reading
                        ' the whole reply into a string.
                        Return serializer.Deserialize(Of Object)(jsonTextReader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Callers get Nothing on any failure, so they can't tell a failed call from a reply
            ' that was JSON null.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Posts the whole definition list in one request and returns the server's Boolean answer.
    ''' </summary>
    Public Async Function UpdateCustomReportDefinitions(ByVal reportDefinitionsList As List(Of ReportDefinitionInfo)) As Task(Of Boolean)

        Try

            Dim content = New StringContent(JsonConvert.SerializeObject(reportDefinitionsList), Encoding.UTF8, "application/json")

            Dim responseMessage = Await HttpClient.PostAsync(BaseAddress + "reports/" + GetAsyncMethodName, content).ConfigureAwait(False)

            responseMessage.EnsureSuccessStatusCode()

            Using responseStream = Await responseMessage.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(responseStream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to False for a Boolean result, so callers see a failed request and
            ' a server answer of false the same way.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Does the same as UpdateCustomReportDefinitions for a single definition and also returns
    ''' False on failure.
    ''' </summary>
    Public Async Function UpdateCustomReportDefinition(ByVal reportDefinition As ReportDefinitionInfo) As Task(Of Boolean)

        Try

            Dim content = New StringContent(JsonConvert.SerializeObject(reportDefinition), Encoding.UTF8, "application/json")

            Dim responseMessage = Await HttpClient.PostAsync(BaseAddress + "reports/" + GetAsyncMethodName, content).ConfigureAwait(False)

            responseMessage.EnsureSuccessStatusCode()

            Using responseStream = Await responseMessage.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(responseStream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Async Function CreditCardCurrentTransactionsList(ByVal vatTax As Boolean, ByVal userId As Integer) As Task(Of IEnumerable(Of CreditCardTransaction))

        Try

            ' CStr turns the values into text, so vatTax True and userId 5 give
            ' "vatTax=True&userId=5".
            Dim parameters = "vatTax=" & CStr(vatTax)
            parameters = parameters & "&userId=" & CStr(userId)

            ' Unlike the other methods, this one uses GET on a fixed creditcards route, so its
            ' arguments travel in the query string.
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress + "creditcards/CreditCardCurrentTransactionsList?" + parameters).ConfigureAwait(False)

            responseMessage.EnsureSuccessStatusCode()

            Using responseStream = Await responseMessage.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(responseStream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of CreditCardTransaction))(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Returns an empty list rather than Nothing, so callers can enumerate the result
            ' without a null check.
            Return New List(Of CreditCardTransaction)
        End Try

    End Function

    Public Async Function CustomReportsCount() As Task(Of Integer)

        Try

            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName).ConfigureAwait(False)

            responseMessage.EnsureSuccessStatusCode()

            Using responseStream = Await responseMessage.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(responseStream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Zero is the failure fallback, so callers can't tell it from a real server count of
            ' zero.
            Return 0
        End Try

    End Function

End Class
